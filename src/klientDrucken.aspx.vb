Imports nornetia.Hilfsklassen
Imports nornetia.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Print view of the selected client (sm.KlientenListe.SelectedItem), opened by ucDruckenKlient
''' after klient.druckVorbereiten. Labels named txtP&lt;Property&gt; show the property of that name.
''' </summary>
Public Class klientDrucken
    Inherits clsMeltenorPage

    ''' <summary>
    ''' The client shown. It is read again from sm.KlientenListe.SelectedItem on every load,
    ''' postbacks included.
    ''' </summary>
    Private v As clsKlient

    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen_2 As System.Web.UI.WebControls.Button
    Protected txtStand As System.Web.UI.WebControls.Label
    Protected txtGeburtsdatum As System.Web.UI.WebControls.Label
    Protected txtStatus As System.Web.UI.WebControls.Label
    Protected txtSchwerbehindert As System.Web.UI.WebControls.Label
    Protected txtArbeitsunfaehig As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me, False)
        ' A request from this page itself keeps the stored back target.
        If Not (IsPostBack Or myName.CompareTo(clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) = 0) Then
            ' Postbacks keep the stored target as well, so both cancel buttons lead back to the
            ' page that opened this print view.
            sm.referer = Request.ServerVariables("HTTP_REFERER")
        End If
        v = sm.KlientenListe.SelectedItem
        ' Redirect with only a URL ends the response, so the fields below are never read from a
        ' missing client or from one the user may not see.
        If IsNothing(v) Then Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        If Not v.RechtSehen Then Response.Redirect("../service/loginWelcome.aspx")

        txtStand.Text = v.Stand.ToShortDateString
        txtGeburtsdatum.Text = v.Geburtsdatum.ToShortDateString
        ' This uses the same keys as the drpStatus list: status 4 shows the text of
        ' drpStatusValue4.
        txtStatus.Text = rm.getMeldung("drpStatusValue" & v.Status)
        ' Flags are shown through clsConverter.JaNein rather than as True or False.
        txtSchwerbehindert.Text = clsConverter.JaNein(v.Schwerbehindert)
        txtArbeitsunfaehig.Text = clsConverter.JaNein(v.Arbeitsunfaehig)
        transferKlientToSeite(Page)
    End Sub

    Private Sub transferKlientToSeite(ByVal contr As Control)
        Dim c As Control
        For Each c In contr.Controls
            ' The walk recurses through the whole control tree. A Label with ID txtPName would get
            ' the property Name of v, because Substring(4) drops txtP. The fixed labels above
            ' don't start with txtP, so they keep their values.
            If Not IsNothing(c.ID) AndAlso c.ID.StartsWith("txtP") AndAlso TypeOf c Is Label Then
                CType(c, Label).Text = clsConverter.strToHTMLBR(clsConverter.dataToString( _
                    clsConverter.getEigenschaftValue(v, c.ID.Substring(4))))
            End If
            transferKlientToSeite(c)
        Next
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click, btnAbbrechen_2.Click
        Response.Redirect(sm.referer)
    End Sub
End Class
