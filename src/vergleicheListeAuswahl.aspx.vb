Option Strict On
Option Explicit On 

Imports nornetia.Hilfsklassen

''' <summary>
''' Start page for choosing a comparison type. Each of the six types gets an image and a label.
''' </summary>
Public Class vergleichListeAuswahl
    Inherits clsMeltenorPage

#Region "Vom Web Form Designer generierter Code"

    Protected WithEvents Lan__ProfilvergleichWaehlen As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblA_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblAA_Fmin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblF_FFMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblF_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblA_AAMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblA_AAMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgA_FFmin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgAA_Fmin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgF_FFMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgF_FFMin As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgA_AAMax As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgA_AAMin As System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Diese Methode ist für die Unterstützung des Designers erforderlich. 
    '''Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für die Unterstützung des Web Form Designers erforderlich.
        '         Das Bearbeiten mit dem Code-Editor ist hier nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        sm.validateMe(Me)

        ' Cleared on every load, before the redirect check, so it is also reset when the user is
        ' sent straight on to the list.
        sm(SessionFlags.flTempVergleiche) = False
        ' With a comparison search already selected, the picker is skipped and the list is shown
        ' instead.
        If sm.SucheMan.SucheVer.IsAusgewaehlt = True Then
            response.redirect("vergleicheListe.aspx")
            Exit Sub
        End If
        ' Images go in through InnerHtml, so the returned markup is inserted as is, while labels
        ' use InnerText, which encodes, so their texts are fetched unencoded. Each label key is
        ' "M" plus the type suffix, for example pvtA_FFmin uses "MA_FFmin".
        CType(imgA_FFmin, System.Web.UI.HtmlControls.HtmlContainerControl).InnerHtml = clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtA_FFmin, rm)
        lblA_FFMin.InnerText = rm.getMeldung("MA_FFmin", False, Nothing)
        CType(imgAA_Fmin, System.Web.UI.HtmlControls.HtmlContainerControl).InnerHtml = clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtAA_Fmin, rm)
        lblAA_Fmin.InnerText = rm.getMeldung("MAA_Fmin", False, Nothing)
        CType(imgF_FFMax, System.Web.UI.HtmlControls.HtmlContainerControl).InnerHtml = clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtF_FFmax, rm)
        lblF_FFMax.InnerText = rm.getMeldung("MF_FFmax", False, Nothing)

        CType(imgF_FFMin, System.Web.UI.HtmlControls.HtmlContainerControl).InnerHtml = clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtF_FFmin, rm)
        lblF_FFMin.InnerText = rm.getMeldung("MF_FFmin", False, Nothing)

        CType(imgA_AAMax, System.Web.UI.HtmlControls.HtmlContainerControl).InnerHtml = clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtA_AAmax, rm)
        lblA_AAMax.InnerText = rm.getMeldung("MA_AAmax", False, Nothing)

        CType(imgA_AAMin, System.Web.UI.HtmlControls.HtmlContainerControl).InnerHtml = clsUtilites.getVergleichProfilBildGross(Profile.clsVergleich.pvTyp.pvtA_AAmin, rm)
        lblA_AAMin.InnerText = rm.getMeldung("MA_AAmin", False, Nothing)
    End Sub

End Class
