Partial Public MustInherit Class css2
    Inherits System.Web.UI.UserControl

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist vom Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs InitializeComponent during Init. The control has no behaviour of its own beyond this.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer benötigt den folgenden Methodenaufruf
        'Nicht verändern. Fügen Sie Ihren Code mit InitializeComponent ein.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Der Benutzercode zum Initialisieren der Seite wird hier eingefügt.

    End Sub

End Class
