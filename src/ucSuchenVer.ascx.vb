''' <summary>
''' Supplies buttons that launch an stVergleich search via the session's search manager. On load the
''' control checks the SucheVer state to set button visibility, and the click handlers pass the page
''' and a Boolean to suchen.
''' </summary>
Public MustInherit Class ucSuchenVer
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnSucheVerNeu As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenVerAuswahl As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenVerLast As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Created in Page_Load from the session; click events fire after Load, so the handlers find it
    ''' already set.
    ''' </summary>
    Private sm As nornetia.Hilfsklassen.clsSessionMan
    Private myName As String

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

        ' Last is shown and Neu hidden only when temporary results exist; otherwise both keep
        ' their declared visibility.
        If sm.SucheMan.SucheVer.IsTempErgebnisse Then
            btnSuchenVerLast.Visible = True
            btnSucheVerNeu.Visible = False
        End If

        ' Reassigned on every load, keeping the button in step with IsAusgewaehlt.
        btnSuchenVerAuswahl.Visible = sm.SucheMan.SucheVer.IsAusgewaehlt
    End Sub

    Private Sub btnSucheVerNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSucheVerNeu.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stVergleich, Me.Page, False)
    End Sub

    Private Sub btnSuchenVerLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenVerLast.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stVergleich, Me.Page, False)
    End Sub

    Private Sub btnSuchenVerAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenVerAuswahl.Click
        ' Matches the Neu and Last handlers except for True as the final argument.
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stVergleich, Me.Page, True)
    End Sub

End Class
