''' <summary>
''' Context-help toggle: shows or hides the page's panel kontextHilfe (or kontextHilfe &amp; DateiZusatz
''' where the page has a variant) after sm.KontextHilfe, which the two buttons switch.
''' </summary>
Public MustInherit Class ucKontextHilfe
    Inherits System.Web.UI.UserControl
    Protected WithEvents btnKontextHilfe As System.Web.UI.WebControls.Button
    Protected WithEvents btnKontextHilfeAus As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Set by the page to pick a variant panel: a value of "2" makes the control look for
    ''' kontextHilfe2.
    ''' </summary>
    Public DateiZusatz As String = ""
    Private sm As Hilfsklassen.clsSessionMan

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Created here because Load runs before the click handlers, which use it.
        sm = New Hilfsklassen.clsSessionMan(Session)
        btnKontextHilfe.Text = sm.Resourcemanager.getMeldung("MKontextHilfe", False)
        btnKontextHilfeAus.Text = sm.Resourcemanager.getMeldung("MKontextHilfeAus", False)
    End Sub

    Private Sub btnKontextHilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKontextHilfe.Click
        sm.KontextHilfe = True
    End Sub

    Private Sub btnKontextHilfeAus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKontextHilfeAus.Click
        sm.KontextHilfe = False
    End Sub

    ''' <summary>
    ''' PreRender follows the click handlers, so a click shows its effect in the same response.
    ''' FindControl looks only in the page's own naming container; if no panel is found, only the
    ''' buttons switch.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim panel As System.Web.UI.Control = Page.FindControl("kontextHilfe" & DateiZusatz)
        If Not panel Is Nothing Then panel.Visible = sm.KontextHilfe
        btnKontextHilfe.Visible = Not sm.KontextHilfe
        btnKontextHilfeAus.Visible = sm.KontextHilfe
    End Sub
End Class
