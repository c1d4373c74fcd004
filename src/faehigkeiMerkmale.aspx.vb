' Shows the characteristic sheet of the capability selected in the session list, together with its
' header data, and offers save, delete, cancel, rights and view-mode switching. Page_Load takes
' the selected capability into fae, redirects when it is missing or may not be viewed, loads its
' characteristics on the first request and then builds the page through seiteAnzeigen. The display
' mode lives in sm.FaehigkeitenListe.AnzeigeModus, so it survives postbacks and decides the
' buttons, the logo and how MerkmalBogen renders. Save and delete are handled by separate pages
' reached through redirects.
Imports nornetia.Profile

Partial Public Class faehigkeiMerkmale
    Inherits clsMeltenorPage


    Protected MerkmalBogen As ucMerkmalBogen
    ''' <summary>
    ''' Selected capability, set again on every request in Page_Load; every other method reads it.
    ''' </summary>
    Private fae As clsFaehigkeit

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Designer erforderlich
        'Den Code nicht mit dem Code-Editor bearbeiten
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        fae = sm.FaehigkeitenListe.SelectedItem

        ' Response.Redirect ends the response, so a missing selection never reaches the RechtSehen
        ' check on the next line.
        If IsNothing(fae) Then Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        If fae.RechtSehen = False Then Response.Redirect("../service/loginWelcome.aspx")

        If Not IsPostBack Then
            ' Each first visit starts in normal mode, whatever mode was left in the session.
            sm.FaehigkeitenListe.AnzeigeModus = Merkmale.clsBogenGenerator.AnzeigeModus.amNormal
            datenAktualisieren()
        End If

        ' ASP.NET runs Load before click handlers, so a mode-switch postback builds the page here
        ' and then again in btn_AnzeigeModus_Click.
        seiteAnzeigen(True)

    End Sub

    Private Sub seiteAnzeigen(ByVal CommandsBearbeiten As Boolean)
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        btnAbbrechen_2.Visible = btnAbbrechen.Visible
        Select Case fae.State
            ' For new profiles only the delete button is hidden; the save button is shown again
            ' here, so a previous Melba view does not leave it hidden.
            Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                btnSpeichern.Visible = True
                btnLoeschen.Visible = False
            Case Else
                btnSpeichern.Visible = fae.RechtSchreiben
                btnLoeschen.Visible = fae.RechtLoeschen
        End Select
        ' This check runs after the state rules, so in this mode both save buttons stay hidden,
        ' even for a new profile.
        If sm.FaehigkeitenListe.AnzeigeModus = Merkmale.clsBogenGenerator.AnzeigeModus.amMelba Then
            btnSpeichern.Visible = False
            btnSpeichern_2.Visible = False
        End If

        txtKlient.Text = Hilfsklassen.clsConverter.strToHTMLBR(fae.AnzeigeOhneStand)
        ' The last editor is shown when one is recorded; otherwise the creator is shown.
        If fae.GeaendertVon <> "" Then
            txtBearbeiter.Text = fae.GeaendertVon
        Else
            txtBearbeiter.Text = fae.ErstelltVon
        End If

        txtLizenzMELTENOR.Text = Hilfsklassen.clsConverter.strToHTMLBR(fae.LizenzMELTENOR)
        txtStand.Text = fae.Stand.ToShortDateString
        txtHauptdiagnose.Text = Hilfsklassen.clsConverter.strToHTMLBR(fae.Hauptdiagnose)

        '==================================================================================================
        'Die folgende Schritte dienen Tricks :
        'Beim Laden des Bogen die desselbe Bogen-ID aufrechterhalten
        Dim alteBogenId As Merkmale.clsLMerkmale.BogenId
        Dim alteSelectedMID As Integer

        Select Case sm.FaehigkeitenListe.AnzeigeModus
            Case Merkmale.clsBogenGenerator.AnzeigeModus.amMelba
                alteBogenId = sm.MerkmalListe.Liste.Bogen
                alteSelectedMID = sm.MerkmalListe.Liste.SelectedID
        End Select

        'Bogen-Setting muss vor der BogenAnzeigen() gemacht werden
        If sm.FaehigkeitenListe.AnzeigeModus = Merkmale.clsBogenGenerator.AnzeigeModus.amMelba Then
            sm.MerkmalListe.Liste.Bogen = Merkmale.clsLMerkmale.BogenId.biHaupt
            sm.MerkmalListe.Liste.SelectedID = 0
        End If

        Dim mBogen As Merkmale.clsLMerkmale.BogenId
        ' The returned sheet decides whether the main-sheet panel is shown.
        mBogen = MerkmalBogen.go(Profile.clsProfil.ProfilTyp.ptFaehigkeit, sm.FaehigkeitenListe.AnzeigeModus, CommandsBearbeiten)

        If mBogen = Merkmale.clsLMerkmale.BogenId.biHaupt Then
            pnlHauptBogen.Visible = True
        Else
            pnlHauptBogen.Visible = False
        End If

        Select Case sm.FaehigkeitenListe.AnzeigeModus
            Case Merkmale.clsBogenGenerator.AnzeigeModus.amMelba
                sm.MerkmalListe.Liste.Bogen = alteBogenId
                sm.MerkmalListe.Liste.SelectedID = alteSelectedMID
                imgMelbaLogo.Visible = True
                btn_AnzeigeModus.Text = rm.getMeldung("MAlsMeltenorAnzeigen")
            Case Else
                btn_AnzeigeModus.Text = rm.getMeldung("MAlsMelbaAnzeigen")
                imgMelbaLogo.Visible = False
        End Select

        If fae.RechtSchreiben = False Then
            ' Applied last, so read-only users get disabled fields in both modes.
            disableFelder(Page)
        End If
        btnSpeichern_2.Visible = btnSpeichern.Visible
        btnLoeschen_2.Visible = btnLoeschen.Visible
    End Sub

    ''' <summary>
    ''' Reloads the characteristic list only when it is empty or belongs to another profile.
    ''' Example: the list holds entries whose first Profil.ID is 7 while fae.ID is 9, so it is
    ''' loaded again for fae; the first entry is taken to stand for the whole list.
    ''' </summary>
    Private Sub datenAktualisieren()
        Dim aktualisieren As Boolean

        aktualisieren = False
        If sm.MerkmalListe.Liste.Count = 0 Then
            aktualisieren = True
        Else
            If sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> fae.ID Then
                aktualisieren = True
            End If
        End If

        If aktualisieren Then sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(fae)

    End Sub

    ''' <summary>
    ''' Printing is allowed only for an unchanged saved object; any other state, including new ones,
    ''' shows a please-save message and returns False.
    ''' </summary>
    Public Overrides Function druckVorbereiten() As Boolean
        Dim druckFuerMelbaBogen As Boolean

        druckFuerMelbaBogen = False

        Select Case fae.State
            Case clsBaseDbObject.ObjectState.osNotModified
                druckFuerMelbaBogen = True
            Case Else
                lblMeldung.Text = rm.getMeldung("MSieSollenZuerstDatenSpeichern")
        End Select
        Return druckFuerMelbaBogen

    End Function

    Private Sub Speichern()
        Response.Redirect("faehigkeitSpeichern.aspx")
    End Sub

    Private Sub Loeschen()
        Response.Redirect("faehigkeitLoeschen.aspx")
    End Sub

    Private Sub Abbrechen()
        AbbrechenBasis()
    End Sub


#Region "Events"

    Private Sub btnProfilDaten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfilDaten.Click
        Response.Redirect("faehigkeitDaten.aspx")
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        Speichern()
    End Sub

    Private Sub btnLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click
        Loeschen()
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        Abbrechen()
    End Sub

    Private Sub btnSpeichern_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern_2.Click
        Speichern()
    End Sub

    Private Sub btnLoeschen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen_2.Click
        Loeschen()
    End Sub

    Private Sub btnAbbrechen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        Abbrechen()
    End Sub

    Private Sub btn_AnzeigeModus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AnzeigeModus.Click
        ' Only these two modes are switched; any other mode stays as it is.
        Select Case sm.FaehigkeitenListe.AnzeigeModus
            Case Merkmale.clsBogenGenerator.AnzeigeModus.amMelba
                sm.FaehigkeitenListe.AnzeigeModus = Merkmale.clsBogenGenerator.AnzeigeModus.amNormal
            Case Merkmale.clsBogenGenerator.AnzeigeModus.amNormal
                sm.FaehigkeitenListe.AnzeigeModus = Merkmale.clsBogenGenerator.AnzeigeModus.amMelba
        End Select
        ' Passing False renders the sheet without edit commands after a switch.
        seiteAnzeigen(False)
    End Sub

    Private Sub btnRechte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechte.Click
        ' The rights page takes its target from the session, so the ID and type must be set before
        ' the redirect.
        sm.Rechteverwaltung.ID = fae.FID
        sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTFaehigkeit
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub

#End Region

End Class
