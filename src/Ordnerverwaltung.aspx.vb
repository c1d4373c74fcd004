' Manages a user's folder tree of profile entries on a web page. Page_Load loads or reuses a
' clsOrdnerstruktur kept in sm.Ordnerverwaltung, and OrdnerstrukturAnzeigen applies query-string
' commands to it and renders it as HTML. Button handlers switch panels for renaming, creating,
' removing, copying and moving elements, and the matching Do handlers call the tree's validation
' and change methods before rendering it again. The tree persists between requests in
' sm.Ordnerverwaltung and is written through saveOrdner only when a first request carries a menu
' parameter. The profile-type buttons redirect to objektWaehlen.aspx, and insertProfiles, run by
' the CMDAddElements command, adds the entries flagged in the lists under sm.ObjektWaehlen.
Option Strict On
Option Explicit On 

Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Ordnerverwaltung
    Inherits clsMeltenorPage

    ''' <summary>
    ''' Reassigned on every Page_Load from sm.Ordnerverwaltung.Ordnerverwaltung, so it refers to the
    ''' same tree object across requests and changes made through it persist without a reload.
    ''' </summary>
    Private os As clsOrdnerstruktur
#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer benötigt diesen Methodenaufruf.
        'Geben Sie keinen Code mit dem Code-Editor tei ein.
        InitializeComponent()


    End Sub

#End Region

#Region "Deklarationen"
    Protected WithEvents btnAbortCreateFolder As System.Web.UI.WebControls.Button
    Protected WithEvents btnCreateTree As System.Web.UI.WebControls.Button
    Protected WithEvents btnRenameElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnDoRename As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbortRename As System.Web.UI.WebControls.Button
    Protected WithEvents btnDoCreateFolder As System.Web.UI.WebControls.Button
    Protected WithEvents btnRemoveElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnDoRemove As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbortRemove As System.Web.UI.WebControls.Button
    Protected WithEvents btnAddItem As System.Web.UI.WebControls.Button
    Protected WithEvents btnDoCopyElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbortCopyElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnCopyElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnDoMoveElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbortMoveElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnMoveElement As System.Web.UI.WebControls.Button
    Protected WithEvents btnFirmen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAnforderungsprofile As System.Web.UI.WebControls.Button
    Protected WithEvents btnVergleiche As System.Web.UI.WebControls.Button
    Protected WithEvents btnKlienten As System.Web.UI.WebControls.Button
    Protected WithEvents btnFaehigkeitsprofile As System.Web.UI.WebControls.Button
    Protected WithEvents btnKombination As System.Web.UI.WebControls.Button
    Protected WithEvents lblSelectedElement As System.Web.UI.WebControls.Label
    Protected WithEvents pnlEinfuegen As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlOrdner As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlOrdnerEinfuegen As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlRemoveElement As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlCopyElement As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlMoveElement As System.Web.UI.WebControls.Panel
    Protected WithEvents lblRenameError As System.Web.UI.WebControls.Label
    Protected WithEvents lblOrdnerText As System.Web.UI.WebControls.Label
    Protected WithEvents lblCreateFolderError As System.Web.UI.WebControls.Label
    Protected WithEvents lblMoveError As System.Web.UI.WebControls.Label
    Protected WithEvents lblCopyError As System.Web.UI.WebControls.Label
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__HinweistextUmbenennen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__HinweisKopieren As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__EinfuegenHinweis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__TextMoveElement As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__PersoenlicheOrdner As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__RemoveHinweis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__ElementEinfuegen As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtNewName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFolderName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstMoveTarget As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstCopyTarget As System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlUmbenennen As System.Web.UI.WebControls.Panel
#End Region

#Region "eigene Methoden"
#Region "Page Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.abbruchStack.clear()
        sm.abbruchStack.push(Me)

        ' Cleared on every request. OrdnerstrukturAnzeigen refills the selection label when
        ' something is selected, and lblMeldung only gets text from a caught clsMeltenorException.
        lblSelectedElement.Text = ""
        lblMeldung.Text = ""

        If Not IsPostBack Then
            sm.referer = Request.ServerVariables("HTTP_REFERER")
            If sm.Ordnerverwaltung IsNot Nothing Then
                ' On a first request with a non-empty menu parameter, the kept tree is saved
                ' through saveOrdner and discarded, so the block below builds a fresh one from
                ' getOrdner. Without that parameter the existing in-memory tree is reused unsaved.
                If Request("menu") <> "" Then
                    sm.Benutzer.DB.saveOrdner(sm.Ordnerverwaltung.Ordnerverwaltung.saveElements)
                    sm.Ordnerverwaltung = Nothing
                End If
            End If
        End If

        sm.validateMe(Me)

        ' Runs only when no tree is kept. The tree is built from the stored folders and the page
        ' name from getSeiteName, and it is sorted once here, at creation.
        If sm.Ordnerverwaltung Is Nothing Then
            sm.Ordnerverwaltung = New Hilfsklassen.clsSOrdnerverwaltung
            sm.Ordnerverwaltung.Ordnerverwaltung = New clsOrdnerstruktur(sm.Benutzer.DB.getOrdner, Hilfsklassen.clsUtilites.getSeiteName(Me))

            sm.Ordnerverwaltung.Ordnerverwaltung.sort()
        End If

        os = sm.Ordnerverwaltung.Ordnerverwaltung

        ' The CSS class names are reassigned on every request, before any rendering, so
        ' printStruktur sees them on a freshly built tree too.
        os.CSSClass = "TreeView"
        os.CSSClassRow = "Row"
        os.CSSClassSelectedElement = "Selected"
        os.CSSClassAlternateSelected = "AlternateSelected"
        ' Hidden on every request. Only btnAddItem_Click, which runs after Page_Load, shows it
        ' again, and then only for that one response.
        pnlEinfuegen.Visible = False

        If IsPostBack Then
            'Richtige Befehle dem Objekt Weitergesenden
            If Request("txtNewName") <> "" And Request("btnDoRename") = "" And Request("btnAbortRename") = "" Then ' Bei WindowsRename waehren Eingabe in Textbox
                ' Both button values must be empty. btnDoRename_Click also calls doRename after
                ' Page_Load, so without this test a button submit would rename twice.
                doRename()
            End If
            If Request("txtFolderName") <> "" And Request("btnDoCreateFolder") = "" And Request("btnAbortCreateFolder") = "" Then 'Bei Folder erstellen waehrend Eingabe in Textbox
                ' Same guard as the rename path above, so a btnDoCreateFolder submit does not
                ' create the folder twice.
                doCreateFolder()
            End If
        End If

        ' Renders on every request. Handlers that change the tree later in the page cycle call
        ' this again, and that call replaces the rendered control.
        OrdnerstrukturAnzeigen()

    End Sub
#End Region

#Region "Anzeige Methoden"
    ''' <summary>
    ''' Applies each query-string command to the tree in key order. The Finally block then refreshes
    ''' the selection label, the buttons and the tree HTML, even when a command throws. Only
    ''' clsMeltenorException is caught and shown. A non-numeric value makes CInt throw
    ''' InvalidCastException, which still runs Finally and then propagates. The query string is read
    ''' again on every call, so a second call in the same request applies the same URL commands once
    ''' more.
    ''' </summary>
    Private Sub OrdnerstrukturAnzeigen()
        Dim strKey As String
        Dim tE As clsTreeElement

        Try
            For Each strKey In Request.QueryString
                Select Case strKey
                    Case "CMDOpenTree"
                        os.openTree(CInt(Request(strKey)))
                    Case "CMDCloseTree"
                        os.closeTree(CInt(Request(strKey)))
                    Case "CMDSelectElement"
                        os.selectElement(CInt(Request(strKey)))
                    Case "CMDGoToElement"
                        ' On success setSelectIDFlag calls Response.Redirect, which ends the
                        ' response by aborting the thread. The clsMeltenorException catch does not
                        ' handle that abort, but Finally still runs before it propagates.
                        setSelectIDFlag(CInt(Request(strKey)), Request("Typ"))
                    Case "CMDAddElements"
                        ' Only the presence of this key matters. Its value is not read.
                        insertProfiles()
                End Select
            Next
        Catch im As Hilfsklassen.clsMeltenorException
            lblMeldung.Visible = True
            lblMeldung.Text = rm.getMeldung(im)
        Finally
            ' Read in Finally so the label reflects any selection made by CMDSelectElement above.
            tE = os.SelectedElement

            If Not IsNothing(tE) Then
                ' Bezeichnung is HTML-encoded with strToHTML. The markup from getObjectImage is
                ' inserted unchanged.
                lblSelectedElement.Text = "<br>" & _
                                        rm.getMeldung("MAuswahl") & _
                                        ": " & _
                                        tE.getObjectImage & _
                                        " " & _
                                        Hilfsklassen.clsConverter.strToHTML(tE.Bezeichnung) & _
                                        "<br>"
            End If
            ButtonAnzeigen()

            ' Cleared before adding, so repeated calls within one request leave a single rendering
            ' of the tree.
            pnlOrdnerInhalt.Controls.Clear()
            pnlOrdnerInhalt.Controls.Add(New LiteralControl(os.printStruktur))
        End Try
    End Sub

#Region "Buttonvisible"
    ''' <summary>
    ''' There are three cases. With nothing selected, all six action buttons are disabled. A folder
    ''' (Typ "O" after trimming) with VaterOSID 0 cannot be removed, copied or moved. Any element
    ''' that is not a folder hides rename, create and add. A folder with a non-zero VaterOSID falls
    ''' through all branches and leaves the buttons unchanged.
    ''' </summary>
    Private Sub ButtonAnzeigen()
        If Not os.isSelected Then
            'Buttons nicht aktiv
            btnCreateTree.Enabled = False
            btnRenameElement.Enabled = False
            btnRemoveElement.Enabled = False
            btnAddItem.Enabled = False
            btnCopyElement.Enabled = False
            btnMoveElement.Enabled = False
        ElseIf Trim(os.SelectedElement.Typ) = "O" And os.SelectedElement.VaterOSID = 0 Then
            'Buttons nicht aktiv
            btnRemoveElement.Enabled = False
            btnCopyElement.Enabled = False
            btnMoveElement.Enabled = False
        ElseIf Trim(os.SelectedElement.Typ) <> "O" Then
            'Buttons nicht Vorhanden
            btnRenameElement.Visible = False
            btnCreateTree.Visible = False
            btnAddItem.Visible = False
        End If
    End Sub
#End Region
#End Region

#Region "select Methoden"
    ''' <summary>
    ''' Reloads the list for the given type code with read rights and selects ElementID. If nothing
    ''' is selected, the user cannot read the record and clsMeltenorException("MUnzureichendeRechte") is
    ''' thrown to OrdnerstrukturAnzeigen. The codes match typArray in insertProfiles. An unknown
    ''' code does nothing.
    ''' </summary>
    Private Sub setSelectIDFlag(ByVal ElementID As Integer, ByVal Typ As String)
        Select Case Trim(Typ)
            Case "Fi"
                sm.FirmenListe.aktualisieren(ObjektRecht.orLESEN)
                sm.FirmenListe.SelectedID = ElementID
                If sm.FirmenListe.SelectedItem Is Nothing Then
                    Throw New Hilfsklassen.clsMeltenorException("MUnzureichendeRechte")
                Else
                    Response.Redirect("../../seiten/firmen/firma.aspx")
                End If
            Case "A"
                sm.AnforderungenListe.aktualisieren(ObjektRecht.orLESEN)
                sm.AnforderungenListe.SelectedID = ElementID
                If sm.AnforderungenListe.SelectedItem Is Nothing Then
                    Throw New Hilfsklassen.clsMeltenorException("MUnzureichendeRechte")
                Else
                    Response.Redirect("../../seiten/anforderungen/anforderungDaten.aspx")
                End If
            Case "K"
                sm.KlientenListe.aktualisieren(ObjektRecht.orLESEN)
                sm.KlientenListe.SelectedID = ElementID
                If sm.KlientenListe.SelectedItem Is Nothing Then
                    Throw New Hilfsklassen.clsMeltenorException("MUnzureichendeRechte")
                Else
                    Response.Redirect("../../seiten/klienten/klient.aspx")
                End If
            Case "F"
                sm.FaehigkeitenListe.aktualisieren(ObjektRecht.orLESEN)
                sm.FaehigkeitenListe.SelectedID = ElementID
                If sm.FaehigkeitenListe.SelectedItem Is Nothing Then
                    Throw New Hilfsklassen.clsMeltenorException("MUnzureichendeRechte")
                Else
                    Response.Redirect("../../seiten/faehigkeiten/faehigkeitDaten.aspx")
                End If
            Case "V"
                sm.VergleichListe.aktualisieren(ObjektRecht.orLESEN)
                sm.VergleichListe.SelectedID = ElementID
                If sm.VergleichListe.SelectedItem Is Nothing Then
                    Throw New Hilfsklassen.clsMeltenorException("MUnzureichendeRechte")
                Else
                    Response.Redirect("../../seiten/vergleiche/vergleichMerkmale.aspx")
                End If
        End Select
    End Sub
#End Region

#Region "Umbennen Methoden"
    ''' <summary>
    ''' Only shows the rename panel. The rename itself runs in doRename on a later postback, called
    ''' from btnDoRename_Click or from Page_Load.
    ''' </summary>
    Private Sub btnRenameElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameElement.Click
        UmbennenenAnzeigen()
    End Sub

#End Region
#Region "Hinzufügen Methoden"

    ''' <summary>
    ''' Walks the five lists under sm.ObjektWaehlen, paired by index with the typArray codes, and
    ''' adds a tree profile for each entry whose Flags equal flSelect. This is an equality test, not
    ''' a bit test. A list that is Nothing is skipped. When validiereElementForAdding(ID) returns
    ''' False, the entry is skipped without any message.
    ''' </summary>
    Private Sub insertProfiles()
        Dim pp() As Hilfsklassen.clsSLBaseDBObject
        Dim bp As clsBaseDbObject
        Dim typArray() As String
        Dim strBezeichung As String
        Dim i As Integer
        Dim intID As Integer

        ' ReDim with upper bound 5 gives six slots, indexes 0 to 5. Slot 5 is never filled and
        ' stays Nothing, so the IsNot Nothing test skips it and typArray(5) is never read.
        ReDim pp(5)
        ReDim typArray(5)
        pp(0) = sm.ObjektWaehlen.AnforderungenListe
        pp(1) = sm.ObjektWaehlen.FaehigkeitenListe
        pp(2) = sm.ObjektWaehlen.Firmenliste
        pp(3) = sm.ObjektWaehlen.KlientenListe
        pp(4) = sm.ObjektWaehlen.VergleicheListe

        typArray(0) = "A"
        typArray(1) = "F"
        typArray(2) = "Fi"
        typArray(3) = "K"
        typArray(4) = "V"

        For i = 0 To 5
            If pp(i) IsNot Nothing Then
                For Each bp In pp(i).Liste.Values
                    If bp.Flags = DbObjectFlags.flSelect Then
                        'Bezeichung Auswählen
                        If typArray(i) = "A" Or typArray(i) = "F" Or typArray(i) = "V" Then
                            ' Codes A, F and V are cast to clsProfil, and Fi and K to
                            ' clsProfilBesitzer. A list holding a different type makes DirectCast
                            ' throw InvalidCastException.
                            strBezeichung = DirectCast(bp, Profile.clsProfil).Anzeige
                        Else
                            strBezeichung = DirectCast(bp, Profile.clsProfilBesitzer).Anzeige
                        End If

                        intID = bp.ID
                        If os.validiereElementForAdding(intID) Then
                            os.createProfil(strBezeichung, typArray(i), intID)
                        End If
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Dereferences SelectedElement without a check, so a selection is required. ButtonAnzeigen
    ''' disables the rename button when nothing is selected. Unlike the copy and move views, the
    ''' folder view is hidden as well as disabled here.
    ''' </summary>
    Private Sub UmbennenenAnzeigen()
        lblOrdnerText.Text = Hilfsklassen.clsConverter.strToHTML(os.SelectedElement.Bezeichnung)
        pnlOrdner.Enabled = False
        pnlOrdner.Visible = False
        pnlUmbenennen.Visible = True
        pnlUmbenennen.Enabled = True
    End Sub
    Private Sub UmbennenenVerstecken()
        pnlOrdner.Enabled = True
        pnlOrdner.Visible = True
        pnlUmbenennen.Visible = False
        pnlUmbenennen.Enabled = False
    End Sub

    ''' <summary>
    ''' Same switch as the rename panels, trading pnlOrdner for pnlOrdnerEinfuegen.
    ''' </summary>
    Private Sub OrdnerEinfuegenAnzeigen()
        pnlOrdner.Enabled = False
        pnlOrdner.Visible = False
        pnlOrdnerEinfuegen.Visible = True
        pnlOrdnerEinfuegen.Enabled = True
    End Sub
    Private Sub OrdnerEinfuegenVerstecken()
        pnlOrdner.Enabled = True
        pnlOrdner.Visible = True
        pnlOrdnerEinfuegen.Visible = False
        pnlOrdnerEinfuegen.Enabled = False
    End Sub

#End Region
#Region "Entfernen Methoden"
    ''' <summary>
    ''' Same switch for the remove confirmation panel.
    ''' </summary>
    Private Sub OrdnerLoeschenAnzeigen()
        pnlOrdner.Enabled = False
        pnlOrdner.Visible = False

        pnlRemoveElement.Visible = True
        pnlRemoveElement.Enabled = True

    End Sub
    Private Sub OrdnerLoeschenVerstecken()
        pnlOrdner.Enabled = True
        pnlOrdner.Visible = True

        pnlRemoveElement.Visible = False
        pnlRemoveElement.Enabled = False

    End Sub
    Private Sub btnDoRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoRename.Click
        doRename()
    End Sub

    ''' <summary>
    ''' Shared by btnDoRename_Click and the Page_Load path. On success it renames the selected
    ''' element, clears the error, closes the panel and renders again. When validiereElement rejects
    ''' the text, the rename panel stays open and shows the
    ''' FMFehlerElementMitDieserBezeichnungBereitsVorhanden message.
    ''' </summary>
    Private Sub doRename()
        If os.validiereElement(Me.txtNewName.Text) Then
            os.renameElement(Me.txtNewName.Text)
            Me.lblRenameError.Text = ""
            Me.UmbennenenVerstecken()
            Me.OrdnerstrukturAnzeigen()
        Else
            Me.UmbennenenAnzeigen()
            Me.lblRenameError.Text = rm.getMeldung("FMFehlerElementMitDieserBezeichnungBereitsVorhanden")
        End If

    End Sub

    Private Sub btnCreateTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateTree.Click
        OrdnerEinfuegenAnzeigen()
    End Sub

    Private Sub btnDoCreateFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoCreateFolder.Click
        doCreateFolder()
    End Sub
    ''' <summary>
    ''' Same success and failure flow as doRename. The typed name is checked with the string
    ''' overload of validiereElementForAdding and added with createFolder.
    ''' </summary>
    Private Sub doCreateFolder()
        If Me.os.validiereElementForAdding(Me.txtFolderName.Text) Then
            Me.os.createFolder(Me.txtFolderName.Text)
            Me.lblCreateFolderError.Text = ""
            Me.OrdnerEinfuegenVerstecken()
            Me.OrdnerstrukturAnzeigen()
        Else
            Me.OrdnerEinfuegenAnzeigen()
            Me.lblCreateFolderError.Text = rm.getMeldung("FMFehlerElementMitDieserBezeichnungBereitsVorhanden")
        End If

    End Sub
    Private Sub btnRemoveElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveElement.Click
        OrdnerLoeschenAnzeigen()
    End Sub
    Private Sub btnDoRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoRemove.Click
        ' deleteFolder acts on the tree's current selection. ButtonAnzeigen disables this path
        ' when nothing is selected and for folders with VaterOSID 0.
        Me.os.deleteFolder()
        Me.OrdnerLoeschenVerstecken()
        Me.OrdnerstrukturAnzeigen()
        ' Cleared after rendering because OrdnerstrukturAnzeigen fills this label from
        ' SelectedElement. This line overrides that text.
        Me.lblSelectedElement.Text = ""
    End Sub
#End Region
#Region "Einfügen Methoden"
    ''' <summary>
    ''' Shows only the insert panel and hides every other view. Page_Load hides pnlEinfuegen again
    ''' on the next request.
    ''' </summary>
    Private Sub btnAddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddItem.Click
        pnlEinfuegen.Visible = True
        pnlCopyElement.Visible = False
        pnlMoveElement.Visible = False
        pnlOrdner.Visible = False
        pnlOrdnerEinfuegen.Visible = False
        pnlRemoveElement.Visible = False
        pnlUmbenennen.Visible = False
    End Sub


#End Region
#Region "Kopieren Methoden"
    Private Sub btnCopyElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyElement.Click
        KopierenAnzeigen()
    End Sub

    ''' <summary>
    ''' Rebuilds the target list from showNodesAsListItems every time. The list is cleared first so
    ''' that showing it again after a failed copy does not duplicate entries. The folder view stays
    ''' visible but disabled.
    ''' </summary>
    Private Sub KopierenAnzeigen()
        Dim li As ListItem
        'Create ListContent
        Me.lstCopyTarget.Items.Clear()
        For Each li In os.showNodesAsListItems
            Me.lstCopyTarget.Items.Add(li)
        Next
        'disable ordnerView
        pnlOrdner.Enabled = False
        'enable kopieren view
        Me.pnlCopyElement.Visible = True
        Me.pnlCopyElement.Enabled = True
    End Sub
    Private Sub KopierenVerstecken()
        'enable ordnerView
        pnlOrdner.Enabled = True
        'disable kopieren view
        Me.pnlCopyElement.Visible = False
        Me.pnlCopyElement.Enabled = False

    End Sub

#End Region
#Region "Verschieben Methoden"

    ''' <summary>
    ''' Same as KopierenAnzeigen, for the move target list.
    ''' </summary>
    Private Sub VerschiebenAnzeigen()
        Dim li As ListItem

        Me.lstMoveTarget.Items.Clear()
        For Each li In os.showNodesAsListItems
            Me.lstMoveTarget.Items.Add(li)
        Next
        'disable ordnerView
        pnlOrdner.Enabled = False
        'enable verschieben view
        Me.pnlMoveElement.Enabled = True
        Me.pnlMoveElement.Visible = True
    End Sub
    Private Sub VerschiebenVerstecken()
        'enable ordnerView
        pnlOrdner.Enabled = True
        'disable verschieben view
        Me.pnlMoveElement.Enabled = False
        Me.pnlMoveElement.Visible = False

    End Sub

    Private Sub btnMoveElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveElement.Click
        VerschiebenAnzeigen()
    End Sub

    ''' <summary>
    ''' The target ID comes from the raw posted form value of lstMoveTarget, and CInt throws if it
    ''' is empty or non-numeric. validiereVerschieben returns an empty string to allow the move.
    ''' Otherwise it returns a message key that rm.getMeldung turns into the error text, and the
    ''' move panel is shown again with a rebuilt list.
    ''' </summary>
    Private Sub btnDoMoveElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoMoveElement.Click
        Dim strMeldung As String
        Dim intID As Integer

        intID = CInt(Request("lstMoveTarget"))

        strMeldung = os.validiereVerschieben(intID)

        If strMeldung = "" Then
            os.moveElement(intID)
            VerschiebenVerstecken()
            OrdnerstrukturAnzeigen()
        Else
            lblMoveError.Text = rm.getMeldung(strMeldung)
            VerschiebenAnzeigen()
        End If
    End Sub

#End Region
    Private Sub btnDoCopyElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoCopyElement.Click

        ' b becomes True only if copyElement returns. Finally then either closes the copy panel
        ' and renders again, or reopens it with the error. A non-numeric target makes CInt throw
        ' inside the Try, so it reaches the general catch.
        Dim b As Boolean = False
        Try
            os.copyElement(CInt(Request("lstCopyTarget")))
            b = True
        Catch im As Hilfsklassen.clsMeltenorException
            lblCopyError.Text = rm.getMeldung(im)
        Catch ex As Exception
            ' Exceptions other than clsMeltenorException show their raw message, HTML-encoded with
            ' line breaks.
            lblCopyError.Text = Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        Finally
            If b Then
                KopierenVerstecken()
                OrdnerstrukturAnzeigen()
            Else
                KopierenAnzeigen()
            End If
        End Try
    End Sub
#End Region

#Region "Profiltransfer Methoden"
    ''' <summary>
    ''' Each profile-type handler sets the two selection fields on sm.ObjektWaehlen and redirects to
    ''' objektWaehlen.aspx with Typ=ORDNER. The redirect ends processing of this request.
    ''' </summary>
    Private Sub btnFirmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirmen.Click
        sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTFirma
        sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTFirma
        Response.Redirect("../importexport/objektWaehlen.aspx?Typ=ORDNER")
    End Sub

    Private Sub btnAnforderungsprofile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnforderungsprofile.Click
        sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTAnforderung
        sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTAnforderung
        Response.Redirect("../importexport/objektWaehlen.aspx?Typ=ORDNER")
    End Sub

    Private Sub btnVergleiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVergleiche.Click
        sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTVergleich
        sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTVergleich
        Response.Redirect("../importexport/objektWaehlen.aspx?Typ=ORDNER")
    End Sub

    Private Sub btnKlienten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKlienten.Click
        sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTKlient
        sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTKlient
        Response.Redirect("../importexport/objektWaehlen.aspx?Typ=ORDNER")
    End Sub

    Private Sub btnFaehigkeitsprofile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFaehigkeitsprofile.Click
        sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTFaehigkeit
        sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTFaehigkeit
        Response.Redirect("../importexport/objektWaehlen.aspx?Typ=ORDNER")
    End Sub

    Private Sub btnKombination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKombination.Click
        sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTKombination
        ' Unlike the other buttons, this one sets aktuelleAuswahlTyp to meltenorOTUnbekannt instead of
        ' the same type as ObjektAuswahl.
        sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTUnbekannt
        Response.Redirect("../importexport/objektWaehlen.aspx?Typ=ORDNER")
    End Sub
#End Region
End Class
