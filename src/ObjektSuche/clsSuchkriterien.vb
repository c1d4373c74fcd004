Imports nornetia.Datenbank
Imports nornetia.Hilfsklassen.clsConverter
Imports System.Web

Namespace ObjektSuche
  ''' <summary>
  ''' Base for the search criteria. It holds the shared date and free-text filters and serializes
  ''' them as URL-encoded fields joined by "&amp;". It turns them into a condition fragment over the
  ''' table alias and column lists that each subclass supplies through the three abstract
  ''' properties.
  ''' </summary>
  Public MustInherit Class clsSuchKriterium
    ''' <summary>
    ''' Within these classes only Negation changes the generated condition; the operator value
    ''' itself is only carried through ToString and fromString.
    ''' </summary>
    Public [Operator] As New clsOperator
    ''' <summary>
    ''' An unset Date keeps year 1, which leer and WhereClause both treat as no filter; Stand is
    ''' matched exactly, while ErstelltAmVon and ErstelltAmBis bound the ErstelltAm column.
    ''' </summary>
    Public Stand, ErstelltAmVon, ErstelltAmBis As Date
    Public Property FreiText() As String
      Get
        Return _FreiText
      End Get
      Set(ByVal Value As String)
        ' Trimmed on every assignment, so a value of only spaces becomes "" and counts as empty in
        ' leer and WhereClause.
        _FreiText = Trim(Value)
      End Set
    End Property
    Private _FreiText As String
    ''' <summary>
    ''' When True, WhereClause also searches the BemerkungFelder columns for FreiText; it has no
    ''' effect while FreiText is empty, and leer ignores it.
    ''' </summary>
    Public Overridable Property InBemerkungen() As Boolean
      Get
        Return _InBemerkungen
      End Get
      Set(ByVal Value As Boolean)
        _InBemerkungen = Value
      End Set
    End Property
    Private _InBemerkungen As Boolean

    ''' <summary>
    ''' Table alias put in front of the Stand and ErstelltAm columns in WhereClause.
    ''' </summary>
    Protected MustOverride ReadOnly Property HauptTabelle() As String
    ''' <summary>
    ''' Column names searched with FreiText and joined with "or"; the BemerkungFelder columns are
    ''' added only when InBemerkungen is set.
    ''' </summary>
    Protected MustOverride ReadOnly Property AlleFelder() As Array
    Protected MustOverride ReadOnly Property BemerkungFelder() As Array

    ''' <summary>
    ''' Prepares a value for a LIKE '%...%' literal: a lone "*" becomes the wildcard "%", Nothing
    ''' becomes "" through the concatenation, and each single quote is doubled so it stays inside
    ''' the quoted literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Protected Function checkAusgabe(ByVal Value As String) As String
      If Value = "*" Then
        checkAusgabe = "%"
      Else
        checkAusgabe = Value & ""
      End If
      checkAusgabe = checkAusgabe.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Resets everything that leer checks; Operator and InBemerkungen keep their values, and each
    ''' subclass calls this first and then clears its own field.
    ''' </summary>
    Public Overridable Sub leeren()
      Stand = CType(Nothing, Date)
      ErstelltAmVon = CType(Nothing, Date)
      ErstelltAmBis = CType(Nothing, Date)
      FreiText = ""
    End Sub

    ''' <summary>
    ''' Empty means every date still has year 1 and FreiText is ""; subclasses AND in their own
    ''' field, so any single filled field makes the criterion non-empty.
    ''' </summary>
    Public Overridable ReadOnly Property leer() As Boolean
      Get
        Return (Stand.Year < 2 And ErstelltAmVon.Year < 2 And _
          ErstelltAmBis.Year < 2 And FreiText = "")
      End Get
    End Property

    ''' <summary>
    ''' Writes seven URL-encoded fields joined by "&amp;": the operator as an integer, Negation, the
    ''' three dates through toDeDateString, FreiText and InBemerkungen. Encoding turns any "&amp;"
    ''' inside a value into %26, so splitting on "&amp;" recovers the fields; subclass overrides put
    ''' their own field in front.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim aString As String
      aString = HttpUtility.UrlEncode(CInt([Operator].Operator).ToString) & "&"
      aString += HttpUtility.UrlEncode([Operator].Negation.ToString) & "&"
      aString += HttpUtility.UrlEncode(toDeDateString(Stand)) & "&"
      aString += HttpUtility.UrlEncode(toDeDateString(ErstelltAmVon)) & "&"
      aString += HttpUtility.UrlEncode(toDeDateString(ErstelltAmBis)) & "&"
      aString += HttpUtility.UrlEncode(FreiText) & "&"
      aString += HttpUtility.UrlEncode(InBemerkungen.ToString)
      Return aString
    End Function

    ''' <summary>
    ''' Inverse of ToString: reads seven consecutive entries from idx in the same order, so S needs
    ''' at least idx + 7 items; CInt and CBool throw on entries that are not a number or Boolean
    ''' text.
    ''' </summary>
    Public Overridable Sub fromString(ByVal S() As String, ByVal idx As Integer)
      [Operator].Operator = CInt(HttpUtility.UrlDecode(S(idx)))
      [Operator].Negation = CBool(HttpUtility.UrlDecode(S(idx + 1)))
      Stand = fromDeDateStringToDate(HttpUtility.UrlDecode(S(idx + 2)))
      ErstelltAmVon = fromDeDateStringToDate(HttpUtility.UrlDecode(S(idx + 3)))
      ErstelltAmBis = fromDeDateStringToDate(HttpUtility.UrlDecode(S(idx + 4)))
      FreiText = HttpUtility.UrlDecode(S(idx + 5))
      InBemerkungen = CBool(HttpUtility.UrlDecode(S(idx + 6)))
    End Sub

    ''' <summary>
    ''' Default indexed property, so a caller can write criterion(DB). Joins every set filter with "
    ''' and" into a fragment that starts with a space and has no WHERE keyword; an empty criterion
    ''' yields "". Subclass overrides call this first and append their own condition.
    ''' </summary>
    Default Public Overridable ReadOnly Property WhereClause(ByVal DB As clsDbAdapter) As String
      Get
        ' Eine Where-Clause für das Grundobjekt der Klasse
        Dim whereString As String = ""
        If Stand.Year > 1 Then
          ' DB.dateToWhereString formats the date literal for the adapter, and Stand must match
          ' exactly.
          whereString = whereString & " " & HauptTabelle & ".Stand = " & DB.dateToWhereString(Stand)
        End If
        If ErstelltAmVon.Year > 1 Then
          If whereString <> "" Then whereString = whereString & " and"
          whereString = whereString & " " & HauptTabelle & ".ErstelltAm >= " & DB.dateToWhereString(ErstelltAmVon)
        End If
        If ErstelltAmBis.Year > 1 Then
          If whereString <> "" Then whereString = whereString & " and"
          ' The upper bound is the day after ErstelltAmBis with "<", so for a Bis of day D the
          ' test is ErstelltAm < D+1, which also admits times later on day D.
          whereString = whereString & " " & HauptTabelle & ".ErstelltAm < " & DB.dateToWhereString(ErstelltAmBis.AddDays(1))
        End If
        ' Trace: FreiText "Bau" on clsSuchKriteriumFirma yields " (fi.FirmaAbteilung Like '%Bau%'
        ' or fi.Strasse Like '%Bau%' or ...)", with every listed column inside one pair of
        ' parentheses.
        Dim aWert As String = checkAusgabe(FreiText)
        If aWert <> "" Then
          If whereString <> "" Then whereString = whereString & " and"
          whereString = whereString & " ("
          Dim i As Integer
          For i = 0 To AlleFelder.GetUpperBound(0)
            If i > 0 Then whereString = whereString & " or "
            whereString = whereString & getNullFeldWhereClause(AlleFelder.GetValue(i).ToString, aWert)
          Next

          ' Falls auch in den Bemerkungen gesucht werden soll
          If InBemerkungen Then
            ' Falls nicht schon geoeffnete Klammer ersetzen
            If Not whereString.EndsWith("(") Then
              ' The string still ends with "(" only when AlleFelder is empty, and then the first
              ' Bemerkung column needs no " or " in front.
              whereString = whereString & " or "
            End If

            For i = 0 To BemerkungFelder.GetUpperBound(0)
              If i > 0 Then whereString = whereString & " or "
              whereString = whereString & getNullFeldWhereClause(BemerkungFelder.GetValue(i).ToString, aWert)
            Next
          End If

          ' Closes the group so that the whole "or" chain acts as a single term next to the " and"
          ' conditions before it.
          whereString = whereString & ")"
        End If
        Return whereString
      End Get
    End Property

    ''' <summary>
    ''' Builds one "column Like '%value%'" test; WhereClause passes values already prepared by
    ''' checkAusgabe. With Negation set, the test becomes "(test and not column is null)": in SQL a
    ''' null column leaves a bare LIKE unknown, and the extra term makes it false instead, so an
    ''' enclosing NOT would make it true.
    ''' </summary>
    Public Function getNullFeldWhereClause(ByVal asFeld As String, _
                                           ByVal asBedingung As String) As String
      Dim aFilter As String = asFeld & " Like '%" & asBedingung & "%'"
      If [Operator].Negation Then
        'Nicht Null kann nicht richtig ausgewertet werden
        aFilter = "(" & aFilter & " and  not " & asFeld & " is null)"
      End If
      Return aFilter
    End Function
  End Class

  ''' <summary>
  ''' Criterion for alias fi: adds a Firma filter on fi.FirmaAbteilung to the base filters and
  ''' writes Firma first in the serialized string.
  ''' </summary>
  Public Class clsSuchKriteriumFirma
    Inherits clsSuchKriterium

    Public Property Firma() As String
      Get
        Return _Firma
      End Get
      Set(ByVal Value As String)
        _Firma = Trim(Value)
      End Set
    End Property
    Private _Firma As String

    Public Overrides ReadOnly Property leer() As Boolean
      Get
        Return MyBase.leer And (Firma = "")
      End Get
    End Property
    Public Overrides Sub leeren()
      MyBase.leeren()
      Firma = ""
    End Sub

    Public Overrides Function ToString() As String
      ' Layout is Firma followed by the seven base fields.
      Return HttpUtility.UrlEncode(Firma) & "&" & MyBase.ToString()
    End Function

    ''' <summary>
    ''' Reads Firma at idx and hands idx + 1 to the base, mirroring ToString, so eight entries are
    ''' consumed.
    ''' </summary>
    Public Overrides Sub fromString(ByVal S() As String, ByVal idx As Integer)
      Firma = HttpUtility.UrlDecode(S(idx))
      MyBase.fromString(S, idx + 1)
    End Sub
    Protected Overrides ReadOnly Property AlleFelder() As System.Array
      Get
        Return New String() {"fi.FirmaAbteilung", "fi.Strasse", "fi.NPlz", "fi.Plz", "fi.Ort", "fi.Telefon", "fi.Branche", "fi.BrancheDetail", "fi.Betriebsgroesse", "fi.LizenzMELTENOR", "fi.ErstelltVon", "fi.GeaendertVon"}
      End Get
    End Property
    Protected Overrides ReadOnly Property BemerkungFelder() As System.Array
      Get
        Return New String() {"fi.Bemerkung"}
      End Get
    End Property

    ''' <summary>
    ''' Firma goes through checkAusgabe and is joined with " and", so both Firma and FreiText must
    ''' match when both are set; a Firma of "*" gives Like '%%%', which matches any non-null value.
    ''' </summary>
    Default Public Overrides ReadOnly Property WhereClause(ByVal DB As clsDbAdapter) As String
      Get
        Dim aWhere As String = MyBase.WhereClause(DB)
        Dim aFirma As String = checkAusgabe(Firma)
        If aFirma <> "" Then
          If aWhere <> "" Then aWhere = aWhere & " and"
          aWhere = aWhere & " fi.FirmaAbteilung Like '%" & aFirma & "%'"
        End If
        Return aWhere
      End Get
    End Property

    Protected Overrides ReadOnly Property HauptTabelle() As String
      Get
        Return "fi"
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Adds Taetigkeit to the Firma criterion and searches columns of aliases a and m, while Firma
  ''' still filters fi.FirmaAbteilung; the query using this fragment has to provide aliases a, fi
  ''' and m.
  ''' </summary>
  Public Class clsSuchKriteriumAnforderung
    Inherits clsSuchKriteriumFirma

    Public Property Taetigkeit() As String
      Get
        Return _Taetigkeit
      End Get
      Set(ByVal Value As String)
        _Taetigkeit = Trim(Value)
      End Set
    End Property
    Private _Taetigkeit As String

#Region " Steuerung "
    Public Overrides ReadOnly Property leer() As Boolean
      Get
        Return MyBase.leer And (Taetigkeit = "")
      End Get
    End Property
    Public Overrides Sub leeren()
      MyBase.leeren()
      Taetigkeit = ""
    End Sub
#End Region

#Region " Serialisierungsfunktionen "
    Public Overrides Function ToString() As String
      ' Layout becomes Taetigkeit, Firma, then the seven base fields.
      Return HttpUtility.UrlEncode(Taetigkeit) & "&" & MyBase.ToString()
    End Function

    ''' <summary>
    ''' Consumes nine entries: Taetigkeit at idx, Firma at idx + 1, and the base fields from idx + 2
    ''' to idx + 8.
    ''' </summary>
    Public Overrides Sub fromString(ByVal S() As String, ByVal idx As Integer)
      Taetigkeit = HttpUtility.UrlDecode(S(idx))
      MyBase.fromString(S, idx + 1)
    End Sub
#End Region

#Region " Datenbank - Funktionen "
    Protected Overrides ReadOnly Property AlleFelder() As System.Array
      Get
        Return New String() {"a.FirmaAbteilung", "a.Branche", "a.BrancheDetail", "a.Betriebsgroesse", "a.Ansprechpartner", "a.Telefon", "a.Taetigkeit", "a.Beruf", "a.Fachrichtung", "a.Arbeitsaufgabe", "a.Arbeitsorte", "a.Arbeitsmarkt", "a.EinzelneAufgaben", "a.NotwendigeQualifikationen", "a.NotQualDetail", "a.FormaleQualifikationen", "a.LohnGehalt", "a.Arbeitsmittel", "a.LizenzMELTENOR", "a.ErstelltVon", "a.GeaendertVon", "m.TextWert"}
      End Get
    End Property
    Protected Overrides ReadOnly Property BemerkungFelder() As System.Array
      Get
        Return New String() {"a.Bemerkung", "a.BemerkungDatenerhebung", "m.Bemerkung"}
      End Get
    End Property

#End Region

    ''' <summary>
    ''' Order of conditions: the base fragment, then the Firma test from clsSuchKriteriumFirma, then
    ''' a.Taetigkeit, each joined with " and".
    ''' </summary>
    Default Public Overrides ReadOnly Property WhereClause(ByVal DB As clsDbAdapter) As String
      Get
        Dim aWhere As String = MyBase.WhereClause(DB)
        Dim aTaetigkeit As String = checkAusgabe(Taetigkeit)
        If aTaetigkeit <> "" Then
          If aWhere <> "" Then aWhere = aWhere & " and"
          aWhere = aWhere & " a.Taetigkeit Like '%" & aTaetigkeit & "%'"
        End If
        Return aWhere
      End Get
    End Property

    ''' <summary>
    ''' Replaces the inherited "fi", so Stand and ErstelltAm filter on alias a.
    ''' </summary>
    Protected Overrides ReadOnly Property HauptTabelle() As String
      Get
        Return "a"
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Criterion for alias k with an extra Zuname filter on k.Zuname; like the Firma branch, Zuname
  ''' is serialized in front of the base fields.
  ''' </summary>
  Public Class clsSuchKriteriumKlient
    Inherits clsSuchKriterium

    Public Property Zuname() As String
      Get
        Return _Zuname
      End Get
      Set(ByVal Value As String)
        _Zuname = Trim(Value)
      End Set
    End Property
    Private _Zuname As String

#Region " Steuerung "
    Public Overrides ReadOnly Property leer() As Boolean
      Get
        Return MyBase.leer And (Zuname = "")
      End Get
    End Property
    Public Overrides Sub leeren()
      MyBase.leeren()
      Zuname = ""
    End Sub
#End Region

#Region " Serialisierungsfunktionen "
    Public Overrides Function ToString() As String
      Return HttpUtility.UrlEncode(Zuname) & "&" & MyBase.ToString()
    End Function

    Public Overrides Sub fromString(ByVal S() As String, ByVal idx As Integer)
      Zuname = HttpUtility.UrlDecode(S(idx))
      MyBase.fromString(S, idx + 1)
    End Sub
#End Region

#Region " Datenbank - Funktionen "
    Protected Overrides ReadOnly Property AlleFelder() As System.Array
      Get
        Return New String() {"k.Anrede", "k.Titel", "k.Zuname", "k.Vorname", "k.GDB_Behinderung", "k.Schwerbehindert", "k.Strasse", "k.NPlz", "k.Plz", "k.Ort", "k.Telefon", "k.Familienstand", "k.AnzahlKinder", "k.Taetigkeit", "k.Status", "k.Arbeitsunfaehig", "k.Arzt", "k.ICD_Diagnose", "k.Hauptdiagnose", "k.Diagnose", "k.RehaMassnahmen", "k.Berufsanamnese", "k.LizenzMELTENOR", "k.ErstelltVon", "k.GeaendertVon"}
      End Get
    End Property
    Protected Overrides ReadOnly Property BemerkungFelder() As System.Array
      Get
        Return New String() {"k.Bemerkung"}
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Zuname is matched as a substring through LIKE and ANDed after the base conditions.
    ''' </summary>
    Default Public Overrides ReadOnly Property WhereClause(ByVal DB As clsDbAdapter) As String
      Get
        Dim aWhere As String = MyBase.WhereClause(DB)
        Dim aZuname As String = checkAusgabe(Zuname)
        If aZuname <> "" Then
          If aWhere <> "" Then aWhere = aWhere & " and"
          aWhere = aWhere & " k.Zuname Like '%" & aZuname & "%'"
        End If
        Return aWhere
      End Get
    End Property

    Protected Overrides ReadOnly Property HauptTabelle() As String
      Get
        Return "k"
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Adds Hauptdiagnose to the Klient criterion and searches columns of aliases f and m; Zuname
  ''' still filters k.Zuname, while Stand and ErstelltAm use alias f.
  ''' </summary>
  Public Class clsSuchKriteriumFaehigkeit
    Inherits clsSuchKriteriumKlient

    Public Property Hauptdiagnose() As String
      Get
        Return _Hauptdiagnose
      End Get
      Set(ByVal Value As String)
        _Hauptdiagnose = Trim(Value)
      End Set
    End Property
    Private _Hauptdiagnose As String

#Region " Steuerung "
    Public Overrides ReadOnly Property leer() As Boolean
      Get
        Return MyBase.leer And (Hauptdiagnose = "")
      End Get
    End Property
    Public Overrides Sub leeren()
      MyBase.leeren()
      Hauptdiagnose = ""
    End Sub
#End Region

#Region " Serialisierungsfunktionen "
    Public Overrides Function ToString() As String
      Return HttpUtility.UrlEncode(Hauptdiagnose) & "&" & MyBase.ToString()
    End Function

    ''' <summary>
    ''' Consumes nine entries: Hauptdiagnose, Zuname, then the seven base fields.
    ''' </summary>
    Public Overrides Sub fromString(ByVal S() As String, ByVal idx As Integer)
      Hauptdiagnose = HttpUtility.UrlDecode(S(idx))
      MyBase.fromString(S, idx + 1)
    End Sub
#End Region

#Region " Datenbank - Funktionen "
    Protected Overrides ReadOnly Property AlleFelder() As System.Array
      Get
        Return New String() {"f.Auftraggeber", "f.Kostentraeger", "f.ICD_Diagnose", "f.Hauptdiagnose", "f.Diagnose", "f.Untersuchungsgrund", "f.LizenzMELTENOR", "f.ErstelltVon", "f.GeaendertVon", "m.TextWert"}
      End Get
    End Property
    Protected Overrides ReadOnly Property BemerkungFelder() As System.Array
      Get
        Return New String() {"f.Bemerkung", "f.BemerkungDatenerhebung", "m.Bemerkung"}
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Order of conditions: base fragment, k.Zuname, then f.Hauptdiagnose.
    ''' </summary>
    Default Public Overrides ReadOnly Property WhereClause(ByVal DB As clsDbAdapter) As String
      Get
        Dim aWhere As String = MyBase.WhereClause(DB)
        Dim aHauptdiagnose As String = checkAusgabe(Hauptdiagnose)
        If aHauptdiagnose <> "" Then
          If aWhere <> "" Then aWhere = aWhere & " and"
          aWhere = aWhere & " f.Hauptdiagnose Like '%" & aHauptdiagnose & "%'"
        End If
        Return aWhere
      End Get
    End Property

    Protected Overrides ReadOnly Property HauptTabelle() As String
      Get
        Return "f"
      End Get
    End Property
  End Class
End Namespace
