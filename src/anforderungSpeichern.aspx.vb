Option Strict On
Option Explicit On

Imports nornetia.Merkmale
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

''' <summary>
''' Saves sm.AnforderungenListe.SelectedItem with the feature values in sm.MerkmalListe (new,
''' duplicated or changed), the counterpart of faehigkeitSpeichern.
''' </summary>
Public Class anforderungSpeichern : Inherits clsMeltenorPage

    ''' <summary>
    ''' Saves the selected requirement profile together with the session's feature list. On the
    ''' first load, if any features are unrated, a question panel appears and saving waits for
    ''' btnJa; otherwise it saves at once. speichern picks insert or update from the profile's
    ''' state, then shows the saved panel and resets the feature list. Errors appear in lblMeldung
    ''' and the page stays. The other buttons only redirect.
    ''' </summary>
    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnListeAlleAnforderungen As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueckAnforderungsmerkmale As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueckAnforderungHauptseite As System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents lblNichtBeurteilt As System.Web.UI.WebControls.Label
    Protected WithEvents pnlNichtBeurteilt As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlGespeichert As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Read only inside speichern. When the save runs straight from the first load, the box still
    ''' has its markup default; only the btnJa path can carry the user's choice.
    ''' </summary>
    Protected WithEvents cbAuto As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lblAnforderungSpeichernOK As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        ' With unrated features the user is asked first (btnJa); otherwise the profile is saved at
        ' once.
        If IsPostBack = False Then
            Dim i As Integer = sm.MerkmalListe.Liste.anzahlNichtBeurteilt
            If i > 0 Then
                pnlNichtBeurteilt.Visible = True
                lblNichtBeurteilt.Text = rm.getMeldung("MEsSindXMerkmaleNichtBeurteiltWorden", i.ToString, True)
            Else
                speichern()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This runs only on a postback, where Page_Load skips its own save, so the profile is saved
    ''' once. Hiding the question panel first leaves only the result or the error visible.
    ''' </summary>
    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        pnlNichtBeurteilt.Visible = False
        speichern()
    End Sub

    Private Sub speichern()
        lblMeldung.Text = ""
        Try
            Dim a As clsAnforderung = sm.AnforderungenListe.SelectedItem()
            Dim l As clsLMerkmale = sm.MerkmalListe.Liste

            ' Unrated features get mode "K" before they are stored.
            If cbAuto.Checked Then
                l.BmModusSetzen("K")
            End If

            ' New, modified-new and duplicated profiles are inserted with DB.add, appended to the
            ' session list, and add one to the company's requirement count; they differ only in
            ' the message. Every other state, osNotModified included, goes through DB.save.
            Select Case a.State
                Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                    sm.Benutzer.DB.add(a, l)
                    ' These lines follow DB.add, so if the insert throws, neither the in-memory
                    ' list nor the company count changes.
                    sm.AnforderungenListe.Liste.add(a)
                    a.Firma.AnzAnforderungen += 1
                    lblAnforderungSpeichernOK.Text = rm.getMeldung("MAnforderungWurdeAngelegt")
                Case clsBaseDbObject.ObjectState.osNewDupliziert
                    sm.Benutzer.DB.add(a, l)
                    sm.AnforderungenListe.Liste.add(a)
                    a.Firma.AnzAnforderungen += 1
                    lblAnforderungSpeichernOK.Text = rm.getMeldung("MAnforderungWurdeDupliziert")
                Case Else
                    sm.Benutzer.DB.save(a, l)
                    lblAnforderungSpeichernOK.Text = rm.getMeldung("MAnforderungWurdeGespeichert")
            End Select

            pnlGespeichert.Visible = True
            btnListeAlleAnforderungen.Visible = True

            ' Only after the database call returned, so a failed save keeps the modified flags.
            l.flagsSetzen(DbObjectFlags.IsNewModified Or DbObjectFlags.IsModified, False)
            ' Sets the feature list back to the main sheet and clears its selected ID (0), so a
            ' later feature page starts from there.
            l.Bogen = clsLMerkmale.BogenId.biHaupt
            l.SelectedID = 0
        Catch ex As clsMeltenorException
            ' pnlGespeichert and the list button become visible only after a successful save, so
            ' on an error they keep their previous visibility.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        End Try
    End Sub

    Private Sub btnZurueckAnforderungsmerkmale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueckAnforderungsmerkmale.Click
        Response.Redirect("anforderungMerkmale.aspx")
    End Sub

    Private Sub btnZurueckAnforderungHauptseite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueckAnforderungHauptseite.Click
        Response.Redirect("anforderungDaten.aspx")
    End Sub

    Private Sub btnListeAlleAnforderungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListeAlleAnforderungen.Click
        Response.Redirect("anforderungenListe.aspx")
    End Sub

End Class
