Imports nornetia.Hilfsklassen
Imports nornetia.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Print view of the selected company (sm.FirmenListe.SelectedItem), opened by ucDruckenFirma after
''' firma.druckVorbereiten. Labels named txtP&lt;Property&gt; show the property of that name.
''' </summary>
Public Class firmaDrucken
    Inherits clsMeltenorPage

    ''' <summary>
    ''' The company shown. It is read again from sm.FirmenListe.SelectedItem on every load,
    ''' postbacks included.
    ''' </summary>
    Private f As clsFirma

    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen_2 As System.Web.UI.WebControls.Button
    Protected txtStand As System.Web.UI.WebControls.Label
    Protected txtBetriebsgroesse As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me, False)
        ' A request from this page itself keeps the stored back target.
        If Not (IsPostBack Or myName.CompareTo(clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) = 0) Then
            ' Postbacks also keep the stored target, so both cancel buttons return to the page
            ' that first opened the print view.
            sm.referer = Request.ServerVariables("HTTP_REFERER")
        End If
        f = sm.FirmenListe.SelectedItem
        ' Redirect with only a URL ends the response, so nothing below runs for a missing company
        ' or for one the user may not see.
        If IsNothing(f) Then Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        If Not f.RechtSehen Then Response.Redirect("../service/loginWelcome.aspx")

        txtStand.Text = f.Stand.ToShortDateString
        ' The key is the prefix plus the stored number: Betriebsgroesse 3 gives
        ' drpBetriebsgroessevalue3.
        txtBetriebsgroesse.Text = Server.HtmlDecode(rm.getMeldung("drpBetriebsgroessevalue" & f.Betriebsgroesse))
        transferFirmaToSeite(Page)
    End Sub

    Private Sub transferFirmaToSeite(ByVal contr As Control)
        Dim c As Control
        For Each c In contr.Controls
            ' The recursive call below also reaches labels inside nested containers. A Label with
            ' ID txtPName would get the property Name of f, because Substring(4) drops txtP; line
            ' breaks in the value are turned into HTML.
            If Not IsNothing(c.ID) AndAlso c.ID.StartsWith("txtP") AndAlso TypeOf c Is Label Then
                CType(c, Label).Text = clsConverter.strToHTMLBR(clsConverter.dataToString( _
                    clsConverter.getEigenschaftValue(f, c.ID.Substring(4))))
            End If
            transferFirmaToSeite(c)
        Next
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click, btnAbbrechen_2.Click
        Response.Redirect(sm.referer)
    End Sub
End Class
