' Shows the company list through UcListe. The list is reloaded only when the request comes from a
' different page. When the list is Ueberfuellt, control passes to the company search instead.
Imports nornetia.Hilfsklassen

Public Class firmenListe
    Inherits clsMeltenorPage

    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents UcListe As ucFirmenListe
    Protected WithEvents Titel As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__UeberschriftFirmenliste As System.Web.UI.WebControls.Label
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form-Designer erforderlich.
        'Der Code kann mit dem Code-Editor geändert werden.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)

        'Prüfen ob die Firmenliste auffrischen nötig ist.
        If Me.myName.CompareTo(clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) <> 0 Then
            ' The list is reloaded only when the referrer's page name differs from this page's own
            ' name, so postbacks keep the cached list.
            sm.FirmenListe.aktualisieren()
        End If

        If sm.FirmenListe.Liste.Ueberfuellt Then
            ' An overfull list is not rendered. The request is handed to the company search
            ' instead.
            sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFirma, Me.Page, False)
        Else
            UcListe.go(sm.FirmenListe.Liste)
            ' The page is pushed onto abbruchStack before kannAbbrechen is asked, so btnAbbrechen
            ' is shown only when the stack allows cancelling from here.
            sm.abbruchStack.push(Me)
            Me.btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        End If
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        AbbrechenBasis()
    End Sub

End Class
