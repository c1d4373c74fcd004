Public MustInherit Class optFrauHerr
    Inherits System.Web.UI.UserControl
    Protected WithEvents rbHerr As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents rbFrau As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Private _wert As String

#Region " Vom Web Form Designer generierter Code "

    'HINWEIS: Die folgende Methode ist für den Web Form Designer erforderlich
    'Die Methode kann mit dem Web Form Designer modifiziert werden.  
    'Das Codemodul nicht mit dem Editor modifizieren.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Für diesen Aufruf ist der ASP.NET Web Form-Designer erforderlich.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' An unchecked rbHerr always yields "Frau", even when neither button is checked.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If rbHerr.Checked Then
            _wert = "Herr"
        Else
            _wert = "Frau"
        End If
    End Sub

    Public Property wert() As String
        Get
            Return _wert
        End Get
        Set(ByVal Value As String)
            _wert = Value
            ' Any value other than "Herr" or "Frau" unchecks both buttons, but wert keeps
            ' returning that value until the next Load.
            rbHerr.Checked = _wert = "Herr"
            rbFrau.Checked = _wert = "Frau"
        End Set
    End Property

    Public Property enabled() As Boolean
        Get
            ' True only when both buttons are enabled.
            Return Not rbFrau.Disabled And Not rbHerr.Disabled
        End Get
        Set(ByVal Value As Boolean)
            rbFrau.Disabled = Not Value
            rbHerr.Disabled = Not Value
        End Set
    End Property
End Class
