Imports System.Web
Imports nornetia.Hilfsklassen
Imports System.Collections
Imports System.Data


Namespace Datenbank

    Public Class clsBenutzer
        Inherits clsBaseDbObject

        Private _App As HttpApplicationState
        Public Property App() As HttpApplicationState
            Get
                Return _App
            End Get
            Set(ByVal Value As HttpApplicationState)
                _App = Value
            End Set
        End Property

        Private _DB As clsDbAdapter
        Public Property DB() As clsDbAdapter
            Get
                Return Me._DB
            End Get
            Set(ByVal Value As clsDbAdapter)
                Me._DB = Value
            End Set
        End Property

        Public Property BID() As Integer
            Get
                Return Me.ID
            End Get
            Set(ByVal Value As Integer)
                Me.ID = Value
            End Set
        End Property

        Private _BenutzerID As String = ""
        Public Property BenutzerID() As String
            Get
                Return Me._BenutzerID
            End Get
            Set(ByVal Value As String)
                ' Assigning the same value returns early, so the state stays unchanged and the key
                ' suffix is not rebuilt; a real change marks the object modified and recomputes
                ' the password's additional key.
                If Me._BenutzerID = Value Then Exit Property
                Me.State = ObjectState.osModified
                Me._BenutzerID = Value
                Call setZusatzSchluesel()
            End Set
        End Property

        Private _AdminID As String = ""
        Public Property AdminID() As String
            Get
                Return Me._AdminID
            End Get
            Set(ByVal Value As String)
                ' As with BenutzerID, an unchanged value exits early; otherwise the object is
                ' marked modified and the additional key is rebuilt from both IDs.
                If Me._AdminID = Value Then Exit Property
                Me.State = ObjectState.osModified
                Me._AdminID = Value
                Call setZusatzSchluesel()
            End Set
        End Property

        Private _SystemUserID As String
        Public Property SystemUserID() As String
            Get
                Return Me._SystemUserID
            End Get
            Set(ByVal Value As String)
                ' Unlike BenutzerID and AdminID, this and the following setters mark the object
                ' modified even when the new value equals the old one.
                Me.State = ObjectState.osModified
                Me._SystemUserID = Value
            End Set
        End Property

        Private _LizenzMELTENOR As String
        Public Property LizenzMELTENOR() As String
            Get
                Return Me._LizenzMELTENOR
            End Get
            Set(ByVal Value As String)
                Me.State = ObjectState.osModified
                Me._LizenzMELTENOR = Value
            End Set
        End Property

        Private _LizenzSoftware As String
        Public Property LizenzSoftware() As String
            Get
                Return Me._LizenzSoftware
            End Get
            Set(ByVal Value As String)
                Me.State = ObjectState.osModified
                Me._LizenzSoftware = Value
            End Set
        End Property

        Private _Kennwort As clsVerschluesselteString
        Public Property Kennwort() As clsVerschluesselteString
            Get
                Return Me._Kennwort
            End Get
            Set(ByVal Value As clsVerschluesselteString)
                Me.State = ObjectState.osModified
                Me._Kennwort = Value
            End Set
        End Property

        Private _Sprache As String
        Public Property Sprache() As String
            Get
                ' A Nothing field also compares equal to "" in Visual Basic, so both an unset and
                ' an empty language fall back to "de".
                If _Sprache <> "" Then
                    Return _Sprache
                Else
                    Return "de"
                End If
            End Get
            Set(ByVal Value As String)
                Me.State = ObjectState.osModified
                Me._Sprache = Value
            End Set
        End Property

        Private _Zuname As String
        Public Property Zuname() As String
            Get
                Return Me._Zuname
            End Get
            Set(ByVal Value As String)
                Me.State = ObjectState.osModified
                Me._Zuname = Value
            End Set
        End Property

        Private _Vorname As String
        Public Property Vorname() As String
            Get
                Return Me._Vorname
            End Get
            Set(ByVal Value As String)
                Me.State = ObjectState.osModified
                Me._Vorname = Value
            End Set
        End Property

        Private _Institution As String
        Public Property Institution() As String
            Get
                Return Me._Institution
            End Get
            Set(ByVal Value As String)
                Me.State = ObjectState.osModified
                Me._Institution = Value
            End Set
        End Property


        Private _Admin As Boolean
        Public Property Admin() As Boolean
            Get
                Return Me._Admin
            End Get
            Set(ByVal Value As Boolean)
                Me.State = ObjectState.osModified
                Me._Admin = Value
            End Set
        End Property

        Private _Status As Integer
        Public Property Status() As Integer
            Get
                Return Me._Status
            End Get
            Set(ByVal Value As Integer)
                Me.State = ObjectState.osModified
                Me._Status = Value
            End Set
        End Property

        Private _AnzahlLoginFehl As Integer
        Public Property AnzahlLoginFehl() As Integer
            Get
                Return Me._AnzahlLoginFehl
            End Get
            Set(ByVal Value As Integer)
                Me.State = ObjectState.osModified
                Me._AnzahlLoginFehl = Value
            End Set
        End Property

        Private _LetzterLoginVersuch As Date
        Public Property LetzterLoginVersuch() As Date
            Get
                Return Me._LetzterLoginVersuch
            End Get
            Set(ByVal Value As Date)
                Me.State = ObjectState.osModified
                Me._LetzterLoginVersuch = Value
            End Set
        End Property

        Private _LetzterLogin As Date
        Public Property LetzterLogin() As Date
            Get
                Return Me._LetzterLogin
            End Get
            Set(ByVal Value As Date)
                Me.State = ObjectState.osModified
                Me._LetzterLogin = Value
            End Set
        End Property

        Private _GueltigBis As Date
        Public Property GueltigBis() As Date
            Get
                Return Me._GueltigBis
            End Get
            Set(ByVal Value As Date)
                Me.State = ObjectState.osModified
                Me._GueltigBis = Value
            End Set
        End Property

        Private _Sprachen As DataTable
        Public Property Sprachen() As DataTable
            Get
                Return Me._Sprachen
            End Get
            Set(ByVal Value As DataTable)
                ' Unlike the data setters above, replacing the language table does not change the
                ' object's State.
                Me._Sprachen = Value
            End Set
        End Property

        ''' <summary>
        ''' Setzt den Zusatzschluessel für die Kodierung des BenutzerKennwortes. 
        ''' </summary>
        Private Sub setZusatzSchluesel()
            ' Requires Kennwort to be non-Nothing, because both ID setters call this. The key is
            ' the lower-cased BenutzerID followed by the lower-cased AdminID, e.g. "Meier" and
            ' "ADM1" give "meieradm1"; it is cleared first so an emptied ID leaves no stale part.
            Me.Kennwort.ZusatzSchluessel = ""
            If Me._BenutzerID <> "" Then
                Me.Kennwort.ZusatzSchluessel = Me._BenutzerID.ToLower()
            End If
            If Me._AdminID <> "" Then Me.Kennwort.ZusatzSchluessel &= Me._AdminID.ToLower()
        End Sub

        'String für Sprachen aufbauen
        Public Function getStringSprache() As String
            Dim Zeile As DataRow
            Dim strSprache As String

            Dim SpracheSortiert As New SortedList
            strSprache = ""

            ' With no table at all the result is empty, which vollstaenidgFuerLizenzManager treats
            ' as a missing field for administrators.
            If Me.Sprachen Is Nothing Then Return ""

            Dim strEintrag As String

            For Each Zeile In Me.Sprachen.Rows
                ' Rows with a null or empty SpracheSA are skipped. SortedList.Add throws
                ' ArgumentException if two kept rows have the same Sprache, so duplicate languages
                ' in the table make this method fail.
                If Not IsDBNull(Zeile("SpracheSA")) AndAlso CStr(Zeile("SpracheSA")) <> "" Then
                    SpracheSortiert.Add(CStr(Zeile("Sprache")), CStr(Zeile("Sprache")))
                End If
            Next

            ' The SortedList yields values in key order, so the joined string is alphabetical
            ' regardless of row order, e.g. rows "fr", "de" give "de;fr".
            For Each strEintrag In SpracheSortiert.Values
                If strSprache <> "" Then strSprache &= ";"
                strSprache &= strEintrag
            Next

            Return strSprache

        End Function

        Public Sub setSprachen(ByVal s As String)
            Dim Array() As String
            Dim Spalte, Spalte1 As DataColumn
            Dim Sprachen As New DataTable
            Dim Zeile As DataRow

            Spalte1 = New DataColumn("SpracheSA", GetType(String))
            Spalte = New DataColumn("Sprache", GetType(String))

            Sprachen.Columns.Add(Spalte1)
            Sprachen.Columns.Add(Spalte)

            ' Each semicolon-separated part becomes one row with the same text in both columns,
            ' which is the shape getStringSprache reads. An empty input yields a single empty
            ' part, which getStringSprache later skips, so "" round-trips to "".
            Array = s.Split(";"c)
            Dim i As Integer
            For i = 0 To Array.GetUpperBound(0)

                Zeile = Sprachen.NewRow
                Zeile("SpracheSA") = Array(i)
                Zeile("Sprache") = Array(i)

                Sprachen.Rows.Add(Zeile)


            Next
            ' The whole table is replaced, so earlier languages are discarded rather than merged.
            Me.Sprachen = Sprachen
        End Sub

#Region "Funktionen zur Prüfung Lizenz Software"

        Private _DBAdapter As String
        Public Property DBAdapter() As String
            Get
                Return Me._DBAdapter
            End Get
            Set(ByVal Value As String)
                Me._DBAdapter = Value
            End Set
        End Property

        Private _DBParameters As String
        Public Property DBParameters() As String
            Get
                Return Me._DBParameters
            End Get
            Set(ByVal Value As String)
                Me._DBParameters = Value
            End Set
        End Property

        Public ReadOnly Property MELTENORBenutzername() As String
            Get
                ' Name parts are joined as "first last, institution" and cut to 124 characters
                ' before trimming, e.g. "Anna", "Berg", "Lab" gives "Anna Berg, Lab"; unset parts
                ' concatenate as empty text.
                Return Trim(Left(Vorname & " " & Zuname & ", " & Institution, 124))
            End Get
        End Property

        Public Function softwareLizenzPruefen() As Boolean
            ' A non-administrator must belong to an administrator, so without an AdminID the
            ' licence is rejected before any hash is computed.
            If Not (Me.Admin) AndAlso Me.AdminID = "" Then
                Return False
            End If

            ' The licence is valid only if the stored LizenzSoftware exactly matches the string
            ' recomputed from the current field values, so changing any input field of
            ' getSoftwareLizenz invalidates it.
            If Me.getSoftwareLizenz = Me._LizenzSoftware Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function getSoftwareLizenz() As String
            Dim strKennwortMitSalt As String = ""
            ' The two branches build different inputs: administrators start with the sorted
            ' language list and include the database adapter name, which appears both before the
            ' user ID and after the institution; other users start with their AdminID instead.
            ' Empty fields add nothing, so the order of the remaining parts determines the hash.
            If Me.Admin() Then
                strKennwortMitSalt = Me.getStringSprache
                If Me._DBAdapter <> "" Then strKennwortMitSalt &= Me._DBAdapter.ToLower
                If Me._BenutzerID <> "" Then strKennwortMitSalt &= Me._BenutzerID.ToLower
                If Me._Vorname <> "" Then strKennwortMitSalt &= Me._Vorname.ToLower
                If Me._Zuname <> "" Then strKennwortMitSalt &= Me._Zuname.ToLower
                If Me._Institution <> "" Then strKennwortMitSalt &= Me._Institution.ToLower
                If Me._DBAdapter <> "" Then strKennwortMitSalt &= Me._DBAdapter.ToLower
                ' The validity date is appended in a fixed pattern followed by the literal "4711",
                ' so the date down to the second is part of the licence.
                strKennwortMitSalt &= Me._GueltigBis.ToString("dd.MM.yyyy HH:mm:ss") & "4711"
            Else
                If Me._AdminID <> "" Then strKennwortMitSalt &= Me._AdminID.ToLower
                If Me._BenutzerID <> "" Then strKennwortMitSalt &= Me._BenutzerID.ToLower
                If Me._Vorname <> "" Then strKennwortMitSalt &= Me._Vorname.ToLower
                If Me._Zuname <> "" Then strKennwortMitSalt &= Me._Zuname.ToLower
                If Me._Institution <> "" Then strKennwortMitSalt &= Me._Institution.ToLower
                strKennwortMitSalt &= Me._GueltigBis.ToString("dd.MM.yyyy HH:mm:ss") & "4711"
            End If

            Dim encoder As New System.Text.UnicodeEncoding
            Dim encodedBytes() As Byte
            Dim hasher As System.Security.Cryptography.HashAlgorithm
            Dim hash As Byte()
            Dim strPasswort As String
            Dim Arr() As String

            ' The text is encoded as UTF-16 before hashing, so the same characters in another
            ' encoding would give a different licence.
            encodedBytes = encoder.GetBytes(strKennwortMitSalt)
            hasher = New System.Security.Cryptography.MD5CryptoServiceProvider
            hash = hasher.ComputeHash(encodedBytes)
            ' BitConverter.ToString yields 16 hex pairs joined by hyphens, e.g. "AB-CD-EF-...", so
            ' the split below has 16 entries.
            strPasswort = System.BitConverter.ToString(hash)
            'Jeder zweite Bindestrich wird logischer Weise gleich bei Konvertierung ausgelassen
            Arr = System.Text.RegularExpressions.Regex.Split(strPasswort, "-")
            ' Only the first ten bytes are used, joined in pairs into five groups of four hex
            ' digits, e.g. "ABCD-EF01-2345-6789-ABCD"; the last six bytes are dropped.
            strPasswort = Arr(0) & Arr(1) & "-" & Arr(2) & Arr(3) & "-" & Arr(4) & Arr(5) & "-" & Arr(6) & Arr(7) & "-" & Arr(8) & Arr(9)
            Return strPasswort
        End Function

#End Region

#Region "Prüffunktionen"

        ''' <summary>
        ''' Prüft das Kennwort auf Mindestlänge
        ''' </summary>
        Public Function kennwortKomplexGenug(ByVal KennwortNeu As String) As Boolean
            ' The check never returns False: a password under six characters throws with the
            ' message key instead, so callers must handle the exception.
            Dim b As Boolean = False

            If KennwortNeu.Length < 6 Then
                Throw New clsMeltenorException("FMKennwortMussMindestensAus6ZeichenBestehen")
            Else
                b = True
            End If

            Return b

        End Function

        Public Function vollstaenidgFuerLizenzManager() As Boolean
            Dim e As New clsMeltenorException("FMBittefuellenSiealleFelderaus")

            ' This check runs first, so an administrator whose ID is shorter than six characters
            ' gets the specific message even if other fields are also empty. And and Or evaluate
            ' both sides, so every operand in these conditions is always evaluated.
            If Me.Admin And Me.BenutzerID.Length < 6 Then
                Throw New clsMeltenorException("FMAdminIDIstZuKurz")
            End If

            ' A shared exception object carries the generic "fill in all fields" key for every
            ' remaining failure.
            If Me.Vorname = "" Or Me.Zuname = "" Or Me.Institution = "" Or Me.BenutzerID = "" Then
                Throw e
            End If
            ' The two role-specific checks mirror the hash input: administrators need an adapter
            ' name and at least one language, while other users need an AdminID.
            If Me.Admin And Me.DBAdapter = "" Then
                Throw e
            End If
            If Not (Me.Admin) And Me.AdminID = "" Then
                Throw e
            End If

            If Me.Admin And Me.getStringSprache = "" Then
                Throw e
            End If

            ' Like kennwortKomplexGenug, this either throws or returns True, never False.
            Return True
        End Function

        Public Function vollstaenidgFuerBenutzerSpeichern() As Boolean
            Dim e As New clsMeltenorException("FMBittefuellenSiealleFelderaus")

            ' Because the licence-manager check throws or returns True, the only independent
            ' condition is an empty LizenzMELTENOR; its own, more specific exceptions surface
            ' before this generic one.
            If Not Me.vollstaenidgFuerLizenzManager Or Me.LizenzMELTENOR = "" Then
                Throw e
            End If

            Return True
        End Function

#End Region

        ''' <summary>
        ''' Erstellt ein Sub-Objekt Benutzer (Ein Objekt das als Element einer Klasse deklariert und instanziert wird)
        ''' </summary>
        ''' <param name="aBenutzerID">Id des Benutzers </param>
        ''' <param name="aKennwort">Klartext Kennwort</param>
        Public Sub New(ByVal aBenutzerID As String, ByVal aKennwort As String)
            ' The password object must exist before BenutzerID is assigned, because the ID setter
            ' writes the additional key into it. An empty aBenutzerID equals the field's initial
            ' value, so the setter exits early and the object is not marked modified.
            Me.Kennwort = New clsVerschluesselteString(aKennwort)
            Me.BenutzerID = aBenutzerID
        End Sub

    End Class

End Namespace
