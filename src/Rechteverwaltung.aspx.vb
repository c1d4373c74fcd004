Imports System.Web.UI.WebControls

''' <summary>
''' Page for viewing and editing the user rights on one object or on a selection of objects. The
''' object's owner can also hand ownership to another user, after a confirmation step.
''' </summary>
Public Class Rechteverwaltung
    Inherits clsMeltenorPage

    ''' <summary>
    ''' Reloaded by bindData on every request. The same instance is stored in
    ''' sm.Rechteverwaltung.Rechteverwaltung, so changes made through the session reference are
    ''' included when rv is saved in speichern and btnJa_Click.
    ''' </summary>
    Private rv As Hilfsklassen.clsRechteverwaltung
    Private tblPrintableRechte As DataTable
    Private URLOpener As String
    Private NewBID As Integer
    Private Const kNewBesitzerCom As String = "NewBesitzerID"

    Protected genericbody As System.Web.UI.HtmlControls.HtmlGenericControl

    'Hinweis: Die folgende Prozedurdeklaration ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten der Prozedur mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.ID = "Lan__Rechteverwaltung"
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich
        'Nicht mit dem Code-Editor bearbeiten.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load runs before postback click handlers, so bindData has already loaded rv and the grid by
    ''' the time speichern or btnJa_Click run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then

            ' The referer is taken only when it names another page. Reloads and posts from this
            ' page therefore keep the return target that back() and btnJa_Click redirect to.
            If Hilfsklassen.clsUtilites.extractSeiteName(Request.ServerVariables.Item("HTTP_REFERER")) <> myName Then
                ' Muss auf jeden Fall als erstes aufgerufen werden, da auf der Targetpage die Session anschalten kann 
                sm.referer = CStr(Request.ServerVariables.Item("HTTP_REFERER"))

            End If
        Else
            Dim key As String

            ' The transfer buttons are plain HTML submit inputs written by TabelleVorbereiten, not
            ' server controls, so they are found by their posted key. Example: key
            ' "btnuebergabe17" has length 14, its first 12 characters upper-cased match, and
            ' Right(key, 2) passes "17".
            For Each key In Request.Form.Keys
                If Left(key, 12).ToUpper = "BTNUEBERGABE" Then
                    Besitzuebergabe(Right(key, Len(key) - 12))
                End If
            Next
        End If

        sm.validateMe(Me)
        Me.Hintergrundfarbe()
        ' Rebinding on every request rebuilds the grid and replaces the rights object in the
        ' session with a fresh one from the database.
        Me.bindData()

    End Sub

#Region "Windows Form Designer generated code"
    Protected WithEvents btnAenderungenUebernehmen As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueck As System.Web.UI.WebControls.Button
    Protected WithEvents btnAenderungenUebernehmen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueck_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnNein As System.Web.UI.WebControls.Button
    Protected WithEvents lblFehlermeldung As System.Web.UI.WebControls.Label
    Protected WithEvents grdAktuelleRechte As waiGrid
    Protected WithEvents Radio1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio3 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio4 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents pnlSicherheitsAbfrage As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlRechte As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlallgAngaben As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__Keine As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Lesen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Loeschen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Schreiben As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__RechteAngeben As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__BesitzUebergeben As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__HinweisRechteuebergabe As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
    Protected WithEvents llblAllgAngaben As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblAllgAngaben As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Rechteverwaltung As System.Web.UI.WebControls.Label

#End Region


    ''' <summary>
    ''' Sets the CSS class of the body element from the object type. Firma shares "anforderung" and
    ''' Klient shares "faehigkeit". A type not listed leaves the body without a class.
    ''' </summary>
    Private Sub Hintergrundfarbe()

        Select Case sm.Rechteverwaltung.ObjektTyp

            Case meltenorObjektTyp.meltenorOTAnforderung
                genericbody.Attributes.Add("class", "anforderung")
            Case meltenorObjektTyp.meltenorOTFaehigkeit
                genericbody.Attributes.Add("class", "faehigkeit")
            Case meltenorObjektTyp.meltenorOTFirma
                genericbody.Attributes.Add("class", "anforderung")
            Case meltenorObjektTyp.meltenorOTKlient
                genericbody.Attributes.Add("class", "faehigkeit")
            Case meltenorObjektTyp.meltenorOTVergleich
                genericbody.Attributes.Add("class", "vergleich")
            Case meltenorObjektTyp.meltenorOTKombination
                genericbody.Attributes.Add("class", "system")
        End Select


    End Sub

    ''' <summary>
    ''' Loads the rights for the current object or ID list and caches them in the session. It turns
    ''' the table into HTML cells and binds the grid, hides the save buttons for non-owners, then
    ''' sets up the columns and the heading.
    ''' </summary>
    Private Sub bindData()
        Dim tblPrintableRechte As New DataTable

        ' For a combination the rights cover several selected objects, so the ID list is taken
        ' from the current selection each time.
        If sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTKombination Then
            sm.Rechteverwaltung.IDListe = sm.ObjektWaehlen.ListeAuswahl()
        End If

        rv = sm.Benutzer.DB.getRechtverwaltung(sm.Benutzer.BID, sm.Rechteverwaltung.ID, sm.Rechteverwaltung.IDListe)
        sm.Rechteverwaltung.Rechteverwaltung = rv
        tblPrintableRechte = rv.RechteTable

        TabelleVorbereiten(tblPrintableRechte)

        grdAktuelleRechte.datasource = tblPrintableRechte
        grdAktuelleRechte.DataBind()

        ' Wenn man nicht Besitzer ist, die Buttons verbergen!
        If clsBaseDbObject.isBesitzer(sm.Rechteverwaltung.Rechteverwaltung.getRecht(sm.Benutzer.BID)) = False Then
            btnAenderungenUebernehmen.Visible = False
            btnAenderungenUebernehmen_2.Visible = False
        End If

        formatGrid()
        fillAllgAngaben()
    End Sub

    ''' <summary>
    ''' The grid has a user-name column at 40% plus five columns R0 to R4. R0 to R3 get 10% each and
    ''' R4 is left unsized, taking the rest. Their header texts come from GetRechtText.
    ''' </summary>
    Private Sub formatGrid()
        Dim newColumn As BoundColumn
        Dim k As Integer


        grdAktuelleRechte.alternatingitemstyle.CssClass = "high"
        grdAktuelleRechte.ItemStyle.CssClass = "low"
        grdAktuelleRechte.HeaderStyle.CssClass = "title"

        grdAktuelleRechte.columns.Clear()

        newColumn = New BoundColumn

        newColumn.DataField = "Benutzer"
        newColumn.HeaderText = ""
        newColumn.HeaderStyle.Wrap = False
        newColumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
        newColumn.HeaderStyle.Width = Unit.Percentage(40)
        newColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        grdAktuelleRechte.columns.Add(newColumn)

        ' k follows the rights codes used by GetRechtText, from 0 for none to 4 for owner.
        For k = 0 To 4
            newColumn = New BoundColumn

            newColumn.DataField = "R" & (k).ToString
            newColumn.HeaderText = GetRechtText(k)
            newColumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            newColumn.HeaderStyle.Wrap = False
            newColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            If k < 4 Then
                newColumn.HeaderStyle.Width = Unit.Percentage(10)
            End If
            grdAktuelleRechte.columns.Add(newColumn)
        Next

    End Sub

    ''' <summary>
    ''' Requires the columns "BID" and "Recht" in inTable. It adds five string columns R0 to R4 and
    ''' fills them with raw HTML. R0 to R3 get one radio button per right, and R4 gets either a
    ''' transfer button or a disabled owner radio.
    ''' </summary>
    Private Sub TabelleVorbereiten(ByRef inTable As DataTable)
        Dim currentRow As DataRow
        Dim cellContent As String
        Dim k As Integer
        Dim newCol As DataColumn

        For k = 0 To 4
            newCol = inTable.Columns.Add
            newCol.ColumnName = "R" & k.ToString
            newCol.DataType = System.Type.GetType("System.String")
            newCol = Nothing
        Next

        For Each currentRow In inTable.Rows
            For k = 0 To 3
                ' Naming the radios rdBID plus the BID groups the four buttons of one user, so
                ' each row posts at most one value; speichern reads the BID back from this name.
                ' The radio whose index equals the stored right is checked, for example Recht 2
                ' checks the button in R2.
                cellContent = "<input type=""radio"" name=""rdBID" & currentRow.Item("BID").ToString & """"
                If k = CInt(currentRow.Item("Recht")) Then
                    cellContent &= " CHECKED "
                End If

                ' Every radio is disabled when the loaded rights object is not at owner level. For
                ' owners, only the owner's own row is disabled. Browsers do not post disabled
                ' inputs, so speichern sees only the rows that can be edited.
                If clsBaseDbObject.isBesitzer(sm.Rechteverwaltung.Rechteverwaltung.Recht) = False Then
                    cellContent &= " disabled"
                Else
                    If clsBaseDbObject.isBesitzer(sm.Rechteverwaltung.Rechteverwaltung.getRecht(CInt(currentRow.Item("BID")))) Then
                        cellContent &= " disabled"
                    End If
                End If

                cellContent &= " value=""" & k.tostring & """>"

                currentRow.Item("R" & k.ToString) = cellContent
            Next

            ' When the inner loop ends, k is 4, so "R" & k addresses the R4 column here.
            If clsBaseDbObject.isBesitzer(sm.Rechteverwaltung.Rechteverwaltung.getRecht(sm.Benutzer.BID)) Then

                ' An owner sees a transfer button in every other user's row and an empty cell in
                ' their own. The name btnuebergabe plus the BID is what Page_Load looks for.
                If CInt(currentRow.Item("BID")) <> sm.Benutzer.BID Then
                    cellContent = "<input type='submit' name='btnuebergabe" & currentRow.Item("BID").ToString & "'"

                    cellContent = cellContent & " value='" & rm.getMeldung("MBesitzUebergeben", True, Nothing) & "'>"
                    currentRow.Item("R" & k.ToString) = cellContent
                Else
                    currentRow.Item("R" & k.ToString) = ""
                End If

            Else
                ' Non-owners get a disabled radio in R4 instead, checked only in the owner's row,
                ' so they can see who owns the object.
                cellContent = "<input type=""radio"" name='rdBID" & currentRow.Item("BID").ToString & "'"
                If clsBaseDbObject.isBesitzer(sm.Rechteverwaltung.Rechteverwaltung.getRecht(CInt(currentRow.Item("BID")))) Then
                    cellContent &= " checked"
                End If
                cellContent &= " disabled"
                cellContent = cellContent & " value='" & ObjektRecht.orBESITZER.ToString & "'>"
                currentRow.Item("R" & k.ToString) = cellContent

            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the localized header text for rights codes 0 to 4; any other value returns Nothing.
    ''' </summary>
    Private Function GetRechtText(ByVal recht As Integer) As String
        Select Case recht
            Case 0
                Return rm.getMeldung("MRECHTKEIN", True, Nothing)
            Case 1
                Return rm.getMeldung("MRECHTLESEN", True, Nothing)
            Case 2
                Return rm.getMeldung("MRECHTSCHREIBEN", True, Nothing)
            Case 3
                Return rm.getMeldung("MRECHTLOESCHEN", True, Nothing)
            Case 4
                Return rm.getMeldung("MRECHTBESITZER", True, Nothing)
        End Select
    End Function

    ''' <summary>
    ''' Builds the heading from a type label and the object's display name, HTML-encoded. For a
    ''' single object it first sets SelectedID on the matching session list, so SelectedItem is that
    ''' object; btnJa_Click later reads the same SelectedItem. A combination shows the number of
    ''' selected objects instead.
    ''' </summary>
    Private Sub fillAllgAngaben()
        Dim Anzeige As String
        Dim ObjektTypBez As String
        Dim anzahl As Integer

        Select Case sm.Rechteverwaltung.ObjektTyp
            Case meltenorObjektTyp.meltenorOTAnforderung
                ObjektTypBez = rm.getMeldung("MAnforderung", True, Nothing)
                sm.AnforderungenListe.SelectedID = sm.Rechteverwaltung.ID
                Anzeige = Server.HtmlEncode(sm.AnforderungenListe.SelectedItem.Anzeige)
            Case meltenorObjektTyp.meltenorOTFaehigkeit
                ObjektTypBez = rm.getMeldung("MFaehigkeit", True, Nothing)
                sm.FaehigkeitenListe.SelectedID = sm.Rechteverwaltung.ID
                Anzeige = Server.HtmlEncode(sm.FaehigkeitenListe.SelectedItem.Anzeige)
            Case meltenorObjektTyp.meltenorOTFirma
                ObjektTypBez = rm.getMeldung("MFirma", True, Nothing)
                sm.FirmenListe.SelectedID = sm.Rechteverwaltung.ID
                Anzeige = Server.HtmlEncode(sm.FirmenListe.SelectedItem.Anzeige)
            Case meltenorObjektTyp.meltenorOTKlient
                ObjektTypBez = rm.getMeldung("MKlient", True, Nothing)
                sm.KlientenListe.SelectedID = sm.Rechteverwaltung.ID
                Anzeige = Server.HtmlEncode(sm.KlientenListe.SelectedItem.Anzeige)
            Case meltenorObjektTyp.meltenorOTVergleich
                ObjektTypBez = rm.getMeldung("MVergleich", True, Nothing)
                sm.VergleichListe.SelectedID = sm.Rechteverwaltung.ID
                Anzeige = Server.HtmlEncode(sm.VergleichListe.SelectedItem.Anzeige)

            Case meltenorObjektTyp.meltenorOTKombination
                ObjektTypBez = ""
                anzahl = sm.ObjektWaehlen.AnzahlAuswahl()
                Anzeige = rm.getMeldung("MAnzahlObjekteFuerRechte", anzahl.ToString, True)
        End Select

        lblAllgAngaben.Text = "<h2>" & ObjektTypBez & " " & Anzeige & "</h2>"
    End Sub

    ''' <summary>
    ''' Puts the target BID into btnJa's CommandArgument, which the button keeps in its view state
    ''' across the next postback. It then swaps the rights panel for the confirmation panel.
    ''' </summary>
    Private Sub Besitzuebergabe(ByVal Bid As String)

        btnJa.CommandName = "BID"
        btnJa.CommandArgument = Bid

        pnlSicherheitsAbfrage.Enabled = True
        pnlSicherheitsAbfrage.Visible = True
        pnlRechte.Visible = False
        pnlRechte.Enabled = False

    End Sub


    Private Sub btnAenderungenUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAenderungenUebernehmen.Click
        speichern()
    End Sub

    ''' <summary>
    ''' For each posted radio group rdBID plus a BID, setRecht is called only when the posted value
    ''' differs from the current right, then rv is saved. Example: key "rdBID17" with value "1"
    ''' while user 17 holds 2 gives setRecht(17, 1).
    ''' </summary>
    Private Sub speichern()
        Dim key As String
        Dim BID As Integer

        For Each key In Request.Form.Keys
            If CStr(key).IndexOf("rdBID") >= 0 Then
                BID = CInt(CStr(key).Replace("rdBID", ""))
                If sm.Rechteverwaltung.Rechteverwaltung.getRecht(BID) <> CInt(Request.Form(key)) Then
                    sm.Rechteverwaltung.Rechteverwaltung.setRecht(BID, CInt(Request.Form(key)))
                End If
            End If
        Next

        If sm.Benutzer.DB.saveRechtverwaltung(rv) Then
            lblFehlermeldung.Text = rm.getMeldung("MAenderungenwurdengespeichert", True, Nothing)

            ' With ID -1 nothing is reloaded. The grid and the save and second back buttons are
            ' hidden, leaving the message and btnZurueck.
            If sm.Rechteverwaltung.ID <> -1 Then
                ' The cached rights are cleared and bindData reads the saved state back from the
                ' database.
                sm.Rechteverwaltung.Rechteverwaltung = Nothing
                bindData()
            Else
                sm.Rechteverwaltung.Rechteverwaltung = Nothing
                grdAktuelleRechte.Visible = False
                btnAenderungenUebernehmen.Visible = False
                btnAenderungenUebernehmen_2.Visible = False
                btnZurueck_2.Visible = False
            End If

        Else
            lblFehlermeldung.Text = rm.getMeldung("FMAenderungenKonntenNichtGespeichertWerden", True, Nothing)
            ' Fehlermeldung anzeigen
        End If
    End Sub

    ''' <summary>
    ''' Confirms the ownership transfer to the BID stored by Besitzuebergabe. It calls
    ''' changeBesitzer and saves. On success it updates the cached rights in the session lists,
    ''' clears the cached rights object and returns to the stored referer; on failure it shows an
    ''' error and stays on the page.
    ''' </summary>
    Private Sub btnJa_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs) Handles btnJa.Command
        Dim NewBID As Integer
        Dim aktObj As clsBaseDbObject
        Dim newRecht As ObjektRecht
        ' The value posted by the radio group rgrpNeuesRecht is passed to changeBesitzer together
        ' with the new owner's BID.
        newRecht = CInt(Request("rgrpNeuesRecht"))
        NewBID = e.CommandArgument
        sm.Rechteverwaltung.Rechteverwaltung.changeBesitzer(NewBID, newRecht)
        If sm.Benutzer.DB.saveRechtverwaltung(rv) = False Then
            lblFehlermeldung.Text = rm.getMeldung("FMBesitzKonnteNichtUebergebenWerden", True, Nothing)
        Else
            ' An empty ridListe means a single object. Only the Rechte of the object selected in
            ' its list, positioned by fillAllgAngaben, are set from rv.Recht. Otherwise all five
            ' session lists are reloaded through aktualisieren.
            If rv.ridListe = "" Then
                Select Case sm.Rechteverwaltung.ObjektTyp
                    Case meltenorObjektTyp.meltenorOTAnforderung
                        aktObj = sm.AnforderungenListe.SelectedItem
                    Case meltenorObjektTyp.meltenorOTFaehigkeit
                        aktObj = sm.FaehigkeitenListe.SelectedItem
                    Case meltenorObjektTyp.meltenorOTFirma
                        aktObj = sm.FirmenListe.SelectedItem
                    Case meltenorObjektTyp.meltenorOTKlient
                        aktObj = sm.KlientenListe.SelectedItem
                    Case meltenorObjektTyp.meltenorOTVergleich
                        aktObj = sm.VergleichListe.SelectedItem
                End Select
                aktObj.Rechte = rv.Recht
            Else
                sm.FirmenListe.aktualisieren()
                sm.KlientenListe.aktualisieren()
                sm.FaehigkeitenListe.aktualisieren()
                sm.AnforderungenListe.aktualisieren()
                sm.VergleichListe.aktualisieren()
            End If
            sm.Rechteverwaltung.Rechteverwaltung = Nothing 'Aktualisieren
            Response.Redirect(sm.referer)
        End If

    End Sub

    ''' <summary>
    ''' Redirecting to this page makes a fresh GET that shows the rights panel again. Because the
    ''' referer is then this page, sm.referer keeps its earlier target.
    ''' </summary>
    Private Sub btnNein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNein.Click
        sm.Rechteverwaltung.Rechteverwaltung = Nothing 'Aktualisieren
        Response.Redirect("Rechteverwaltung.aspx")
    End Sub

    Private Sub btnZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueck.Click
        back()
    End Sub

    ''' <summary>
    ''' Drops the cached rights and returns to the referer stored on the first load.
    ''' </summary>
    Private Sub back()
        sm.Rechteverwaltung.Rechteverwaltung = Nothing 'Aktualisieren
        Response.Redirect(sm.referer)
    End Sub

    ''' <summary>
    ''' Same action as btnAenderungenUebernehmen, which bindData hides together with this button for
    ''' non-owners.
    ''' </summary>
    Private Sub btnAenderungenUebernehmen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAenderungenUebernehmen_2.Click
        speichern()
    End Sub

    Private Sub btnZurueck_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueck_2.Click
        back()
    End Sub
End Class
