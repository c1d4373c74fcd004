''' <summary>
''' Presents buttons that trigger an stFaehigkeit search through the session's search manager.
''' Page_Load consults the SucheFae state each request to set button visibility, and each click
''' forwards the page and a flag to suchen.
''' </summary>
Public MustInherit Class ucSuchenFae
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnSuchenFaeNeu As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenFaeAuswahl As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenFaeLast As System.Web.UI.WebControls.Button

    Private myName As String
    ''' <summary>
    ''' Created in Page_Load; the click handlers depend on it and run after Load in the ASP.NET page
    ''' lifecycle.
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

        ' If temporary results exist, Last takes the place of Neu; if not, this block leaves both
        ' buttons with their declared visibility.
        If sm.SucheMan.SucheFae.IsTempErgebnisse Then
            btnSuchenFaeLast.Visible = True
            btnSuchenFaeNeu.Visible = False
        End If

        ' Assigned on each load, so visibility tracks IsAusgewaehlt in either direction.
        btnSuchenFaeAuswahl.Visible = sm.SucheMan.SucheFae.IsAusgewaehlt
    End Sub


    Private Sub btnSuchenFaeNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenFaeNeu.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFaehigkeit, Me.Page, False)
    End Sub

    Private Sub btnSuchenFaeLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenFaeLast.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFaehigkeit, Me.Page, False)
    End Sub

    Private Sub btnSuchenFaeAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenFaeAuswahl.Click
        ' Differs from the Neu and Last handlers only by passing True as the third argument.
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFaehigkeit, Me.Page, True)
    End Sub
End Class
