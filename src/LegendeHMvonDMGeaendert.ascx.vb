Option Strict Off
Option Explicit On 

''' <summary>
''' Legend control with a single caption label that no code here assigns, so its text is fixed in
''' markup.
''' </summary>
Public MustInherit Class LegendeHMVonDMGeaendert
    Inherits System.Web.UI.UserControl

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form Designer erfordert diese Methode.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
