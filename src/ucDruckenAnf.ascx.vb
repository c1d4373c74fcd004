Imports nornetia.Hilfsklassen

''' <summary>
''' Print button for the selected job requirement.
''' </summary>
Public MustInherit Class ucDruckenAnf
    Inherits clsUcDrucken

    Protected WithEvents btnDruckenAnf As System.Web.UI.WebControls.Button

#Region " Vom Web Form-Designer generierter Code "

    '''<summary>
    '''  Diese Methode ist für die Unterstützung des Designers erforderlich.
    '''  Der Inhalt dieser Methode darf nicht mit dem Code-Editor geändert werden.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web-Formular-Designer erfordert diesen Methodenaufruf.
        '  Bearbeiten Sie die Methode nicht mit dem Code-Editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sm As New clsSessionMan(MyBase.Session)

        ' The caption is set on every load so it follows the session's language.
        btnDruckenAnf.Text = sm.Resourcemanager.getMeldung("MDrucken")

    End Sub

    Private Sub btnDruckenAnf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDruckenAnf.Click
        ' Without print permission the click does nothing and the page stays.
        If MyBase.darfDrucken Then
            MyBase.Response.Redirect("../anforderungen/anforderungDrucken.aspx")
        End If
    End Sub
End Class
