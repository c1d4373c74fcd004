''' <summary>
''' Saves the session's selected comparison to the database on the page's first request. New objects
''' are inserted and all others are updated, together with the session's feature list. Afterwards a
''' temporary comparison is removed from the session list, while a permanent one has its feature
''' list reset. Errors appear in a message label, and the two buttons redirect to the comparison
''' list or back to the feature page.
''' </summary>
Public Class vergleichSpeichern
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Web Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für die Unterstützung des Web Form-Designers erforderlich
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents pnlGespeichert As System.Web.UI.WebControls.Panel
    Protected WithEvents lblVergleichSpeichernOK As System.Web.UI.WebControls.Label
    Protected WithEvents btnListeVergleiche As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueckVerglecih As System.Web.UI.WebControls.Button

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' speichern runs only on the first request, not when either button posts back.
        sm.validateMe(Me)
        If Not IsPostBack Then
            speichern()
        End If

    End Sub
    Private Sub speichern()
        Dim v As Profile.clsVergleich

        Dim ml As Merkmale.clsLMerkmale
        Dim vid As Integer
        ' The VID is kept so that, after a temporary save, the entry can be removed from the list
        ' by its ID.
        v = sm.VergleichListe.SelectedItem
        vid = v.VID
        Try
            ml = sm.MerkmalListe.Liste
            ' States osNew and osNewModified go through DB.add; every other state goes through
            ' DB.save.
            Select Case v.State
                Case Profile.clsProfil.ObjectState.osNewModified, Profile.clsProfil.ObjectState.osNew
                    sm.Benutzer.DB.add(v, ml)
                    lblVergleichSpeichernOK.Text = rm.getMeldung("MVergleichWurdeAngelegt", True)

                Case Else
                    sm.Benutzer.DB.save(v, ml)
                    lblVergleichSpeichernOK.Text = rm.getMeldung("MVergleichWurdeGespeichert", True)

            End Select
            ' When the flTempVergleiche session flag is set, the comparison leaves the session
            ' list, the abort stack is popped and the back button is hidden.
            If sm(Hilfsklassen.SessionFlags.flTempVergleiche) Then
                sm.VergleichListe.Liste.Remove(vid)
                ml = Nothing
                sm.abbruchStack.pop()
                btnZurueckVerglecih.Visible = False
            Else
                ' Otherwise both loaded-from flags are cleared, the sheet returns to biHaupt and
                ' the selection is reset to 0.
                ml.flagsSetzen(DbObjectFlags.objIstAusVergleichGeladen Or DbObjectFlags.objISTAusDBGeladen, False)
                ml.Bogen = Merkmale.clsLMerkmale.BogenId.biHaupt
                ml.SelectedID = 0
            End If


            ' The success panel and list button appear only after a save without exceptions.
            pnlGespeichert.Visible = True
            btnListeVergleiche.Visible = True

        Catch ie As Hilfsklassen.clsMeltenorException
            ' Application exceptions get a localized message through rm. Any other exception shows
            ' its raw message, converted to HTML line breaks.
            lblMeldung.Text = rm.getMeldung(ie)
        Catch ex As System.Exception
            lblMeldung.Text = Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try

    End Sub

    Private Sub btnListeVergleiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListeVergleiche.Click
        Response.Redirect("vergleicheListe.aspx")
    End Sub

    Private Sub btnZurueckVerglecih_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueckVerglecih.Click
        Response.Redirect("vergleichMerkmale.aspx")

    End Sub
End Class
