' Shows a saved or temporary comparison of a left and a right profile: its metadata, the feature
' sheet and the save, delete, cancel and rights actions. Page_Load picks the selected comparison
' into ver, checks view rights, then sets titles, CSS classes and button visibility from the
' comparison type, object state and rights. On the first request it registers the page for
' cancelling, makes sure the feature list belongs to this comparison and works out whether both
' requirement profiles share an owner. Every other member reads ver, so Page_Load must run before
' the click handlers and druckVorbereiten, which ASP.NET's event order ensures.
Imports nornetia.Profile
Imports nornetia.Profile.clsVergleich
Imports nornetia.Profile.clsProfil.ProfilTyp
Imports nornetia.Profile.clsVergleich.pvTyp
Imports nornetia.Merkmale
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class vergleichMerkmale
    Inherits clsMeltenorPage

    ''' <summary>
    ''' User control that renders the feature sheet; bogenAnzeigen calls its go method and uses the
    ''' returned sheet ID to decide which header panels are shown.
    ''' </summary>
    Protected MerkmalBogen As ucMerkmalBogen

    Protected druckenVer As ucDruckenVer

    ''' <summary>
    ''' Comparison being shown, taken afresh on every request in Page_Load and read by all other
    ''' methods.
    ''' </summary>
    Private ver As Profile.clsVergleich

    ''' <summary>
    ''' Each action has a second button with suffix _2 whose click runs the same method; its
    ''' visibility is copied from the first button at the end of Page_Load.
    ''' </summary>
    Protected WithEvents btnLoeschen As Button
    Protected WithEvents btnLoeschen_2 As Button
    Protected WithEvents btnAbbrechen As Button
    Protected WithEvents btnAbbrechen_2 As Button
    Protected WithEvents btnSpeichern As Button
    Protected WithEvents btnSpeichern_2 As Button
    Protected WithEvents pnlLAnzeigeHaupt As Panel
    Protected WithEvents pnlProfilIco As Panel
    Protected WithEvents pnlRAnzeigeHaupt As Panel
    Protected WithEvents pnlLAnzeige As Panel
    Protected WithEvents pnlHauptBogen As Panel
    Protected WithEvents pnlRAnzeige As Panel
    Protected WithEvents lblLAnzeige As Label
    Protected WithEvents lblRAnzeige As Label
    Protected WithEvents txtLAnzeige As Label
    Protected WithEvents txtRAnzeige As Label
    Protected WithEvents txtLizenzMELTENOR As Label
    Protected WithEvents txtBemerkung As TextBox
    Protected WithEvents txtLStand As Label
    Protected WithEvents txtRBearbeiter As Label
    Protected WithEvents txtLBearbeiter As Label
    Protected WithEvents txtLLizenz As Label
    Protected WithEvents txtRStand As Label
    Protected WithEvents txtRLizenz As Label
    Protected WithEvents Lan__LStand As Label
    Protected WithEvents Lan__LBearbeiter As Label
    Protected WithEvents Lan__LLizenz As Label
    Protected WithEvents Lan__RStand As Label
    Protected WithEvents Lan__RBearbeiter As Label
    Protected WithEvents Lan__RLizenz As Label
    Protected WithEvents Lan__Bemerkung As Label
    Protected WithEvents Lan__ErstelltAm As Label
    Protected WithEvents Lan__ErstelltVon As Label
    Protected WithEvents lblTitelProfilvergleich As Label
    Protected WithEvents txtGeaendertVon As Label
    Protected WithEvents Lan__GeaendertAm As Label
    Protected WithEvents txtGeaendertAm As Label
    Protected WithEvents Lan__GeaendertVon As Label
    Protected WithEvents txtErstelltAm As Label
    Protected WithEvents txtErstelltVon As Label
    Protected WithEvents Lan__Rechte As Label
    Protected WithEvents txtRechte As Label
    Protected WithEvents btnRechte As Button
    Protected WithEvents lblMeldung As Label
    Protected WithEvents Lan__LizenzMELTENOR As Label

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Sie kann mit dem Web Form Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form Designer ist für den Aufruf dieser Methode erforderlich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before any access to the selected comparison.
        sm.validateMe(Me)

        ver = sm.VergleichListe.SelectedItem

        ' Response.Redirect with only a URL ends the response, so the code below never runs
        ' without a comparison or without the right to view it.
        If IsNothing(ver) Then
            response.redirect("../service/objektNichtVerfuegbar.aspx")
        End If

        If Not ver.RechtSehen Then
            Response.Redirect("../service/loginWelcome.aspx")
        End If

        pnlProfilIco.Controls.Add(New LiteralControl(nornetia.Hilfsklassen.clsUtilites.getVergleichProfilBild(ver.profilVergleichTyp, rm)))

        ' Picks the page title by comparison type; pvtAA_Fmin shares the pvtA_FFmin key, and any
        ' other type leaves the label as it is in the markup.
        Select Case ver.profilVergleichTyp
            Case pvTyp.pvtA_AAmax
                lblTitelProfilvergleich.Text = rm.getMeldung("MpvtA_AAmax")
            Case pvTyp.pvtA_AAmin
                lblTitelProfilvergleich.Text = rm.getMeldung("MpvtA_AAmin")
            Case pvTyp.pvtA_FFmin, pvTyp.pvtAA_Fmin
                lblTitelProfilvergleich.Text = rm.getMeldung("MpvtA_FFmin")
            Case pvTyp.pvtF_FFmax
                lblTitelProfilvergleich.Text = rm.getMeldung("MpvtF_FFmax")
            Case pvTyp.pvtF_FFmin
                lblTitelProfilvergleich.Text = rm.getMeldung("MpvtF_FFmin")
        End Select

        ' New comparisons cannot be deleted yet and keep the save button as declared in the
        ' markup; only stored ones, modified or not, take save and delete visibility from the
        ' write and delete rights.
        Select Case ver.State
            Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                btnLoeschen.Visible = False
            Case clsBaseDbObject.ObjectState.osModified, _
                    clsBaseDbObject.ObjectState.osNotModified
                btnSpeichern.Visible = ver.RechtSchreiben
                btnLoeschen.Visible = ver.RechtLoeschen
        End Select

        ' With the flTempVergleiche flag set the rights button is hidden even for the owner.
        If sm(Hilfsklassen.SessionFlags.flTempVergleiche) Then
            btnRechte.Visible = False
        Else
            btnRechte.Visible = ver.RechtBesitzer
        End If

        If Not IsPostBack Then
            ' Pushing the page here lets kannAbbrechen at the end of Page_Load decide whether
            ' cancelling can return somewhere.
            sm.abbruchStack.push(Me)

            ' Loads the feature list before bogenAnzeigen renders the sheet from it.
            datenAktualisieren()
            txtBemerkung.Text = ver.Bemerkung

            ' beziehe die aufrufende Seite in die Abbruchsteuerung ein.
            sm.referer = Request.ServerVariables("HTTP_REFERER")

            ' Prüfen ob gleicher Profilbesitzer vorhanden ist.
            ' Only the requirement-to-requirement types compare two requirement profiles here.
            If ver.profilVergleichTyp = pvTyp.pvtA_AAmax _
                    Or ver.profilVergleichTyp = pvTyp.pvtA_AAmin Then

                ' Both linked profiles must be available before they are read; otherwise
                ' GleicherProfilBesitzer keeps whatever value the comparison already had.
                If ver.LLinkState <> clsVergleich.linkState.lsUnavailable And ver.RLinkState <> clsVergleich.linkState.lsUnavailable Then
                    Dim lAnforderung As Profile.clsAnforderung
                    Dim rAnforderung As Profile.clsAnforderung

                    lAnforderung = sm.Benutzer.DB.getAnforderung(ObjektRecht.orLESEN, ver.LProfil)
                    rAnforderung = sm.Benutzer.DB.getAnforderung(ObjektRecht.orLESEN, ver.RProfil)
                    ' Compares the owner IDs of both requirements, e.g. owners 12 and 12 give True
                    ' and 12 and 15 give False; the result feeds druckenVer.Verlauf below on this
                    ' and later requests.
                    ver.GleicherProfilBesitzer = lAnforderung.BesitzerId = rAnforderung.BesitzerId

                End If

            End If
        Else
            ' Daten wiederherstellen
            ver.Bemerkung = txtBemerkung.Text
        End If

        ' The display texts are passed through strToHTML before going into labels on every
        ' request.
        txtLAnzeige.Text = Hilfsklassen.clsConverter.strToHTML(ver.LAnzeige)
        txtRAnzeige.Text = Hilfsklassen.clsConverter.strToHTML(ver.RAnzeige)

        ' druckenVer ermöglicht nur beim Anforderungsvergleich die Nutzung des Verlaufes
        ' Anforderungen sind im Link nur sichtbar, wenn sie zum gleichen Profilbesitzer gehören
        Select Case ver.profilVergleichTyp
            Case pvTyp.pvtA_AAmax, pvTyp.pvtA_AAmin
                ' Only requirement-to-requirement comparisons set Verlauf, and only when both
                ' requirements have the same owner.
                druckenVer.Verlauf = ver.GleicherProfilBesitzer
        End Select

        ' Each side is styled and labelled by its own profile type, with the trailing ":" removed
        ' from the label text.
        Select Case ver.LProfilTyp
            Case clsProfil.ProfilTyp.ptAnforderung
                pnlLAnzeige.CssClass = "anforderung"
                lblLAnzeige.Text = Hilfsklassen.clsUtilites.endZeichenEntf(rm.getMeldung("MTaetigkeitNr"), ":")
            Case clsProfil.ProfilTyp.ptFaehigkeit
                pnlLAnzeige.CssClass = "faehigkeit"
                lblLAnzeige.Text = Hilfsklassen.clsUtilites.endZeichenEntf(rm.getMeldung("MNameNr"), ":")
        End Select

        Select Case ver.RProfilTyp
            Case clsProfil.ProfilTyp.ptAnforderung
                pnlRAnzeige.CssClass = "anforderung"
                lblRAnzeige.Text = Hilfsklassen.clsUtilites.endZeichenEntf(rm.getMeldung("MTaetigkeitNr"), ":")
            Case clsProfil.ProfilTyp.ptFaehigkeit
                pnlRAnzeige.CssClass = "faehigkeit"
                lblRAnzeige.Text = Hilfsklassen.clsUtilites.endZeichenEntf(rm.getMeldung("MNameNr"), ":")
        End Select

        bogenAnzeigen()

        If Not ver.RechtSchreiben Then
            ' Without the write right, disableFelder is applied to the whole page after the sheet
            ' has been built, so the sheet's own fields are included.
            disableFelder(Me.Page)
        End If

        btnSpeichern_2.Visible = btnSpeichern.Visible
        btnLoeschen_2.Visible = btnLoeschen.Visible

        ' Hidden when the cancel stack reports that this page cannot be cancelled.
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        btnAbbrechen_2.Visible = btnAbbrechen.Visible
    End Sub

    ''' <summary>
    ''' Builds the feature sheet in normal mode and fills the header block only when the sheet
    ''' returned is the main sheet; for any other sheet the header and both side panels are hidden.
    ''' </summary>
    Private Sub bogenAnzeigen()
        Dim BogenId As Merkmale.clsLMerkmale.BogenId

        BogenId = MerkmalBogen.go(ptVergleich, clsBogenGenerator.AnzeigeModus.amNormal)

        If BogenId = clsLMerkmale.BogenId.biHaupt Then

            Me.pnlHauptBogen.Visible = True
            ' A change date whose OLE Automation value is 0 is shown as empty instead of as that
            ' base date.
            If ver.GeaendertAm.ToOADate = 0 Then
                Me.txtGeaendertAm.Text = ""
            Else
                Me.txtGeaendertAm.Text = ver.GeaendertAm.ToString()
            End If
            Me.txtGeaendertVon.Text = Hilfsklassen.clsConverter.strToHTML(ver.GeaendertVon)
            Me.txtErstelltAm.Text = ver.ErstelltAm.ToString()
            Me.txtErstelltVon.Text = Hilfsklassen.clsConverter.strToHTML(ver.ErstelltVon)

            Me.txtRechte.Text = rm.getMeldung(Hilfsklassen.clsConverter.getRechtText(ver.Rechte))
            Me.txtLizenzMELTENOR.Text = Hilfsklassen.clsConverter.strToHTML(ver.LizenzMELTENOR)
            ' Stand dates use the fixed pattern dd.MM.yyyy, while the creation and change dates
            ' use the default ToString format.
            Me.txtLStand.Text = ver.LStand.ToString("dd.MM.yyyy")
            Me.txtLBearbeiter.Text = Hilfsklassen.clsConverter.strToHTML(ver.LBearbeiter)
            Me.txtLLizenz.Text = Hilfsklassen.clsConverter.strToHTML(ver.LLizenz)
            Me.txtRStand.Text = ver.RStand.ToString("dd.MM.yyyy")
            Me.txtRBearbeiter.Text = Hilfsklassen.clsConverter.strToHTML(ver.RBearbeiter)
            Me.txtRLizenz.Text = Hilfsklassen.clsConverter.strToHTML(ver.RLizenz)

            Me.pnlLAnzeigeHaupt.Visible = True
            Me.pnlRAnzeigeHaupt.Visible = True
        Else
            Me.pnlHauptBogen.Visible = False
            Me.pnlLAnzeigeHaupt.Visible = False
            Me.pnlRAnzeigeHaupt.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Reloads the feature list only when it is empty or holds features of another profile, so
    ''' postbacks on the same comparison reuse the loaded list.
    ''' </summary>
    Private Sub datenAktualisieren()
        Dim ladeDBDaten As Boolean = False

        If sm.MerkmalListe.Liste.Count = 0 Then
            ladeDBDaten = True
        Else
            ' Only the first entry is checked: if its profile ID is 7 and ver.ID is 9, the list is
            ' replaced from the database.
            If sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> ver.ID Then
                ladeDBDaten = True
            End If
        End If

        If ladeDBDaten Then
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(ver)
        End If

    End Sub

    ''' <summary>
    ''' Allows printing only for unchanged comparisons or, with the flTempVergleiche flag set, for
    ''' any state; otherwise it shows a message asking to save first and returns False.
    ''' </summary>
    Public Overrides Function druckVorbereiten() As Boolean
        Dim bReturn As Boolean = False

        Select Case ver.State
            Case clsBaseDbObject.ObjectState.osNotModified
                bReturn = True
            Case Else
                If sm(Hilfsklassen.SessionFlags.flTempVergleiche) Then
                    bReturn = True
                Else
                    lblMeldung.Text = rm.getMeldung("MSieSollenZuerstDatenSpeichern")
                End If
        End Select

        Return bReturn

    End Function

    ''' <summary>
    ''' Saving and deleting take place on separate pages reached by redirect, which read the
    ''' comparison from sm.VergleichListe.SelectedItem again on their side.
    ''' </summary>
    Private Sub speichern()
        response.redirect("vergleichSpeichern.aspx")
    End Sub

    Private Sub loeschen()
        Response.Redirect("vergleichLoeschen.aspx")
    End Sub

    ''' <summary>
    ''' Cancelling is left to AbbrechenBasis in the base page.
    ''' </summary>
    Private Sub abbrechen()
        AbbrechenBasis()
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        speichern()
    End Sub
    Private Sub btnLoeschen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoeschen.Click
        loeschen()
    End Sub
    Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub

    Private Sub btnSpeichern_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern_2.Click
        speichern()
    End Sub
    Private Sub btnLoeschen_2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoeschen_2.Click
        loeschen()
    End Sub
    Private Sub btnAbbrechen_2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub

    Private Sub btnRechte_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRechte.Click
        ' Passes the comparison's VID, not its ID, together with the object type to the rights
        ' management page.
        sm.Rechteverwaltung.ID = ver.VID
        sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTVergleich
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub
End Class
