''' <summary>
''' Renders a choice of six profile comparison kinds, each as a large picture with a localized
''' caption, and records the chosen kind for the next page. Every load fills all six picture and
''' caption pairs through rm. When the request carries a "v" value, the page writes the matching
''' kind into sm.VergleichListe, clears both profile sides, makes the left side active, and
''' redirects to vergleichProfilwaehlen.aspx. The sm.validateMe call runs before any of this.
''' </summary>
Public Class vergleichAuswahl
    Inherits clsMeltenorPage

    Protected WithEvents Lan__ProfilvergleichDurchfuehren As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblA_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblAA_Fmin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblF_FFMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblF_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblA_AAMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblA_AAMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgA_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgAA_Fmin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgF_FFMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgF_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgA_AAMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
    Protected WithEvents imgA_AAMin As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist fr den Web Form Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'ACHTUNG: Die folgende Prozedur wird vom Web Form Designer bentigt.
    'Sie kann mit dem Web Form Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist fr den Web Form Designer erforderlich
        'Nicht mit dem Code-Editor verndern.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pvt As String
        ' Runs before any control is filled or any session value is touched, so everything below
        ' depends on it returning normally.
        sm.validateMe(Me)

        ' Each kind gets the same two steps: the picture HTML goes into the img element, and the
        ' caption is looked up by "M" plus the kind suffix. For example, pvtA_FFmin pairs with
        ' "MA_FFmin" and pvtAA_Fmin with "MAA_Fmin".
        imgA_FFMin.InnerHtml = Hilfsklassen.clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtA_FFmin, rm)
        lblA_FFMin.InnerText = rm.getMeldung("MA_FFmin", False, Nothing)
        imgAA_Fmin.InnerHtml = Hilfsklassen.clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtAA_Fmin, rm)
        lblAA_Fmin.InnerText = rm.getMeldung("MAA_Fmin", False, Nothing)
        imgF_FFMax.InnerHtml = Hilfsklassen.clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtF_FFmax, rm)
        lblF_FFMax.InnerText = rm.getMeldung("MF_FFmax", False, Nothing)
        imgF_FFMin.InnerHtml = Hilfsklassen.clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtF_FFmin, rm)
        lblF_FFMin.InnerText = rm.getMeldung("MF_FFmin", False, Nothing)
        imgA_AAMax.InnerHtml = Hilfsklassen.clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtA_AAmax, rm)
        lblA_AAMax.InnerText = rm.getMeldung("MA_AAmax", False, Nothing)
        imgA_AAMin.InnerHtml = Hilfsklassen.clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtA_AAmin, rm)
        lblA_AAMin.InnerText = rm.getMeldung("MA_AAmin", False, Nothing)

        ' Request(...) searches the query string, form, cookies and server variables. A missing
        ' "v" gives Nothing, and in VB Nothing <> "" is False, so the block below is skipped and
        ' the page only shows the choices.
        pvt = Request("v")

        ' ist eigenltich nur fr Debug 
        ' aber wenn "v" nicht existiert fllt genug Knstliche Intelligenz
        ' sagar die Fehlerroutine aus.
        If pvt <> "" Then
            ' The query codes differ from the enum names: "AAAmin" selects pvtA_AAmin and "FFFmax"
            ' selects pvtF_FFmax. An unknown code leaves the earlier type in place but still
            ' resets the lists and redirects.
            Select Case pvt
                Case "AFFmin"
                    sm.VergleichListe.ProfilVergleichTyp = Profile.clsVergleich.pvTyp.pvtA_FFmin
                Case "AAFmin"
                    sm.VergleichListe.ProfilVergleichTyp = Profile.clsVergleich.pvTyp.pvtAA_Fmin
                Case "AAAmin"
                    sm.VergleichListe.ProfilVergleichTyp = Profile.clsVergleich.pvTyp.pvtA_AAmin
                Case "FFFmin"
                    sm.VergleichListe.ProfilVergleichTyp = Profile.clsVergleich.pvTyp.pvtF_FFmin
                Case "AAAmax"
                    sm.VergleichListe.ProfilVergleichTyp = Profile.clsVergleich.pvTyp.pvtA_AAmax
                Case "FFFmax"
                    sm.VergleichListe.ProfilVergleichTyp = Profile.clsVergleich.pvTyp.pvtF_FFmax
            End Select
            ' Clearing both sides makes the next page start a fresh comparison instead of reusing
            ' profiles picked for an earlier type.
            sm.VergleichListe.ProfileLinks = Nothing
            sm.VergleichListe.ProfileRechts = Nothing
            sm.VergleichListe.Seite = Hilfsklassen.clsSLVergleiche.SeiteTyp.stLinks

            ' Redirect ends this response by default, so processing stops here once a type was
            ' chosen.
            Response.Redirect("vergleichProfilwaehlen.aspx")
        End If
    End Sub



End Class
