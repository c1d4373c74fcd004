' Lets the user pick profiles for a profile comparison in two steps, first the left side and then
' the right side, and then builds the comparison pairs. The comparison type in the session
' (sm.VergleichListe.ProfilVergleichTyp) decides, through auswahlBestimmen, whether each side
' holds requirement or ability profiles and whether one or several may be chosen. Page_Load works
' in a fixed order: it loads or reuses the current side's list, writes posted radio or checkbox
' choices into per-profile selection flags, sets labels and the search control, and then renders
' the grid with hand-built input HTML. Choices persist between requests only as flags on the
' profile objects held in the session. The button handlers run after Page_Load and read those
' flags to switch sides or to create the clsVergleich pairs, while a session flag toggled by a
' button adds or removes example requirement profiles.
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen
Imports nornetia.Profile

Public Class vergleichProfilLinks
    Inherits clsMeltenorPage

    ''' <summary>
    ''' Selection mode of one side. atEinen renders radio buttons that all share the name ID, so
    ''' only one choice is possible. atMehrere renders one checkbox per profile, named cbID plus the
    ''' profile ID.
    ''' </summary>
    Enum AuswahlTyp
        atEinen
        atMehrere
    End Enum


    ''' <summary>
    ''' Each side's selection mode and profile type are set from the comparison type by
    ''' auswahlBestimmen on every request. datenLaden may set the profile types again when it loads
    ''' a list.
    ''' </summary>
    Private linksauswahl As AuswahlTyp
    Private rechtsauswahl As AuswahlTyp
    Private Profiltyplinks As Profile.clsProfil.ProfilTyp
    Private Profiltyprechts As Profile.clsProfil.ProfilTyp
    ''' <summary>
    ''' selectFlag, sicherprofile and auswahl describe the side currently shown, left or right.
    ''' datenLaden sets them at its end, and datensichern, SortCommand, gridAufbauen and getSortBild
    ''' rely on them.
    ''' </summary>
    Private selectFlag As DbObjectFlags
    Private seite As clsSLVergleiche.SeiteTyp
    ''' <summary>
    ''' Working sort expression, taken from the query string or from the current list's Sortierung.
    ''' It is not kept between requests.
    ''' </summary>
    Private lsort As String
    Private sicherprofile As clsSLProfile
    Private auswahl As AuswahlTyp

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Das Bearbeiten kann mit dem Web Form Designer erfolgen.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form Designer erforderlich.
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Its columns are added in code by gridAufbauen and gridColsErstellen. The first column shows
    ''' raw input HTML.
    ''' </summary>
    Protected WithEvents Liste As waiGrid
    Protected WithEvents btnProfileLinks As System.Web.UI.WebControls.Button
    Protected WithEvents btnProfileRechts As System.Web.UI.WebControls.Button
    Protected WithEvents btnVergleichDurchfuehren As System.Web.UI.WebControls.Button
    Protected WithEvents lblVergleichProfil As System.Web.UI.WebControls.Label
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents imgProfilvergleichTyp As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents SucheIcons As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
    Protected ucKontextHilfe1 As ucKontextHilfe
    ''' <summary>
    ''' Shown only when BeispieleLinks is set. Its click toggles the session flag for example
    ''' profiles.
    ''' </summary>
    Protected WithEvents b_tnBeispielProfile As System.Web.UI.WebControls.Button
    Protected WithEvents UcSuchenBeisp1 As ucSuchenBeisp

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Called before any session list is read or changed.
        sm.validateMe(Me.Page)

        ' The side is kept in the session and changed only by the button handlers.
        ' auswahlBestimmen must run before datenLaden, because the clearing rule there compares
        ' the two profile types.
        seite = sm.VergleichListe.Seite
        auswahlBestimmen()
        datenLaden()


        'Wenn die Seite bereits geladen war (POST) Daten merken
        If IsPostBack Then
            ' Postback choices are copied into the profile flags here, before any Click handler
            ' runs. This way btnProfileRechts_Click and btnVergleichDurchfuehren_Click already see
            ' the selection just posted.
            datensichern()
        Else
            'wenn die Seite über einen Sortierbutton des Grids neu geladen wird
            lsort = Request("sortierung")
            ' A GET with ?sortierung=Column comes from a header link built in gridColsErstellen.
            ' SortCommand toggles the direction when the same column is clicked again.
            If lsort <> "" Then
                SortCommand(Request("sortierung"))
            End If
        End If
        ' Must run before gridAnzeigen, because BeschriftungButtonSeite sets BeispieleLinks and
        ' BeispieleRechts, which the example-profile handling reads.
        BeschriftungButtonSeite()
        SuchfunktionAnzeigen()
        gridAnzeigen()

    End Sub

    Private Sub gridAnzeigen()
        ' Example profiles are added or removed before the grid is built, so the bound table
        ' matches the current toggle.
        BeispielProfileBeruecksichtigen()

        If seite = clsSLVergleiche.SeiteTyp.stLinks Then
            gridAufbauen(linksauswahl, Profiltyplinks, sm.VergleichListe.ProfileLinks)
        Else
            gridAufbauen(rechtsauswahl, Profiltyprechts, sm.VergleichListe.ProfileRechts)
        End If
    End Sub
    ''' <summary>
    ''' Beruecksichtigt die Profilvergleichs-Art bei Beschriftung des Anzeige-Labels
    ''' und beim Laden der Anforderungs/Faehigkeits-liste
    ''' ("M..." - Meldung siehe resources)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BeschriftungButtonSeite()

        ' Left step: only the button to the right step is offered. BeispieleLinks is set only for
        ' comparison types whose left side holds requirements, which the casts to
        ' clsLAnforderungen in the example-profile methods depend on.
        If seite = clsSLVergleiche.SeiteTyp.stLinks Then
            btnVergleichDurchfuehren.Visible = False
            btnProfileLinks.Visible = False
            btnProfileRechts.Visible = True
            'Label-Beschriftung
            Select Case sm.VergleichListe.ProfilVergleichTyp
                Case clsVergleich.pvTyp.pvtA_FFmin
                    lblVergleichProfil.Text = rm.getMeldung("MAnforderungsprofilWaehlen")
                    ucKontextHilfe1.DateiZusatz = "A_FFmin"
                    BeispieleLinks = True
                Case clsVergleich.pvTyp.pvtAA_Fmin
                    lblVergleichProfil.Text = rm.getMeldung("MAnforderungsprofileWaehlen")
                    ucKontextHilfe1.DateiZusatz = "AA_Fmin"
                    BeispieleLinks = True
                Case clsVergleich.pvTyp.pvtA_AAmax
                    lblVergleichProfil.Text = rm.getMeldung("MAnforderungsprofil1Waehlen")
                    ucKontextHilfe1.DateiZusatz = "A_AAmax"
                    BeispieleLinks = True
                Case clsVergleich.pvTyp.pvtA_AAmin
                    lblVergleichProfil.Text = rm.getMeldung("MAnforderungsprofil1Waehlen")
                    ucKontextHilfe1.DateiZusatz = "A_AAmin"
                    BeispieleLinks = True
                Case clsVergleich.pvTyp.pvtF_FFmax
                    lblVergleichProfil.Text = rm.getMeldung("MFaehigkeitsprofil1waehlen")
                    ucKontextHilfe1.DateiZusatz = "F_FFmax"
                Case clsVergleich.pvTyp.pvtF_FFmin
                    lblVergleichProfil.Text = rm.getMeldung("MFaehigkeitsprofil1waehlen")
                    ucKontextHilfe1.DateiZusatz = "F_FFmin"
            End Select
        Else
            ' Right step: both the comparison button and the way back are shown. BeispieleRechts
            ' is set only for A_AAmin and A_AAmax, the two types whose right side holds
            ' requirements.
            btnVergleichDurchfuehren.Visible = True
            btnProfileLinks.Visible = True
            btnProfileRechts.Visible = False
            Select Case sm.VergleichListe.ProfilVergleichTyp
                Case clsVergleich.pvTyp.pvtA_FFmin
                    lblVergleichProfil.Text = rm.getMeldung("MFaehigkeitsprofilewaehlen")
                Case clsVergleich.pvTyp.pvtAA_Fmin
                    lblVergleichProfil.Text = rm.getMeldung("MFaehigkeitsprofilwaehlen")
                Case clsVergleich.pvTyp.pvtA_AAmax
                    BeispieleRechts = True
                    lblVergleichProfil.Text = rm.getMeldung("MAnforderungsprofile2Waehlen")
                Case clsVergleich.pvTyp.pvtA_AAmin
                    BeispieleRechts = True
                    lblVergleichProfil.Text = rm.getMeldung("MAnforderungsprofile2Waehlen")
                Case clsVergleich.pvTyp.pvtF_FFmax
                    lblVergleichProfil.Text = rm.getMeldung("MFaehigkeitsprofile2waehlen")
                Case clsVergleich.pvTyp.pvtF_FFmin
                    lblVergleichProfil.Text = rm.getMeldung("MFaehigkeitsprofile2waehlen")
            End Select
        End If
        'Profilvergleichsart Bild
        imgProfilvergleichTyp.InnerHtml = clsUtilites.getVergleichProfilBildGross(sm.VergleichListe.ProfilVergleichTyp, rm)
    End Sub


    ''' <summary>
    '''  zeigt unterhalb der Profil-Listen die Suchmaske an
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SuchfunktionAnzeigen()
        Dim UcSuche As Control
        UcSuche = Nothing
        ' On the left step the search control matches the left profile type. On the right step a
        ' control is added only when the right type differs from the left one.
        If seite = clsSLVergleiche.SeiteTyp.stLinks Then
            If Profiltyplinks = Profile.clsProfil.ProfilTyp.ptAnforderung Then
                UcSuche = LoadControl("../suche/ucSuchenAnf.ascx")
            Else
                UcSuche = LoadControl("../suche/ucSuchenFae.ascx")
            End If
        Else
            If Profiltyplinks = Profiltyprechts Then
                'schon angezeigt bei der Anzeige der ProfileLinks
                UcSuche = Nothing
            Else
                If Profiltyprechts = Profile.clsProfil.ProfilTyp.ptAnforderung Then
                    UcSuche = LoadControl("../suche/ucSuchenAnf.ascx")
                Else
                    UcSuche = LoadControl("../suche/ucSuchenFae.ascx")
                End If
            End If
        End If
        ' The container is cleared on every request, and the control is re-added under the fixed
        ' ID SucheIcons.ID plus "Suche". The dynamically loaded control therefore gets the same ID
        ' on each request.
        SucheIcons.Controls.Clear()
        If Not UcSuche Is Nothing Then
            UcSuche.ID = SucheIcons.ID & "Suche"
            SucheIcons.Controls.Add(UcSuche)
        End If
    End Sub

    ''' <summary>
    ''' Copies the posted choices of the current side into selectFlag on each profile of
    ''' sicherprofile. Which form fields are read depends on auswahl.
    ''' </summary>
    Private Sub datensichern()
        Dim lid As Long
        Dim lprofil As Profile.clsProfil
        Dim lAllSelected As Boolean
        Dim QuerySelectWert As Integer
        Dim lFID As Integer

        If auswahl = AuswahlTyp.atEinen Then
            ' Radio buttons post their value under the name ID. When none was posted, the value
            ' converts to 0 and the existing flags stay as they are. Otherwise exactly one profile
            ' is flagged: posting ID=42 sets the flag on profile 42 and clears it on all others.
            lid = CLng(Request("ID"))
            If Not lid = 0 Then
                For Each lprofil In sicherprofile.liste.Values()
                    lprofil(selectFlag) = (lprofil.ID = lid)
                Next
            End If
        Else
            ' A post from the header submit button btnAlle selects every profile through
            ' alleWaehlenVergleich instead of reading the checkboxes.
            lAllSelected = (Request("btnalle") <> "")
            If lAllSelected Then
                sicherprofile.liste.alleWaehlenVergleich(selectFlag)
            Else
                For Each lprofil In sicherprofile.liste.Values
                    ' An unchecked checkbox is not posted, so its value converts to 0 and the flag
                    ' becomes False. A checked box cbID17 posts 17, which equals the ID and sets
                    ' the flag. Profiles hidden by the grid filter post nothing, so they lose
                    ' their flag here.
                    QuerySelectWert = CInt(Request("cbID" & lprofil.ID.ToString))
                    sicherprofile.liste(lprofil.ID)(selectFlag) = (lprofil.ID = QuerySelectWert)
                Next
            End If
        End If

    End Sub

    Private Sub auswahlBestimmen()

        ' AA_Fmin is the only type that allows several left profiles and a single right one. Every
        ' other listed type has one left and several right. Types not listed leave the fields
        ' unchanged.
        Select Case sm.VergleichListe.ProfilVergleichTyp
            Case clsVergleich.pvTyp.pvtA_AAmin, clsVergleich.pvTyp.pvtA_AAmax 'PVAAmin, PVAAmax
                Profiltyplinks = Profile.clsProfil.ProfilTyp.ptAnforderung
                Profiltyprechts = Profile.clsProfil.ProfilTyp.ptAnforderung
                linksauswahl = AuswahlTyp.atEinen
                rechtsauswahl = AuswahlTyp.atMehrere

            Case clsVergleich.pvTyp.pvtA_FFmin 'PVAFmin
                Profiltyplinks = Profile.clsProfil.ProfilTyp.ptAnforderung
                Profiltyprechts = Profile.clsProfil.ProfilTyp.ptFaehigkeit
                linksauswahl = AuswahlTyp.atEinen
                rechtsauswahl = AuswahlTyp.atMehrere

            Case clsVergleich.pvTyp.pvtAA_Fmin 'PVAAFmin
                Profiltyplinks = Profile.clsProfil.ProfilTyp.ptAnforderung
                Profiltyprechts = Profile.clsProfil.ProfilTyp.ptFaehigkeit
                linksauswahl = AuswahlTyp.atMehrere
                rechtsauswahl = AuswahlTyp.atEinen

            Case clsVergleich.pvTyp.pvtF_FFmin, clsVergleich.pvTyp.pvtF_FFmax 'PVFFmin, PVFFmax
                Profiltyplinks = Profile.clsProfil.ProfilTyp.ptFaehigkeit
                Profiltyprechts = Profile.clsProfil.ProfilTyp.ptFaehigkeit
                linksauswahl = AuswahlTyp.atEinen
                rechtsauswahl = AuswahlTyp.atMehrere

        End Select
    End Sub

    ''' <summary>
    ''' Makes sure the list for the current side exists in the session, loading it from the
    ''' requirement or ability list when needed. At the end it points sicherprofile, selectFlag and
    ''' auswahl at the current side.
    ''' </summary>
    Private Sub datenLaden()

        ' Liste leeren, wenn neue Seite aufgerufen wird
        If myName.CompareTo(clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) <> 0 Then 'Von Aussen
            If seite = clsSLVergleiche.SeiteTyp.stLinks Then
                sm.VergleichListe.ProfileLinks = Nothing
                If Profiltyprechts = Profiltyplinks Then
                    sm.VergleichListe.ProfileRechts = Nothing
                End If
            Else
                sm.VergleichListe.ProfileRechts = Nothing
            End If
        End If

        'Daten laden
        If sm.VergleichListe.ProfileLinks Is Nothing And seite = clsSLVergleiche.SeiteTyp.stLinks Then
            Select Case sm.VergleichListe.ProfilVergleichTyp
                Case clsVergleich.pvTyp.pvtA_FFmin, clsVergleich.pvTyp.pvtAA_Fmin, clsVergleich.pvTyp.pvtA_AAmin, clsVergleich.pvTyp.pvtA_AAmax
                    ' Die Anforderungen mit Liste aktualisieren in der Klreserver-Anforderungenliste
                    ' wenn dabei die Liste von clsProfilSuche überfüllt wird-> dann  suchen-Link anzeigen
                    sm.AnforderungenListe.aktualisieren()
                    ' When the source list reports Ueberfuellt, the search is opened through
                    ' sm.SucheMan. The method then returns before the side's list, sicherprofile,
                    ' selectFlag and auswahl are assigned.
                    If sm.AnforderungenListe.Liste.Ueberfuellt Then
                        'Suche anzeigen
                        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stAnforderung, Page, False)
                        Exit Sub
                    End If
                    ' The session side list takes over the refreshed list from
                    ' sm.AnforderungenListe. Selection is stored on these profile objects through
                    ' the side-specific flags flSelectLinks and flSelectRechts.
                    sm.VergleichListe.ProfileLinks = New clsSLAnforderungen(sm)
                    sm.VergleichListe.ProfileLinks.Liste = sm.AnforderungenListe.Liste
                    Profiltyplinks = Profile.clsProfil.ProfilTyp.ptAnforderung

                Case clsVergleich.pvTyp.pvtF_FFmin, clsVergleich.pvTyp.pvtF_FFmax
                    ' Die Faehigkeiten mit Liste aktualisieren in der Klreserver-Faehigkeitenliste
                    ' wenn dabei die Liste von clsProfilSuche überfüllt wird-> dann  suchen-Link anzeigen
                    sm.VergleichListe.ProfileLinks = New clsSLFaehigkeiten(sm)
                    sm.FaehigkeitenListe.aktualisieren()
                    If sm.FaehigkeitenListe.Liste.Ueberfuellt Then
                        'Suche anzeigen
                        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFaehigkeit, Page, False)
                        Exit Sub
                    End If
                    sm.VergleichListe.ProfileLinks.Liste = sm.FaehigkeitenListe.Liste
                    Profiltyplinks = Profile.clsProfil.ProfilTyp.ptFaehigkeit
            End Select
        End If

        ' The right list is built only on the right step. A_AA types load requirements; all other
        ' listed types load abilities.
        If sm.VergleichListe.ProfileRechts Is Nothing And seite = clsSLVergleiche.SeiteTyp.stRechts Then
            Select Case sm.VergleichListe.ProfilVergleichTyp
                Case clsVergleich.pvTyp.pvtA_AAmin, clsVergleich.pvTyp.pvtA_AAmax
                    sm.AnforderungenListe.aktualisieren()
                    If sm.AnforderungenListe.Liste.Ueberfuellt Then
                        'Suche anzeigen
                        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stAnforderung, Page, False)
                        Exit Sub
                    End If
                    sm.VergleichListe.ProfileRechts = New clsSLAnforderungen(sm)
                    sm.VergleichListe.ProfileRechts.Liste = sm.AnforderungenListe.Liste
                    Profiltyprechts = Profile.clsProfil.ProfilTyp.ptAnforderung

                Case clsVergleich.pvTyp.pvtA_FFmin, clsVergleich.pvTyp.pvtAA_Fmin, clsVergleich.pvTyp.pvtF_FFmin, clsVergleich.pvTyp.pvtF_FFmax
                    sm.FaehigkeitenListe.aktualisieren()
                    If sm.FaehigkeitenListe.Liste.Ueberfuellt Then
                        'Suche anzeigen
                        sm.SucheMan.suchen(ObjektSuche.SuchTyp.stFaehigkeit, Page, False)
                        Exit Sub
                    End If
                    sm.VergleichListe.ProfileRechts = New clsSLFaehigkeiten(sm)
                    sm.VergleichListe.ProfileRechts.Liste = sm.FaehigkeitenListe.Liste
                    sm.VergleichListe.ProfileRechts.Liste.setAlle(False, DbObjectFlags.flAusblenden)
                    Profiltyprechts = Profile.clsProfil.ProfilTyp.ptFaehigkeit
            End Select
            ' A newly built right list starts with no profile hidden. gridAufbauen then sets
            ' flAusblenden on each profile it filters out.
            sm.VergleichListe.ProfileRechts.Liste.setAlle(False, DbObjectFlags.flAusblenden)
        End If

        If seite = clsSLVergleiche.SeiteTyp.stLinks Then
            sicherprofile = sm.VergleichListe.ProfileLinks
            selectFlag = DbObjectFlags.flSelectLinks
            auswahl = linksauswahl
        Else
            sicherprofile = sm.VergleichListe.ProfileRechts
            selectFlag = DbObjectFlags.flSelectRechts
            auswahl = rechtsauswahl
        End If
    End Sub
    ''' <summary>
    ''' Dient der Sortierung - beim Übergeben eines Leerstrings
    ''' wird nur die Grid-Neu-Aufbau die Sortierung reorganisieren 
    ''' (entweder beim Profilwechsel oder beim bedarf/wunsch zur Änderung/Neudefinition von Spalten 
    ''' - sortierbar-Eigenschakt-/Namensänderungen)
    ''' </summary>
    ''' <param name="Sortierung"></param>
    ''' <remarks></remarks>
    Private Sub SortCommand(ByVal Sortierung As String)

        ' An empty string leaves the sort unchanged. The comparison is against the whole current
        ' expression, which makes clicks toggle. With Sortierung "Stand", clicking Stand gives
        ' "Stand desc". Clicking Stand again compares "Stand" with "Stand desc", which differ, so
        ' the sort returns to "Stand".
        If Not (Sortierung = "") Then
            Dim comp As Integer
            comp = Sortierung.CompareTo(sicherprofile.Sortierung)
            If comp = 0 Then
                ' gleiche Spalte, Richtung umkehren
                sicherprofile.Sortierung = sicherprofile.Sortierung & " desc"
            Else
                ' andere Spalte, aufsteigend nach Spalte
                sicherprofile.Sortierung = Sortierung
            End If
        End If
    End Sub
    ''' <summary>
    ''' Bindet die Profil-Listen an das grid 
    ''' </summary>
    ''' <param name="auswahl">bestimmt die Auswahl-Art - einen auswählen etc.</param>
    ''' <param name="ptyp">ProfilTyp-Kennung</param>
    ''' <param name="Profilliste">Klassenliste von Profilen als ProfileObjekt</param>
    ''' <remarks></remarks>
    Private Sub gridAufbauen(ByVal auswahl As AuswahlTyp, ByVal ptyp As Profile.clsProfil.ProfilTyp, ByVal Profilliste As clsSLProfile)
        ' Builds the table for one side. It creates a DataTable from the profile list, adds an
        ' HTML column with radio or checkbox markup reflecting selectFlag, and adds an Ausblenden
        ' column. Rows marked 1 are filtered out by the DefaultView before binding.
        Dim neuerWert As Boolean
        Dim FIDColumn As DataColumn
        Dim Ausblenden As DataColumn
        Dim FID As Integer
        Dim s As String
        ' Holds five pairs of column name and header text in display order. The ID column comes
        ' first and Stand second, which the row(0) and row(1) lookups on the right step rely on.
        ' The ID and BesitzerId columns get an empty header text.
        Dim GridSpalten(4, 1) As String
        Dim ldt As DataTable
        ldt = New DataTable

        Liste.CssClass = "daten"
        Liste.HeaderStyle.CssClass = "titel"
        Liste.ItemStyle.CssClass = "high"
        Liste.AlternatingItemStyle.CssClass = "low"

        Dim columnKennung As String
        If ptyp = Profile.clsProfil.ProfilTyp.ptAnforderung Then
            columnKennung = "aid"
        Else

            columnKennung = "fid"
        End If

        Select Case ptyp
            Case Profile.clsProfil.ProfilTyp.ptAnforderung

                GridSpalten(0, 0) = "Aid"
                GridSpalten(0, 1) = ""
                GridSpalten(1, 0) = "Stand"
                GridSpalten(1, 1) = rm.getMeldung("MStand")
                GridSpalten(2, 0) = "Taetigkeit"
                GridSpalten(2, 1) = rm.getMeldung("MTaetigkeit")
                GridSpalten(3, 0) = "FirmenName"
                GridSpalten(3, 1) = rm.getMeldung("MFirma")
                GridSpalten(4, 0) = "BesitzerId"
                GridSpalten(4, 1) = ""

            Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                GridSpalten(0, 0) = "Fid"
                GridSpalten(0, 1) = ""
                GridSpalten(1, 0) = "Stand"
                GridSpalten(1, 1) = rm.getMeldung("MStand")
                GridSpalten(2, 0) = "KlientZuname"
                GridSpalten(2, 1) = rm.getMeldung("MZuname")
                GridSpalten(3, 0) = "KlientVorname"
                GridSpalten(3, 1) = rm.getMeldung("MVorname")
                GridSpalten(4, 0) = "BesitzerId"
                GridSpalten(4, 1) = ""
        End Select

        ldt = clsConverter.getDataTableFromList(Profilliste.Liste, GridSpalten)

        ' columns hinzufügen
        FIDColumn = New DataColumn("HTML", Type.GetType("System.String"))
        Ausblenden = New DataColumn("Ausblenden", Type.GetType("System.Int32"))
        FIDColumn.Caption = ""
        Ausblenden.Caption = ""
        ldt.Columns.Add(FIDColumn)
        ldt.Columns.Add(Ausblenden)
        ' IDs für alle Tabellenzeilen eintragen, sowie Darstellung der Select-Boxen in Spalte 1
        Dim row As DataRow
        For Each row In ldt.Rows

            ' The ID is read through columnKennung, aid or fid by profile type, and is used as the
            ' key into Profilliste.Liste.
            FID = CInt(row(columnKennung))
            row("Ausblenden") = 0
            neuerWert = Profilliste.Liste(FID)(selectFlag)
            Select Case auswahl
                Case AuswahlTyp.atEinen
                    ' For atEinen every row shares the name ID, so only one radio can be on. For
                    ' atMehrere each checkbox has its own name with the ID as value, matching what
                    ' datensichern reads back. For example, ID 7 in multiple mode gives name cbID7
                    ' with value 7.
                    s = "<input type=""radio"" name=""ID"" value=""" & FID.ToString & """"
                Case AuswahlTyp.atMehrere
                    s = "<input type=""checkbox"" name=""cbID" & FID.ToString & """" & " value=""" & FID.ToString & """"
            End Select
            If neuerWert Then
                s &= " checked "
            End If
            s &= " > "
            row("HTML") = s
        Next

        Dim lAnforderung As Profile.clsProfil
        Dim laid As Integer
        Dim laFirmaID As Long
        Dim lastandAnf As Date
        ' On the right step, rows that must not be paired with the chosen left profile are hidden.
        ' Each hidden row is also flagged flAusblenden on its profile object.
        If seite = clsSLVergleiche.SeiteTyp.stRechts Then
            ' Starting at -1 means no row matches when no left profile carries the flag
            ' flSelectLinks. If several do, the last one found wins.
            laid = -1 'keine 0-id zulassen
            'Liste Ausblenden(nur aktuell ausgewähtes Links profil)
            For Each lAnforderung In sm.VergleichListe.ProfileLinks.Liste.Values
                If lAnforderung(DbObjectFlags.flSelectLinks) Then
                    laid = lAnforderung.ID
                    lastandAnf = lAnforderung.Stand
                End If
            Next

            For Each row In ldt.Rows
                ' Hides the left choice itself, matched by ID in the first column. With laid still
                ' -1, no row matches.
                If CLng(row(0)) = laid Then
                    row("Ausblenden") = 1
                End If
            Next
            If Not sm.VergleichListe.ProfileRechts.Liste(laid) Is Nothing Then
                sm.VergleichListe.ProfileRechts.Liste(laid)(DbObjectFlags.flAusblenden) = True
            End If

            'Liste Ausblenden(Profile-Standdatum ist älter als das ausgewählte Linke)
            If Profiltyprechts = Profile.clsProfil.ProfilTyp.ptFaehigkeit And Profiltyplinks = Profile.clsProfil.ProfilTyp.ptFaehigkeit Then
                For Each row In ldt.Rows
                    If CDate(row(1)) <= lastandAnf Then
                        row("Ausblenden") = 1
                        sm.VergleichListe.ProfileRechts.Liste(CInt(row(0)))(DbObjectFlags.flAusblenden) = True
                    End If
                Next
            End If

            'Liste Ausblenden(BesitzerFirmenID <> aktuell ausgewähltes Linke Profil BesitzerFirmballe Beispielprofile erlaubt))
            If Profiltyprechts = Profile.clsProfil.ProfilTyp.ptFaehigkeit And Profiltyplinks = Profile.clsProfil.ProfilTyp.ptFaehigkeit Then
                ' Also for ability-to-ability comparisons: only profiles with the same BesitzerId
                ' as the left profile remain. laid must be the ID of a left profile here, because
                ' it is used as the lookup key.
                laFirmaID = sm.VergleichListe.ProfileLinks.Liste(laid).BesitzerId
                For Each row In ldt.Rows
                    If CLng(row("BesitzerId")) <> laFirmaID Then
                        row("Ausblenden") = 1
                        sm.VergleichListe.ProfileRechts.Liste(CInt(row(0)))(DbObjectFlags.flAusblenden) = True
                    End If
                Next
            End If
        End If


        'ein einspaltiges onclick kreieren, falls sortiert werden muss
        lsort = sicherprofile.Sortierung
        ' Only the column name before the first space is checked, so "Stand desc" checks Stand. If
        ' the table has no such column, as with an empty Sortierung or a name from the other
        ' profile type's columns, the sort falls back to GridSpalten(1, 0), the Stand column.
        If IsNothing(ldt.Columns(lsort.Split(" ".ToCharArray).GetValue(0).ToString)) Then
            'erste Array-Spalte beim Start
            sicherprofile.Sortierung = GridSpalten(1, 0)
        End If
        'erste Spalte mit einer Click-Funktionalität zum Auswählen von Profilen
        Dim oc As New BoundColumn

        Select Case auswahl
            Case AuswahlTyp.atEinen
                oc.HeaderText = rm.getMeldung("MAuswahl")
            Case AuswahlTyp.atMehrere
                ' In multiple mode the header is a submit button named btnAlle. Its presence in
                ' the post makes datensichern select all profiles.
                oc.HeaderText = "<input type=""submit"" name=""btnAlle"" value=""" & rm.getMeldung("MAlle") & """>"
        End Select

        oc.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        oc.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
        oc.ItemStyle.Width = Unit.Pixel(80)
        oc.DataField = "html"
        Liste.columns.Add(oc)

        gridColsErstellen(ldt)
        ' The grid binds the table's DefaultView, so the sort expression and the Ausblenden filter
        ' set here decide which rows appear and in what order.
        ldt.DefaultView.Sort = sicherprofile.Sortierung
        ldt.DefaultView.RowFilter = "Ausblenden<>1"
        Liste.datasource = ldt
        Liste.DataBind()
    End Sub
    ''' <summary>
    ''' Elemente in der Profile-Tabelle (DataTable) erstellen
    ''' </summary>
    ''' <param name="ldt">DataTable</param>
    ''' <remarks>Date und Integer werden verarbeitet. 
    ''' long, Besitzer-id, flags-id, Ausblende-id werden nicht angezeigt</remarks>
    Public Sub gridColsErstellen(ByVal ldt As DataTable)
        'neue Spalte erstellen
        Dim lColumn As DataColumn
        ' A BoundColumn is added only for columns with a non-empty Caption. Its header links back
        ' to this page with ?sortierung=ColumnName, which Page_Load passes to SortCommand, and
        ' shows the result of getSortBild. Stand values use the short date format from
        ' clsConverter.
        Dim nBehalten As Boolean
        Dim lbc As BoundColumn
        For Each lColumn In ldt.Columns
            nBehalten = (lColumn.Caption <> "")
            If nBehalten Then
                lbc = New BoundColumn
                'Spalte mit Sort-Option erstellen
                lbc.HeaderText = "<a href='" & myName & "?sortierung=" & lColumn.ColumnName & "'>" & lColumn.Caption & getSortBild(lColumn.ColumnName) & "</a>"
                lbc.DataField = lColumn.ColumnName
                Select Case lColumn.Caption
                    Case "Firma", "Taetigkeit"
                        lbc.ItemStyle.Wrap = False
                    Case "Stand"
                        lbc.DataFormatString = clsConverter.getShortDateFormatString
                End Select
                Liste.columns.Add(lbc)
            End If
        Next
    End Sub

    Private Sub btnProfileLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfileLinks.Click
        Dim lprofil As Profile.clsProfil
        ' Going back to the left step discards all right-side choices, so they must be made again
        ' after a new left choice.
        For Each lprofil In sm.VergleichListe.ProfileRechts.Liste.Values
            lprofil(DbObjectFlags.flSelectRechts) = False
        Next
        If sm.VergleichListe.Seite = clsSLVergleiche.SeiteTyp.stRechts Then
            sm.VergleichListe.Seite = clsSLVergleiche.SeiteTyp.stLinks
            ' The go parameter only makes each redirect URL differ and is not read by this page.
            Response.Redirect(myName & "?go=" & Now().GetHashCode.ToString)
        End If
    End Sub

    Private Sub btnProfileRechts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfileRechts.Click
        ' Moving right needs at least one left choice. datensichern has already stored the posted
        ' choice during Page_Load.
        If sm.VergleichListe.ProfileLinks.Liste.anzAusgewaehlt(DbObjectFlags.flSelectLinks) > 0 Then
            If sm.VergleichListe.Seite = clsSLVergleiche.SeiteTyp.stLinks Then
                sm.VergleichListe.Seite = clsSLVergleiche.SeiteTyp.stRechts
                Response.Redirect(myName & "?go=" & Now().GetHashCode.ToString)
            End If
        Else
            lblMeldung.Text = rm.getMeldung("MBitteMindestensEinProfilAuswaehlen")
        End If
    End Sub

    Private Function getSortBild(ByVal Feld As String) As String
        ' Uses the current side's sort expression, so only the current side's column and direction
        ' are considered.
        Return clsUtilites.getSortBild(sicherprofile.Sortierung, Feld)
    End Function

    Private Sub btnVergleichDurchfuehren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVergleichDurchfuehren.Click
        Dim i As Integer = 0
        Dim nLinkeProfil, nRechteProfil As Profile.clsProfil
        Dim vergleich As Profile.clsVergleich
        ' Both sides need at least one flagged profile; otherwise a message is shown and nothing
        ' is built.
        If sm.VergleichListe.ProfileLinks.Liste.anzAusgewaehlt(DbObjectFlags.flSelectLinks) = 0 _
            Or sm.VergleichListe.ProfileRechts.Liste.anzAusgewaehlt(DbObjectFlags.flSelectRechts) = 0 Then
            lblMeldung.Text = rm.getMeldung("MBitteProfileWaehlen")
        ElseIf Not (sm.VergleichListe.ProfileLinks Is Nothing) And Not (sm.VergleichListe.ProfileRechts Is Nothing) Then
            If sm.VergleichListe.AusgewaehltLinks > 0 And sm.VergleichListe.AusgewaehltRechts > 0 Then
                'Die SL-Vergleiche-Liste bekommt die Seiten-Listen; Anschliessend wird in die SL-Vergleiche
                'die gewählten Profile in die Liste einsortiert
                sm.VergleichListe.Liste.Clear()
                'Vergleichspaare auswählen
                For Each nLinkeProfil In sm.VergleichListe.ProfileLinks.Liste.Values
                    ' Every selected left profile is paired with every selected right profile, so
                    ' 1 left and 3 right give 3 comparisons. Merkmale are loaded from the database
                    ' before each pairing, so a right profile is loaded again once per selected
                    ' left profile.
                    If nLinkeProfil(DbObjectFlags.flSelectLinks) Then
                        nLinkeProfil.MerkmalListe = sm.Benutzer.DB.getLMerkmale(nLinkeProfil)
                        For Each nRechteProfil In sm.VergleichListe.ProfileRechts.Liste.Values
                            If nRechteProfil(DbObjectFlags.flSelectRechts) Then
                                ' Keys count down from -1 (-1, -2, -3, ...). Each pair therefore
                                ' gets a distinct negative key in the freshly cleared list.
                                i -= 1
                                nRechteProfil.MerkmalListe = sm.Benutzer.DB.getLMerkmale(nRechteProfil)
                                vergleich = New clsVergleich(i, nLinkeProfil, nRechteProfil, sm.VergleichListe.ProfilVergleichTyp, sm.Benutzer)
                                sm.VergleichListe.Liste.add(i, vergleich)
                            End If
                        Next
                    End If
                Next
                ' The session flag and the temporary sort "anzHMUeber" are set before redirecting
                ' to vergleicheListe.aspx.
                sm(SessionFlags.flTempVergleiche) = True
                sm.VergleichListe.TemporaereSortierung = "anzHMUeber"
                Response.Redirect("vergleicheListe.aspx")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rüft ein Dialog-fenster für die Anzeige/ Bearbeitung von Anforderungs-Beispielprofilen auf(Meldungen: siehe resources)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BeispielProfileBeruecksichtigen()
        ' Runs only when one side may hold example requirement profiles. With the session flag
        ' set, the button offers to hide them, the example search is shown on the left step, and
        ' examples are added unless the list already has one. With the flag off, all examples are
        ' removed from the list.
        If BeispieleLinks Or BeispieleRechts Then
            b_tnBeispielProfile.Visible = BeispieleLinks
            If sm(SessionFlags.flBeispielProfileVorschlagen) Then
                'alle Beispielprofile werden über das Data suchen mit aufgelistet-
                'Die einzelne Suchfunktion muss also angezeigt bleiben
                'Ausblendfunktion der Beispiel-Profile mit eigener Button-funktionalität
                b_tnBeispielProfile.Text = rm.getMeldung("MBeispielprofileAusblenden")
                UcSuchenBeisp1.Visible = BeispieleLinks
                If Not BeispielProfileGeladen() Then
                    BeispielProfileHinzufuegen()
                End If
            Else
                BeispielProfileEntfernen()
                b_tnBeispielProfile.Text = rm.getMeldung("MBeispielprofileEinblenden")
                UcSuchenBeisp1.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Überprüft, ob eine Anforderungs-liste ein Beispiel-Profil enthält
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BeispielProfileGeladen() As Boolean
        ' The casts to clsLAnforderungen hold because BeispieleLinks and BeispieleRechts are set
        ' only for sides that hold requirements. With neither flag set, the function returns
        ' False.
        If BeispieleLinks Then
            Return BeispielProfileGeladen(CType(sm.VergleichListe.ProfileLinks.Liste, Profile.clsLAnforderungen))
        ElseIf BeispieleRechts Then
            Return BeispielProfileGeladen(CType(sm.VergleichListe.ProfileRechts.Liste, Profile.clsLAnforderungen))
        End If
    End Function
    ''' <summary>
    ''' Überprüft, ob eine bestimmte Anforderungs-Liste ein Beispiel-Profil enthält
    ''' </summary>
    ''' <param name="aListe"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BeispielProfileGeladen(ByVal aListe As Profile.clsLAnforderungen) As Boolean
        Dim beispielProfil As Boolean = False
        Dim anf As Profile.clsAnforderung
        ' A list counts as loaded as soon as one requirement's Firma is an example firm; the loop
        ' stops at the first hit.
        For Each anf In aListe.Values
            If anf.Firma.BeispielFirma Then
                beispielProfil = True
                Exit For
            End If
        Next
        Return beispielProfil
    End Function
    Private Sub BeispielProfileEntfernen()
        If BeispieleLinks Then
            BeispielProfileEntfernen(CType(sm.VergleichListe.ProfileLinks.Liste, Profile.clsLAnforderungen))
        ElseIf BeispieleRechts Then
            BeispielProfileEntfernen(CType(sm.VergleichListe.ProfileRechts.Liste, Profile.clsLAnforderungen))
        End If
    End Sub
    Private Sub BeispielProfileEntfernen(ByVal aListe As Profile.clsLAnforderungen)
        Dim i As Integer = 0
        Dim anz As Integer = aListe.Count
        Dim anf As Profile.clsAnforderung
        'Liste enthält nur Anforderungen
        While i < anz
            anf = aListe.GetByIndex(i)
            If anf.Firma.BeispielFirma Then
                aListe.RemoveAt(i)
                anz -= 1
            Else
                i += 1
            End If
        End While
        aListe.TrimToSize()
    End Sub
    Private Sub BeispielProfileHinzufuegen()
        If BeispieleLinks Then
            BeispielProfileHinzufuegen(CType(sm.VergleichListe.ProfileLinks.Liste, Profile.clsLAnforderungen))
        ElseIf BeispieleRechts Then
            BeispielProfileHinzufuegen(CType(sm.VergleichListe.ProfileRechts.Liste, Profile.clsLAnforderungen))
        End If
    End Sub
    Private Sub BeispielProfileHinzufuegen(ByVal aListe As Profile.clsLAnforderungen)
        Dim anf As Profile.clsAnforderung
        'Liste enthält nur Anforderungen
        sm.AnforderungenListe.beispielProfileLaden(ObjektRecht.orLESEN)
        For Each anf In sm.AnforderungenListe.Liste.Values
            aListe.add(anf)
        Next
    End Sub
    Private Sub b_tnBeispielProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles b_tnBeispielProfile.Click
        If BeispieleLinks Or BeispieleRechts Then
            ' Flips the session flag and reloads the page. On the next request,
            ' BeispielProfileBeruecksichtigen adds or removes the examples to match.
            sm(SessionFlags.flBeispielProfileVorschlagen) = Not sm(SessionFlags.flBeispielProfileVorschlagen)
            Response.Redirect(myName & "?go=" & Now().GetHashCode.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Reset to False on each request and set by BeschriftungButtonSeite during Page_Load. Click
    ''' handlers read them later in the same request, after Page_Load.
    ''' </summary>
    Dim BeispieleLinks As Boolean = False
    Dim BeispieleRechts As Boolean = False
End Class
