Public Class benutzerLoeschen
    Inherits clsMeltenorPage


    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnNein As System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den ASP.NET Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'HINWEIS: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Sie kann mit dem Web Form-Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents pnlgeloescht As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlLoeschen As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__Benutzerloeschentext As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__BenutzerLoeschen As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__BenutzerWurdeGeloescht As System.Web.UI.HtmlControls.HtmlGenericControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        If Not (IsPostBack) Then
            pnlgeloescht.Visible = False
            pnlLoeschen.Visible = True
        End If

        'Put user code to initialize the page here
    End Sub

    Private Sub btnJa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJa.Click
        Dim Anzahl As Integer
        Anzahl = sm.Benutzer.DB.deleteBenutzer(sm.BenutzerBearbeitung)
        lblMeldung.Text = rm.getMeldung("MEswurdenXObjekteuebergeben", Anzahl.ToString)
        pnlgeloescht.Visible = True
        pnlLoeschen.Visible = False
    End Sub

    Private Sub btnNein_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNein.Click
        Response.Redirect("benutzer.aspx?bid=" & sm.BenutzerBearbeitung.BID.ToString)
    End Sub
End Class
