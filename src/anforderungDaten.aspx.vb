Imports nornetia.Profile
Imports nornetia.Hilfsklassen

''' <summary>
''' Edit page for the requirement profile currently selected in sm.AnforderungenListe (new for the
''' selected company, or existing). Edits go into that in-memory object; saving, deleting,
''' features, rights and duplicating are handled by the pages it redirects to.
''' </summary>
Public Class anforderungDaten
    Inherits nornetia.clsMeltenorPage

    Private anf As clsAnforderung

#Region " Vom Web Form Designer generierter Code "

    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents btnMerkmale As System.Web.UI.WebControls.Button
    Protected WithEvents btnSpeichern As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnRechte As System.Web.UI.WebControls.Button
    Protected WithEvents btnDuplizieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnSpeichern_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents txtStandTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandMonat As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandJahr As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRechte As System.Web.UI.WebControls.Label
    Protected WithEvents pnlBearbeiten As System.Web.UI.WebControls.Panel
    Protected WithEvents meltenorDrpArbeitsmarkt As c
    Protected WithEvents meltenorDrpNotwendigeQualifikationen As drpNotwendigeQualifikationen
    Protected WithEvents meltenorDrpBetriebsgroesse As drpBetriebsgroesse
    Protected WithEvents meltenorDrpBranche As drpBranchen

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)

        anf = sm.AnforderungenListe.SelectedItem
        If IsNothing(anf) Then Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        If Not anf.RechtSehen Then Response.Redirect("../service/loginWelcome.aspx")

        ' New profiles show Save and hide rights, delete and duplicate, as on faehigkeitDaten.
        Select Case anf.State
            Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                pnlBearbeiten.Visible = False
                btnSpeichern.Visible = True
                btnLoeschen.Visible = False
                btnRechte.Visible = False
                btnDuplizieren.Visible = False
            Case Else
                pnlBearbeiten.Visible = True
                btnSpeichern.Visible = anf.RechtSchreiben
                btnLoeschen.Visible = anf.RechtLoeschen
                btnRechte.Visible = True
                btnDuplizieren.Visible = True
        End Select
        btnSpeichern_2.Visible = btnSpeichern.Visible
        btnLoeschen_2.Visible = btnLoeschen.Visible

        If Not IsPostBack Then
            ' Callers such as the folder page select the profile without its features; save and
            ' the sheet need the features of this profile.
            If sm.MerkmalListe.Liste.Count = 0 OrElse sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> anf.ID Then
                sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(anf)
            End If
            transferAnforderungToSeite()
        End If
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        btnAbbrechen_2.Visible = btnAbbrechen.Visible
    End Sub

    Private Sub transferAnforderungToSeite()
        With anf
            txtRechte.Text = rm.getMeldung(clsConverter.getRechtText(CInt(.Rechte)))
            txtStandTag.Text = .Stand.Day.ToString
            txtStandMonat.Text = .Stand.Month.ToString
            txtStandJahr.Text = .Stand.Year.ToString
            meltenorDrpArbeitsmarkt.Wert = .Arbeitsmarkt
            meltenorDrpNotwendigeQualifikationen.Wert = .NotwendigeQualifikationen
            meltenorDrpBetriebsgroesse.Wert = .Betriebsgroesse
            meltenorDrpBranche.Wert = .Branche
        End With

        transferAnforderungToSeite(Page)
        If Not anf.RechtSchreiben Then disableFelder(Page)
    End Sub

    ''' <summary>
    ''' Binding by naming rule: a control whose ID starts with "txtP" shows the property named by
    ''' the rest of the ID (txtPTaetigkeit shows Taetigkeit).
    ''' </summary>
    Private Sub transferAnforderungToSeite(ByVal contr As Web.UI.Control)
        Dim c As Web.UI.Control
        For Each c In contr.Controls
            If Not IsNothing(c.ID) AndAlso c.ID.StartsWith("txtP") Then
                If TypeOf (c) Is System.Web.UI.WebControls.TextBox Then
                    CType(c, System.Web.UI.WebControls.TextBox).Text = clsConverter.dataToString(clsConverter.getEigenschaftValue(anf, c.ID.Substring(4)))
                ElseIf TypeOf (c) Is System.Web.UI.WebControls.Label Then
                    CType(c, System.Web.UI.WebControls.Label).Text = clsConverter.strToHTMLBR(clsConverter.dataToString(clsConverter.getEigenschaftValue(anf, c.ID.Substring(4))))
                End If
            End If
            Me.transferAnforderungToSeite(c)
        Next
    End Sub

    Private Sub transferSeiteToAnforderung()
        anf.Stand = clsConverter.toDate(txtStandTag.Text, txtStandMonat.Text, txtStandJahr.Text)
        anf.Arbeitsmarkt = meltenorDrpArbeitsmarkt.Wert
        anf.NotwendigeQualifikationen = meltenorDrpNotwendigeQualifikationen.Wert
        anf.Betriebsgroesse = meltenorDrpBetriebsgroesse.Wert
        anf.Branche = meltenorDrpBranche.Wert
        transferSeiteToAnforderung(Page)
    End Sub

    ''' <summary>
    ''' Only text boxes are written back; labels such as the created and changed fields stay read
    ''' only.
    ''' </summary>
    Private Sub transferSeiteToAnforderung(ByVal Contr As Web.UI.Control)
        Dim c As Web.UI.Control
        For Each c In Contr.Controls
            If Not IsNothing(c.ID) AndAlso c.ID.StartsWith("txtP") AndAlso TypeOf (c) Is System.Web.UI.WebControls.TextBox Then
                clsConverter.setEigenschaftValue(anf, c.ID.Substring(4), clsConverter.stringToData(CType(c, System.Web.UI.WebControls.TextBox).Text))
            End If
            Me.transferSeiteToAnforderung(c)
        Next
    End Sub

    ''' <summary>
    ''' Returns True or throws clsMeltenorException with a message key.
    ''' </summary>
    Private Function eingabePruefen() As Boolean
        Try
            clsConverter.toDate(txtStandTag.Text, txtStandMonat.Text, txtStandJahr.Text)
        Catch
            Throw New clsMeltenorException("FMFehlerDatum")
        End Try
        If (Trim(txtStandTag.Text) = "") Or (Trim(txtStandMonat.Text) = "") Or (Trim(txtStandJahr.Text) = "") Then Throw New clsMeltenorException("FMFehlerDatum")
        Return True
    End Function

    ''' <summary>
    ''' Checks and copies the input into the profile, then goes to the given page; on a fault the
    ''' message is shown and the page stays.
    ''' </summary>
    Private Sub uebernehmenUndWeiter(ByVal Ziel As String)
        Try
            If eingabePruefen() Then
                transferSeiteToAnforderung()
                Response.Redirect(Ziel)
            End If
        Catch MeltenorExc As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(MeltenorExc)
        Catch exc As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Printing is allowed only when the profile is unchanged after the page values are copied in.
    ''' </summary>
    Public Overrides Function druckVorbereiten() As Boolean
        druckVorbereiten = False
        Try
            If eingabePruefen() Then
                transferSeiteToAnforderung()
                If anf.State = clsBaseDbObject.ObjectState.osNotModified Then
                    druckVorbereiten = True
                Else
                    lblMeldung.Text = rm.getMeldung("MSieSollenZuerstDatenSpeichern")
                End If
            End If
        Catch tiExc As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(tiExc)
        Catch exc As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(exc.Message)
        End Try
    End Function

    Private Sub speichern()
        uebernehmenUndWeiter("anforderungSpeichern.aspx")
    End Sub

    Private Sub loeschen()
        Response.Redirect("anforderungLoeschen.aspx")
    End Sub

    Private Sub btnMerkmale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMerkmale.Click
        uebernehmenUndWeiter("anforderungMerkmale.aspx")
    End Sub

    Private Sub btnRechte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechte.Click
        sm.Rechteverwaltung.ID = anf.AID
        sm.Rechteverwaltung.ObjektTyp = nornetia.meltenorObjektTyp.meltenorOTAnforderung
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub

    ''' <summary>
    ''' The current input goes into the copy; firmaAuswaehlen.aspx picks the target company, makes
    ''' the profile a new duplicate and hands it to anforderungSpeichern.aspx.
    ''' </summary>
    Private Sub btnDuplizieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDuplizieren.Click
        uebernehmenUndWeiter("../firmen/firmaAuswaehlen.aspx")
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click, btnSpeichern_2.Click
        speichern()
    End Sub
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click, btnAbbrechen_2.Click
        AbbrechenBasis()
    End Sub
    Private Sub btnLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click, btnLoeschen_2.Click
        loeschen()
    End Sub
End Class
