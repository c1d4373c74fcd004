''' <summary>
''' Print footer with no code-behind logic; what it shows, such as Label1, comes from the markup
''' alone.
''' </summary>
Public MustInherit Class ucDruckFussZeile
    Inherits System.Web.UI.UserControl


#Region " Vom Web Form-Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich.
        '        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
