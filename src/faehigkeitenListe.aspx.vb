' Shows the list of skill profiles, either for the client selected in the session or, when none is
' selected, with a link for choosing a client. Page_Load registers the page on the cancel stack.
' It then either dispatches a "cmd" query parameter such as "1:42" or renders the page. Rendering
' reloads the session list only when arriving from another page or when "alle" is given. It then
' passes the list to the user control, or starts a skill search when the list is overfull. The
' client link in the title leads back into the cmd path, which opens that client.
Imports System.Web.UI.WebControls
Imports nornetia.Profile
Imports nornetia.Hilfsklassen
Public Class faehigkeitenListe
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' These numbers travel in the cmd query string, so changing a value breaks links that were
    ''' already built.
    ''' </summary>
    Private Enum Command
        cmKlient = 1
    End Enum
    Private klient As clsKlient
    Protected WithEvents lblTitelListeFaehigkeiten As Label
    Protected WithEvents btnAbbrechen As Button
    Protected WithEvents kontextHilfe As Panel
    Protected WithEvents Titel As Label
    Protected UcListe As ucFaehigkeitenListe
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Page)

        ' A missing "alle" converts to 0 and takes the Else branch; "alle=1" clears the selected
        ' client, so klient below is Nothing.
        If CInt(Request("alle")) = 1 Then
            sm.KlientenListe.SelectedItem = Nothing
            sm.abbruchStack.push(Page, True)
        Else
            sm.abbruchStack.push(Page)
        End If

        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        klient = sm.KlientenListe.SelectedItem

        Dim Cmd As String = Request("cmd")
        ' In Visual Basic a missing parameter (Nothing) also equals "", so it renders the page.
        If Cmd <> "" Then
            ' "1:42" splits into {"1", "42"}: the command number and the client ID.
            doCommand(Cmd.Split(CType(":", Char)))
        Else
            seiteAnzeigen()
        End If
    End Sub
    Private Sub seiteAnzeigen()
        ' The list is reloaded when the referring page differs from this one or when "alle" is
        ' present; a request coming back from this same page reuses the list already held in the
        ' session.
        If (myName.CompareTo(clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) <> 0) Or Request("alle") <> "" Then

            sm.FaehigkeitenListe.aktualisieren(klient)
        End If

        Dim klientenLink As String
        If klient Is Nothing Then
            lblTitelListeFaehigkeiten.Text = rm.getMeldung("MFaehigkeitsprofile", True, Nothing) & " (<a href='../klienten/klientenListe.aspx'>" & rm.getMeldung("MKlientWaehlen", True, Nothing) & "</a>)"
        Else
            If Not klient.RechtSehen Then
                ' Response.Redirect ends the response, so no link is built for a client the user
                ' may not see.
                Response.Redirect("../service/loginWelcome.aspx")
            End If
            ' For client ID 42 the link carries ?cmd=1:42, and the names are HTML-encoded.
            klientenLink = " (<a href='" & myName & "?cmd=" & CInt(Command.cmKlient) & ":" & klient.ID & "'>" & clsConverter.strToHTML(klient.Zuname) & ", " & clsConverter.strToHTML(klient.Vorname) & "</a>)"
            lblTitelListeFaehigkeiten.Text = rm.getMeldung("MFaehigkeitsprofile", True, Nothing) & klientenLink
        End If

        If sm.FaehigkeitenListe.Liste.Ueberfuellt Then
            sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFaehigkeit, Me.Page, False)
        Else
            UcListe.go(sm.FaehigkeitenListe.Liste)
        End If
    End Sub
    Private Sub doCommand(ByVal Cmd() As String)
        ' An unknown command number matches no case, so nothing is rendered.
        Select Case CType(CInt(Cmd(0)), Command)
            Case Command.cmKlient : goToKlient(CInt(Cmd(1)))
        End Select
    End Sub
    Private Sub goToKlient(ByVal Id As Integer)
        sm.KlientenListe.SelectedID = Id
        ' When the ID is not in the loaded client list, the client is read from the database with
        ' read rights.
        If IsNothing(sm.KlientenListe.SelectedItem) Then
            sm.KlientenListe.SelectedItem = sm.Benutzer.DB.getKlient(ObjektRecht.orLESEN, Id)
        End If
        Response.Redirect("../klienten/klient.aspx")
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        AbbrechenBasis()
    End Sub
End Class
