''' <summary>
''' Provides buttons that start an stFirma search using the search manager from the session. Each
''' load reads the SucheFirma state to decide which buttons appear, and the click handlers pass the
''' page and a Boolean flag to suchen.
''' </summary>
Public MustInherit Class ucSuchenFirmen
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnSuchenFirmenLast As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenFirmenNeu As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchenFirmenAuswahl As System.Web.UI.WebControls.Button

    Private myName As String
    ''' <summary>
    ''' Assigned anew from Session on each Page_Load; since Load precedes postback click events, the
    ''' handlers can use it directly.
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

        ' Only when temporary results exist are the buttons switched, showing Last and hiding Neu;
        ' a false value changes neither.
        If sm.SucheMan.SucheFirma.IsTempErgebnisse Then
            btnSuchenFirmenLast.Visible = True
            btnSuchenFirmenNeu.Visible = False
        End If

        ' Evaluated on every request, so the button hides or shows with the current IsAusgewaehlt
        ' value.
        btnSuchenFirmenAuswahl.Visible = sm.SucheMan.SucheFirma.IsAusgewaehlt
    End Sub

    Private Sub btnSuchenFirmenNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenFirmenNeu.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFirma, Me.Page, False)
    End Sub

    Private Sub btnSuchenFirmenLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenFirmenLast.Click
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFirma, Me.Page, False)
    End Sub

    Private Sub btnSuchenFirmenAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchenFirmenAuswahl.Click
        ' Unlike the Neu and Last handlers, which pass False, this one passes True.
        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFirma, Me.Page, True)
    End Sub

End Class
