Option Strict Off
Option Explicit On 

''' <summary>
''' Legend user control; no code here sets its labels, so every caption is whatever its markup
''' declares.
''' </summary>
Public MustInherit Class LegendeHMDM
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
