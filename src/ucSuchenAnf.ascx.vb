''' <summary>
''' Offers buttons that start a stAnforderung search through the session's search manager. Page_Load
''' reads session state on each request to pick which buttons show, and the click handlers then call
''' suchen with the page and a flag.
''' </summary>
Public MustInherit Class ucSuchenAnf
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnSuchenAnfNeu As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenAnfLast As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenAnfAuswahl As System.Web.UI.WebControls.Button

    Private myName As String
    ''' <summary>
    ''' Set in Page_Load and used by every click handler; ASP.NET raises Load before postback button
    ''' events, so it is ready when they run.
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

        ' With temporary results the Last button replaces Neu; otherwise neither button's
        ' visibility is changed here, so both keep their declared state.
        If sm.SucheMan.SucheAnf.IsTempErgebnisse Then
            btnSuchenAnfLast.Visible = True
            btnSuchenAnfNeu.Visible = False
        End If

        ' Set on every load, so the button hides once IsAusgewaehlt turns false.
        btnSuchenAnfAuswahl.Visible = sm.SucheMan.SucheAnf.IsAusgewaehlt
    End Sub


    Private Sub btnSuchenAnfNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenAnfNeu.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stAnforderung, Me.Page, False)
    End Sub

    Private Sub btnSuchenAnfLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenAnfLast.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stAnforderung, Me.Page, False)
    End Sub

    Private Sub btnSuchenAnfAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenAnfAuswahl.Click
        ' Same call as the Neu and Last handlers except that the third argument is True.
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stAnforderung, Me.Page, True)
    End Sub

End Class
