''' <summary>
''' Code-behind for the other profile value legend; it declares the same label fields as
''' LegendePWerteMelbaA, and its .ascx markup derives from this class.
''' </summary>
Public MustInherit Class LegendePWerteMelbaF
	Inherits System.Web.UI.UserControl
	
#Region " Vom Web Form Designer generierter Code "
	
	''' <summary>
	''' Each field gets the control whose ID matches its name; it must stay Protected so the derived
	''' class can assign it.
	''' </summary>
	Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__PWMA1 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__Profilwerte As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__PWMA3 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__PW5 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__PWMA5 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__PW3 As Global.System.Web.UI.WebControls.Label
	Protected WithEvents Lan__PWA1 As Global.System.Web.UI.WebControls.Label
	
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
	''' No field is used here, so a label ID missing from the markup only fails once code
	''' dereferences that field.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
	End Sub
	
End Class
