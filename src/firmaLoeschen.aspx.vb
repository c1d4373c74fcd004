' Confirmation page for deleting the company currently selected in sm.FirmenListe. The first load
' shows the question panel and hides the navigation label. btnNein_Click goes back to that
' company's page by its FIID. btnJa_Click deletes the company and then swaps the question for a
' message and the navigation label.
Imports nornetia.Hilfsklassen

Public Class firmaLoeschen
    Inherits clsMeltenorPage

    Protected WithEvents Lan__FirmaLoeschen As System.Web.UI.WebControls.Label
    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnNein As System.Web.UI.WebControls.Button
    Protected WithEvents pnlLoeschen As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Navigation As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Firmaloeschentext As System.Web.UI.WebControls.Label
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form-Designer erforderlich.
        'Der Code kann mit dem Code-Editor geändert werden.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        ' Only on the first request, so postbacks keep the visibility that btnJa_Click set.
        If Not IsPostBack Then
            Me.pnlLoeschen.Visible = True
            Me.Lan__Navigation.Visible = False
            Me.Lan__Firmaloeschentext.Visible = True
        End If

    End Sub

    Private Sub btnNein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNein.Click
        Response.Redirect("firma.aspx?fiid=" & sm.FirmenListe.SelectedItem.FIID.ToString)
    End Sub

    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        ' The order is database, then folder management, then in-memory list. If an earlier step
        ' throws, the later removals are skipped and the question panel stays visible.
        Try

            'Firma aus der DB löschen
            sm.Benutzer.DB.delete(sm.FirmenListe.SelectedItem)
            ' Folder management is optional, so this step is skipped when it is absent.
            If Not sm.Ordnerverwaltung Is Nothing Then
                sm.Ordnerverwaltung.Ordnerverwaltung.deleteObjekt(sm.FirmenListe.SelectedItem.ID)
            End If

            'Firma aus der Liste löschen
            sm.FirmenListe.Liste.Remove(sm.FirmenListe.SelectedItem.ID)
            ' This line is reached only when all removal steps succeeded.
            lblMeldung.Text = rm.getMeldung("MFirmaWurdeGeloescht", True, Nothing)
            Me.Lan__Navigation.Visible = True

            Me.Lan__Firmaloeschentext.Visible = False
            Me.pnlLoeschen.Visible = False
        Catch ex As clsMeltenorException
            ' The application's own exceptions go through rm for their message text. Any other
            ' exception shows its raw message, passed through clsConverter.strToHTMLBR.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch rx As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(rx.Message)
        End Try
    End Sub
End Class
