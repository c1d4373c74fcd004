''' <summary>
''' Holds buttons that start an stKlient search through the session's search manager. Page_Load
''' reads the SucheKlient state on each request to control which buttons are visible, and a click
''' passes the page together with a flag to suchen.
''' </summary>
Public MustInherit Class ucSuchenKlienten
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnSuchenKlientenLast As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenKlientenNeu As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenKlientenAuswahl As System.Web.UI.WebControls.Button

    Private myName As String
    ''' <summary>
    ''' Populated in Page_Load and read in the click handlers, which ASP.NET raises only after Load
    ''' has run.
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

        ' Temporary results swap Neu for Last; without them this code leaves both buttons in their
        ' declared state.
        If sm.SucheMan.SucheKlient.IsTempErgebnisse Then
            btnSuchenKlientenLast.Visible = True
            btnSuchenKlientenNeu.Visible = False
        End If

        ' Set each request from IsAusgewaehlt, so the button can be hidden again after having been
        ' shown.
        btnSuchenKlientenAuswahl.Visible = sm.SucheMan.SucheKlient.IsAusgewaehlt
    End Sub

    Private Sub btnSuchenKlientenNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenKlientenNeu.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stKlient, Me.Page, False)
    End Sub

    Private Sub btnSuchenKlientenLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenKlientenLast.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stKlient, Me.Page, False)
    End Sub

    Private Sub btnSuchenKlientenAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenKlientenAuswahl.Click
        ' The only handler here that passes True; Neu and Last make the same call with False.
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stKlient, Me.Page, True)
    End Sub
End Class
