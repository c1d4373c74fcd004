Option Explicit On 

Imports System.Data.OracleClient
Imports System.Web.UI.WebControls
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

''' <summary>
''' Page that reconciles the session's import dataset with existing clients and companies in the
''' database. On the first request it marks each imported row and lists every name conflict as a
''' radio-button choice. On the submit that follows, it reads those choices back and writes the
''' whole dataset to the database.
''' </summary>
Public Class importAbgleich
    Inherits clsMeltenorPage

    Protected WithEvents btnUebernehmen As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnUebernehmen_2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dataGridKlienten As Global.nornetia.waiGrid
    Protected WithEvents dataGridFirmen As Global.nornetia.waiGrid
    Protected WithEvents pnlErfolg As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlAbgleich As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__AbgleichImportMitDatenbank As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AbgleichKlienten As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__AbgleichFirmen As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__ImportErfolgreich As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents pnlImportErfolg As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlFremdImportErfolg As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblFremdImportErfolg As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Holds the client conflict table from DataTableHTMLKlientenErzeugen so that
    ''' dataGridKlientenFuellen can bind it in the same request. It is set only on the first
    ''' request, so it is Nothing on postbacks.
    ''' </summary>
    Private dtKlienten As DataTable
    Private dtfirmen As DataTable

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Das Bearbeiten der Prozedur im Code-Editor ist nicht möglich. Verwenden Sie den Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form Designer benötigt die folgende Methode.
        'Das Bearbeiten der Methode mit dem Code-Editor ist nicht möglich.
        'Verwenden Sie den Web Form Designer zum Bearbeiten dieser Methode.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>Load-Ereignis</summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Rechte überprüfen:
        sm.validateMe(Me)

        'anmelden überprüfen:
        If Not IsPostBack Then
            ' Without an import dataset in the session there is nothing to reconcile. This is also
            ' the case after a finished import, since Uebernehmen clears it, so the page is
            ' cancelled through the abort stack.
            If sm.Import.DataSetImport Is Nothing Then
                'falls schon was verändert worden ist
                sm.abbruchStack.seiteAbbrechen(Page)
            Else
                ' The IDDB and import columns must exist before the two builders write into them,
                ' so this call must come first.
                TabellenErweitern()
                dtKlienten = DataTableHTMLKlientenErzeugen()
                dtfirmen = DataTableHTMLFirmenErzeugen()
                ' If neither builder produced a conflict row, every imported row is already marked
                ' as new, so the import runs at once without showing the grids. The first request
                ' carries no radio values, so DatenSichernVonPost leaves those markings as they
                ' are.
                If dtKlienten.Rows.Count = 0 And dtfirmen.Rows.Count = 0 Then
                    'es stehen keine kollisionsverursachenden Datensaetze zur Diskussion 
                    'also ohne weitere Diskussion zur Uebernahme schreiten
                    Uebernehmen()
                Else
                    'Sicht Importabgleich
                    dataGridKlientenFuellen()
                    dataGridFirmenFuellen()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds bookkeeping columns to the session dataset. IDDB holds the target database id, where -1
    ''' means create a new record. Clients and companies also get an import flag, where 1 means take
    ''' the row from the file. Each table is skipped if it is missing or already has IDDB, so a
    ''' repeated first load does not add duplicate columns, which Columns.Add rejects with an
    ''' exception.
    ''' </summary>
    Private Sub TabellenErweitern()
        Dim ds As DataSet = sm.Import.DataSetImport
        If Not ds.Tables("Klienten") Is Nothing AndAlso Not ds.Tables("Klienten").Columns.Contains("IDDB") Then
            Dim dcIDDB As DataColumn
            dcIDDB = New DataColumn("IDDB", Type.GetType("System.Int32"))
            ds.Tables("Klienten").Columns.Add(dcIDDB)
            Dim dcimport As DataColumn
            dcimport = New DataColumn("import", Type.GetType("System.Int32"))
            ds.Tables("Klienten").Columns.Add(dcimport)
        End If
        ' Only IDDB is tested here, so the import column is assumed to exist whenever IDDB does.
        If Not ds.Tables("Firmen") Is Nothing AndAlso Not ds.Tables("Firmen").Columns.Contains("IDDB") Then
            Dim dchome As DataColumn
            dchome = New DataColumn("IDDB", Type.GetType("System.Int32"))
            ds.Tables("Firmen").Columns.Add(dchome)
            Dim dcimport As DataColumn
            dcimport = New DataColumn("import", Type.GetType("System.Int32"))
            ds.Tables("Firmen").Columns.Add(dcimport)
        End If
        ' Requirements, abilities and comparisons get IDDB only; they carry no import flag.
        If Not ds.Tables("Anforderungen") Is Nothing AndAlso Not ds.Tables("Anforderungen").Columns.Contains("IDDB") Then
            Dim dchome As DataColumn
            dchome = New DataColumn("IDDB", Type.GetType("System.Int32"))
            ds.Tables("Anforderungen").Columns.Add(dchome)
        End If
        If Not ds.Tables("Faehigkeiten") Is Nothing AndAlso Not ds.Tables("Faehigkeiten").Columns.Contains("IDDB") Then
            Dim dchome As DataColumn
            dchome = New DataColumn("IDDB", Type.GetType("System.Int32"))
            ds.Tables("Faehigkeiten").Columns.Add(dchome)
        End If
        If Not ds.Tables("Vergleiche") Is Nothing AndAlso Not ds.Tables("Vergleiche").Columns.Contains("IDDB") Then
            Dim dchome As DataColumn
            dchome = New DataColumn("IDDB", Type.GetType("System.Int32"))
            ds.Tables("Vergleiche").Columns.Add(dchome)
        End If
    End Sub

    ''' <summary>
    ''' Marks every imported client row and returns one HTML row for each imported client whose
    ''' first and last name match at least one database client. The result has an Import cell and a
    ''' Datenbank cell. If the Klienten table is missing, the result has no columns and no rows,
    ''' which Page_Load treats as "no conflicts".
    ''' </summary>
    Private Function DataTableHTMLKlientenErzeugen() As DataTable

        Dim ds As DataSet = sm.Import.DataSetImport
        Dim resultTable As DataTable = New DataTable("HTMLKlienten")
        Dim klientDB As clsKlient
        Dim drHTML, drImport As DataRow
        Dim sInhalt As String
        Dim rbOptionImport, sIDImport, sInfo As String

        If Not ds.Tables("Klienten") Is Nothing Then
            'Tabellenspalten definieren
            Dim contentColumnIMP As New DataColumn("Import", Type.GetType("System.String"))
            Dim contentColumnDB As New DataColumn("Datenbank", Type.GetType("System.String"))
            resultTable.Columns.Add(contentColumnIMP)
            resultTable.Columns.Add(contentColumnDB)

            With sm.KlientenListe
                ' Refreshes the session client list with ObjektRecht.orBESITZER before searching,
                ' so the matches reflect the list as reloaded here.
                .aktualisieren(ObjektRecht.orBESITZER)
                Dim result As clsLKlienten = Nothing
                For Each drImport In ds.Tables("Klienten").Rows
                    'importierten Eintrag in DB suchen
                    result = .Liste.suchen(clsConverter.dataToString(drImport("Vorname")), _
                                        clsConverter.dataToString(drImport("Zuname")))
                    ' No namesake in the database: the row is marked for creation (IDDB -1, import
                    ' 1). It produces no HTML row, so this client never appears in the grid.
                    If result.Count = 0 Then
                        drImport("IDDB") = -1 'neu anlegen
                        drImport("import") = 1 'importette Zeile
                        'kein Eintrag in der DB, kein Abgleich nötig
                    Else
                        'neue Html-Zeile
                        drHTML = resultTable.NewRow
                        ' A namesake exists: import is set to 0, and IDDB stays empty until
                        ' DatenSichernVonPost reads the user's choice.
                        drImport("import") = 0 'nichtimportette Zael
                        ' The group name is "G" plus KID. The import option and every database
                        ' option below share it, so the browser allows exactly one choice per
                        ' imported client. DatenSichernVonPost rebuilds the same key from KID to
                        ' find that choice.
                        sIDImport = "G" & attributWert(clsConverter.dataToString(drImport("KID"))) 'ID für die Radiobuttongruppe
                        ' aus den Klienten die 2 Spalten zusammenfügen 
                        ' erste Spalte: Importdatei, zweite Spalte: Datenbank
                        'Importdatei
                        sInfo = "Hauptdiagnose: " & clsConverter.dataToString(drImport("Hauptdiagnose")) & vbNewLine
                        sInfo &= "ICD Diagnose: " & clsConverter.dataToString(drImport("ICD_Diagnose")) & vbNewLine
                        sInfo &= "Erstellt von/am: " & clsConverter.dataToString(drImport("ErstelltVon")) & " " & String.Format("{0:d}", drImport("ErstelltAm"))
                        rbOptionImport = "<input type='radio' name='" & sIDImport & "' "
                        ' Option values take the form "im:<KID>" here and "db:<KID>" for database
                        ' rows, which DatenSichernVonPost splits at ':'. The import option is
                        ' pre-checked, so an untouched group posts "im:" and the client is created
                        ' as new.
                        rbOptionImport &= "value='im:" & attributWert(clsConverter.dataToString(drImport("KID"))) & "' checked>"
                        rbOptionImport &= "<span title='" & attributWert(sInfo) & "'>"
                        ' The visible label is Zuname, Vorname, Stand, and the tooltip carries the
                        ' diagnosis and creator details. File values pass through attributWert
                        ' before they are embedded in the markup.
                        rbOptionImport &= attributWert(clsConverter.dataToString(drImport("Zuname")) & ", " & clsConverter.dataToString(drImport("Vorname")) & ", " & clsConverter.dataToString(drImport("Stand")))
                        rbOptionImport &= "</span>"
                        drHTML("import") = rbOptionImport
                        'Datenbank
                        sInhalt = ""
                        ' Adds one radio button per matching database client, each followed by
                        ' <br>, all joined into the single Datenbank cell of this row.
                        For Each klientDB In result.Values
                            sInfo = "Hauptdiagnose: " & klientDB.Hauptdiagnose & vbNewLine
                            sInfo &= "ICD Diagnose: " & klientDB.ICD_Diagnose & vbNewLine
                            sInfo &= "Erstellt von/am: " & klientDB.ErstelltVon & " " & String.Format("{0:d}", klientDB.ErstelltAm)
                            sInhalt &= "<input type='radio' name='" & sIDImport & "' "
                            sInhalt &= "value='db:" & klientDB.KID.ToString & "' title='" & attributWert(sInfo) & "'>"
                            sInhalt &= "<span title='" & attributWert(sInfo) & "'>"
                            sInhalt &= attributWert(klientDB.Anzeige)
                            sInhalt &= "</span><br>"
                        Next
                        drHTML("Datenbank") = sInhalt
                        resultTable.Rows.Add(drHTML)
                    End If
                Next
            End With
        End If
        Return resultTable
    End Function

    ''' <summary>
    ''' Company counterpart of DataTableHTMLKlientenErzeugen. It matches on firmaAbteilung alone,
    ''' where a null becomes "" through nz, and the tooltips show Ort, Bemerkung and creator.
    ''' </summary>
    Private Function DataTableHTMLFirmenErzeugen() As DataTable

        Dim ds As DataSet = sm.Import.DataSetImport
        Dim resultTable As DataTable = New DataTable("HTMLFirmen")
        Dim firmA As clsFirma
        Dim drHTML, drImport As DataRow
        Dim sInhalt, sIDImport, sInfo, sAbteilungso, rbOptionImport As String
        Dim result As clsLFirmen = Nothing

        If Not ds.Tables("Firmen") Is Nothing Then
            'Tabellenspalten definieren
            Dim contentColumnIMP As New DataColumn("Import", Type.GetType("System.String"))
            Dim contentColumnDB As New DataColumn("Datenbank", Type.GetType("System.String"))
            resultTable.Columns.Add(contentColumnIMP)
            resultTable.Columns.Add(contentColumnDB)
            With sm.FirmenListe
                .aktualisieren(ObjektRecht.orBESITZER)
                For Each drImport In ds.Tables("Firmen").Rows
                    'Suche importierten Eintrag in DB
                    sAbteilungso = clsConverter.nz(drImport("firmaAbteilung"), "")
                    ' The search uses a single key, so every database company with the same
                    ' firmaAbteilung value is offered as a choice.
                    result = .Liste.suchen(CStr(sAbteilungso))
                    ' No match: the company is created new and gets no grid row.
                    If result.Count = 0 Then
                        drImport("IDDB") = -1 'neu anlegen
                        drImport("import") = 1 'importette Zeile
                        'kein Eintrag in der DB, kein Abgleich notwendig
                    Else
                        ' As for clients, a conflicting company gets import 0, and its IDDB is
                        ' decided only from the posted choice.
                        drImport("import") = 0 'nichtimportette Zeile
                        'neue Html-Zeile
                        drHTML = resultTable.NewRow
                        ' The group name is "G" plus FIID; DatenSichernVonPost looks up the
                        ' company choice under this same key.
                        sIDImport = "G" & attributWert(clsConverter.dataToString(drImport("FIID"))) 'ID für die Radiobuttongruppe
                        ' aus den Firmen die 2 Spalten zusammenfügen 
                        ' erste Spalte: Importdatei, zweite Spalte: Datenbank
                        'Importdatei
                        sInfo = "Ort: " & clsConverter.dataToString(drImport("Ort")) & vbNewLine
                        sInfo &= "Bemerkung: " & clsConverter.dataToString(drImport("Bemerkung")) & vbNewLine
                        sInfo &= "Erstellt von/am: " & clsConverter.dataToString(drImport("ErstelltVon")) & " " & String.Format("{0:d}", drImport("ErstelltAm"))
                        rbOptionImport = "<input type='radio' name='" & sIDImport & "' "
                        rbOptionImport &= "value='im:" & attributWert(clsConverter.dataToString(drImport("FIID"))) & "' checked>"
                        rbOptionImport &= "<span title='" & attributWert(sInfo) & "'>"
                        rbOptionImport &= attributWert(clsConverter.dataToString(drImport("FirmaAbteilung"))) & ", "
                        rbOptionImport &= attributWert(clsConverter.dataToString(drImport("Stand")))
                        rbOptionImport &= "</span>"
                        drHTML("import") = rbOptionImport
                        'Datenbank
                        sInhalt = ""
                        For Each firmA In result.Values
                            sInfo = "Ort: " & firmA.Ort & vbNewLine
                            sInfo &= "Bemerkung: " & firmA.Bemerkung & vbNewLine
                            sInfo &= "Erstellt von/am: " & firmA.ErstelltVon & " " & String.Format("{0:d}", firmA.ErstelltAm)
                            sInhalt &= "<input type='radio' name='" & sIDImport & "' "
                            ' Database company options carry the value "db:<FIID>", which
                            ' DatenSichernVonPost parses like the client values.
                            sInhalt &= "value='db:" & firmA.FIID.ToString & "'>"
                            sInhalt &= "<span title='" & attributWert(sInfo) & "'>"
                            sInhalt &= attributWert(firmA.Anzeige)
                            sInhalt &= "</span><br>"
                        Next
                        drHTML("Datenbank") = sInhalt
                        resultTable.Rows.Add(drHTML)
                    End If
                Next
            End With
        End If

        Return resultTable
    End Function

    ''' <summary>
    ''' Styles the client grid and adds its two bound columns in code, bound to the Import and
    ''' Datenbank fields of dtKlienten. The header texts come from resource messages.
    ''' </summary>
    Private Sub dataGridKlientenFuellen()
        dataGridKlienten.CssClass = "daten"
        dataGridKlienten.HeaderStyle.CssClass = "titel"
        dataGridKlienten.ItemStyle.CssClass = "high"
        dataGridKlienten.AlternatingItemStyle.CssClass = "low"

        Dim bColumnImp As New BoundColumn
        bColumnImp.HeaderText = rm.getMeldung("MInhaltImportdatei")
        bColumnImp.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnImp.ItemStyle.VerticalAlign = VerticalAlign.Top
        bColumnImp.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnImp.DataField = "Import"
        dataGridKlienten.columns.Add(bColumnImp)

        Dim bColumnDB As New BoundColumn
        bColumnDB.HeaderText = rm.getMeldung("MInhaltDatenbank")
        bColumnDB.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnDB.ItemStyle.VerticalAlign = VerticalAlign.Top
        bColumnDB.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnDB.DataField = "Datenbank"
        dataGridKlienten.columns.Add(bColumnDB)

        ' dtKlienten must already have been built in this request, because the field is not kept
        ' between requests.
        dataGridKlienten.datasource = dtKlienten
        dataGridKlienten.DataBind()

    End Sub

    ''' <summary>
    ''' Same layout for the company grid, but with fixed header texts, bound to dtfirmen.
    ''' </summary>
    Private Sub dataGridFirmenFuellen()
        dataGridFirmen.CssClass = "daten"
        dataGridFirmen.HeaderStyle.CssClass = "titel"
        dataGridFirmen.ItemStyle.CssClass = "high"
        dataGridFirmen.AlternatingItemStyle.CssClass = "low"

        Dim bColumnImp As New BoundColumn
        bColumnImp.HeaderText = "Inhalt Importdatei"
        bColumnImp.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnImp.ItemStyle.VerticalAlign = VerticalAlign.Top
        bColumnImp.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnImp.DataField = "Import"
        dataGridFirmen.columns.Add(bColumnImp)

        Dim bColumnDB As New BoundColumn
        bColumnDB.HeaderText = "Inhalt Datenbank"
        bColumnDB.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnDB.ItemStyle.VerticalAlign = VerticalAlign.Top
        bColumnDB.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        bColumnDB.DataField = "Datenbank"
        dataGridFirmen.columns.Add(bColumnDB)

        dataGridFirmen.datasource = dtfirmen
        dataGridFirmen.DataBind()

    End Sub

    ''' <summary>
    ''' Reads the radio choices posted from the two grids and writes the final IDDB and import
    ''' values into the session dataset, ready for importDS.
    ''' </summary>
    Private Sub DatenSichernVonPost()

        Dim ds As DataSet = sm.Import.DataSetImport
        Dim drImp As DataRow
        Dim sID, sKID, sFormularWert As String
        Dim sTyp As String
        Dim iTempID As Integer
        '____________________________________________________________________
        ' vom Abgleich die Klienten und die Firmen holen,
        ' die aus der Importdatei nicht übernommen werden sollen

        'Klienten
        If Not ds.Tables("Klienten") Is Nothing Then
            For Each drImp In ds.Tables("Klienten").Rows
                'ID aus der Datentabelle mit Inhalt "G" versehen, um ID im Post zu finden
                sID = "G" & clsConverter.dataToString(drImp("KID"))
                ' When a row has no posted value, either because it had no conflict group or
                ' because this is the first request, the value compares equal to "" in VB. Such a
                ' row keeps the markings the builders gave it.
                sFormularWert = Request.Item(sID)
                If sFormularWert <> "" Then
                    'ID aus Formulardaten holen, diese ist immer am Ende und nach einem ":" eingetragen
                    sTyp = sFormularWert.Split(":"c)(0)
                    ' The posted value "db:42" splits into "db" and 42, and "im:17" into "im" and
                    ' 17. The part after ':' goes through CInt, so it must be numeric.
                    iTempID = CInt(sFormularWert.Split(":"c)(1))
                    'prüfen ob eine neuer Eintrag oder die eigene ID aus Admin
                    If sTyp = "im" OrElse Not KlientIstTreffer(drImp, iTempID) Then
                        'es soll aus der Importdatei übernommen werden
                        drImp("IDDB") = -1 'neu anlegen
                        drImp("import") = 1 'importette Zeile
                    Else
                        'existierender Eintrag aus der Dantenbank soll überschrieben werden
                        drImp("IDDB") = iTempID
                        drImp("import") = 0
                    End If
                End If
            Next drImp
        End If

        'Firmen
        If Not ds.Tables("Firmen") Is Nothing Then
            ' Same logic for companies: the key is "G" plus FIID, and FirmaIstTreffer does the
            ' check.
            For Each drImp In ds.Tables("Firmen").Rows
                'ID aus der Datentabelle mit Inhalt "G" versehen, um ID im Post zu finden
                sKID = "G" & clsConverter.dataToString(drImp("FIID"))
                sFormularWert = Request.Item(sKID)
                If sFormularWert <> "" Then
                    'ID aus Formulardaten holen, diese ist immer am Ende und nach einem ":" eingetragen
                    sTyp = sFormularWert.Split(":"c)(0)
                    iTempID = CInt(sFormularWert.Split(":"c)(1))
                    'prüfen ob eine neuer Eintrag oder die eigene ID aus Admin
                    If sTyp = "im" OrElse Not FirmaIstTreffer(drImp, iTempID) Then
                        'es soll aus der Importdatei übernommen werden
                        drImp("IDDB") = -1 'neu anlegen
                        drImp("import") = 1 'importette Zeile
                    Else
                        'existierender Eintrag aus der Dantenbank soll überschrieben werden
                        drImp("IDDB") = iTempID
                        drImp("import") = 0
                    End If
                End If
            Next
        End If
        '____________________________________________________________________
    End Sub

    ''' <summary>
    ''' Repeats the name search that DataTableHTMLKlientenErzeugen used, over the session client
    ''' list without refreshing it. It returns True only if one of the matches has KID equal to iID.
    ''' </summary>
    Private Function KlientIstTreffer(ByVal drImp As DataRow, ByVal iID As Integer) As Boolean
        Dim klientDB As clsKlient
        Dim result As clsLKlienten = sm.KlientenListe.Liste.suchen(clsConverter.dataToString(drImp("Vorname")), _
                                        clsConverter.dataToString(drImp("Zuname")))
        For Each klientDB In result.Values
            If klientDB.KID = iID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Company counterpart of KlientIstTreffer. It searches by firmaAbteilung, treating null as "",
    ''' and compares FIID.
    ''' </summary>
    Private Function FirmaIstTreffer(ByVal drImp As DataRow, ByVal iID As Integer) As Boolean
        Dim firmA As clsFirma
        Dim result As clsLFirmen = sm.FirmenListe.Liste.suchen(CStr(clsConverter.nz(drImp("firmaAbteilung"), "")))
        For Each firmA In result.Values
            If firmA.FIID = iID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Both buttons lead to the same commit path.
    ''' </summary>
    Private Sub btnUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUebernehmen.Click
        Uebernehmen()
    End Sub

    ''' <summary>
    ''' Commits the import. It cancels if no dataset is left, applies the posted choices, stamps
    ''' requirement rows for sample-profile suggestions, and writes the whole dataset to the
    ''' database. It then shows the matching success panel and clears the session import and export
    ''' state.
    ''' </summary>
    Private Sub Uebernehmen()
        ' After a finished import the dataset is Nothing, so a second click or a reload ends in
        ' cancelling instead of importing twice.
        If sm.Import.DataSetImport Is Nothing Then
            sm.abbruchStack.seiteAbbrechen(Page)
            Return
        End If
        ' This must run before importDS, so that IDDB and import hold the user's choices.
        DatenSichernVonPost()

        Dim imbateam As String
        Dim drAnf As DataRow
        Dim anz_gef_Firmen, anz_gef_Klienten As Integer

        'und dann in die DB eingetragen:
        If sm.Import.importTyp = clsSImport.enumImportTyp.BeispielprofilVorschlaege Then
            'dann "meltenor-Team eintragen"
            imbateam = System.Configuration.ConfigurationSettings.AppSettings("meltenorTeam")
            ' A missing app setting yields Nothing, which equals "" in VB, so both a missing and
            ' an empty setting fall back to the fixed default name.
            If imbateam = "" Then imbateam = "MELTENOR-Team"
            Try
                ' Every requirement row gets the team name as creator and as last modifier, with
                ' the current time for both stamps.
                For Each drAnf In sm.Import.DataSetImport.Tables("Anforderungen").Rows
                    drAnf("erstelltvon") = imbateam
                    drAnf("erstelltam") = Now
                    drAnf("geaendertvon") = imbateam
                    drAnf("geaendertam") = Now
                Next
            Finally

            End Try
        End If
        '_______________________________________________________________________________
        'jetzt wird das modifizierte Dataset (es enthält ja alles, was zu importieren ist)
        'in die DB eingetragen:
        sm.Benutzer.DB.importDS(sm.Import.DataSetImport)
        ' For sample profiles only, rights are set once the import has finished.
        If sm.Import.importTyp = clsSImport.enumImportTyp.Beispielprofile Then
            sm.Benutzer.DB.setRechteBeispielprofile()
        End If

        'Meldung erfolgreich importiert, wenn kein Abgleichfehler sind:
        pnlErfolg.Visible = True

        ' A dataset without an ExportBenutzer table is reported as a foreign import. The message
        ' shows the row counts of the file's company and client tables, conflicting rows included.
        ' A count stays 0 when its table is missing. Example: 3 company rows and 5 client rows
        ' pass "3" and "5" to the message.
        If sm.Import.DataSetImport.Tables("ExportBenutzer") Is Nothing Then
            'Fremdimport  
            If Not sm.Import.DataSetImport.Tables("Firmen") Is Nothing Then anz_gef_Firmen = sm.Import.DataSetImport.Tables("Firmen").Rows.Count
            If Not sm.Import.DataSetImport.Tables("Klienten") Is Nothing Then anz_gef_Klienten = sm.Import.DataSetImport.Tables("Klienten").Rows.Count
            lblFremdImportErfolg.Text = rm.getMeldung("FremdImportErfolg", CStr(anz_gef_Firmen), CStr(anz_gef_Klienten), True)
            pnlFremdImportErfolg.Visible = True
        Else
            'Export/Importmechanismus und Beispielprofile
            pnlImportErfolg.Visible = True
        End If

        ' Hides the reconciliation view and releases the session import and export data, which
        ' makes any later submit of this page cancel.
        pnlAbgleich.Visible = False
        sm.Import.DataSetImport = Nothing
        sm.Export = Nothing

    End Sub

    ''' <summary>
    ''' The second button runs the same commit as btnUebernehmen.
    ''' </summary>
    Private Sub btnUebernehmen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUebernehmen_2.Click
        Uebernehmen()
    End Sub

End Class
