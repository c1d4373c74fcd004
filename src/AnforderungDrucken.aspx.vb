' Builds a print view of the requirement profile currently selected in the session. Page_Load
' checks access and reloads the session's feature list when it belongs to another profile. It then
' fills labels from the profile and renders the feature sheets one after another by switching the
' shared list's Bogen selector, which is restored afterwards. In normal display mode it also adds
' four detail sheets and a remarks table; otherwise the data panels are hidden. Both cancel
' buttons return to the referrer stored on first entry.
Imports nornetia.Merkmale
Imports nornetia.Meldungen
Imports nornetia.Hilfsklassen
Imports nornetia.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class anforderungDrucken
    Inherits clsMeltenorPage

    Private anf As clsAnforderung
    Private myPostBack As Boolean

    Protected tBemerkungen As System.Web.UI.WebControls.Table
    Protected ucHauptBogen As ucMerkmalBogenPrint
    Protected ucBogen1 As ucMerkmalBogenPrint
    Protected ucBogen2 As ucMerkmalBogenPrint
    Protected ucBogen3 As ucMerkmalBogenPrint
    Protected ucBogen4 As ucMerkmalBogenPrint
#Region "Designercode"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'Erforderlich für den Webformular-Designer.
        '
        InitializeComponent()
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me, False)
        ' A request also counts as a postback when the referrer is this same page, so reloading
        ' from itself keeps the stored return address.
        myPostBack = Me.IsPostBack Or myName.CompareTo(clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) = 0
        If Not myPostBack Then
            sm.referer = Request.ServerVariables("HTTP_REFERER")
        End If
        anf = sm.AnforderungenListe.SelectedItem
        ' Response.Redirect ends the request, so the rights check below never runs on Nothing.
        If IsNothing(anf) Then Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        If Not anf.RechtSehen Then Response.Redirect("../service/loginWelcome.aspx")

        datenAktualisieren()

        transferAnforderungToSeite()
    End Sub

    Private Sub datenAktualisieren()
        'Merkmale aktualisieren
        Dim update As Boolean = False
        ' The list is reloaded when it is empty or when its first entry's profile ID differs from
        ' the selected requirement. Only the first entry is checked, so the whole list is treated
        ' as belonging to that entry's profile.
        If sm.MerkmalListe.Liste.Count = 0 Then
            update = True
        ElseIf sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> anf.ID Then
            update = True
        End If
        If update Then
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(CType(anf, clsProfil))
        End If

    End Sub

    Private Sub transferAnforderungToSeite()

        'Daten aus anf.Database(meltenor)Objekt transferieren
        txtArbeitsmarkt.Text = clsConverter.strToHTML(rm.getArbeitsmarkt(anf.Arbeitsmarkt))
        txtStand.Text = anf.Stand.ToShortDateString
        txtBetriebsgroesse.Text = Server.HtmlDecode(sm.Resourcemanager.getMeldung("drpBetriebsgroessevalue" & anf.Betriebsgroesse))
        txtNotwendigeQualifikationen.Text = Server.HtmlDecode(sm.Resourcemanager.getMeldung("drpNotwendigeQualifikationenValue" & anf.NotwendigeQualifikationen))

        transferAnforderungToSeite(Page)

        'Merkmale
        Dim merker As clsLMerkmale.BogenId = sm.MerkmalListe.Liste.Bogen
        sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biHaupt
        ' Each panel is shown only when its sheet control's go returns True.
        pnlHauptBogen.Visible = Me.ucHauptBogen.go(clsProfil.ProfilTyp.ptAnforderung, sm.AnforderungenListe.AnzeigeModus)

        If sm.AnforderungenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amNormal Then
            pnlMelbaLogo.Visible = False
            pnlMelbaLogo1.Visible = False

            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail1
            pnlBogen1.Visible = Me.ucBogen1.go(clsProfil.ProfilTyp.ptAnforderung, clsBogenGenerator.AnzeigeModus.amNormal)
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail2
            pnlBogen2.Visible = Me.ucBogen2.go(clsProfil.ProfilTyp.ptAnforderung, clsBogenGenerator.AnzeigeModus.amNormal)
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail3
            pnlBogen3.Visible = Me.ucBogen3.go(clsProfil.ProfilTyp.ptAnforderung, clsBogenGenerator.AnzeigeModus.amNormal)
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail4
            pnlBogen4.Visible = Me.ucBogen4.go(clsProfil.ProfilTyp.ptAnforderung, clsBogenGenerator.AnzeigeModus.amNormal)

            ' The remarks panel is visible only if at least one top-level remark row was added.
            pnlBemerkungen.Visible = anzeigenBemerkungen(sm.MerkmalListe.Liste.getAsBogen, True)
        Else
            pnlMeltenorDaten.Visible = False
            pnlMeltenorDaten1.Visible = False
            pnlMeltenorBogens.Visible = False

            Lan__DHauptmerkmale.Visible = False
        End If

        sm.MerkmalListe.Liste.Bogen = merker
    End Sub
    ''' <summary>
    ''' Walks every control depth-first. For a Label whose ID starts with "txtP", the part after
    ''' "txtP" and before the first underscore names a property of anf. For example, "txtPFirma_2"
    ''' shows property "Firma", so the suffix lets several labels show the same value.
    ''' </summary>
    Private Sub transferAnforderungToSeite(ByVal contr As Control)
        Dim c As Control, ID As String
        For Each c In contr.Controls
            If Not IsNothing(c.ID) Then
                ID = c.ID
                If ID.StartsWith("txtP") Then
                    If TypeOf c Is Label Then
                        ID = ID.Split("_".ToCharArray)(0)
                        CType(c, Label).Text = clsConverter.strToHTMLBR( _
                            clsConverter.dataToString( _
                                clsConverter.getEigenschaftValue(anf, ID.Substring(4))))
                    End If
                ElseIf ID = "lblTaetigkeit" Then
                    ' The cast throws if a control with this ID is not a Label; the same holds for
                    ' the two branches below.
                    CType(c, Label).Text = rm.getMeldung("MTaetigkeit:")
                ElseIf ID.StartsWith("txtTaetigkeit") Then
                    CType(c, Label).Text = clsConverter.strToHTML(anf.Taetigkeit) & ", " & anf.Stand.ToShortDateString
                ElseIf ID.StartsWith("lblTaetigkeit") Then
                    CType(c, Label).Text = rm.getMeldung("MTaetigkeitNr")
                End If
            End If
            ' Recursion runs for every control, including labels already filled, so nested
            ' containers are reached.
            transferAnforderungToSeite(c)
        Next
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub

    Private Sub abbrechen()
        Response.Redirect(sm.referer)
    End Sub

    Private Sub btnAbbrechen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' Adds a row for each feature that has a remark or whose detail list has remarks, then
    ''' recurses into that detail list with Umbruch False. This way spacer rows separate only
    ''' top-level entries. Returns True if this level added any row; the recursive result is
    ''' discarded.
    ''' </summary>
    Private Function anzeigenBemerkungen(ByVal MListe As clsLMerkmale, ByVal Umbruch As Boolean) As Boolean
        Dim M As clsMerkmal
        Dim umbr As Boolean = False

        For Each M In MListe.getValueList
            If Not M.Bemerkung = "" Or M.DetailListe.bemerkungen Then
                If Umbruch And umbr Then addBemerkungUmbruch()
                addBemerkung(M)
                anzeigenBemerkungen(M.DetailListe.getAsBogen, False)
                umbr = True
            End If
        Next

        Return umbr
    End Function

    Private Sub addBemerkung(ByVal M As clsMerkmal)
        Dim r As New TableRow
        Dim c1 As New TableCell
        Dim c2 As New TableCell
        Dim L1 As New Label, L2 As New Label

        r.VerticalAlign = VerticalAlign.Top
        c1.Attributes.Add("width", "50%")
        ' Features with a parent are indented by four non-breaking spaces, set before the name is
        ' appended.
        If Not IsNothing(M.VaterMerkmal) Then L1.Text = "&nbsp;&nbsp;&nbsp;&nbsp;"
        L1.CssClass = "kopf"
        L1.Text &= M.Merkmalname
        L2.CssClass = "anzeige"
        L2.Text = clsConverter.strToHTMLBR(M.Bemerkung)

        c1.Controls.Add(L1)
        c2.Controls.Add(L2)
        r.Cells.Add(c1)
        r.Cells.Add(c2)
        tBemerkungen.Rows.Add(r)
    End Sub

    Private Sub addBemerkungUmbruch()
        Dim r As New TableRow
        Dim c As New TableCell

        ' The spacer cell spans both columns of the name/remark layout.
        c.ColumnSpan = 2
        c.Text = "&nbsp"
        r.Cells.Add(c)
        r.CssClass = "cFormRow"
        tBemerkungen.Rows.Add(r)
    End Sub
End Class
