''' <summary>
''' Shows buttons that run a search of type stBeispielProfile via the search manager held in the
''' session. On each load the control checks the example-profile search state to choose visible
''' buttons; a click then hands the page and a Boolean to suchen.
''' </summary>
Public MustInherit Class ucSuchenBeisp
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnSuchenBeispAuswahl As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenBeispLast As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenBeispNeu As System.Web.UI.WebControls.Button

    Private myName As String
    ''' <summary>
    ''' Built fresh from Session in every Page_Load, which ASP.NET runs before the button click
    ''' events that read it.
    ''' </summary>
    Private sm As nornetia.Hilfsklassen.clsSessionMan

#Region " Vom Web Form-Designer generierter Code "

    'Wird vom Web Form-Designer benötigt.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm = New nornetia.Hilfsklassen.clsSessionMan(Session)
        myName = nornetia.Hilfsklassen.clsUtilites.getSeiteName(Me)

        ' Only the true case is handled: Last is shown and Neu hidden, while a false value leaves
        ' both buttons as declared.
        If sm.SucheMan.SucheBeisp.IsTempErgebnisse Then
            btnSuchenBeispLast.Visible = True
            btnSuchenBeispNeu.Visible = False
        End If

        ' Recomputed on every request, so the button follows the current value of IsAusgewaehlt.
        btnSuchenBeispAuswahl.Visible = sm.SucheMan.SucheBeisp.IsAusgewaehlt
    End Sub


    Private Sub btnSuchenBeispNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenBeispNeu.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stBeispielProfile, Me.Page, False)
    End Sub
    Private Sub btnSuchenBeispLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenBeispLast.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stBeispielProfile, Me.Page, False)
    End Sub
    Private Sub btnSuchenBeispAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenBeispAuswahl.Click
        ' Only this handler passes True; the Neu and Last handlers pass False with otherwise
        ' identical arguments.
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stBeispielProfile, Me.Page, True)
    End Sub


End Class
