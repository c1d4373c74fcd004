Imports System.Web
Imports nornetia.Merkmale
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

Namespace ObjektSuche


''' <summary>
''' Search criterion for comparisons: adds two trimmed display texts, left and right, to the base
''' criterion and extends its emptiness test, serialisation and SQL condition with them.
''' </summary>
Public Class clsSuchKriteriumVergleich
    Inherits clsSuchKriterium

    Private _LAnzeige As String
    Private _RAnzeige As String

    Public Property LAnzeige() As String
        Get
            Return _LAnzeige
        End Get
        Set(ByVal Value As String)
            ' Stored trimmed, so input of only spaces counts as empty in leer and WhereClause.
            _LAnzeige = Trim(Value)
        End Set
    End Property
    Public Property RAnzeige() As String
        Get
            Return _RAnzeige
        End Get
        Set(ByVal Value As String)
            _RAnzeige = Trim(Value)
        End Set
    End Property

    Public Overrides ReadOnly Property leer() As Boolean
        Get
            ' Empty only if the base criterion and both texts are empty; clsSuche skips such
            ' criteria when serialising and building SQL.
            Return MyBase.leer And LAnzeige = "" And RAnzeige = ""
        End Get
    End Property


    Public Overrides Sub leeren()
        MyBase.leeren()
        LAnzeige = ""
        RAnzeige = ""
    End Sub

    Public Overrides Function ToString() As String
        ' URL-encodes the two texts so that "&" and "?" inside them cannot break the "&"-separated
        ' fields or the "?"-separated list in clsSuche.ToString; the base fields follow.
        Return HttpUtility.UrlEncode(LAnzeige) & "&" & HttpUtility.UrlEncode(RAnzeige) & "&" & MyBase.ToString
    End Function

    ''' <summary>
    ''' Reads fields in the same order ToString writes them: the two texts at idx and idx+1, then
    ''' the base fields from idx+2.
    ''' </summary>
    Public Overrides Sub fromString(ByVal S() As String, ByVal idx As Integer)
        LAnzeige = HttpUtility.UrlDecode(S(idx))
        RAnzeige = HttpUtility.UrlDecode(S(idx + 1))
        MyBase.fromString(S, idx + 2)
    End Sub

    Protected Overrides ReadOnly Property AlleFelder() As System.Array
        Get
            Return New String() {"v.LAnzeige", "v.RAnzeige", "v.AnzHM", "v.AnzHMUeber", "v.AnzHMUnter", "v.AnzDM", "v.AnzDMUeber", "v.AnzDMUnter", "v.LLizenz", "v.RLizenz", "v.LBearbeiter", "v.RBearbeiter", "v.LizenzMELTENOR", "v.ErstelltVon", "v.GeaendertVon", "m.TextWert"}
        End Get
    End Property

    Protected Overrides ReadOnly Property BemerkungFelder() As System.Array
        Get
            Return New String() {"v.Bemerkung", "m.Bemerkung", "m.BemerkungPV"}
        End Get
    End Property

    ''' <summary>
    ''' Extends the base condition with substring matches on the two texts, each joined with " and".
    ''' Example: an empty base and LAnzeige "abc", if checkAusgabe passes it through unchanged,
    ''' gives " v.LAnzeige Like '%abc%'".
    ''' </summary>
    Default Public Overrides ReadOnly Property WhereClause(ByVal DB As Datenbank.clsDbAdapter) As String
        Get
            Dim Result As String = MyBase.WhereClause(DB)
            Dim UsrStr As String
            UsrStr = checkAusgabe(LAnzeige)
            If UsrStr <> "" Then
                If Result <> "" Then
                    Result &= " and"
                End If
                Result &= " v.LAnzeige Like '%" & UsrStr & "%'"
            End If
            UsrStr = checkAusgabe(RAnzeige)
            If UsrStr <> "" Then
                If Result <> "" Then
                    Result &= " and"
                End If
                Result &= " v.RAnzeige Like '%" & UsrStr & "%'"
            End If
            Return Result
        End Get
    End Property

    Protected Overrides ReadOnly Property HauptTabelle() As String
        Get
            Return "v"
        End Get
    End Property

End Class


' mögliche Suchen
Public MustInherit Class clsSuche
    Inherits SortedList

    ''' <summary>
    ''' IDs the user has chosen as result; IsAusgewaehlt tests this list.
    ''' </summary>
    Public IDs As New ArrayList
    ''' <summary>
    ''' Hit IDs of the last run, refilled by clsSucheMan.suchen; IsTempErgebnisse tests this list.
    ''' </summary>
    Public TempIDs As New ArrayList
    Private _SuchProfil As clsProfil
    Public LeereKriterienAnzeigen As Boolean

    ' kann die Suche erweiterte Euigenschaften haben? (z.B. auch die Möglichkeit der Eingabe von Wertebereichen
    Public ErweiterteSuche As Boolean
    ''' <summary>
    ''' Set by clsSucheMan after a run and cleared when a new search is started.
    ''' </summary>
    Public IsGesucht As Boolean = False

    Public MustOverride ReadOnly Property Typ() As SuchTyp

    ''' <summary>
    ''' Checks one hit against the profile's feature values when the search is extended; otherwise
    ''' every hit passes. Per feature, no search value means no check, one value an exact match, two
    ''' or more a range from the first two. Example: values 3 and 7 accept an object value of 5 and
    ''' reject 8. A value equal to NullWert fails too, mtVMerkmalNr and mtVMerkmalJN values are
    ''' negated before comparing, and the first failing feature ends the check.
    ''' </summary>
    Public Overridable Function ergebnisPruefen(ByVal db As Datenbank.clsDbAdapter, ByVal o As clsBaseDbObject) As Boolean
        ' prüfen auf erweiterete Suche, Kriterien
        Dim iMwert, Mmin, Mmax As Integer
        Dim M As Merkmale.clsMerkmal
        Dim E As IEnumerator
        Dim Result As Boolean = True
        If ErweiterteSuche Then
            E = SuchProfil.MerkmalListe.Values.GetEnumerator
            While E.MoveNext
                M = E.Current
                Dim nokriterium As Boolean = False
                '  von bis wert aus dem suchprofil + wertebereich ermitteln
                Select Case M.SuchWerte.Count
                    Case 0
                        nokriterium = True
                    Case 1
                        Mmin = CType(M.SuchWerte.Item(0), Integer)
                        Mmax = Mmin
                    Case Else
                        Mmin = CType(M.SuchWerte.Item(0), Integer)
                        Mmax = CType(M.SuchWerte.Item(1), Integer)
                End Select
                If Not nokriterium Then
                    '  merkmalwert aus objekt
                    iMwert = clsConverter.nz(db.getMerkmalWert(o, M.MID), M.NullWert)
                    Select Case M.Typ
                        Case Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalNr, Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalJN
                            iMwert *= -1
                        Case Else
                            ' do nothing
                    End Select
                    If iMwert < Mmin Or iMwert > Mmax Or iMwert.ToString = M.NullWert.ToString Then
                        Result = False
                        Exit While
                    End If
                End If
            End While
        End If
        Return Result
    End Function

    Public Overridable Property SuchProfil() As clsProfil
        Get
            Return _SuchProfil
        End Get
        Set(ByVal Value As clsProfil)
            _SuchProfil = Value
        End Set
    End Property

    Public ReadOnly Property IsAusgewaehlt() As Boolean
        Get
            Return IDs.Count > 0
        End Get
    End Property

    Public ReadOnly Property IsTempErgebnisse() As Boolean
        Get
            Return TempIDs.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Keys are the current Count, so criteria keep keys 0 to n-1 in insertion order as long as
    ''' only the last one is removed.
    ''' </summary>
    Public Sub addKriterium(ByVal Kriterium As clsSuchKriterium)
        Add(Count, Kriterium)
    End Sub

    Public Sub addKriterium()
        Dim k As clsSuchKriterium
        Select Case Me.Typ
            Case SuchTyp.stFirma
                k = New clsSuchKriteriumFirma
            Case SuchTyp.stAnforderung, SuchTyp.stBeispielProfile
            Case SuchTyp.stKlient
            Case SuchTyp.stFaehigkeit
            Case SuchTyp.stVergleich
        End Select
        addKriterium(k)
    End Sub

    ''' <summary>
    ''' Removes the newest criterion, the one with the highest key; with none present nothing
    ''' happens.
    ''' </summary>
    Public Sub removeKriterium()
        If Count > 0 Then
            Me.Remove(Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Typed access to a criterion by its integer key.
    ''' </summary>
    Default Public Overloads ReadOnly Property item(ByVal key As Object) As clsSuchKriterium
        Get
            Return CType(MyBase.Item(key), clsSuchKriterium)
        End Get
    End Property

    ''' <summary>
    ''' Serialises the search as "LeereKriterienAnzeigen?ErweiterteSuche" followed by "?" and each
    ''' non-empty criterion, e.g. "True?False?crit"; fromString reads this format back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Result As String = LeereKriterienAnzeigen & "?" & ErweiterteSuche
        Dim SK As clsSuchKriterium
        Dim E As IEnumerator = Me.GetValueList.GetEnumerator
        While E.MoveNext
            SK = CType(E.Current, clsSuchKriterium)
            If Not SK.leer Then
                Result &= "?" & SK.ToString
            End If
        End While
        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds the search from ToString output: an empty string leaves it unchanged, otherwise
    ''' both flags are read and all criteria are replaced. Each criterion part is split on "&amp;"
    ''' and read by the criterion class matching Typ, so the text must come from a search of the
    ''' same type.
    ''' </summary>
    Public Sub fromString(ByVal S As String)
        If S = "" Then Exit Sub
        Dim SK As clsSuchKriterium
        Dim a() As String = S.Split("?".ToCharArray)
        LeereKriterienAnzeigen = CType(a(0), Boolean)
        ErweiterteSuche = CType(a(1), Boolean)
        ' Cleared so the re-added criteria get keys from 0 again.
        Me.Clear()
        For i As Integer = 2 To a.GetUpperBound(0)
            Select Case Me.Typ
                Case SuchTyp.stFirma
                    SK = New clsSuchKriteriumFirma
                Case SuchTyp.stAnforderung, SuchTyp.stBeispielProfile
                    SK = New clsSuchKriteriumAnforderung
                Case SuchTyp.stKlient
                    SK = New clsSuchKriteriumKlient
                Case SuchTyp.stFaehigkeit
                    SK = New clsSuchKriteriumFaehigkeit
                Case SuchTyp.stVergleich
                    SK = New clsSuchKriteriumVergleich
            End Select
            SK.fromString(a(i).Split("&".ToCharArray), 0)
            addKriterium(SK)
        Next
    End Sub

    ''' <summary>
    ''' Joins the SQL of all non-empty criteria in key order, each in parentheses and preceded by
    ''' its operator text. Example: criteria A and B give "(A)" followed by B's operator text and
    ''' "(B)". Without any non-empty criterion the result is "1 = 1", which matches every row.
    ''' </summary>
    Public ReadOnly Property WhereClause(ByVal DB As Datenbank.clsDbAdapter) As String
        Get
            Dim SK As clsSuchKriterium
            Dim Result As String
            Dim TempStr As String
            Dim AltOperator As LogOperatop

            For Each SK In Me.Values
                If Not SK.leer Then
                    TempStr = SK.WhereClause(DB)
                    ' The first group goes without a join; its own operator is kept for later builds.
                    AltOperator = SK.Operator.Operator
                    ' Result starts as Nothing, which Visual Basic compares equal to "".
                    If Result = "" Then
                        SK.Operator.Operator = LogOperatop.loNoOperator
                    End If
                    Result &= SK.Operator.ToString & "(" & TempStr & ")"
                    SK.Operator.Operator = AltOperator
                End If
            Next SK
            If Result = "" Then
                Result = "1 = 1"
            End If
            Return Result
        End Get
    End Property

End Class
''' <summary>
''' Firm search; adds only its type to clsSuche and has no profile setup.
''' </summary>
Public Class clsSucheFirma
    Inherits clsSuche

    Public Overrides ReadOnly Property Typ() As SuchTyp
        Get
            Return SuchTyp.stFirma
        End Get
    End Property

End Class
Public Class clsSucheAnforderung
    Inherits clsSuche

    Public SuchProfilBesitzer As clsSuchProfilBesitzerFirma
    ''' <summary>
    ''' Typed view of the base class profile as a requirement; the cast expects a requirement to
    ''' have been stored.
    ''' </summary>
    Public Overloads Property SuchProfil() As clsAnforderung
        Get
            Return CType(MyBase.SuchProfil, clsAnforderung)
        End Get
        Set(ByVal Value As clsAnforderung)
            MyBase.SuchProfil = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Typ() As SuchTyp
        Get
            Return SuchTyp.stAnforderung
        End Get
    End Property

    ''' <summary>
    ''' Builds the requirement profile with its own firm-side owner and loads its feature list,
    ''' which ergebnisPruefen and the search page use.
    ''' </summary>
    Public Sub New(ByVal SM As clsSessionMan)
        SuchProfilBesitzer = New clsSuchProfilBesitzerFirma(SM.Benutzer)
        SuchProfil = New clsAnforderung(SuchProfilBesitzer)
        MyBase.SuchProfil.MerkmalListe = SM.Benutzer.DB.getLMerkmale(MyBase.SuchProfil) '--fast komplette merkmalsliste
    End Sub
End Class
Public Class clsSucheBeispielProfile
    Inherits clsSuche

    Public SuchProfilBesitzer As clsSuchProfilBesitzerFirma
    Public Overloads Property SuchProfil() As clsAnforderung
        Get
            Return CType(MyBase.SuchProfil, clsAnforderung)
        End Get
        Set(ByVal Value As clsAnforderung)
            MyBase.SuchProfil = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Typ() As SuchTyp
        Get
            Return SuchTyp.stBeispielProfile
        End Get
    End Property

    ''' <summary>
    ''' Same setup as the requirement search; the two classes differ only in Typ.
    ''' </summary>
    Public Sub New(ByVal SM As clsSessionMan)
        SuchProfilBesitzer = New clsSuchProfilBesitzerFirma(SM.Benutzer)
        SuchProfil = New clsAnforderung(SuchProfilBesitzer)
        MyBase.SuchProfil.MerkmalListe = SM.Benutzer.DB.getLMerkmale(MyBase.SuchProfil) '--fast komplette merkmalsliste
    End Sub

End Class
''' <summary>
''' Client search; like the firm search it needs no session and is created directly by clsSucheMan.
''' </summary>
Public Class clsSucheKlient
    Inherits clsSuche

    Public Overrides ReadOnly Property Typ() As SuchTyp
        Get
            Return SuchTyp.stKlient
        End Get
    End Property

End Class
Public Class clsSucheFaehigkeit
    Inherits clsSuche

    Public SuchProfilBesitzer As clsSuchProfilBesitzerKlient
    Public Overloads Property SuchProfil() As clsFaehigkeit
        Get
            Return CType(MyBase.SuchProfil, clsFaehigkeit)
        End Get
        Set(ByVal Value As clsFaehigkeit)
            MyBase.SuchProfil = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Typ() As SuchTyp
        Get
            Return SuchTyp.stFaehigkeit
        End Get
    End Property

    ''' <summary>
    ''' Builds a capability profile owned by a client-side owner and loads its feature list.
    ''' </summary>
    Public Sub New(ByVal SM As clsSessionMan)
        SuchProfilBesitzer = New clsSuchProfilBesitzerKlient(SM.Benutzer)
        SuchProfil = New clsFaehigkeit(SuchProfilBesitzer)
        MyBase.SuchProfil.MerkmalListe = SM.Benutzer.DB.getLMerkmale(MyBase.SuchProfil) '--fast komplette merkmalsliste
    End Sub
End Class
Public Class clsSucheVergleich
    Inherits clsSuche

    Public SuchProfilBesitzer As clsSuchProfilBesitzerVergleich
    Public Overloads Property SuchProfil() As clsVergleich
        Get
            Return CType(MyBase.SuchProfil, clsVergleich)
        End Get
        Set(ByVal Value As clsVergleich)
            MyBase.SuchProfil = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Typ() As SuchTyp
        Get
            Return SuchTyp.stVergleich
        End Get
    End Property

    ''' <summary>
    ''' Builds a comparison profile with its own owner and loads its feature list.
    ''' </summary>
    Public Sub New(ByVal SM As clsSessionMan)
        SuchProfilBesitzer = New clsSuchProfilBesitzerVergleich(SM.Benutzer)
        SuchProfil = New clsVergleich(SuchProfilBesitzer)
        MyBase.SuchProfil.MerkmalListe = SM.Benutzer.DB.getLMerkmale(MyBase.SuchProfil) '--fast komplette merkmalsliste
    End Sub
End Class

End Namespace
