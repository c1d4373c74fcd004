''' <summary>
''' MustInherit with only designer stubs, so it adds nothing to UserControl and is used only through
''' a derived class.
''' </summary>
Public MustInherit Class waia
    Inherits System.Web.UI.UserControl

#Region " Vom Web Form-Designer generierter Code "

    'Der Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'HINWEIS: Die folgende Prozedurdeklaration ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten mit dem Web Form-Designer ist möglich.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode wird vom Web Form-Designer benötigt.
        'Sie kann mit dem Code-Editor geändert werden.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Der zum Initialisieren der Seite erforderliche Benutzercode
    End Sub

End Class
