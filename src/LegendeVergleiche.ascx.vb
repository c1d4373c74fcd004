Option Strict On
Option Explicit On 

Imports nornetia.Hilfsklassen
''' <summary>
''' Legend whose comparison labels take localized texts from the session's resource manager.
''' </summary>
Public MustInherit Class LegendeVergleiche
	Inherits System.Web.UI.UserControl
	
#Region " Vom Web Form Designer generierter Code "
	
	Protected WithEvents lblA_AAMax As Global.System.Web.UI.WebControls.Label
	Protected WithEvents lblF_FFMin As Global.System.Web.UI.WebControls.Label
	Protected WithEvents lblF_FFMax As Global.System.Web.UI.WebControls.Label
	Protected WithEvents lblAA_FMin As Global.System.Web.UI.WebControls.Label
	Protected WithEvents lblA_AAMin As Global.System.Web.UI.WebControls.Label
	Protected WithEvents lblA_FFMin As Global.System.Web.UI.WebControls.Label
	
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
	''' Runs on every request, postbacks included, and before postback event handlers, so a language
	''' switched in such a handler shows here only from the next request.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		'Put user code to initialize the page here
		Dim objSessionMan As New clsSessionMan(Session)
		' If the session manager yields Nothing here, the first getMeldung call below throws a
		' NullReferenceException.
		Dim objRM As clsResourceManager = objSessionMan.Resourcemanager
		
		
		' Each resource key pairs with the label of like name; renaming either side must keep the
		' pair in step.
		Me.lblA_FFMin.Text = objRM.getMeldung("MA_FFmin", True)
		Me.lblAA_FMin.Text = objRM.getMeldung("MAA_Fmin", True)
		Me.lblF_FFMax.Text = objRM.getMeldung("MF_FFmax", True)
		Me.lblF_FFMin.Text = objRM.getMeldung("MF_FFmin", True)
		Me.lblA_AAMax.Text = objRM.getMeldung("MA_AAmax", True)
		Me.lblA_AAMin.Text = objRM.getMeldung("MA_AAmin", True)
		
	End Sub
	
End Class
