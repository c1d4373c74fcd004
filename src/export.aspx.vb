''' <summary>
''' Builds the export page, where the user enters the user IDs allowed to open an export, sets a
''' password and gets a download link to an encrypted file of the selected objects. A DataTable kept
''' in sm.Export holds the typed IDs across postbacks. Each load saves posted values, handles a
''' delete button, adds blank rows, renumbers rows and rebinds the grid. On export, the selected
''' objects and the ID table go into a DataSet, which is written as XML with schema, encrypted with
''' the password and saved to the export folder. Sample profiles and sample profile proposals skip
''' the form and export at once.
''' </summary>
Public Class export : Inherits clsMeltenorPage

#Region "Web Form Designer Generated Code"

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The DataSet is created anew with each page instance, so every request starts with no tables
    ''' and DatenInDataSet fills it from scratch.
    ''' </summary>
    Private DSexport As New DataSet("NORNETIAExport")

#Region " Web Form Designer generierter Code "

    Protected WithEvents btnExport As Web.UI.WebControls.Button
    Protected WithEvents btnZurueck As Web.UI.WebControls.Button
    Protected WithEvents btnNeueZeilenEinfuegen As Web.UI.WebControls.Button
    Protected WithEvents pnlformular As Web.UI.WebControls.Panel
    Protected WithEvents pnlDownload As Web.UI.WebControls.Panel
    Protected WithEvents UcKontextHilfe1 As ucKontextHilfe
    Protected WithEvents txtPWD1 As Web.UI.WebControls.TextBox
    Protected WithEvents txtPWD2 As Web.UI.WebControls.TextBox
    Protected WithEvents lblplatzhalter1 As Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter2 As Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter3 As Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter4 As Web.UI.WebControls.Label
    Protected WithEvents lblMeldung As Web.UI.WebControls.Label
    Protected WithEvents Lan__PwdExport_1 As Web.UI.WebControls.Label
    Protected WithEvents Lan__BenutzerIDE As Web.UI.WebControls.Label
    Protected WithEvents lblUeberschriftExport As Web.UI.WebControls.Label
    Protected WithEvents LinkExportdatei As Web.UI.WebControls.HyperLink
    Protected WithEvents Platzhalter As Web.UI.WebControls.Label
    Protected WithEvents cbExportSensibleDaten As Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' This row holds the consent checkbox and is shown only when exportOhneBesitzrecht finds a
    ''' selected object held with read rights alone.
    ''' </summary>
    Protected WithEvents RowSensibleDaten As Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__ExportSensibleDaten As Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents kontextHilfe As Web.UI.WebControls.Panel
    Protected WithEvents Lan__PwdExportWiederholungWieder As Web.UI.WebControls.Label
    Protected WithEvents Lan__PwdExportWiederholung As Web.UI.WebControls.Label
    Protected WithEvents Lan__ZustimmungIstErfolgt As Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Liste As Web.UI.WebControls.DataGrid

#End Region

#Region "Eigenschaften"
#End Region


#Region "Events"
    ''' <summary>
    ''' Events of the same request run after this, so on a postback the typed IDs are already saved
    ''' into the session table before btnExport_Click validates them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)

        Me.lblUeberschriftExport.Text = rm.getMeldung("MExport")
        ' Both sample types export on every load with a fixed password literal, and the form panel
        ' is hidden.
        If sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTBeispielprofil Then
            exportBeispielprofile()
        ElseIf sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTBeispielprofilVorschlag Then
            exportBeispielprofilevorschlaege()
        Else
            ' On the first load, a fresh table is created. Later loads keep the session table and
            ' apply the posted input to it.
            If Not Me.IsPostBack Then
                sm.Export.DataTableBenutzer = Me.TabelleErstellen()
                pnlDownload.Visible = False
                UcKontextHilfe1.Visible = True
                pnlformular.Visible = True
            Else
                ' Saving comes before deleting. Saving looks rows up by the BID values from the
                ' previous rendering, and a removed row would leave its posted value unread.
                Me.DatenSpeichern()
                Me.datenLoeschen()
            End If
            ' These steps run on every branch of the form path and in this order. Rows are added
            ' first so the renumbering and markup cover them, and binding comes last so the grid
            ' shows the final table.
            Me.TabelleErweitern()
            Me.TabelleHTMLSpalten()
            Me.FormatGrundlagen()
            Me.Liste.DataSource = sm.Export.DataTableBenutzer
            Me.Liste.DataBind()

        End If

    End Sub

    ''' <summary>
    ''' The message keys are resolved through rm and joined with line breaks, so two keys give
    ''' "text1&lt;br&gt;text2&lt;br&gt;". The flag is then cleared so the messages show only once.
    ''' </summary>
    Private Sub MeldungenAnzeigen()
        If sm.Export.autoaktivierung Then
            Dim Meldung, Meldungen As String
            Meldungen = ""
            For Each Meldung In sm.Export.autoaktivierungMeldung
                Meldungen = Meldungen & rm.getMeldung(Meldung) & "<br>"
            Next
            Me.lblMeldung.Text = Meldungen
            Me.lblMeldung.Visible = True
            sm.Export.autoaktivierung = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any selected object (flSelect) in any of the five lists carries only
    ''' the orLESEN right. Lists that are Nothing are skipped. The loops do not stop early, but the
    ''' result only changes from False to True.
    ''' </summary>
    Private Function exportOhneBesitzrecht() As Boolean
        ' Prüft, ob ein Zugriff von nub-Objekten erfolgt.
        exportOhneBesitzrecht = False
        Dim ObjektTmp As clsBaseDbObject

        If Not sm.ObjektWaehlen.AnforderungenListe Is Nothing Then
            For Each ObjektTmp In sm.ObjektWaehlen.AnforderungenListe.Liste.Values()
                If ObjektTmp.Flag(DbObjectFlags.flSelect) And _
                    ObjektTmp.Rechte = ObjektRecht.orLESEN Then
                    exportOhneBesitzrecht = True
                End If
            Next
        End If

        If Not sm.ObjektWaehlen.FaehigkeitenListe Is Nothing Then
            For Each ObjektTmp In sm.ObjektWaehlen.FaehigkeitenListe.Liste.Values()
                If ObjektTmp.Flag(DbObjectFlags.flSelect) And _
                    ObjektTmp.Rechte = ObjektRecht.orLESEN Then
                    exportOhneBesitzrecht = True
                End If
            Next
        End If

        If Not sm.ObjektWaehlen.Firmenliste Is Nothing Then
            For Each ObjektTmp In sm.ObjektWaehlen.Firmenliste.Liste.Values()
                If ObjektTmp.Flag(DbObjectFlags.flSelect) And _
                    ObjektTmp.Rechte = ObjektRecht.orLESEN Then
                    exportOhneBesitzrecht = True
                End If
            Next
        End If

        If Not sm.ObjektWaehlen.KlientenListe Is Nothing Then
            For Each ObjektTmp In sm.ObjektWaehlen.KlientenListe.Liste.Values()
                If ObjektTmp.Flag(DbObjectFlags.flSelect) And _
                    ObjektTmp.Rechte = ObjektRecht.orLESEN Then
                    exportOhneBesitzrecht = True
                End If
            Next
        End If

        If Not sm.ObjektWaehlen.VergleicheListe Is Nothing Then
            For Each ObjektTmp In sm.ObjektWaehlen.VergleicheListe.Liste.Values()
                If ObjektTmp.Flag(DbObjectFlags.flSelect) And _
                    ObjektTmp.Rechte = ObjektRecht.orLESEN Then
                    exportOhneBesitzrecht = True
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Exports right away without the form. The new table gets three blank rows from
    ''' TabelleErweitern, and the first one receives a fixed ID literal before the data is encrypted
    ''' with a fixed password literal.
    ''' </summary>
    Private Sub exportBeispielprofile()
        Try
            sm.Export.DataTableBenutzer = Me.TabelleErstellen()
            Me.TabelleErweitern()
            Me.TabelleHTMLSpalten()
            ' Row 0 exists here only because TabelleErweitern added three rows to the empty table
            ' just created.
            sm.Export.DataTableBenutzer.Rows(0).Item("BenutzerID") = "jederAdmin"

            Me.DatenInDataSet("imbabeis")
            Me.LinkExportdatei.NavigateUrl = "../../export/" & sm.Export.ExportFileName
            pnlDownload.Visible = True
            UcKontextHilfe1.Visible = False
            pnlformular.Visible = False

        Catch ex As Hilfsklassen.clsMeltenorException
            Me.lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            Me.lblMeldung.Text = Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as exportBeispielprofile, but with its own ID and password literals.
    ''' DatenInDataSet also zeroes FIID in the Anforderungen table for this object type.
    ''' </summary>
    Private Sub exportBeispielprofilevorschlaege()
        Try
            sm.Export.DataTableBenutzer = Me.TabelleErstellen()
            Me.TabelleErweitern()
            Me.TabelleHTMLSpalten()
            sm.Export.DataTableBenutzer.Rows(0).Item("BenutzerID") = "Beispielprofile"

            Me.DatenInDataSet("imbavors")
            Me.LinkExportdatei.NavigateUrl = "../../export/" & sm.Export.ExportFileName
            pnlDownload.Visible = True
            UcKontextHilfe1.Visible = False
            pnlformular.Visible = False

        Catch ex As Hilfsklassen.clsMeltenorException
            Me.lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            Me.lblMeldung.Text = Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the headline set in Page_Load with the count of selected objects and shows any
    ''' pending auto-activation messages.
    ''' </summary>
    Private Sub FormatGrundlagen()
        Me.Liste.HeaderStyle.CssClass = "titel"
        Me.Liste.ItemStyle.CssClass = "high"
        Me.Liste.AlternatingItemStyle.CssClass = "low"

        Me.lblUeberschriftExport.Text = rm.getMeldung("MAnzahlObjekteFuerExport", sm.ObjektWaehlen.AnzahlAuswahl.ToString)
        Me.MeldungenAnzeigen()

        If exportOhneBesitzrecht() Then
            Me.RowSensibleDaten.Visible = True
        Else
            Me.RowSensibleDaten.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Each delete button is a submit named "D" plus the row's BID, and only the clicked button's
    ''' name is posted. VB compares a missing item (Nothing) as equal to "", so only that row
    ''' matches.
    ''' </summary>
    Private Sub datenLoeschen()
        Dim deletedRow, row As System.Data.DataRow

        deletedRow = Nothing
        For Each row In sm.Export.DataTableBenutzer.Rows
            If Request.Item("D" & row.Item("BID").ToString) <> "" Then
                deletedRow = row
            End If
        Next

        ' The deletion runs after the loop because changing Rows while For Each enumerates it
        ' would break the enumeration. None of the rows has been accepted, so Delete removes the
        ' row from the table.
        If Not deletedRow Is Nothing Then
            deletedRow.Delete()
        End If

    End Sub

    ''' <summary>
    ''' Each text input was rendered with the row's BID as its name, so the previous rendering's BID
    ''' finds the posted value for that row.
    ''' </summary>
    Private Sub DatenSpeichern()
        Dim row As System.Data.DataRow
        For Each row In sm.Export.DataTableBenutzer.Rows
            row.Item("BenutzerID") = Hilfsklassen.clsConverter.dataToDB(Request.Item(row.Item("BID").ToString))
        Next
    End Sub

    ''' <summary>
    ''' Numbers the rows -1, -2, -3 and so on, and builds their input markup. Row -1 gets tabindex
    ''' 100-(-1)=101, the name "-1" and a delete button named "D-1". Because the numbers are rebuilt
    ''' on every load, the names always match the current row order on the next postback.
    ''' </summary>
    Private Sub TabelleHTMLSpalten()
        Dim RowInt As Integer
        Dim row As System.Data.DataRow

        RowInt = 0
        For Each row In sm.Export.DataTableBenutzer.Rows
            RowInt = RowInt - 1
            row.Item("BID") = RowInt
            row.Item("HTML") = "<input tabindex='" & 100 - RowInt & "'type='text' class='cbtn' maxlength='100' name='" & RowInt.ToString & "' value='" & attributWert(Hilfsklassen.clsConverter.dataToString(row.Item("BenutzerID"))) & "' />"
            row.Item("HTMLDelete") = "<input id='btnLoeschen_" & RowInt.ToString & "' type='submit' name='D" & RowInt.ToString & "' value='" & rm.getMeldung("MbtnLoeschen") & "' />"
        Next

    End Sub

    ''' <summary>
    ''' After the loop, the flag reflects only the last row. If that row's BenutzerID is not DBNull,
    ''' or the table has no rows, three blank rows are appended. A table whose last row is blank
    ''' stays as it is.
    ''' </summary>
    Private Sub TabelleErweitern()
        Dim lastRowEmpty As Boolean

        lastRowEmpty = False
        Dim row As System.Data.DataRow
        For Each row In sm.Export.DataTableBenutzer.Rows
            lastRowEmpty = IsDBNull(row.Item("BenutzerID"))
        Next
        If Not lastRowEmpty Then
            Me.add3Rows()
        End If
    End Sub

    Private Sub add3Rows()
        sm.Export.DataTableBenutzer.Rows.Add(sm.Export.DataTableBenutzer.NewRow)
        sm.Export.DataTableBenutzer.Rows.Add(sm.Export.DataTableBenutzer.NewRow)
        sm.Export.DataTableBenutzer.Rows.Add(sm.Export.DataTableBenutzer.NewRow)
    End Sub

    ''' <summary>
    ''' Creates the session table. BenutzerID holds the entered ID, HTML and HTMLDelete hold the
    ''' rendered markup, and BID links form field names to rows. The table name carries into the
    ''' export, because DatenInDataSet copies this table.
    ''' </summary>
    Private Function TabelleErstellen() As System.Data.DataTable
        Dim dataTableBenutzer As New DataTable
        Dim BenutzerIDColumn As DataColumn
        Dim htmlColumn As DataColumn
        Dim RowIndexColumn As DataColumn
        Dim htmlDeleteColumn As DataColumn
        Dim DeleteColumn As DataColumn

        ' Create BenutzerID column.
        BenutzerIDColumn = New DataColumn("BenutzerID", System.Type.GetType("System.String"))
        BenutzerIDColumn.Caption = "BenutzerID"
        dataTableBenutzer.Columns.Add(BenutzerIDColumn)

        ' Create HTML column.
        htmlColumn = New DataColumn("HTML", System.Type.GetType("System.String"))
        htmlColumn.Caption = "HTML"
        dataTableBenutzer.Columns.Add(htmlColumn)

        ' Create RowIndex column.
        RowIndexColumn = New DataColumn("BID", System.Type.GetType("System.Int32"))
        RowIndexColumn.Caption = "BID"
        dataTableBenutzer.Columns.Add(RowIndexColumn)

        ' Create HTMLDelete.
        htmlDeleteColumn = New DataColumn("HTMLDelete", System.Type.GetType("System.String"))
        htmlDeleteColumn.Caption = "HTMLDelete"
        dataTableBenutzer.Columns.Add(htmlDeleteColumn)

        ' Create Delete flag.
        DeleteColumn = New DataColumn("Delete", System.Type.GetType("System.Int32"))
        DeleteColumn.Caption = "Delete"
        dataTableBenutzer.Columns.Add(DeleteColumn)

        ' TableName
        dataTableBenutzer.TableName = "ExportBenutzer"

        Return dataTableBenutzer

    End Function

    ''' <summary>
    ''' Checks run in this order: password, at least one user ID, then consent when an object is
    ''' held with read rights only. The first failure throws, and its message is shown through the
    ''' catch blocks below.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try

            ' The message is cleared first, so a successful export shows no message left over from
            ' an earlier attempt.
            Me.lblMeldung.Text = ""

            Me.PWDPruefen()
            Me.BenutzerPruefen()
            If Me.exportOhneBesitzrecht And Not Me.cbExportSensibleDaten.Checked Then
                Throw New Hilfsklassen.clsMeltenorException("MZustimmungBesitzerFehlt")
            End If

            ' The password typed by the user becomes the encryption key of the export file.
            Me.DatenInDataSet(txtPWD1.Text)
            LinkExportdatei.NavigateUrl = "../../export/" & sm.Export.ExportFileName
            pnlDownload.Visible = True
            UcKontextHilfe1.Visible = False
            pnlformular.Visible = False

        Catch ex As Hilfsklassen.clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Gathers each non-null object list into DSexport, then adds a copy of the user table and
    ''' serializes everything. PWD is passed to clsCrypto as the key.
    ''' </summary>
    Private Sub DatenInDataSet(ByVal PWD As String)
        DSexport.Namespace = "NORNETIA"

        If Not sm.ObjektWaehlen.Firmenliste Is Nothing Then
            sm.Benutzer.DB.fillDataSetExport(sm.ObjektWaehlen.Firmenliste.Liste, DSexport)
        End If
        If Not sm.ObjektWaehlen.KlientenListe Is Nothing Then
            sm.Benutzer.DB.fillDataSetExport(sm.ObjektWaehlen.KlientenListe.Liste, DSexport)
        End If
        If Not sm.ObjektWaehlen.AnforderungenListe Is Nothing Then
            sm.Benutzer.DB.fillDataSetExport(sm.ObjektWaehlen.AnforderungenListe.Liste, DSexport)
        End If
        If Not sm.ObjektWaehlen.FaehigkeitenListe Is Nothing Then
            sm.Benutzer.DB.fillDataSetExport(sm.ObjektWaehlen.FaehigkeitenListe.Liste, DSexport)
        End If
        If Not sm.ObjektWaehlen.VergleicheListe Is Nothing Then
            sm.Benutzer.DB.fillDataSetExport(sm.ObjektWaehlen.VergleicheListe.Liste, DSexport)
        End If

        '**** Löschen der nicht benötigten Spalten
        Dim tabelleBenutzer As DataTable = sm.Export.DataTableBenutzer.Copy()
        tabelleBenutzer.Columns.Remove("BID")
        tabelleBenutzer.Columns.Remove("HTML")
        tabelleBenutzer.Columns.Remove("HTMLDelete")
        tabelleBenutzer.Columns.Remove("Delete")

        '*** hinzufügen der Benutzertabelle
        DSexport.Tables.Add(tabelleBenutzer)

        'Neu 20031202
        '*** setzen der TeilnehmerfirmenIDs auf 0,
        '*** wenn ein Beispielprofilvorschlag exportiert wird
        If sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTBeispielprofilVorschlag Then
            Dim rowAnforderung As System.Data.DataRow
            For Each rowAnforderung In Me.DSexport.Tables("Anforderungen").Rows
                rowAnforderung.Item("FIID") = 0
            Next
        End If

        '*** Verschlüsselung der Daten hinzufügen
        Dim dsStream As New System.IO.MemoryStream
        ' Encoding.Unicode writes UTF-16, and WriteSchema puts the table schema inline, so the XML
        ' carries its own structure.
        Dim XMLTextWriter As New System.Xml.XmlTextWriter(dsStream, System.Text.Encoding.Unicode)
        XMLTextWriter.Formatting = System.Xml.Formatting.Indented
        DSexport.WriteXml(XMLTextWriter, System.Data.XmlWriteMode.WriteSchema)
        Dim crypto As Hilfsklassen.clsCrypto
        Dim cryptedStream As New System.IO.MemoryStream
        crypto = New Hilfsklassen.clsCrypto()
        crypto.Pwd = PWD
        crypto.verschluesseln(dsStream, cryptedStream)

        '*** Speicherung nach Hinten verschoben
        Me.saveStream(cryptedStream)

    End Sub

    ''' <summary>
    ''' The file name combines the current date as yyyyMMdd with the session ID, which keeps files
    ''' from different sessions apart. The session's previous file is deleted first.
    ''' </summary>
    Private Sub saveStream(ByVal cryptedStream As IO.MemoryStream)
        Dim ExportFileName As String = "Export-" & Format(Now(), "yyyyMMdd") & "-" & Session.SessionID & ".meltenor"
        Dim ExportFileNamePath As String = Me.Page.MapPath("../../export/" & ExportFileName)
        Dim CStream As IO.FileStream
        Dim ByteArray() As Byte
        Dim FileLength As Long
        Dim ReadCount As Integer
        Dim AnzahlGelesen As Integer
        Dim ex As Exception

        'letzte Datei löschen
        If sm.Export.ExportFileNamePath <> "" Then
            If IO.File.Exists(sm.Export.ExportFileNamePath) Then
                IO.File.Delete(sm.Export.ExportFileNamePath)
            End If
        End If

        CStream = New IO.FileStream(ExportFileNamePath, IO.FileMode.Create, IO.FileAccess.Write)

        CStream.Seek(0, IO.SeekOrigin.Begin)
        Try
            AnzahlGelesen = 0
            ' ReDim(1000) makes a 1001-byte array, but at most 1000 bytes are read per pass, so a
            ' 2500-byte stream is copied as 1000, 1000 and 500.
            ReDim ByteArray(1000)
            FileLength = cryptedStream.Length

            While AnzahlGelesen < FileLength
                ReadCount = cryptedStream.Read(ByteArray, 0, 1000)
                CStream.Write(ByteArray, 0, ReadCount)
                AnzahlGelesen = AnzahlGelesen + ReadCount
            End While
            CStream.Flush()
            CStream.Seek(0, IO.SeekOrigin.Begin)
            CStream.Close()
            ' The name and path are stored only after the file is fully written. The download link
            ' and the next delete therefore never point at a partial file.
            sm.Export.ExportFileName = ExportFileName
            sm.Export.ExportFileNamePath = ExportFileNamePath
        Catch ex
            CStream.Close()
            If IO.File.Exists(ExportFileNamePath) Then
                IO.File.Delete(ExportFileNamePath)
            End If
            Throw
        Finally
            CStream.Close()
        End Try
    End Sub

    '****************************
    '*** Speicherung im Stream
    Private Sub saveStream2(ByVal saveStream As IO.MemoryStream)
        Dim lngStreamSize As Long
        Dim bytArrayStream() As Byte

        lngStreamSize = saveStream.Length()
        ' Upper bound length-1 makes the array exactly the stream's length.
        ReDim bytArrayStream(lngStreamSize - 1)
        saveStream.Seek(0, IO.SeekOrigin.Begin)
        saveStream.Read(bytArrayStream, 0, CInt(lngStreamSize))
        saveStream.Close()

        Response.ClearContent()
        Response.ContentType = "application/nornetia"
        Response.BinaryWrite(bytArrayStream)
        Response.Flush()
        Response.End()

    End Sub

    ''' <summary>
    ''' Order matters for the message shown. Mismatch is checked first, so both fields empty are
    ''' equal and give FMKennwortFehlt. Matching "abc" in both fields passes the first two checks
    ''' and fails the 8-character minimum.
    ''' </summary>
    Private Sub PWDPruefen()

        If txtPWD1.Text <> txtPWD2.Text Then
            Throw New Hilfsklassen.clsMeltenorException("FMKennwortbestaetigungfehlgeschlagen")
        End If

        If txtPWD1.Text = "" Or txtPWD2.Text = "" Then
            Throw New Hilfsklassen.clsMeltenorException("FMKennwortFehlt")
        End If

        If txtPWD1.Text.Length < 8 Then
            Throw New Hilfsklassen.clsMeltenorException("FMKennwortMussMindestensAus8ZeichenBestehen")
        End If

    End Sub

    ''' <summary>
    ''' Each row is ANDed into the flag, so it stays True only if every BenutzerID is DBNull. For
    ''' example, [null, "x", null] gives False and passes, while an empty table keeps True and
    ''' throws.
    ''' </summary>
    Private Sub BenutzerPruefen()
        Dim lastRowEmpty As Boolean

        lastRowEmpty = True

        Dim row As System.Data.DataRow
        For Each row In sm.Export.DataTableBenutzer.Rows
            lastRowEmpty = IsDBNull(row.Item("BenutzerID")) And lastRowEmpty
        Next
        If lastRowEmpty Then
            Throw New Hilfsklassen.clsMeltenorException("MBitteMindestensEineBenutzerIDAngeben")
        End If
    End Sub
    ''' <summary>
    ''' Returns to the object selection page.
    ''' </summary>
    Private Sub btnZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueck.Click
        Response.Redirect("objektWaehlen.aspx")
    End Sub

#End Region

End Class
