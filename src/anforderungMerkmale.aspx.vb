' Shows the feature sheet of the requirement profile selected in sm.AnforderungenListe and sends
' save, delete, cancel, rights and master-data actions to other pages. Page_Load must run first on
' every request. It loads the selected profile into anf and redirects away when there is none or
' it may not be seen. On first load it also reloads the feature list, and then it calls
' seiteAnzeigen. seiteAnzeigen sets button visibility from the profile's state and rights, fills
' the header labels and has MerkmalBogen render the sheet in normal or Melba display mode. That
' mode is kept in sm.AnforderungenListe.AnzeigeModus across postbacks.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports nornetia.Profile
Imports nornetia.Merkmale
Imports nornetia.Hilfsklassen

Public Class anforderungMerkmale
    Inherits clsMeltenorPage

    Protected WithEvents btnProfilDaten As Button
    Protected WithEvents btnSpeichern As Button
    Protected WithEvents btnLoeschen As Button
    Protected WithEvents btnAbbrechen As Button
    Protected WithEvents btnSpeichern_2 As Button
    Protected WithEvents btnLoeschen_2 As Button
    Protected WithEvents btnAbbrechen_2 As Button
    Protected WithEvents pnlHauptBogen As Panel
    Protected WithEvents txtTaetigkeit As Label
    Protected WithEvents txtStand As Label
    Protected WithEvents txtBearbeiter As Label
    Protected WithEvents txtLizenzMELTENOR As Label
    Protected WithEvents txtFirmaAbteilung As Label
    Protected WithEvents txtAnsprechpartner As Label
    Protected WithEvents txtTelefon As Label
    Protected WithEvents Lan__AnforderungsprofilMerkmal As Label
    Protected WithEvents Lan__Taetigkeit As Label
    Protected WithEvents Lan__Stand As Label
    Protected WithEvents Lan__Bearbeiter As Label
    Protected WithEvents Lan__LizenzMELTENOR As Label
    Protected WithEvents Lan__Abteilung As Label
    Protected WithEvents Lan__Ansprechpartner As Label
    Protected WithEvents imgMelbaLogo As HtmlImage
    Protected WithEvents Lan__Bemerkungen As Label
    Protected WithEvents pnlMelba As Panel
    Protected WithEvents txtBemerlungen As TextBox
    Protected WithEvents lblMeldung As Label
    Protected WithEvents btnRechte As Button
    Protected WithEvents btn_AnzeigeModus As Button
    Protected WithEvents kontextHilfe As Panel
    Protected WithEvents Lan__Telefon As Label

    ''' <summary>
    ''' Page_Load shows SuchenBeisp and hides SuchenAnf only for a sample company's profile;
    ''' otherwise both keep their markup visibility.
    ''' </summary>
    Protected SuchenBeisp As ucSuchenBeisp
    Protected SuchenAnf As ucSuchenAnf
    Protected lblProfil As Label
    Protected MerkmalBogen As ucMerkmalBogen

    ''' <summary>
    ''' Reassigned at the start of every request in Page_Load; seiteAnzeigen, druckVorbereiten and
    ''' btnRechte_Click read it without checking for Nothing.
    ''' </summary>
    Private anf As clsAnforderung


#Region " Vom Web Form Designer generierter Code "

    '<summary>
    'Erforderliche Methode für die Designerunterstützung. 
    'Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
    '</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '    CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich.
        '    Nicht mit dem Code-Editor bearbeiten.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me) 'Muss der Benutzer angemeldet sein?
        anf = sm.AnforderungenListe.SelectedItem

        ' Response.Redirect(url) ends the response, so the rights check below never runs with anf
        ' set to Nothing.
        If IsNothing(anf) Then Response.Redirect("../service/loginWelcome.aspx")
        If anf.RechtSehen = False Then Response.Redirect("../service/loginWelcome.aspx")


        ' On the first request the mode is reset to normal, so a Melba mode left from an earlier
        ' visit does not carry over; postbacks keep the stored mode.
        If Not IsPostBack Then 'Nur beim ersten Aufruf
            sm.AnforderungenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amNormal
            Me.datenAktualisieren()
        End If
        ' Runs on every request, postbacks included, with editing commands enabled; event handlers
        ' run after Load, so a display-mode click renders the page a second time.
        Me.seiteAnzeigen(True)
        ' Reads the same selected item that was stored in anf.
        If sm.AnforderungenListe.SelectedItem.Firma.BeispielFirma = True Then
            Me.SuchenAnf.Visible = False
            Me.lblProfil.Text = rm.getMeldung("MBeispielprofil")
            Me.SuchenBeisp.Visible = True
        Else
            Me.lblProfil.Text = rm.getMeldung("MAnforderungsprofil")
        End If

    End Sub

    Private Sub seiteAnzeigen(ByVal CommandsBearbeiten As Boolean)
        ' The cancel buttons appear only when abbruchStack reports a way back for this page; each
        ' second button copies the visibility of its first counterpart.
        Me.btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        Me.btnAbbrechen_2.Visible = Me.btnAbbrechen.Visible

        Select Case anf.State

            ' A profile that was never saved cannot be deleted. The save buttons are shown again
            ' here, so a previous Melba view does not leave them hidden; the rights button keeps
            ' its markup default.
            Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified 'neue Anforderung
                Me.btnSpeichern.Visible = True
                Me.btnSpeichern_2.Visible = True
                Me.btnLoeschen.Visible = False
                Me.btnLoeschen_2.Visible = False

            Case Else
                ' For a saved profile of a sample company, an administrator gets neither the save
                ' nor the rights button, while other users get them only with write or owner
                ' rights; for other companies the rights button is always shown.
                If anf.Firma.BeispielFirma Then
                    If sm.Benutzer.Admin Then
                        Me.btnSpeichern.Visible = False
                        Me.btnSpeichern_2.Visible = False
                        Me.btnRechte.Visible = False
                    Else
                        Me.btnSpeichern.Visible = anf.RechtSchreiben
                        Me.btnSpeichern_2.Visible = anf.RechtSchreiben
                        Me.btnRechte.Visible = anf.RechtBesitzer
                    End If
                Else
                    Me.btnSpeichern.Visible = anf.RechtSchreiben
                    Me.btnSpeichern_2.Visible = anf.RechtSchreiben
                    Me.btnRechte.Visible = True
                End If
                ' In every saved case the delete buttons follow RechtLoeschen alone.
                Me.btnLoeschen.Visible = anf.RechtLoeschen
                Me.btnLoeschen_2.Visible = anf.RechtLoeschen

        End Select

        ' Melba mode overrides the save visibility set above, whatever the rights.
        If sm.AnforderungenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amMelba Then
            Me.btnSpeichern.Visible = False
            Me.btnSpeichern_2.Visible = False
        End If

        'Daten anzeigen
        Me.txtAnsprechpartner.Text = clsConverter.strToHTMLBR(anf.Ansprechpartner)
        ' Shows the last editor and falls back to the creator when GeaendertVon is empty.
        If anf.GeaendertVon <> "" Then
            Me.txtBearbeiter.Text = anf.GeaendertVon
        Else
            Me.txtBearbeiter.Text = anf.ErstelltVon
        End If
        Me.txtFirmaAbteilung.Text = clsConverter.strToHTMLBR(anf.FirmaAbteilung)
        Me.txtLizenzMELTENOR.Text = clsConverter.strToHTMLBR(anf.LizenzMELTENOR)
        Me.txtStand.Text = anf.Stand.ToShortDateString
        Me.txtTaetigkeit.Text = clsConverter.strToHTMLBR(anf.Taetigkeit)
        Me.txtTelefon.Text = clsConverter.strToHTMLBR(anf.Telefon)

        ' In Melba mode the current sheet and selected entry are saved here. The list is then
        ' forced to the main sheet with SelectedID 0 for rendering, and both values are written
        ' back after go. Example: a user on a sub-sheet with entry 7 sees Melba starting from the
        ' main sheet, and after switching back to normal still sees that sub-sheet with entry 7.
        ' In normal mode both variables stay unset and are not used.
        Dim AltBogen As clsLMerkmale.BogenId
        Dim AltID As Integer
        Select Case sm.AnforderungenListe.AnzeigeModus
            Case clsBogenGenerator.AnzeigeModus.amMelba
                AltBogen = sm.MerkmalListe.Liste.Bogen
                AltID = sm.MerkmalListe.Liste.SelectedID
        End Select

        If sm.AnforderungenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amMelba Then
            'Melba-Bogen ohne Komponenten immer immer von vorne beginnen.
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biHaupt
            sm.MerkmalListe.Liste.SelectedID = 0
        End If

        ' go returns the sheet it rendered; the header panel is shown only for the main sheet.
        Dim fb As clsLMerkmale.BogenId = MerkmalBogen.go(clsProfil.ProfilTyp.ptAnforderung, sm.AnforderungenListe.AnzeigeModus, CommandsBearbeiten)
        If fb = clsLMerkmale.BogenId.biHaupt Then
            pnlHauptBogen.Visible = True
        Else
            pnlHauptBogen.Visible = False
        End If


        Select Case sm.AnforderungenListe.AnzeigeModus
            Case clsBogenGenerator.AnzeigeModus.amMelba
                'Alten Stand wiederherstellen
                sm.MerkmalListe.Liste.Bogen = AltBogen
                sm.MerkmalListe.Liste.SelectedID = AltID
                'Umschalten, um MELTENOR zu sehen
                imgMelbaLogo.Visible = True
                Me.btn_AnzeigeModus.Text = rm.getMeldung("MAlsMeltenorAnzeigen")
            Case Else
                'Umschalten, um Melba zu sehen
                Me.btn_AnzeigeModus.Text = rm.getMeldung("MAlsMelbaAnzeigen")
                imgMelbaLogo.Visible = False

        End Select

        'Falls die Anforderung nicht veränderbar ist, Felder als Read Only.
        If anf.RechtSchreiben = False Or Me.anf.Firma.BeispielFirma And sm.Benutzer.Admin Then
            Me.disableFelder(Me.Page)
        End If


    End Sub

    ''' <summary>
    ''' Reloads the feature list from the database when it is empty or when its first entry belongs
    ''' to another profile. Only index 0 is checked, so a list whose first item matches anf.ID is
    ''' kept as it is.
    ''' </summary>
    Private Sub datenAktualisieren()
        Dim LMerkmaleInvalid As Boolean = False
        'Merkmale
        If sm.MerkmalListe.Liste.Count = 0 Then
            LMerkmaleInvalid = True
        Else
            If sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> anf.ID Then
                LMerkmaleInvalid = True
            End If
        End If

        If LMerkmaleInvalid = True Then
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(anf)
        End If
    End Sub

    ''' <summary>
    ''' Allows printing only for a profile in state osNotModified; new or modified profiles return
    ''' False and show a message asking the user to save first.
    ''' </summary>
    Public Overrides Function druckVorbereiten() As Boolean
        Dim OK As Boolean = False

        Select Case anf.State
            Case clsBaseDbObject.ObjectState.osNotModified 'Profil ohne Änderung (dirty flag für child objects?)
                OK = True

            Case Else 'z.b. neues Profil -> nicht drucken
                lblMeldung.Text = rm.getMeldung("MSieSollenZuerstDatenSpeichern")
        End Select

        Return OK
    End Function


    ''' <summary>
    ''' Saving and deleting happen on separate pages; the redirect ends this response.
    ''' </summary>
    Private Sub Speichern()
        Response.Redirect("anforderungSpeichern.aspx")
    End Sub

    Private Sub Abbrechen()
        AbbrechenBasis()
    End Sub

    Private Sub Loeschen()
        Response.Redirect("anforderungLoeschen.aspx")
    End Sub

    '***** Events *****

    Private Sub btnProfilDaten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProfilDaten.Click
        Response.Redirect("anforderungDaten.aspx")
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        Me.Speichern()
    End Sub

    Private Sub btnLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click
        Me.Loeschen()
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        Me.Abbrechen()
    End Sub

    Private Sub btnSpeichern_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern_2.Click
        Me.Speichern()
    End Sub

    Private Sub btnLoeschen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen_2.Click
        Me.Loeschen()
    End Sub

    Private Sub btnAbbrechen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        Me.Abbrechen()
    End Sub

    Private Sub btnRechte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechte.Click
        ' The profile's AID and the object type are stored on sm.Rechteverwaltung before the
        ' redirect, because the redirect ends the request and nothing after it runs.
        sm.Rechteverwaltung.ID = Me.anf.AID
        sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTAnforderung
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub

    Private Sub btn_AnzeigeModus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AnzeigeModus.Click
        ' Toggles between the two display modes and leaves any other mode value unchanged.
        ' Page_Load already rendered the page in the old mode, so it is rendered again here with
        ' editing commands off.
        Select Case sm.AnforderungenListe.AnzeigeModus
            Case clsBogenGenerator.AnzeigeModus.amMelba
                sm.AnforderungenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amNormal
            Case clsBogenGenerator.AnzeigeModus.amNormal
                sm.AnforderungenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amMelba
        End Select
        Me.seiteAnzeigen(False)
    End Sub
End Class
