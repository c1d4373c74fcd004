' Holds two helpers: clsRechteverwaltung edits a DataTable of per-BID rights and guards edits with
' the caller's own right, which it reads when it is built, and clsResourceManager resolves display
' texts. Each text lookup takes one of two paths. For German, or when the translateSeiten
' appSetting is "false", it reads the clsMeldungen table by IDText. Otherwise it reads the
' inherited ResourceManager with a lowercased key. That appSetting must exist, since .Trim is
' called on it directly.
Imports System.Web
Imports nornetia.Merkmale
Imports System.Threading
Imports System.Resources

Namespace Hilfsklassen
''' <summary>
''' Works on the rights of one user (bid) for one object (rid) or for a list of objects (ridListe).
''' The table needs a primary key on the BID values, because every lookup goes through
''' Rows.Find(bid).
''' </summary>
Public Class clsRechteverwaltung
    Private Const strColNameRecht As String = "Recht"
    Private Const strColNameBid As String = "BID"

    Private _RechteTable As DataTable
    ''' <summary>
    ''' Right of the own BID, used as the permission check in setRecht and changeBesitzer; only
    ''' changeBesitzer changes it after construction.
    ''' </summary>
    Private _Recht As ObjektRecht
    Private _Rid As Integer
    Private _RidListe As String = ""
    Private _Bid As Integer

    Property RechteTable() As DataTable
        Get
            Return _RechteTable
        End Get
        Set(ByVal Value As DataTable)
            _RechteTable = Value
        End Set
    End Property

    ReadOnly Property Recht() As ObjektRecht
        Get
            Return _Recht
        End Get
    End Property

    ReadOnly Property rid() As Integer
        Get
            Return _Rid
        End Get
    End Property

    ReadOnly Property ridListe() As String
        Get
            Return _RidListe
        End Get
    End Property

    ReadOnly Property bid() As Integer
        Get
            Return _Bid
        End Get
    End Property

    ''' <summary>
    ''' Returns False and leaves the table alone unless isBesitzer accepts the own right. Otherwise
    ''' it writes the new right into bid's row. That row must exist: Find returns Nothing for an
    ''' unknown bid, and the Item access then throws.
    ''' </summary>
    Public Function setRecht(ByVal bid As Integer, ByVal recht As ObjektRecht) As Boolean
        If Not clsBaseDbObject.isBesitzer(_Recht) Then Return False

        _RechteTable.Rows.Find(bid).Item(strColNameRecht) = recht

        Return True

    End Function


    ''' <summary>
    ''' Swaps the DefaultView's RowFilter to "Recht=&lt;numeric orBESITZER&gt;", counts, then
    ''' restores the previous filter so other users of the default view see no change. The count
    ''' follows the view's row state filter, so deleted, not yet accepted rows are left out.
    ''' </summary>
    Public Function getBesitzerAnzahl() As Integer
        Dim strFilter As String

        strFilter = _RechteTable.DefaultView.RowFilter
        _RechteTable.DefaultView.RowFilter = "Recht=" & CType(ObjektRecht.orBESITZER, Integer).ToString
        getBesitzerAnzahl = _RechteTable.DefaultView.Count
        _RechteTable.DefaultView.RowFilter = strFilter
    End Function


    ''' <summary>
    ''' An unknown bid yields orKEIN instead of an error.
    ''' </summary>
    Public Function getRecht(ByVal bid As Integer) As ObjektRecht
        If IsNothing(_RechteTable.Rows.Find(bid)) Then
            Return ObjektRecht.orKEIN
        Else
            Return _RechteTable.Rows.Find(bid).Item(strColNameRecht)
        End If
    End Function

    ''' <summary>
    ''' The caller needs at least orBESITZER by enum order. _Recht is updated only after both
    ''' setRecht calls, so both still run their isBesitzer check against the old owner right.
    ''' Assigning it first would check the second call against ownRecht.
    ''' </summary>
    Public Function changeBesitzer(ByVal bid As Integer, ByVal ownRecht As ObjektRecht) As Boolean
        If _Recht < ObjektRecht.orBESITZER Then Return False

        setRecht(bid, ObjektRecht.orBESITZER)
        setRecht(_Bid, ownRecht)
        _Recht = ownRecht

        Return True
    End Function


    Public Sub reset()
        ' DataTable.RejectChanges returns the rows to their last accepted state; columns and the
        ' primary key stay, so getRecht and setRecht keep working.
        _RechteTable.RejectChanges()    'Alle Änderungen werden verworfen.
    End Sub

    Sub New(ByVal aBID As Integer, ByVal aRID As Integer, ByRef aRechte As DataTable)
        _Bid = aBID
        _Rid = aRID
        _RidListe = ""
        _RechteTable = aRechte
        _Recht = CType(_RechteTable.Rows.Find(aBID).Item(strColNameRecht), ObjektRecht)
    End Sub

    'Konstruktor für die Mehrfachänderung von Verträgen
    Sub New(ByVal aBID As Integer, ByVal ridliste As String, ByRef aRechte As DataTable)
        _Bid = aBID
        _RechteTable = aRechte
        ' No lookup is made here; the own right is assumed to be orBESITZER, so changeBesitzer's
        ' check passes, and _Rid = -1 marks that ridListe is in use.
        _Recht = ObjektRecht.orBESITZER
        _Rid = -1
        _RidListe = ridliste
    End Sub


End Class


''' <summary>
''' Resource lookup over the resource base name "nornetia.strings" in this assembly. German messages
''' come from the clsMeldungen table instead.
''' </summary>
Public Class clsResourceManager
    Inherits ResourceManager

    Public meldungen As clsMeldungen

    Sub New()
        ' The base name matches the files clsResourcesDB.createResource writes, named
        ' nornetia.strings.<sprache>.resources.
        MyBase.New("nornetia.strings", System.Reflection.Assembly.GetExecutingAssembly)
        Dim strsprache As New NeutralResourcesLanguageAttribute("de")
        meldungen = New clsMeldungen
    End Sub

    ''' <summary>
    ''' Looks the key up for the current UI culture. A trailing "_suffix" is cut when an underscore
    ''' occurs at index 5 or later: in "Lan__Titel_3" it sits at index 10, so the key becomes
    ''' "Lan__Titel", then normalized, trimmed and lowercased. An empty key returns "". A missing
    ''' resource returns the original key, suffix included.
    ''' </summary>
    Public Overloads Function getString(ByVal key As String, Optional ByVal HTMLEncode As Boolean = True) As String
        If key = "" Then
            Return ""
        End If
        Dim keywithoutnumber As String
        If key.Length > 5 AndAlso key.IndexOf("_", 5) > 0 Then
            keywithoutnumber = Left(key, key.LastIndexOf("_"))
        Else
            keywithoutnumber = key
        End If
        Dim strRv As String = MyBase.GetString(Trim(replaceWhiteSpace(keywithoutnumber).ToLower))

        If strRv Is Nothing Or strRv = "" Then strRv = key
        If HTMLEncode Then strRv = strToHTMLBR(strRv)
        Return strRv
    End Function

    ''' <summary>
    ''' Translates the list in place only once; the Translated flag set at the end makes later calls
    ''' return at once. With a non-German culture and translateSeiten "true", each entry's name and
    ''' non-empty group are replaced by DBMID&lt;MID&gt; and DBMGruppe&lt;Gruppe&gt; messages, and
    ''' detail lists are handled recursively. Otherwise only text-comparison entries of the
    ''' biDetail4 sheet are relabelled.
    ''' </summary>
    Public Sub translateMerkmalliste(ByVal merkmalliste As Merkmale.clsLMerkmale)
        Dim obj, detailobj As Merkmale.clsMerkmal
        ' Stays Nothing until the first getMeldung call, which takes it ByRef and fills it with
        ' the current culture for the rest of this run.
        Dim cult As System.Globalization.CultureInfo

        If merkmalliste.Translated = True Then Return

        'Neue Vorgehensweise. Die Übersetzung kann auch aus der Datenbank (melba) erfolgen. Hier wird der Name aus der Tabelle texte mit FeldID holen
        If Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName <> "de" And System.Configuration.ConfigurationSettings.AppSettings("translateSeiten").Trim.ToLower = "true" Then

            For Each obj In merkmalliste.Values
                obj.Merkmalname = getMeldung("DBMID" & obj.MID.ToString, True, cult)
                If obj.Merkmalname(True) <> obj.Merkmalname(False) Then
                    obj.Merkmalname(True) = getMeldung("DBMIDMelba" & obj.MID.ToString, True, cult)
                End If

                If obj.Typ = Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalTxt Then
                    ' Entry 157 keeps its name with the comparison label appended, as "Name
                    ' (label)"; other text-comparison entries are renamed to the label itself.
                    If obj.ID = 157 Then
                        detailobj = CType(obj, clsMerkmal)
                        detailobj.Merkmalname = detailobj.Merkmalname & " (" & getMeldung("MVergleichsergebnis", True, cult) & ")"
                    Else
                        obj.Merkmalname = getMeldung("MVergleichsergebnis", True, cult)
                    End If
                End If
                If obj.Gruppe <> "" Then obj.Gruppe = getMeldung("DBMGruppe" & obj.Gruppe, True, cult)
                If obj.Gruppe(True) <> obj.Gruppe(False) Then obj.Gruppe(True) = getMeldung("DBMelbaGruppe" & obj.Gruppe(True), True, cult)


                translateMerkmalliste(obj.DetailListe)
            Next
        Else
            'Alle Detailmerkmale sollen über die Datenbank übersetzt werden.
            For Each obj In merkmalliste.getBogen(clsLMerkmale.BogenId.biDetail4, clsBogenGenerator.AnzeigeModus.amNormal).Values

                If obj.Typ = Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalTxt Then
                    If obj.ID = 157 Then
                        detailobj = CType(obj, clsMerkmal)
                        detailobj.Merkmalname = detailobj.Merkmalname & " (" & getMeldung("MVergleichsergebnis", True, cult) & ")"
                    Else
                        obj.Merkmalname = getMeldung("MVergleichsergebnis", True, cult)
                    End If
                End If

            Next obj
        End If
        merkmalliste.Translated = True

    End Sub

    ''' <summary>
    ''' For each row, BrancheLan gets a copy of Branche for German or when translation is off.
    ''' Otherwise it gets the DBBrancheValue&lt;lowercased Branche&gt; message without HTML
    ''' conversion. Both columns must exist.
    ''' </summary>
    Public Sub translateBrancheDT(ByVal dt As DataTable)
        Dim dr As DataRow
        Dim cult As System.Globalization.CultureInfo

        For Each dr In dt.Rows
            If Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName = "de" Or System.Configuration.ConfigurationSettings.AppSettings("translateSeiten").Trim.ToLower = "false" Then
                dr("BrancheLan") = dr("Branche")
            Else
                dr("BrancheLan") = getMeldung("DBBrancheValue" & dataToString(dr("Branche")).ToLower, False, cult)
            End If
        Next dr

    End Sub

    ''' <summary>
    ''' A subfolder of &lt;path&gt;\bin counts when it holds a *.resources.dll and its name equals a
    ''' neutral culture's two-letter code. Example: a folder "en" gives "en", while "en-US" matches
    ''' nothing. Results follow the GetCultures order, and a name is added once per neutral culture
    ''' sharing it.
    ''' </summary>
    Public Function getExistingResources(ByRef PhysicalApplicationPath As String) As ArrayList
        Dim myretAL As New ArrayList
        Dim culture() As System.Globalization.CultureInfo
        Dim objdir As System.IO.DirectoryInfo
        Dim subObjDir As System.IO.DirectoryInfo
        Dim arrResources() As System.IO.FileInfo
        Dim cult As System.Globalization.CultureInfo
        Dim allDirs As New ArrayList
        Dim obj As String
        'ermittle alle verzeichnise unter MELTENOR\BIN
        objdir = New System.IO.DirectoryInfo(PhysicalApplicationPath & "\bin")
        For Each subObjDir In objdir.GetDirectories
            arrResources = subObjDir.GetFiles("*.resources.dll")
            If arrResources.Length > 0 Then
                allDirs.Add(subObjDir.Name)
            End If
        Next
        'alle Kulturen ab sorten
        culture = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.NeutralCultures)
        For Each cult In culture
            For Each obj In allDirs
                If cult.TwoLetterISOLanguageName = obj Then myretAL.Add(cult.TwoLetterISOLanguageName)
            Next
        Next cult
        Return myretAL
    End Function

    ''' <summary>
    ''' Central lookup behind the other overloads. A Nothing cult becomes the current culture and,
    ''' being ByRef, is handed back to the caller. A missing resource falls back to the key itself.
    ''' </summary>
    Public Function getMeldung(ByVal idText As String, Optional ByVal HTMLEncode As Boolean = True, Optional ByRef cult As System.Globalization.CultureInfo = Nothing) As String
        Dim meldung As String

        If cult Is Nothing Then cult = Thread.CurrentThread.CurrentCulture

        'Übersetzung aus der Datenbank. Wenn die kultur deutsch ist, wird die Sprache aus der ConfigDatei geholt.
        If cult.TwoLetterISOLanguageName = "de" OrElse System.Configuration.ConfigurationSettings.AppSettings("translateSeiten").Trim.ToLower = "false" Then
            ' A single quote would end the literal in the Select filter, so it becomes a double
            ' quote; stored IDText values must use that form to match.
            idText = idText.Replace("'", """") 'Ersetze den Apostroph durch Anfuehrungszeichen!!
            Dim rows() As DataRow = meldungen.dtMeldungen.Select("IDText='" & idText & "'")
            ' No row and several rows both produce "Meldung nicht vorhanden: <id>".
            If rows.Length = 1 Then
                meldung = rows(0).Item("MeldungText").ToString
            Else
                meldung = "Meldung nicht vorhanden: " & idText
            End If
        Else
            'Hole die Meldung aus der Datenbank unter Zuhilfenahme der Resource (Datenbank).
            meldung = MyBase.GetString(idText.ToLower, cult)
            If meldung Is Nothing Or meldung = "" Then meldung = idText
        End If

        If HTMLEncode Then meldung = strToHTMLBR(meldung)

        Return meldung
    End Function

    ''' <summary>
    ''' The message is looked up and HTML-converted first, then String.Format fills the
    ''' placeholders, so parameters go in unconverted. A placeholder beyond the supplied values
    ''' throws a FormatException.
    ''' </summary>
    Public Function getMeldung(ByVal idText As String, ByVal param1 As String, Optional ByVal HTMLEncode As Boolean = True) As String
        Dim meldung As String
        meldung = getMeldung(idText, HTMLEncode)
        Return String.Format(meldung, param1)
    End Function

    Public Function getMeldung(ByVal idText As String, ByVal param1 As String, ByVal param2 As String, Optional ByVal HTMLEncode As Boolean = True) As String
        Dim params() As String
        Dim meldung As String
        meldung = getMeldung(idText, HTMLEncode)
        ' Upper bound 2 gives three slots; the third stays Nothing and formats as empty if the
        ' message has a {2}.
        ReDim params(2)
        params(0) = param1
        params(1) = param2
        Return String.Format(meldung, params)
    End Function

    Public Function getMeldung(ByVal idText As String, ByVal param1 As String, ByVal param2 As String, ByVal param3 As String, Optional ByVal HTMLEncode As Boolean = True) As String
        Dim params() As String
        Dim meldung As String
        meldung = getMeldung(idText, HTMLEncode)
        ReDim params(3)
        params(0) = param1
        params(1) = param2
        params(2) = param3
        Return String.Format(meldung, params)
    End Function

    ''' <summary>
    ''' Tried in order: a non-empty param2 gives the two-parameter form keyed by Message, then
    ''' param1 alone, then key "DBMeldung-&lt;number&gt;" for DB messages, else Message alone.
    ''' Example: param1 "A" with param2 "" gives the one-parameter form.
    ''' </summary>
    Public Function getMeldung(ByVal ex As clsMeltenorException) As String
        If ex.param2 <> "" And ex.param2 <> "" Then
            Return getMeldung(ex.Message, ex.param1, ex.param2)
        ElseIf ex.param1 <> "" And ex.param2 = "" Then
            Return getMeldung(ex.Message, ex.param1)
        ElseIf ex.dbmeldung Then
            Return getMeldung("DBMeldung-" & ex.NummerDBMeldung)
        Else
            Return getMeldung(ex.Message)
        End If
    End Function

    Private Function ersetze13(ByVal inhalt As String) As String
        If inhalt <> "" Then
            Return (inhalt.Replace(Chr(13), "<br>" & Chr(13)))
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Codes "1" to "4" map to fixed labels; anything else gives "".
    ''' </summary>
    Public Function getArbeitsmarkt(ByVal id As String) As String
        Select Case id
            Case "1"
                Return ("1. Arbeitsmarkt")
            Case "2"
                Return ("2. Arbeitsmarkt")
            Case "3"
                Return ("3. Arbeitsmarkt")
            Case "4"
                Return ("Ausbildungsplatz")
            Case Else
                Return ("")
        End Select
    End Function

End Class

End Namespace
