Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen

''' <summary>
''' Objektauswahl fuer die Ordner (?Typ=ORDNER), den Export (?Typ=EXPORT) und die Rechte
''' (?Typ=RECHTE): Listen mit Mehrfachauswahl je Objekttyp in sm.ObjektWaehlen, bei Kombination
''' wird zwischen den Typen gewechselt. Weiter fuehrt zur naechsten Seite des Aufrufers.
''' </summary>
Public Class objektWaehlen
    Inherits clsMeltenorPage

#Region " Deklarationen "
    Protected WithEvents lblBereich As Label
    Protected WithEvents lblMeldung As Label
    ''' <summary>
    ''' Holds the type buttons. It is shown only when ObjektAuswahl is Kombination, which this page
    ''' sets for RECHTE.
    ''' </summary>
    Protected WithEvents pnlKombination As Panel
    Protected WithEvents pnlListe As Panel
    Protected WithEvents btnFirmen As Button
    Protected WithEvents btnAnforderungen As Button
    Protected WithEvents btnKlienten As Button
    Protected WithEvents btnFaehigkeiten As Button
    Protected WithEvents btnVergleiche As Button
    Protected WithEvents btnWeiter As Button
    Protected WithEvents btnAbbrechen As Button
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        ' Hidden on every request. Only btnWeiter shows it, and only in the response to that
        ' click.
        lblMeldung.Visible = False

        ' Ein neuer Aufruf beginnt mit leeren Listen; ohne Typ (Zurueck vom Export, Sortierung)
        ' bleibt die Auswahl erhalten.
        If Not IsPostBack And Request("Typ") <> "" Then
            With sm.ObjektWaehlen
                ' An unknown Typ leaves the mode as it is stored in the session but still empties
                ' the lists. ORDNER and EXPORT keep ObjektAuswahl and aktuelleAuswahlTyp from the
                ' session.
                Select Case Request("Typ")
                    Case "ORDNER" : .ObjektWaehlenTyp = clsSObjektWaehlen.owt.owtOrdner
                    Case "EXPORT" : .ObjektWaehlenTyp = clsSObjektWaehlen.owt.owtExport
                    Case "RECHTE"
                        .ObjektWaehlenTyp = clsSObjektWaehlen.owt.owtRechte
                        ' Rights always work on the combination of types. They restart at
                        ' Unbekannt, which the check below turns into companies.
                        .ObjektAuswahl = meltenorObjektTyp.meltenorOTKombination
                        .aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTUnbekannt
                End Select
                ' Emptied lists make listeAnzeigen load them afresh with the access level of the
                ' new mode, and old checkmarks are dropped.
                .Firmenliste = Nothing
                .AnforderungenListe = Nothing
                .KlientenListe = Nothing
                .FaehigkeitenListe = Nothing
                .VergleicheListe = Nothing
            End With
        End If
        ' The company list is the starting view whenever no type is current.
        If sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTUnbekannt Then
            sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTFirma
        End If
        pnlKombination.Visible = sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTKombination

        ' This runs on every request, postbacks included. The list control has to be added again
        ' so that its go copies the posted checkboxes into the list before any button handler
        ' runs, such as the count in btnWeiter.
        listeAnzeigen()
    End Sub

    ''' <summary>
    ''' Laedt die Liste des aktuellen Typs beim ersten Zugriff (Rechte: nur eigene Objekte) und
    ''' zeigt sie mit Mehrfachauswahl; auf einem Postback uebernimmt die Liste die Haekchen.
    ''' </summary>
    Private Sub listeAnzeigen()
        Dim ow As clsSObjektWaehlen = sm.ObjektWaehlen
        Dim Recht As ObjektRecht = ObjektRecht.orLESEN
        Dim L As clsSLBaseDBObject
        Dim uc As Control

        ' The rights mode loads the lists with orBESITZER, the other modes with orLESEN.
        If ow.ObjektWaehlenTyp = clsSObjektWaehlen.owt.owtRechte Then Recht = ObjektRecht.orBESITZER

        Select Case ow.aktuelleAuswahlTyp
            Case meltenorObjektTyp.meltenorOTFirma
                ' Each list is loaded once and kept in sm.ObjektWaehlen, so its checkmarks survive
                ' a switch to another type and back.
                If ow.Firmenliste Is Nothing Then
                    ow.Firmenliste = New clsSLFirmen(sm)
                    ow.Firmenliste.aktualisieren(Recht)
                End If
                L = ow.Firmenliste
                lblBereich.Text = rm.getMeldung("MFirmen")
                uc = LoadControl("../allgemein/ucFirmenListe.ascx")
            Case meltenorObjektTyp.meltenorOTAnforderung, meltenorObjektTyp.meltenorOTBeispielprofil, meltenorObjektTyp.meltenorOTBeispielprofilVorschlag
                ' The three requirement types share one list, which is loaded by whichever of them
                ' shows it first. Only Beispielprofil calls beispielProfileLaden; the suggestion
                ' type loads the normal list.
                If ow.AnforderungenListe Is Nothing Then
                    ow.AnforderungenListe = New clsSLAnforderungen(sm)
                    If ow.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTBeispielprofil Then
                        ow.AnforderungenListe.beispielProfileLaden(Recht)
                    Else
                        ow.AnforderungenListe.aktualisieren(Recht)
                    End If
                End If
                L = ow.AnforderungenListe
                If ow.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTBeispielprofil Then
                    lblBereich.Text = rm.getMeldung("MBeispielprofile")
                Else
                    lblBereich.Text = rm.getMeldung("MAnforderungsprofile")
                End If
                uc = LoadControl("../allgemein/ucAnforderungenListe.ascx")
            Case meltenorObjektTyp.meltenorOTKlient
                If ow.KlientenListe Is Nothing Then
                    ow.KlientenListe = New clsSLKlienten(sm)
                    ow.KlientenListe.aktualisieren(Recht)
                End If
                L = ow.KlientenListe
                lblBereich.Text = rm.getMeldung("MKlienten")
                uc = LoadControl("../allgemein/ucKlientenListe.ascx")
            Case meltenorObjektTyp.meltenorOTFaehigkeit
                If ow.FaehigkeitenListe Is Nothing Then
                    ow.FaehigkeitenListe = New clsSLFaehigkeiten(sm)
                    ow.FaehigkeitenListe.aktualisieren(Recht)
                End If
                L = ow.FaehigkeitenListe
                lblBereich.Text = rm.getMeldung("MFaehigkeitsprofile")
                uc = LoadControl("../allgemein/ucFaehigkeitenListe.ascx")
            ' Vergleich, and any type not named above, ends up here.
            Case Else
                If ow.VergleicheListe Is Nothing Then
                    ow.VergleicheListe = New clsSLVergleiche(sm)
                    ow.VergleicheListe.aktualisieren(Recht)
                End If
                L = ow.VergleicheListe
                lblBereich.Text = rm.getMeldung("MVergleiche")
                uc = LoadControl("../allgemein/ucVergleichListe.ascx")
        End Select

        ' Set before go, which reads this flag to add the checkbox column and to read posted
        ' checkmarks back.
        L.Liste.Flag(LBaseDBObjectFlags.flMultiSelection) = True
        ' A fixed ID keeps the checkbox names the same on every request, so posted checkmarks
        ' match the list. The names are built from this ID, for example UcListeCommand:4:42 for
        ' object 42.
        uc.ID = "UcListe"
        pnlListe.Controls.Add(uc)
        ' Each cast must match the control loaded above. The Else branch takes the three
        ' requirement types.
        Select Case ow.aktuelleAuswahlTyp
            Case meltenorObjektTyp.meltenorOTFirma : CType(uc, ucFirmenListe).go(L.Liste)
            Case meltenorObjektTyp.meltenorOTKlient : CType(uc, ucKlientenListe).go(L.Liste)
            Case meltenorObjektTyp.meltenorOTFaehigkeit : CType(uc, ucFaehigkeitenListe).go(L.Liste)
            Case meltenorObjektTyp.meltenorOTVergleich : CType(uc, ucVergleichListe).go(L.Liste)
            Case Else : CType(uc, ucAnforderungenListe).go(L.Liste)
        End Select
    End Sub

#Region " Kombination: Typ wechseln "
    ' Die Haekchen der angezeigten Liste sind in Page_Load schon uebernommen.
    Private Sub typWechseln(ByVal Typ As meltenorObjektTyp)
        ' The redirect carries no Typ, so Page_Load keeps all lists and their checkmarks and shows
        ' the newly chosen type.
        sm.ObjektWaehlen.aktuelleAuswahlTyp = Typ
        Response.Redirect("objektWaehlen.aspx")
    End Sub

    Private Sub btnFirmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirmen.Click
        typWechseln(meltenorObjektTyp.meltenorOTFirma)
    End Sub

    Private Sub btnAnforderungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnforderungen.Click
        typWechseln(meltenorObjektTyp.meltenorOTAnforderung)
    End Sub

    Private Sub btnKlienten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKlienten.Click
        typWechseln(meltenorObjektTyp.meltenorOTKlient)
    End Sub

    Private Sub btnFaehigkeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFaehigkeiten.Click
        typWechseln(meltenorObjektTyp.meltenorOTFaehigkeit)
    End Sub

    Private Sub btnVergleiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVergleiche.Click
        typWechseln(meltenorObjektTyp.meltenorOTVergleich)
    End Sub
#End Region

    Private Sub btnWeiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWeiter.Click
        ' With nothing chosen, the page stays, shows the message and keeps the selection.
        If sm.ObjektWaehlen.AnzahlAuswahl() < 1 Then
            lblMeldung.Text = rm.getMeldung("MBitteMindestensEinObjektAuswaehlen")
            lblMeldung.Visible = True
            Exit Sub
        End If
        ' A mode other than these three leaves the user on the page without a message.
        Select Case sm.ObjektWaehlen.ObjektWaehlenTyp
            Case clsSObjektWaehlen.owt.owtExport
                Response.Redirect("export.aspx")
            Case clsSObjektWaehlen.owt.owtOrdner
                Response.Redirect("../ordnerverwaltung/ordnerverwaltung.aspx?CMDAddElements=1")
            Case clsSObjektWaehlen.owt.owtRechte
                ' The rights page gets type Kombination and ID -1 through the session. They are
                ' set before the redirect because Redirect ends the response.
                sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTKombination
                sm.Rechteverwaltung.ID = -1
                Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
        End Select
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        AbbrechenBasis()
    End Sub
End Class
