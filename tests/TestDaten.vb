Imports System.Reflection

''' <summary>
''' The users of the test database, stored through the adapter's own methods (createAdmin,
''' createBeispielfirma, addBenutzer) as the installation does, without its licence check.
''' </summary>
Public Module TestDaten
    Public Const Admin As String = "admin"
    Public Const Kennwort As String = "geheim12"
    Public Const Zweiter As String = "zweiter"

    ''' <summary>Form fields for Browser.Sende from name, value pairs.</summary>
    Public Function Felder(ByVal ParamArray paare() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To paare.Length - 1 Step 2
            d(paare(i)) = paare(i + 1)
        Next
        Return d
    End Function

    Public Function Adapter(ByVal root As String) As clsDBAdapterAccess2002
        Dim dp As New clsDateiParameter(Path.Combine(root, "db", "parameter.par"))
        Return New clsDBAdapterAccess2002(dp.ParamDBAccessKennwort, Path.Combine(root, "db", "meltenor.mdb"))
    End Function

    ''' <summary>Sets the adapter's (protected) user, as a successful login does.</summary>
    Public Sub AdapterBenutzer(ByVal db As clsDbAdapter, ByVal b As clsBenutzer)
        GetType(clsDbAdapter).GetProperty("Benutzer", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(db, b, Nothing)
        b.DB = db
    End Sub

    Public Function NeuerBenutzer(ByVal id As String, ByVal istAdmin As Boolean) As clsBenutzer
        Dim b As New clsBenutzer(id, Kennwort)
        b.Admin = istAdmin
        b.Zuname = id
        b.Vorname = "Test"
        b.Institution = "Test"
        b.Sprache = "de"
        b.DBAdapter = "ACCESS2002"
        Return b
    End Function

    Public Sub Einrichten(ByVal root As String)
        Dim db = Adapter(root)
        Dim a = NeuerBenutzer(Admin, True)
        db.createAdmin(a)
        a = Laden(root, Admin)
        a.DB.createBeispielfirma(a)
        a.DB.addBenutzer(NeuerBenutzer(Zweiter, False))
    End Sub

    ''' <summary>Loads a user of the database by BenutzerID with the adapter set, as login returns it.</summary>
    Public Function Laden(ByVal root As String, ByVal benutzerID As String) As clsBenutzer
        Dim db = Adapter(root)
        Dim a = NeuerBenutzer(Admin, True)
        AdapterBenutzer(db, a)
        For Each r As DataRow In db.getBenutzerListe().Rows
            If String.Equals(r("BenutzerID").ToString, benutzerID, StringComparison.OrdinalIgnoreCase) Then
                Dim b = db.getBenutzer(CInt(r("BID")))
                AdapterBenutzer(db, b)
                Return b
            End If
        Next
        Return Nothing
    End Function
End Module
