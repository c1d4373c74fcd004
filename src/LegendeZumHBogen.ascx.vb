''' <summary>
''' Base for the .ascx markup, which ASP.NET compiles into a derived class; MustInherit keeps it
''' from being created on its own.
''' </summary>
Public MustInherit Class LegendeZumHBogen
	Inherits System.Web.UI.UserControl
	
#Region " Vom Web Form Designer generierter Code "
	
	''' <summary>
	''' Filled by ASP.NET with the label of the same ID in the markup, so a different name leaves
	''' this field Nothing.
	''' </summary>
	Protected WithEvents Lan__ZumHBogen As Global.System.Web.UI.WebControls.Label
	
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
	
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
	End Sub
	
End Class
