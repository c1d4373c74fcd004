Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports nornetia.Merkmale.clsLMerkmale

Imports nornetia.Hilfsklassen.clsUtilites
Imports nornetia.Hilfsklassen.clsConverter

''' <summary>
''' Renders a print view of the profile comparison currently selected in the session. Page_Load
''' checks that a comparison is selected and may be viewed, reloads the characteristic list when it
''' belongs to another comparison, and picks heading and caption texts by comparison type and by
''' each side's profile type. transferVergleichToSeite then fills labels by walking the control tree
''' and renders the main sheet and four detail sheets. It does this by switching the shared list's
''' Bogen before each user control's go call and restoring it afterwards. Two remark tables are
''' built recursively from the characteristics and their detail lists, and both cancel buttons
''' return to the referer recorded on the first visit.
''' </summary>
Public Class vergleichDrucken
    Inherits clsMeltenorPage

    ''' <summary>
    ''' Comparison taken from sm.VergleichListe.SelectedItem in Page_Load; every later method reads
    ''' from it, so it must be set before datenAktualisieren and transferVergleichToSeite run.
    ''' </summary>
    Private ver As Profile.clsVergleich
    ''' <summary>
    ''' True on a real postback and also when the referer's page name equals this page's name, so a
    ''' reload from this page itself does not overwrite the stored referer.
    ''' </summary>
    Dim myPostBack As Boolean

    ''' <summary>
    ''' Each print control renders one sheet through go, and its Boolean result decides whether the
    ''' surrounding panel is shown.
    ''' </summary>
    Protected ucHauptBogen As ucMerkmalBogenPrint
    Protected ucBogen1 As ucMerkmalBogenPrint
    Protected ucBogen2 As ucMerkmalBogenPrint
    Protected ucBogen3 As ucMerkmalBogenPrint
    Protected ucBogen4 As ucMerkmalBogenPrint
    ''' <summary>
    ''' Target tables that addBemerkung, addPVBemerkung and their spacer methods append rows to.
    ''' </summary>
    Protected tBemerkungen As Table
    Protected tPVBemerkungen As Table

    ''' <summary>
    ''' Caption texts chosen in Page_Load from the left and right profile types and copied by the
    ''' recursive control walk; they stay Nothing when a profile type matches neither case.
    ''' </summary>
    Private LAnzeigeLbl, RAnzeigeLbl, LProfilLbl, RProfilLbl As String


#Region " Vom Web Form Designer generierter Code "

    ''' <summary>
    ''' Labels named txtP... are filled from the comparison property named by the ID after "txtP" up
    ''' to the first underscore, and lblLAnzeige/lblRAnzeige/lblLProfil/lblRProfil labels get the
    ''' caption fields; the suffixes _1 to _8 only let the same value appear in several sections.
    ''' </summary>
    Protected WithEvents Lan__DStand As Label
    Protected WithEvents Lan__DLizenzMELTENOR As Label
    Protected WithEvents txtPErstelltVon As Label
    Protected WithEvents txtPLizenzMELTENOR As Label
    Protected WithEvents txtPErstelltAm As Label
    Protected WithEvents txtPGeaendertAm As Label
    Protected WithEvents Lan__DDeckblatt As Label
    Protected WithEvents btnAbbrechen As Button
    Protected WithEvents btnAbbrechen_2 As Button
    Protected WithEvents Lan__DHauptmerkmale As Label
    Protected WithEvents Lan__DDetailanalyse1 As Label
    Protected WithEvents txtPTaetigkeit_3 As Label
    Protected WithEvents Lan__DBemerkungen As Label
    Protected WithEvents pnlBemerkungen As Panel
    Protected WithEvents Lan__DKlient As Label
    Protected WithEvents Lan__DKlient_2 As Label
    Protected WithEvents txtPKlient_2 As Label
    Protected WithEvents Lan__DAuftraggeber As Label
    Protected WithEvents txtPAuftraggeber As Label
    Protected WithEvents Lan__DKostentraeger As Label
    Protected WithEvents txtPKostentraeger As Label
    Protected WithEvents txtPICD_Diagnose As Label
    Protected WithEvents Lan__DHautpdiagnose As Label
    Protected WithEvents txtPHauptdiagnose As Label
    Protected WithEvents Lan__DDiagnose As Label
    Protected WithEvents txtPDiagnose As Label
    Protected WithEvents Lan__DUntersuchungsgrund As Label
    Protected WithEvents txtPUntersuchungsgrund As Label
    Protected WithEvents Lan__DBemerkung As Label
    Protected WithEvents txtPBemerkung As Label
    Protected WithEvents Lan__DBemerkungDatenerhebung As Label
    Protected WithEvents txtPBemerkungDatenerhebung As Label
    Protected WithEvents Lan__DFaehigkeitsprofil As Label
    Protected WithEvents Lan__DICD_Diagnose As Label
    Protected WithEvents Lan__DFaehigkeitsprofil_2 As Label
    Protected WithEvents Lan__DFaehigkeitsprofil_3 As Label
    Protected WithEvents Lan__DKlient_3 As Label
    Protected WithEvents txtPKlient_3 As Label
    Protected WithEvents Lan__DFaehigkeitsprofil_4 As Label
    Protected WithEvents Lan__DKlient_4 As Label
    Protected WithEvents txtPKlient_4 As Label
    Protected WithEvents Lan__DFaehigkeitsprofil_5 As Label
    Protected WithEvents Lan__DKlient_5 As Label
    Protected WithEvents txtPKlient_5 As Label
    Protected WithEvents Lan__DFaehigkeitsprofil_6 As Label
    Protected WithEvents Lan__DKlient_6 As Label
    Protected WithEvents txtPKlient_6 As Label
    Protected WithEvents Lan__DFaehigkeitsprofil_7 As Label
    Protected WithEvents Lan__DKlient_7 As Label
    Protected WithEvents txtPKlient_7 As Label
    Protected WithEvents txtPKlient As Label
    Protected WithEvents txtPKlientVollname As Label
    Protected WithEvents txtPKlientVollname_2 As Label
    Protected WithEvents txtPKlientVollname_3 As Label
    Protected WithEvents txtPKlientVollname_4 As Label
    Protected WithEvents txtPKlientVollname_5 As Label
    Protected WithEvents txtPKlientVollname_6 As Label
    Protected WithEvents txtPKlientVollname_7 As Label
    Protected WithEvents Lan__DProfilvergleich As Label
    Protected WithEvents txtLStand As Label
    Protected WithEvents Lan__DLBearbeiter As Label
    Protected WithEvents txtPLBearbeiter As Label
    Protected WithEvents Lan__DLLizenz As Label
    Protected WithEvents txtPLLizenz As Label
    Protected WithEvents txtRStand As Label
    Protected WithEvents Lan__DRBearbeiter As Label
    Protected WithEvents txtPRBearbeiter As Label
    Protected WithEvents txtPRLizenz As Label
    Protected WithEvents Lan__DBearbeiter As Label
    Protected WithEvents txtPBearbeiter As Label
    Protected WithEvents Lan__DProfilvergleich_2 As Label
    Protected WithEvents lblLAnzeige_1 As Label
    Protected WithEvents txtPLAnzeige_1 As Label
    Protected WithEvents lblRAnzeige_1 As Label
    Protected WithEvents txtPRAnzeige_1 As Label
    Protected WithEvents lblLAnzeige_2 As Label
    Protected WithEvents txtPLAnzeige_2 As Label
    Protected WithEvents lblRAnzeige_2 As Label
    Protected WithEvents txtPRAnzeige_2 As Label
    Protected WithEvents Lan__DProfilvergleich_4 As Label
    Protected WithEvents lblLAnzeige_3 As Label
    Protected WithEvents txtPLAnzeige_3 As Label
    Protected WithEvents lblRAnzeige_3 As Label
    Protected WithEvents txtPRAnzeige_3 As Label
    Protected WithEvents Lan__DProfilvergleich_5 As Label
    Protected WithEvents lblLAnzeige_4 As Label
    Protected WithEvents txtPLAnzeige_4 As Label
    Protected WithEvents lblRAnzeige_4 As Label
    Protected WithEvents txtPRAnzeige_4 As Label
    Protected WithEvents Lan__DProfilvergleich_6 As Label
    Protected WithEvents lblLAnzeige_5 As Label
    Protected WithEvents txtPLAnzeige_5 As Label
    Protected WithEvents lblRAnzeige_5 As Label
    Protected WithEvents txtPRAnzeige_5 As Label
    Protected WithEvents Lan__DProfilvergleich_7 As Label
    Protected WithEvents lblLAnzeige_6 As Label
    Protected WithEvents txtPLAnzeige_6 As Label
    Protected WithEvents lblRAnzeige_6 As Label
    Protected WithEvents txtPRAnzeige_6 As Label
    Protected WithEvents Lan__DProfilvergleich_8 As Label
    Protected WithEvents Lan__DPVBemerkungen As Label
    Protected WithEvents lblLAnzeige_7 As Label
    Protected WithEvents txtPLAnzeige_7 As Label
    Protected WithEvents lblRAnzeige_7 As Label
    Protected WithEvents txtPRAnzeige_7 As Label
    Protected WithEvents pnlPVBemerkungen As Panel
    Protected WithEvents txtBearbeiter As Label
    Protected WithEvents Lan__DLizenz_1 As Label
    Protected WithEvents Lan__DLizenz As Label
    Protected WithEvents Lan__DStand_1 As Label
    Protected WithEvents Lan__DBearbeiter_1 As Label
    Protected WithEvents Lan__DStand_2 As Label
    Protected WithEvents Lan__DBearbeiter_2 As Label
    Protected WithEvents Lan__DLizenzMELTENOR_2 As Label
    Protected WithEvents lblLProfil As Label
    Protected WithEvents lblRProfil As Label
    Protected WithEvents Lan__DBearbeiter_3 As Label
    Protected WithEvents txtPLBearbeiter_1 As Label
    Protected WithEvents txtPLLizenz_1 As Label
    Protected WithEvents Lan__DDatum As Label
    Protected WithEvents txtLStand_1 As Label
    Protected WithEvents Lan__DBearbeiter_4 As Label
    Protected WithEvents txtPRBearbeiter_1 As Label
    Protected WithEvents Lan__DLLizenz_1 As Label
    Protected WithEvents txtPRLizenz_1 As Label
    Protected WithEvents Lan__DDatum_1 As Label
    Protected WithEvents txtRStand_1 As Label
    Protected WithEvents Lan__DDetailAnalyseProfilvergleich As Label
    Protected WithEvents lblLProfil_1 As Label
    Protected WithEvents lblRProfil_1 As Label
    Protected WithEvents Lan__DDetailAnalyseProfilvergleich_1 As Label
    Protected WithEvents Lan__DDetailanalyse2 As Label
    Protected WithEvents lblLProfil_2 As Label
    Protected WithEvents lblRProfil_2 As Label
    Protected WithEvents Lan__DDetailAnalyseProfilvergleich_2 As Label
    Protected WithEvents Lan__DDetailanalyse3 As Label
    Protected WithEvents lblLProfil_3 As Label
    Protected WithEvents lblRProfil_3 As Label
    Protected WithEvents Lan__DDetailAnalyseProfilvergleich_3 As Label
    Protected WithEvents Lan__DDetailanalyse4 As Label
    Protected WithEvents lblLProfil_4 As Label
    Protected WithEvents lblRProfil_4 As Label
    Protected WithEvents lblLProfil_5 As Label
    Protected WithEvents lblRProfil_5 As Label
    Protected WithEvents Lan__DProfilvergleich_3 As Label
    Protected WithEvents lblLProfil_6 As Label
    Protected WithEvents lblRProfil_6 As Label
    Protected WithEvents txtPGeaendertVon As Label
    Protected WithEvents pnlHauptBogen As Panel
    Protected WithEvents pnlBogen1 As Panel
    Protected WithEvents pnlBogen2 As Panel
    Protected WithEvents pnlBogen3 As Panel
    Protected WithEvents Lan__DGeaendertam As Label
    Protected WithEvents Lan__DGeaendertvon As Label
    Protected WithEvents Lan__DErstelltAm As Label
    Protected WithEvents Lan__DErstelltVon As Label
    Protected WithEvents lblProfilvergleich As Label
    Protected WithEvents lblProfilvergleich_2 As Label
    Protected WithEvents lblProfilvergleich_3 As Label
    Protected WithEvents lblProfilvergleich_4 As Label
    Protected WithEvents txtPLAnzeigeOhneStand As Label
    Protected WithEvents lblRKopfAnzeige As Label
    Protected WithEvents txtPRAnzeigeOhneStand As Label
    Protected WithEvents lblLKopfAnzeige As Label
    Protected WithEvents pnlBogen4 As Panel

    'Das Designer-Element ist für die Unterstützung des Hosts erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für die Web Form-Unterstützung erforderlich.
        'Der Code kann nicht mit dem Code-Editor geändert werden.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The order matters: access checks first, then data reload, then the caption fields, and only
    ''' then the transfer that reads them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me, False)

        ' CompareTo returning 0 means the page name extracted from HTTP_REFERER is exactly this
        ' page's name.
        myPostBack = Me.IsPostBack Or myName.CompareTo(extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) = 0
        If Not myPostBack Then
            ' The referer is stored only on first entry, so cancel returns to the page before this
            ' one even after several reloads.
            sm.referer = Request.ServerVariables("HTTP_REFERER")
        End If

        ' Response.Redirect with a single argument ends the current response, so the code below
        ' never runs with ver being Nothing or without the viewing right.
        ver = sm.VergleichListe.SelectedItem
        If IsNothing(ver) Then
            Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        End If
        If Not ver.RechtSehen Then
            Response.Redirect("../service/loginWelcome.aspx")
        End If

        '-->wenn es ein neuer Vergleich ist, dann alle Merkmale neu auslesen
        datenAktualisieren()

        Dim mstr As String
        ' pvtAA_Fmin reuses the message key MpvtA_FFmin; for a type not listed here mstr stays
        ' Nothing.
        Select Case ver.profilVergleichTyp
            Case nornetia.Profile.clsVergleich.pvTyp.pvtA_AAmax
                mstr = rm.getMeldung("MpvtA_AAmax", True, Nothing)
            Case nornetia.Profile.clsVergleich.pvTyp.pvtA_AAmin
                mstr = rm.getMeldung("MpvtA_AAmin", True, Nothing)
            Case nornetia.Profile.clsVergleich.pvTyp.pvtA_FFmin
                mstr = rm.getMeldung("MpvtA_FFmin", True, Nothing)
            Case nornetia.Profile.clsVergleich.pvTyp.pvtAA_Fmin
                mstr = rm.getMeldung("MpvtA_FFmin", True, Nothing)
            Case nornetia.Profile.clsVergleich.pvTyp.pvtF_FFmax
                mstr = rm.getMeldung("MpvtF_FFmax", True, Nothing)
            Case nornetia.Profile.clsVergleich.pvTyp.pvtF_FFmin
                mstr = rm.getMeldung("MpvtF_FFmin", True, Nothing)
        End Select
        ' The same comparison heading is shown in four sections of the print.
        lblProfilvergleich.Text = mstr
        lblProfilvergleich_2.Text = mstr
        lblProfilvergleich_3.Text = mstr
        lblProfilvergleich_4.Text = mstr

        ' Anforderung profiles get activity captions and Faehigkeit profiles get name captions;
        ' the left and right side are decided independently, so a comparison may mix both types.
        Select Case ver.LProfilTyp
            Case Profile.clsProfil.ProfilTyp.ptAnforderung
                lblLKopfAnzeige.Text = rm.getMeldung("MTaetigkeit:", True, Nothing)
                LAnzeigeLbl = rm.getMeldung("MTaetigkeitNr", True, Nothing)
                LProfilLbl = rm.getMeldung("MAnforderungsprofil", True, Nothing)
            Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                lblLKopfAnzeige.Text = rm.getMeldung("MName:", True, Nothing)
                LAnzeigeLbl = rm.getMeldung("MNameNr", True, Nothing)
                LProfilLbl = rm.getMeldung("MFaehigkeitsprofil", True, Nothing)
        End Select

        Select Case ver.RProfilTyp
            Case Profile.clsProfil.ProfilTyp.ptAnforderung
                lblRKopfAnzeige.Text = rm.getMeldung("MTaetigkeit:", True, Nothing)
                RAnzeigeLbl = rm.getMeldung("MTaetigkeitNr", True, Nothing)
                RProfilLbl = rm.getMeldung("MAnforderungsprofil", True, Nothing)
            Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                lblRKopfAnzeige.Text = rm.getMeldung("MName:", True, Nothing)
                RAnzeigeLbl = rm.getMeldung("MNameNr", True, Nothing)
                RProfilLbl = rm.getMeldung("MFaehigkeitsprofil", True, Nothing)
        End Select

        ' Must run after LAnzeigeLbl, RAnzeigeLbl, LProfilLbl and RProfilLbl are set, because the
        ' control walk copies those fields into labels.
        transferVergleichToSeite()

    End Sub

    ''' <summary>
    ''' Reloads the characteristic list only when it is empty or its first entry's profile ID
    ''' differs from ver.ID; for example, a list left over from comparison 17 while ver.ID is 23 is
    ''' reloaded, while a list from comparison 23 is reused. Only the first entry is checked.
    ''' </summary>
    Private Sub datenAktualisieren()
        Dim newVer As Boolean = False

        If sm.MerkmalListe.Liste.Count = 0 Then
            newVer = True
        Else
            If sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> ver.ID Then newVer = True
        End If

        If newVer Then
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(ver)
        End If
    End Sub

    ''' <summary>
    ''' Fills the dates, the label texts and the five sheets, then builds both remark tables before
    ''' restoring the shared list's sheet setting.
    ''' </summary>
    Private Sub transferVergleichToSeite()

        ' Each date is written twice, for the header and for the second section showing the same
        ' value.
        txtLStand.Text = ver.LStand.ToShortDateString
        txtLStand_1.Text = txtLStand.Text
        txtRStand.Text = ver.RStand.ToShortDateString
        txtRStand_1.Text = txtRStand.Text

        ' Alle Profildaten transferieren.
        transferVergleichToSeite(Page)

        ' The sheet setting lives on the shared session list, so it is saved here and restored at
        ' the end to leave the list as it was found.
        Dim oldB As Merkmale.clsLMerkmale.BogenId = sm.MerkmalListe.Liste.Bogen

        sm.MerkmalListe.Liste.Bogen = Merkmale.clsLMerkmale.BogenId.biHaupt
        ' Each go call runs with the list set to its own sheet; a panel is visible only when go
        ' returns True.
        pnlHauptBogen.Visible = ucHauptBogen.go(nornetia.Profile.clsProfil.ProfilTyp.ptVergleich, nornetia.Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)

        sm.MerkmalListe.Liste.Bogen = Merkmale.clsLMerkmale.BogenId.biDetail1
        pnlBogen1.Visible = ucBogen1.go(nornetia.Profile.clsProfil.ProfilTyp.ptVergleich, nornetia.Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)
        sm.MerkmalListe.Liste.Bogen = Merkmale.clsLMerkmale.BogenId.biDetail2
        pnlBogen2.Visible = ucBogen2.go(nornetia.Profile.clsProfil.ProfilTyp.ptVergleich, nornetia.Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)
        sm.MerkmalListe.Liste.Bogen = Merkmale.clsLMerkmale.BogenId.biDetail3
        pnlBogen3.Visible = ucBogen3.go(nornetia.Profile.clsProfil.ProfilTyp.ptVergleich, nornetia.Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)
        sm.MerkmalListe.Liste.Bogen = Merkmale.clsLMerkmale.BogenId.biDetail4
        pnlBogen4.Visible = ucBogen4.go(nornetia.Profile.clsProfil.ProfilTyp.ptVergleich, nornetia.Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)

        ' Umbruch is True at the top level, so a spacer row separates each top-level
        ' characteristic that has remarks from the previous one.
        pnlBemerkungen.Visible = Me.anzeigenBemerkungen(sm.MerkmalListe.Liste.getAsBogen, True)
        pnlPVBemerkungen.Visible = Me.anzeigenPVBemerkungen(sm.MerkmalListe.Liste.getAsBogen, True)

        ' Restores the sheet setting saved before the five go calls.
        sm.MerkmalListe.Liste.Bogen = oldB

    End Sub
    ''' <summary>
    ''' Depth-first walk over all controls below contr; controls without an ID are not filled, but
    ''' their children are still visited. Controls whose IDs start with the lbl prefixes must be
    ''' Labels, since DirectCast throws otherwise, while txtP controls that are not Labels are
    ''' skipped.
    ''' </summary>
    Private Sub transferVergleichToSeite(ByVal contr As Control)
        For Each ct As Control In contr.Controls
            If Not IsNothing(ct.ID) Then
                Dim s As String = ct.ID
                If s.StartsWith("txtP") Then
                    If TypeOf (ct) Is Label Then
                        ' The property name ends at the first underscore: txtPKlient_3 becomes
                        ' txtPKlient and reads property "Klient", and txtPICD_Diagnose becomes
                        ' txtPICD and reads property "ICD".
                        s = s.Split("_"c)(0)
                        ' The property value is read by name from ver, turned into a string by
                        ' dataToString and then passed through strToHTMLBR.
                        DirectCast(ct, Label).Text = strToHTMLBR(dataToString(getEigenschaftValue(ver, s.Substring(4))))
                    End If
                ElseIf s.StartsWith("lblLAnzeige") Then
                    DirectCast(ct, Label).Text = LAnzeigeLbl
                ElseIf s.StartsWith("lblRAnzeige") Then
                    DirectCast(ct, Label).Text = RAnzeigeLbl
                ElseIf s.StartsWith("lblLProfil") Then
                    DirectCast(ct, Label).Text = LProfilLbl
                ElseIf s.StartsWith("lblRProfil") Then
                    DirectCast(ct, Label).Text = RProfilLbl
                End If
            End If

            ' Recurses into every control, including the ones just filled, so labels nested at any
            ' depth in panels are reached.
            transferVergleichToSeite(ct)
        Next
    End Sub

    ''' <summary>
    ''' Both cancel buttons share abbrechen.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub
    ''' <summary>
    ''' Nothing is saved; the target is the referer stored in Page_Load on the first, non-postback
    ''' visit.
    ''' </summary>
    Private Sub abbrechen()
        ' kein Speichern, einfach zurück zur vorigen Seite
        Response.Redirect(sm.referer)
    End Sub
    Private Sub btnAbbrechen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub


#Region " Bemerkungen "
    ''' <summary>
    ''' Adds a row for each characteristic whose own remark is non-empty or whose DetailListe
    ''' reports remarks, then recurses into that detail list with Umbruch False so child rows follow
    ''' their parent without spacers. A spacer comes before each included entry except the first:
    ''' with top-level A, B and C where only A and C qualify, the rows are A, A's details, spacer,
    ''' C, C's details. The result is True when any entry at this level was added; the recursive
    ''' call's result is ignored.
    ''' </summary>
    Private Function anzeigenBemerkungen(ByVal MListe As Merkmale.clsLMerkmale, ByVal Umbruch As Boolean) As Boolean
        Dim vorhandene As Boolean = False
        Dim M As Merkmale.clsMerkmal
        For Each M In MListe.GetValueList
            If M.Bemerkung <> "" Or M.DetailListe.bemerkungen Then
                If Umbruch And vorhandene Then
                    addBemerkungUmbruch()
                End If
                addBemerkung(M)
                anzeigenBemerkungen(M.DetailListe.getAsBogen, False)
                vorhandene = True
            End If
        Next
        Return vorhandene
    End Function
    ''' <summary>
    ''' Builds a two-column row with the characteristic name on the left at 50% width and its remark
    ''' on the right, aligned to the top.
    ''' </summary>
    Private Sub addBemerkung(ByVal M As Merkmale.clsMerkmal)
        Dim tr As New TableRow
        Dim td1 As New TableCell
        Dim td2 As New TableCell
        Dim lbl As New Label
        Dim lbl_B As New Label
        tr.VerticalAlign = VerticalAlign.Top
        td1.Attributes.Add("width", "50%")
        ' Characteristics with a VaterMerkmal are indented by four non-breaking spaces, and the
        ' name is appended after them with +=.
        If Not IsNothing(M.VaterMerkmal) Then
            lbl.Text = "&nbsp;&nbsp;&nbsp;&nbsp;"
        End If
        lbl.CssClass = "kopf"
        lbl.Text += M.Merkmalname
        lbl_B.CssClass = "anzeige"
        lbl_B.Text = strToHTMLBR(M.Bemerkung)
        td1.Controls.Add(lbl)
        td2.Controls.Add(lbl_B)
        tr.Cells.Add(td1)
        tr.Cells.Add(td2)
        tBemerkungen.Rows.Add(tr)
    End Sub
    ''' <summary>
    ''' Adds a spacer row spanning both columns with CSS class cFormRow.
    ''' </summary>
    Private Sub addBemerkungUmbruch()
        Dim tr_U As New TableRow
        Dim td_U As New TableCell
        td_U.ColumnSpan = 2
        td_U.Text = "&nbsp"
        tr_U.Cells.Add(td_U)
        tr_U.CssClass = "cFormRow"
        tBemerkungen.Rows.Add(tr_U)
    End Sub
#End Region

#Region " PVBemerkungen "
    ''' <summary>
    ''' Same structure as anzeigenBemerkungen, but it reads the comparison remark BemerkungPV by
    ''' property name, uses DetailListe.pvBemerkungen to decide whether a characteristic with only
    ''' detail remarks is included, and writes to tPVBemerkungen.
    ''' </summary>
    Private Function anzeigenPVBemerkungen(ByVal MListe As Merkmale.clsLMerkmale, ByVal Umbruch As Boolean) As Boolean
        Dim vorhandene As Boolean = False
        Dim M As Merkmale.clsMerkmal
        For Each M In MListe.GetValueList
            ' The remark is read once here and passed to addPVBemerkung, so the row shows the same
            ' text that decided whether it is included.
            Dim pvBem As String = getEigenschaftValue(M, "BemerkungPV").ToString
            If pvBem <> "" Or M.DetailListe.pvBemerkungen Then
                If Umbruch And vorhandene Then
                    addPVBemerkungUmbruch()
                End If
                addPVBemerkung(M, pvBem)
                anzeigenPVBemerkungen(M.DetailListe.getAsBogen, False)
                vorhandene = True
            End If
        Next
        Return vorhandene
    End Function
    ''' <summary>
    ''' Same layout as addBemerkung, with the remark text passed in rather than read from
    ''' M.Bemerkung; child characteristics get the same four-space indent.
    ''' </summary>
    Private Sub addPVBemerkung(ByVal M As Merkmale.clsMerkmal, ByVal Bem As String)
        Dim tr As New TableRow
        Dim td1 As New TableCell
        Dim td2 As New TableCell
        Dim lbl As New Label
        Dim lbl_B As New Label
        tr.VerticalAlign = VerticalAlign.Top
        td1.Attributes.Add("width", "50%")
        If Not IsNothing(M.VaterMerkmal) Then
            lbl.Text = "&nbsp;&nbsp;&nbsp;&nbsp;"
        End If
        lbl.CssClass = "kopf"
        lbl.Text += M.Merkmalname
        lbl_B.CssClass = "anzeige"
        lbl_B.Text = strToHTMLBR(Bem)
        td1.Controls.Add(lbl)
        td2.Controls.Add(lbl_B)
        tr.Cells.Add(td1)
        tr.Cells.Add(td2)
        tPVBemerkungen.Rows.Add(tr)
    End Sub
    ''' <summary>
    ''' Spacer row for the comparison remark table, built like addBemerkungUmbruch.
    ''' </summary>
    Private Sub addPVBemerkungUmbruch()
        Dim tr_U As New TableRow
        Dim td_U As New TableCell
        td_U.ColumnSpan = 2
        td_U.Text = "&nbsp"
        tr_U.Cells.Add(td_U)
        tr_U.CssClass = "cFormRow"
        tPVBemerkungen.Rows.Add(tr_U)
    End Sub
#End Region

End Class
