Imports nornetia.Hilfsklassen
Imports nornetia.Hilfsklassen.clsConverter

Public Class anforderungLoeschen
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Sie kann mit dem Web Form Designer modifiziert werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form Designer erforderlich.
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Page)

        ' Only the first request shows the question. On the Ja postback Page_Load runs before
        ' btnJa_Click, which then hides it.
        If Not IsPostBack Then
            pnlLoeschen.Visible = True
            Lan__WeitereNavigation.Visible = False
            Lan__Anforderungloeschentext.Visible = True
        End If
    End Sub

    Private Sub btnNein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNein.Click
        Response.Redirect("anforderungMerkmale.aspx")
    End Sub

    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        Try
            '**Case: Job
            If Not sm.Ordnerverwaltung Is Nothing Then
                sm.Ordnerverwaltung.Ordnerverwaltung.deleteObjekt(sm.AnforderungenListe.SelectedItem.ID)
            End If
            ' If this call throws, control jumps to the Catch, so the company count and the
            ' list below stay unchanged.
            sm.Benutzer.DB.delete(sm.AnforderungenListe.SelectedItem)
            sm.AnforderungenListe.SelectedItem.Firma.AnzAnforderungen -= 1
            sm.AnforderungenListe.Liste.Remove(sm.AnforderungenListe.SelectedItem.ID)

            pnlLoeschen.Visible = False
            lblMeldung.Text = rm.getMeldung("MAnforderungsprofilWurdeGeloescht", True, Nothing)
            Lan__WeitereNavigation.Visible = True
            Lan__Anforderungloeschentext.Visible = False
        Catch ex As clsMeltenorException
            ' This Catch must stay before the general one, or these exceptions would no longer
            ' get their text from rm.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = strToHTMLBR(ex.Message)
        End Try
    End Sub
End Class
