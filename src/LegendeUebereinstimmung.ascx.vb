''' <summary>
''' Code-behind for the match legend; the .ascx markup derives from it and supplies layout and label
''' content.
''' </summary>
Public MustInherit Class LegendeUebereinstimmung
	Inherits System.Web.UI.UserControl
	
#Region " Vom Web Form Designer generierter Code "
	
	''' <summary>
	''' Bound by ID to the markup labels; a renamed ID leaves the matching field Nothing.
	''' </summary>
	Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__Uebereinstimmung As Global.System.Web.UI.WebControls.Label
	
	'Hinweis: Der folgende Platzhalter wird vom Web Form Designer erforderlich.
	'Das Bearbeiten kann mit dem Web Form Designer erfolgen.
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	'
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		
	End Sub
	
	'HINWEIS: Die folgende Methodendeklaration ist für den Web Form Designer erforderlich.
	'Das Bearbeiten kann mit dem Web Form Designer erfolgen.
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: Der Web Form Designer benötigt den folgenden Methodenaufruf.
		'Das Bearbeiten kann mit dem Web Form Designer erfolgen.
		'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		InitializeComponent()
	End Sub
	
#End Region
	
	''' <summary>
	''' Neither label is touched here.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
	End Sub
	
End Class
