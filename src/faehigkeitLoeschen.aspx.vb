' Confirms and carries out deletion of the skill profile selected in the session's skill list. The
' first request shows the confirmation panel and hides the follow-up navigation. "No" returns to
' faehigkeitMerkmale.aspx. "Yes" removes the profile from folder management (when present), from
' the database and from the in-memory list, then replaces the panel with a result message. Errors
' are written into lblMeldung instead of being thrown further.
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen
Public Class faehigkeitLoeschen
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents btnNein As Button
    Protected WithEvents btnJa As Button
    Protected WithEvents pnlLoeschen As Panel
    Protected WithEvents lblMeldung As Label
    Protected WithEvents Lan__Faehigkeitloeschentext As Label
    Protected WithEvents Lan__WeitereNavigation As Label
    Protected WithEvents Lan__TitelFaegihkeitLoeschen As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, before any visibility change or deletion.
        sm.validateMe(Page)
        ' Initial visibility is set only on the first request; on postback the button handlers
        ' decide what is shown.
        If Not IsPostBack Then
            Lan__WeitereNavigation.Visible = False
            Lan__Faehigkeitloeschentext.Visible = True
            pnlLoeschen.Visible = True
        End If
    End Sub

    Private Sub btnNein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNein.Click
        Response.Redirect("faehigkeitMerkmale.aspx")
    End Sub

    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        Try
            ' The folder entry is removed only when the session has folder management; otherwise
            ' only the database and list steps run.
            If Not sm.Ordnerverwaltung Is Nothing Then _
                sm.Ordnerverwaltung.Ordnerverwaltung.deleteObjekt(sm.FaehigkeitenListe.SelectedItem.ID)
            sm.Benutzer.DB.delete(sm.FaehigkeitenListe.SelectedItem)

            ' SelectedItem is still read after the database delete, so the client's counter drops
            ' by one, e.g. 5 becomes 4.
            sm.FaehigkeitenListe.SelectedItem.Klient.AnzFaehigkeiten -= 1
            ' The list entry is removed by the item's ID, after every step that still needs
            ' SelectedItem.
            sm.FaehigkeitenListe.Liste.Remove(sm.FaehigkeitenListe.SelectedItem.ID)
            pnlLoeschen.Visible = False
            lblMeldung.Text = rm.getMeldung("MFaehigkeitsprofilWurdeGeloescht", True, Nothing)
            Lan__WeitereNavigation.Visible = True
            Lan__Faehigkeitloeschentext.Visible = False
        Catch ex As clsMeltenorException
            ' Application exceptions get a localized message from rm; any other exception shows
            ' its own message passed through strToHTMLBR.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        End Try
    End Sub
End Class
