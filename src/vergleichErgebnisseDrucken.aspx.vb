' Builds a printable view of the comparison currently selected in the session's comparison list.
' Page_Load checks access, records where the user came from, makes sure the session's feature list
' belongs to the selected comparison, and then fills the page. The filled content is captions and
' result texts chosen by comparison type, labels bound to comparison properties by their IDs, a
' per-group statistics grid, a recursive table of deviating features and an optional remarks
' table. The difference captions and the bHochFokus flag computed first in seiteAnzeigen are read
' later by anzeigenAbweichungen to title and fill its two deviation columns. Both cancel buttons
' return to the stored referer.
Imports System.Web.UI.WebControls

Public Class vergleichErgebnisseDrucken
  Inherits clsMeltenorPage

  ''' <summary>
  ''' The comparison shown on this page, read from the session's comparison list on every load; all
  ''' later steps read it and rely on it not being Nothing.
  ''' </summary>
  Private ver As nornetia.Profile.clsVergleich
  ''' <summary>
  ''' True on a real postback and also when the browser arrived from this same page, so a reload
  ''' does not overwrite the stored referer that the cancel buttons use.
  ''' </summary>
  Dim myPostBack As Boolean

#Region " Web Form Designer Generated Code "

  '''<summary>
  '''Required method for Designer support - do not modify
  '''the contents of this method with the code editor.
  '''</summary>
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub

#End Region

#Region " Properties "

  ''' <summary>
  ''' seiteAnzeigen gathers caption texts in these fields and copies them to the controls
  ''' afterwards; Diff1LBL and Diff2LBL also title the two deviation columns in
  ''' anzeigenAbweichungen, so they must be set before that table is built.
  ''' </summary>
  Private LAnzeigeLbl As String
  Private RAnzeigeLbl As String
  Private LProfilLbl As String
  Private RProfilLbl As String
  Private Ergebnisse1TXT As String
  Private Ergebnisse2TXT As String
  Private Diff1LBL As String
  Private Diff2LBL As String
  Private ProtokollBeschriftung As String

  ''' <summary>
  ''' Set True for pvtA_AAmax, the two A-F types and pvtF_FFmax; it decides which deviation column
  ''' receives negative feature values and which receives positive ones.
  ''' </summary>
  Private bHochFokus As Boolean = False
  ''' <summary>
  ''' True only when the request carries a non-empty "verlauf" value and both profiles have the same
  ''' owner; it switches the A-A captions from the A/B wording to the t1/t2 history wording.
  ''' </summary>
  Private anforderungenVerlauf As Boolean


#End Region


  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    sm.validateMe(Me, False)


    ' The page name taken from HTTP_REFERER is compared with this page's own name, and a match
    ' counts as a postback; Or evaluates both sides, so the referer is parsed even on real
    ' postbacks.
    myPostBack = Me.IsPostBack Or myName.CompareTo(Hilfsklassen.clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) = 0
    ' Remembers the entry page only on first arrival; abbrechen redirects back to it.
    If Not myPostBack Then sm.referer = Request.ServerVariables("HTTP_REFERER")

    ver = sm.VergleichListe.SelectedItem

    'liste wurde ohne Eintrag gebildet
    If IsNothing(ver) Then
      ' Response.Redirect ends the response by default, so a missing comparison never reaches the
      ' code below; the rights check that follows relies on the same behaviour.
      Response.Redirect("../service/objektNichtVerfuegbar.aspx")
    End If

    If ver.RechtSehen <> True Then
      'Die editierung fand an fremden PC statt oder der Eigentümer
      'hat es so eingestellt
      Response.Redirect("../service/loginWelcome.aspx")
    End If

    ' And evaluates both operands, which is possible here because the redirects above have already
    ' ruled out a missing ver.
    anforderungenVerlauf = (Request("verlauf") <> "") And ver.GleicherProfilBesitzer


    ' Order matters: the feature list must match ver before seiteAnzeigen counts and lists its
    ' features.
    Me.datenAktualisieren()
    Me.seiteAnzeigen()

  End Sub

  Private Sub seiteAnzeigen()

    Me.txtLStand.Text = ver.LStand.ToShortDateString
    Me.txtRStand.Text = ver.RStand.ToShortDateString

    'Lable in Abhängikeit vom linken Profiltyp ermitteln
    Select Case ver.LProfilTyp
      Case Profile.clsProfil.ProfilTyp.ptAnforderung
        Me.LAnzeigeLbl = rm.getMeldung("MTaetigkeitErgebnisse")
        Me.LProfilLbl = rm.getMeldung("MAnforderungsprofil")
      Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
        Me.LAnzeigeLbl = rm.getMeldung("MNameErgebnisse")
        Me.LProfilLbl = rm.getMeldung("MFaehigkeitsprofil")
    End Select
    Select Case ver.RProfilTyp
      Case Profile.clsProfil.ProfilTyp.ptAnforderung
        Me.RAnzeigeLbl = rm.getMeldung("MTaetigkeitErgebnisse")
        Me.RProfilLbl = rm.getMeldung("MAnforderungsprofil")
      Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
        Me.RAnzeigeLbl = rm.getMeldung("MNameErgebnisse")
        Me.RProfilLbl = rm.getMeldung("MFaehigkeitsprofil")
    End Select

    ' Each comparison type sets the caption, both difference captions and both result texts. For
    ' pvtA_AAmin and pvtF_FFmin the first text uses the "under" count and the second the "over"
    ' count, the reverse of the max types, so text 1 always matches Diff1LBL.
    Select Case ver.profilVergleichTyp
      Case Profile.clsVergleich.pvTyp.pvtA_AAmax
        If anforderungenVerlauf Then
          'wir wollen das Anforderungsprofil-Verlauf
          ProtokollBeschriftung = rm.getMeldung("MpvtA_AAmaxVerlauf")
          ' In history mode the profile labels get a point-in-time suffix ending in t1 or t2;
          ' otherwise they get " A" and " B".
          Me.LProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t1"
          Me.RProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t2"
          Me.Diff1LBL = rm.getMeldung("MSteigerung")
          Me.Diff2LBL = rm.getMeldung("MVerringerung")

          Me.Ergebnisse1TXT = rm.getMeldung("MAAUeberVerlauf", ver.anzHMUeber.ToString)
          Me.Ergebnisse2TXT = rm.getMeldung("MAAUnterVerlauf", ver.anzHMUnter.ToString)
        Else
          'Gleicher Profilbesitzer mit verschiedenen Läufen
          ProtokollBeschriftung = rm.getMeldung("MpvtA_AAmax")
          Me.LProfilLbl &= " A"
          Me.RProfilLbl &= " B"
          ' Written as HTML entities because a Label puts its Text into the markup unencoded, so
          ' the browser shows "B > A"; the same strings later title the deviation columns.
          Me.Diff1LBL = "B &gt; A"
          Me.Diff2LBL = "B &lt; A"

          Me.Ergebnisse1TXT = rm.getMeldung("MAAUeber", ver.anzHMUeber.ToString)
          Me.Ergebnisse2TXT = rm.getMeldung("MAAUnter", ver.anzHMUnter.ToString)
        End If
        ' Appends the difference caption in parentheses, for example " (B &gt; A)", so each count
        ' names the direction it measures.
        Me.Ergebnisse1TXT &= " (" & Diff1LBL & ")"
        Me.Ergebnisse2TXT &= " (" & Diff2LBL & ")"
        ' The pvtA_AAmin branch below leaves bHochFokus False; together with its swapped captions
        ' this keeps each value under the matching column heading.
        Me.bHochFokus = True

      Case Profile.clsVergleich.pvTyp.pvtA_AAmin
        If anforderungenVerlauf Then
          'wir wollen das Anforderungsprofil-Verlauf
          ProtokollBeschriftung = rm.getMeldung("MpvtA_AAminVerlauf")
          Me.LProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t1"
          Me.RProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t2"
          Me.Diff1LBL = rm.getMeldung("MVerringerung")
          Me.Diff2LBL = rm.getMeldung("MSteigerung")

          Me.Ergebnisse1TXT = rm.getMeldung("MAAUnterVerlauf", ver.anzHMUnter.ToString)
          Me.Ergebnisse2TXT = rm.getMeldung("MAAUeberVerlauf", ver.anzHMUeber.ToString)
        Else
          'Gleicher Profilbesitzer mit verschiedenen Läufen
          ProtokollBeschriftung = rm.getMeldung("MpvtA_AAmin")
          Me.LProfilLbl &= " A"
          Me.RProfilLbl &= " B"
          Me.Diff1LBL = "B &lt; A"
          Me.Diff2LBL = "B &gt; A"

          Me.Ergebnisse1TXT = rm.getMeldung("MAAUnter", ver.anzHMUnter.ToString)
          Me.Ergebnisse2TXT = rm.getMeldung("MAAUeber", ver.anzHMUeber.ToString)
        End If

        Me.Ergebnisse1TXT &= " (" & Me.Diff1LBL & ")"
        Me.Ergebnisse2TXT &= " (" & Me.Diff2LBL & ")"

      ' Both A-F types share one caption and one layout, and no t1/t2 or A/B suffix is added to
      ' the profile labels.
      Case Profile.clsVergleich.pvTyp.pvtA_FFmin, Profile.clsVergleich.pvTyp.pvtAA_Fmin
        'A-F
        ProtokollBeschriftung = rm.getMeldung("MpvtA_FFmin")
        Me.Diff1LBL = rm.getMeldung("MUeberforderung")
        Me.Diff2LBL = rm.getMeldung("MUnterforderung")

        Me.Ergebnisse1TXT = rm.getMeldung("MAFFUnter", ver.anzHMUeber.ToString) & " (" & Me.Diff1LBL & ")"
        Me.Ergebnisse2TXT = rm.getMeldung("MAFFUeber", ver.anzHMUnter.ToString) & " (" & Me.Diff2LBL & ")"
        Me.bHochFokus = True

      Case Profile.clsVergleich.pvTyp.pvtF_FFmax
        ProtokollBeschriftung = rm.getMeldung("MpvtF_FFmax")
        Me.LProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t1"
        Me.RProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t2"
        Me.Diff1LBL = rm.getMeldung("MVerbesserung")
        Me.Diff2LBL = rm.getMeldung("MVerschlechterung")

        Me.Ergebnisse1TXT = rm.getMeldung("MFFUeber", ver.anzHMUeber.ToString) & " (" & Me.Diff1LBL & ")"
        Me.Ergebnisse2TXT = rm.getMeldung("MFFUnter", ver.anzHMUnter.ToString) & " (" & Me.Diff2LBL & ")"
        Me.bHochFokus = True

      ' Mirrors pvtF_FFmax with captions and counts swapped, and leaves bHochFokus False.
      Case Profile.clsVergleich.pvTyp.pvtF_FFmin
        ProtokollBeschriftung = rm.getMeldung("MpvtF_FFmin")
        Me.LProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t1"
        Me.RProfilLbl &= " " & rm.getMeldung("MZumZeitpunkt") & " t2"
        Me.Diff1LBL = rm.getMeldung("MVerschlechterung")
        Me.Diff2LBL = rm.getMeldung("MVerbesserung")

        Me.Ergebnisse1TXT = rm.getMeldung("MFFUnter", ver.anzHMUnter.ToString) & " (" & Me.Diff1LBL & ")"
        Me.Ergebnisse2TXT = rm.getMeldung("MFFUeber", ver.anzHMUeber.ToString) & " (" & Me.Diff2LBL & ")"

    End Select


    Me.lblVergleichTyp.Text = ProtokollBeschriftung
    Me.lblLProfil.Text = LProfilLbl
    Me.lblRProfil.Text = RProfilLbl
    Me.lblLAnzeige.Text = LAnzeigeLbl
    Me.lblRAnzeige.Text = RAnzeigeLbl

    ' Walks the whole page control tree, so every label that follows the txtP naming rule receives
    ' a comparison property value.
    Me.transferVergleichToSeite(Me.Page)

    ' Shows the feature list's count next to the comparison's anzHM; the next line does the same
    ' for sub-features and anzDM.
    Me.lblWurdenVerglichen.Text = rm.getMeldung("MWurdenVerglichen", sm.MerkmalListe.Liste.anzahlMerkmale.ToString, ver.anzHM.ToString)
    Me.lblZusaetzlichVerglichen.Text = rm.getMeldung("MZusaetzlichVerglichen", sm.MerkmalListe.Liste.anzahlUnterMerkmale.ToString, ver.anzDM.ToString)
    Me.anzeigenStatistik()
    Me.txtErgebnisse1.Text = Ergebnisse1TXT
    Me.txtErgebnisse2.Text = Ergebnisse2TXT

    ' Needs Diff1LBL, Diff2LBL and bHochFokus from the Select Case above.
    Me.anzeigenAbweichungen()

    ' The remarks table is hidden when the comparison has no remark.
    Me.tBemerkungen.Visible = Me.anzeigenBemerkungen()
  End Sub


  ''' <summary>
  ''' Lays the features out in pairs of table rows: a row of bold group names above a row of "set
  ''' (possible)" counts, one column per group. For example, 3 of 5 countable features set shows "3
  ''' (5)". A group's count is closed as soon as a different non-empty group appears, so features
  ''' are expected to arrive ordered by group.
  ''' </summary>
  Private Sub anzeigenStatistik()
    Dim Zelle As System.Web.UI.WebControls.TableCell
    Dim Gruppe As String
    Dim Lable As System.Web.UI.WebControls.Label
    Dim Merkmal As Merkmale.clsMerkmal
    Dim PunkteZeile As System.Web.UI.WebControls.TableRow = New System.Web.UI.WebControls.TableRow
    Dim GruppenZeile As System.Web.UI.WebControls.TableRow = New System.Web.UI.WebControls.TableRow
    Dim PunkteSpalte As Integer = 0
    Dim AnzGesetzt, AnzMoeglich As Integer

    PunkteZeile.VerticalAlign = VerticalAlign.Top
    PunkteZeile.HorizontalAlign = HorizontalAlign.Center
    GruppenZeile.VerticalAlign = VerticalAlign.Top
    GruppenZeile.HorizontalAlign = HorizontalAlign.Center

    Me.tStatistik.Rows.Add(GruppenZeile)
    Me.tStatistik.Rows.Add(PunkteZeile)

    For Each Merkmal In Me.sm.MerkmalListe.Liste.GetValueList

      'Die Gruppe hat gewechselt? oder erstemal?
      If ((Not (Gruppe = Merkmal.Gruppe)) And (Not (Merkmal.Gruppe = ""))) Then

        ' A count cell is written only once an earlier group exists, because the first group has
        ' nothing to close; the counters then restart for the new group.
        If PunkteSpalte > 0 Then

          Zelle = New System.Web.UI.WebControls.TableCell
          Zelle.BorderWidth = Unit.Pixel(1)
          Lable = New System.Web.UI.WebControls.Label
          Zelle.Controls.Add(Lable)

          Lable.CssClass = "anzeige"
          Lable.Text = AnzGesetzt.ToString & " (" & AnzMoeglich.ToString & ")"
          PunkteZeile.Cells.Add(Zelle)

        End If

        AnzGesetzt = 0
        AnzMoeglich = 0

        ' When exactly five group columns have been placed, the next group opens a fresh pair of
        ' rows; PunkteSpalte keeps counting and is not reset.
        If PunkteSpalte = 5 Then
          GruppenZeile = New System.Web.UI.WebControls.TableRow
          GruppenZeile.VerticalAlign = VerticalAlign.Top
          GruppenZeile.HorizontalAlign = HorizontalAlign.Center
          PunkteZeile = New System.Web.UI.WebControls.TableRow
          PunkteZeile.VerticalAlign = VerticalAlign.Top
          PunkteZeile.HorizontalAlign = HorizontalAlign.Center
          Me.tStatistik.Rows.Add(GruppenZeile)
          Me.tStatistik.Rows.Add(PunkteZeile)
        End If

        Zelle = New System.Web.UI.WebControls.TableCell
        Zelle.BorderWidth = Unit.Pixel(1)
        Lable = New System.Web.UI.WebControls.Label
        Zelle.Controls.Add(Lable)
        Gruppe = Merkmal.Gruppe
        Lable.CssClass = "anzeige"
        Lable.Text = Gruppe
        Lable.Font.Bold = True
        GruppenZeile.Cells.Add(Zelle)
        PunkteSpalte += 1

      End If

      'es können laufender Punkte nicht für alle Merkmale vergeben worden sein
      Select Case Merkmal.Typ
        ' Only these four types count toward the set and possible totals. Features of other types,
        ' and features with an empty group, stay in the current group without changing its numbers
        ' or starting a new column.
        Case Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalNr, Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalJN, _
             Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalNr, Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalJN

          If Merkmal.Gesetzt Then AnzGesetzt += 1
          AnzMoeglich += 1

      End Select

    Next


    ' After the loop the last group's counts are still open. Zelle is the last group-name cell at
    ' this point, and it is widened to two columns to match the final count cell added next.
    Zelle.ColumnSpan = 2
    Zelle = New System.Web.UI.WebControls.TableCell
    Zelle.BorderWidth = Unit.Pixel(1)
    Lable = New System.Web.UI.WebControls.Label
    Zelle.Controls.Add(Lable)
    Zelle.ColumnSpan = 2
    Lable.CssClass = "anzeige"
    Lable.Text = AnzGesetzt.ToString & " (" & AnzMoeglich.ToString & ")"
    PunkteZeile.Cells.Add(Zelle)

  End Sub

  ''' <summary>
  ''' Builds the header row (feature, the two difference captions, remark) and then fills the body
  ''' from the session's feature list.
  ''' </summary>
  Private Sub anzeigenAbweichungen()
    Dim ZeilenBezeichnerHTML As System.Web.UI.WebControls.TableHeaderCell
    Dim ZeilenBezeichnerLable As System.Web.UI.WebControls.Label
    Dim BearbeitungsZeile As System.Web.UI.WebControls.TableRow = New System.Web.UI.WebControls.TableRow

    Me.tAbweichungen.Rows.Add(BearbeitungsZeile)

    ZeilenBezeichnerHTML = New System.Web.UI.WebControls.TableHeaderCell
    ZeilenBezeichnerHTML.BorderWidth = Unit.Pixel(1)
    ZeilenBezeichnerHTML.HorizontalAlign = HorizontalAlign.Center
    BearbeitungsZeile.Cells.Add(ZeilenBezeichnerHTML)
    ZeilenBezeichnerLable = New System.Web.UI.WebControls.Label()
    ZeilenBezeichnerLable.CssClass = "kopf"
    ZeilenBezeichnerHTML.Controls.Add(ZeilenBezeichnerLable)
    ZeilenBezeichnerLable.Text = rm.getMeldung("MMerkmaleMitHandlungsbedarf")

    ZeilenBezeichnerHTML = New System.Web.UI.WebControls.TableHeaderCell
    ZeilenBezeichnerHTML.BorderWidth = Unit.Pixel(1)
    ZeilenBezeichnerHTML.HorizontalAlign = HorizontalAlign.Center
    BearbeitungsZeile.Cells.Add(ZeilenBezeichnerHTML)
    ZeilenBezeichnerLable = New System.Web.UI.WebControls.Label()
    ZeilenBezeichnerLable.CssClass = "kopf"
    ZeilenBezeichnerHTML.Controls.Add(ZeilenBezeichnerLable)
    ZeilenBezeichnerLable.Text = Me.Diff1LBL

    ZeilenBezeichnerHTML = New System.Web.UI.WebControls.TableHeaderCell
    ZeilenBezeichnerHTML.BorderWidth = Unit.Pixel(1)
    ZeilenBezeichnerHTML.HorizontalAlign = HorizontalAlign.Center
    BearbeitungsZeile.Cells.Add(ZeilenBezeichnerHTML)
    ZeilenBezeichnerLable = New System.Web.UI.WebControls.Label()
    ZeilenBezeichnerLable.CssClass = "kopf"
    ZeilenBezeichnerHTML.Controls.Add(ZeilenBezeichnerLable)
    ZeilenBezeichnerLable.Text = Me.Diff2LBL

    ZeilenBezeichnerHTML = New System.Web.UI.WebControls.TableHeaderCell
    ZeilenBezeichnerHTML.BorderWidth = Unit.Pixel(1)
    ZeilenBezeichnerHTML.HorizontalAlign = HorizontalAlign.Center
    BearbeitungsZeile.Cells.Add(ZeilenBezeichnerHTML)
    ZeilenBezeichnerLable = New System.Web.UI.WebControls.Label()
    ZeilenBezeichnerLable.CssClass = "kopf"
    ZeilenBezeichnerHTML.Controls.Add(ZeilenBezeichnerLable)
    ZeilenBezeichnerLable.Text = Me.rm.getMeldung("MPVBemerkung")

    Me.anzeigenAbweichungen(Me.sm.MerkmalListe.Liste)

  End Sub

  ''' <summary>
  ''' Recursively adds one row for each mtVMerkmalNr or mtVMerkmalJN feature that has a non-empty
  ''' BModus, is set and has a nonzero value. It then descends into every feature's DetailListe,
  ''' whether or not that feature produced a row, so sub-features follow their parent.
  ''' </summary>
  Private Sub anzeigenAbweichungen(ByVal MerkmalListe As Merkmale.clsLMerkmale)
    Dim crMerkmal As Merkmale.clsMerkmal
    Dim MindestensEin_PV_Zaehler As Boolean
    Dim tr As System.Web.UI.WebControls.TableRow
    Dim td_Merkmalname, td_PV_n1, td_PV_n2 As System.Web.UI.WebControls.TableCell
    Dim Bemerkung As String

    For Each crMerkmal In MerkmalListe.GetValueList

      Select Case crMerkmal.Typ
        Case Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalNr, Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalJN

          MindestensEin_PV_Zaehler = Not crMerkmal.BModus = ""

          If MindestensEin_PV_Zaehler And _
             crMerkmal.Gesetzt And _
             Not CInt(crMerkmal.Wert) = 0 Then

            ' The remark is read through the converter helper by the property name BemerkungPV.
            Bemerkung = Hilfsklassen.clsConverter.getEigenschaftValue(crMerkmal, "BemerkungPV").ToString

            tr = New System.Web.UI.WebControls.TableRow
            Me.tAbweichungen.Rows.Add(tr)

            td_Merkmalname = New System.Web.UI.WebControls.TableCell
            tr.Cells.Add(td_Merkmalname)
            td_Merkmalname.BorderWidth = Unit.Pixel(1)
            td_Merkmalname.CssClass = "anzeige"
            ' Features with a parent are indented by four non-breaking spaces; the name is
            ' HTML-encoded because cell Text is written raw.
            If Not IsNothing(crMerkmal.VaterMerkmal) Then td_Merkmalname.Text = "&nbsp;&nbsp;&nbsp;&nbsp;"
            td_Merkmalname.Text &= Server.HtmlEncode(crMerkmal.Merkmalname)
            td_PV_n1 = New System.Web.UI.WebControls.TableCell
            tr.Cells.Add(td_PV_n1)
            td_PV_n1.HorizontalAlign = HorizontalAlign.Center
            td_PV_n1.BorderWidth = Unit.Pixel(1)
            td_PV_n1.CssClass = "anzeige"
            td_PV_n2 = New System.Web.UI.WebControls.TableCell
            tr.Cells.Add(td_PV_n2)
            td_PV_n2.HorizontalAlign = HorizontalAlign.Center
            td_PV_n2.BorderWidth = Unit.Pixel(1)
            td_PV_n2.CssClass = "anzeige"

            ' Only the magnitude appears, in one of the two deviation columns, and the other stays
            ' empty. Wert -3 with bHochFokus True shows "3" under Diff1LBL; with False it appears
            ' under Diff2LBL. A positive value lands in the opposite column.
            If Me.bHochFokus Then
              If CInt(crMerkmal.Wert) < 0 Then 'Abweichung negativ
                td_PV_n1.Text = Math.Abs(CInt(crMerkmal.Wert)).ToString
              Else  'Abweichung positiv
                td_PV_n2.Text = crMerkmal.Wert.ToString
              End If
            Else
              If CInt(crMerkmal.Wert) < 0 Then 'Abweichung negativ
                td_PV_n2.Text = Math.Abs(CInt(crMerkmal.Wert)).ToString
              Else  'Abweichung positiv
                td_PV_n1.Text = crMerkmal.Wert.ToString
              End If
            End If

            ' The variable is reused for the fourth cell, the HTML-encoded remark.
            td_PV_n1 = New System.Web.UI.WebControls.TableCell
            tr.Cells.Add(td_PV_n1)
            td_PV_n1.BorderWidth = Unit.Pixel(1)
            td_PV_n1.CssClass = "anzeige"
            td_PV_n1.Text = Server.HtmlEncode(Bemerkung)


          End If
      End Select

      Me.anzeigenAbweichungen(crMerkmal.DetailListe)

    Next

  End Sub

  ''' <summary>
  ''' Depth-first walk over the control tree. A Label whose ID starts with "txtP" receives the
  ''' comparison property named by the text between "txtP" and the first underscore; for example
  ''' "txtPName_2" reads "Name". The suffix lets several labels show one property under distinct
  ''' IDs, and the value is converted to a string with line breaks turned into HTML.
  ''' </summary>
  Private Sub transferVergleichToSeite(ByVal contr As System.Web.UI.Control)
    Dim ctrl As System.Web.UI.Control
    Dim cID As String

    For Each ctrl In contr.Controls

      If Not IsNothing(ctrl.ID) Then
        cID = ctrl.ID
        If cID.StartsWith("txtP") Then
          If TypeOf ctrl Is System.Web.UI.WebControls.Label Then
            cID = cID.Split("_".ToCharArray)(0)
            CType(ctrl, System.Web.UI.WebControls.Label).Text = Hilfsklassen.clsConverter.strToHTMLBR(Hilfsklassen.clsConverter.dataToString(Hilfsklassen.clsConverter.getEigenschaftValue(ver, cID.Substring(4))))
          End If
        End If
      End If

      ' Recurses into every control, including the Labels just filled.
      Me.transferVergleichToSeite(ctrl)
    Next
  End Sub

#Region " Daten aktualisieren "


  ''' <summary>
  ''' The session feature list may belong to another comparison. It is reloaded from the database
  ''' for ver when it is empty or when its first entry's profile ID differs from ver.ID; only the
  ''' first entry is checked.
  ''' </summary>
  Private Sub datenAktualisieren()
    Dim lNeuLaden As Boolean = False

    If sm.MerkmalListe.Liste.Count = 0 Then
      lNeuLaden = True
    Else
      If sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> ver.ID Then
        lNeuLaden = True
      End If
    End If

    If lNeuLaden Then sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(ver)

  End Sub
#End Region

  ''' <summary>
  ''' Adds a single-row table with the comparison's remark, line breaks converted for HTML, and
  ''' returns True. With an empty remark nothing is added and False hides the table.
  ''' </summary>
  Private Function anzeigenBemerkungen() As Boolean
    Dim tr As System.Web.UI.WebControls.TableRow
    Dim td As System.Web.UI.WebControls.TableCell
    Dim lbl As System.Web.UI.WebControls.Label
    tr = New System.Web.UI.WebControls.TableRow
    td = New System.Web.UI.WebControls.TableCell
    lbl = New System.Web.UI.WebControls.Label

    If ver.Bemerkung = "" Then
      Return False
    Else
      lbl.CssClass = "anzeige"
      lbl.Text = Hilfsklassen.clsConverter.strToHTMLBR(ver.Bemerkung)
      td.Controls.Add(lbl)
      tr.Cells.Add(td)
      Me.tBemerkungen.Rows.Add(tr)
    End If
    Return True
  End Function

  Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
    Me.abbrechen()
  End Sub

  Private Sub btnAbbrechen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
    Me.abbrechen()
  End Sub

#Region " Vergleich durchführen "


  ''' <summary>
  ''' Both cancel buttons end here; sm.referer was stored on first arrival in Page_Load.
  ''' </summary>
  Private Sub abbrechen()

    Response.Redirect(sm.referer)

  End Sub

#End Region

End Class
