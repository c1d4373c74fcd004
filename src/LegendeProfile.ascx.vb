' Fills the legend's four labels with localized texts on every page load. The texts come from the
' resource manager held in the current session, looked up by message key.
Option Strict Off
Option Explicit On 

Public MustInherit Class LegendeProfile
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

    ''' <summary>
    ''' There is no IsPostBack check, so the label texts are fetched again on every request,
    ''' postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The session wrapper is built from this request's Session, and the resource manager is
        ' read from it rather than created here.
        Dim SessionMan As New nornetia.Hilfsklassen.clsSessionMan(Session)
        Dim Resourcemanager As nornetia.Hilfsklassen.clsResourceManager

        Resourcemanager = SessionMan.Resourcemanager

        '-------------------------------------------------------------------------------
        '   TOOLTIPP-BESCHRIFTUNG
        '-------------------------------------------------------------------------------
        lblAnforderung.Text = Resourcemanager.getMeldung("MAnforderungsprofil", True, Nothing)
        lblProfilGeaendert.Text = Resourcemanager.getMeldung("MProfilGeaendert", True, Nothing)
        lblFaehigkeit.Text = Resourcemanager.getMeldung("MFaehigkeitsprofil", True, Nothing)
        lblProfilNichtVerfuegbar.Text = Resourcemanager.getMeldung("MProfilNichtVerfügbar", True, Nothing)

    End Sub

End Class
