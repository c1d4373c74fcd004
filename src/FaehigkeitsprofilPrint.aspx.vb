' Shows a print view of the clsFaehigkeit selected in the session's FaehigkeitenListe. Page_Load
' checks the session, keeps the referring page on first entry, and redirects when nothing is
' selected or RechtSehen is false. It then reloads the session MerkmalListe if it belongs to
' another profile and fills the page. The page is filled by walking the control tree to set labels
' by ID and then rendering the sheet user controls and a remarks table. The shared Bogen setting
' is switched for each sheet and then restored. Both cancel buttons return to the stored referer.
Option Explicit On 

Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen.clsConverter
Imports nornetia.Hilfsklassen.clsUtilites
Imports nornetia.Profile
Imports nornetia.Merkmale
Imports nornetia.Enumerations
Imports nornetia.Profile.clsProfil
Imports nornetia.Session

Partial Public Class faehigkeitDrucken
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form-Designer erforderlich.
        'Nehmen Sie keine Änderungen mit dem Code-Editor vor.
        InitializeComponent()
    End Sub

#End Region


#Region "Methoden "

    Private fae As clsFaehigkeit
    Private myPostBack As Boolean
    Protected ucHauptBogen As ucMerkmalBogenPrint
    Protected ucBogen1 As ucMerkmalBogenPrint
    Protected ucBogen2 As ucMerkmalBogenPrint
    Protected ucBogen3 As ucMerkmalBogenPrint
    Protected ucBogen4 As ucMerkmalBogenPrint


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'system only anzeigen falls ein user argemeldet ist
        sm.validateMe(Me, False)

        ' This counts as a postback when the referring page's name matches myName, so reloading
        ' from this page does not overwrite sm.referer, which abbrechen later redirects to.
        myPostBack = IsPostBack Or myName.CompareTo(extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) = 0
        If Not myPostBack Then
            sm.referer = Request.ServerVariables("HTTP_REFERER")
        End If
        fae = sm.FaehigkeitenListe.SelectedItem
        If IsNothing(fae) Then
            ' Response.Redirect(String) ends the response, so the lines below run only with a
            ' non-null fae.
            Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        End If

        If Not fae.RechtSehen Then
            Response.Redirect("../service/loginWelcome.aspx")
        End If


        datenAktualisieren()
        transferFaehigkeitToSeite()


    End Sub


    Private Sub datenAktualisieren()
        Dim go2db As Boolean = False
        ' The list is refetched when it is empty or when its first entry's Profil.ID differs from
        ' fae.ID; only index 0 is compared. For example, if the list holds profile 7 and fae.ID is
        ' 9, it is reloaded.
        If sm.MerkmalListe.Liste.Count = 0 Then
            go2db = True
        Else
            If sm.MerkmalListe.Liste.GetByIndex(0).Profil.ID <> fae.ID Then
                go2db = True
            End If
        End If
        If go2db Then
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(fae)
        End If

    End Sub

    Private Sub transferFaehigkeitToSeite()
        txtStand.Text = fae.Stand.ToShortDateString
        transferFaehigkeitToSeite(Page)


        ' Bogen is state on the shared session list. Each go call runs after Bogen is set to that
        ' sheet's id, and the entry value is restored at the end.
        Dim alteBogenId As nornetia.Merkmale.clsLMerkmale.BogenId
        alteBogenId = sm.MerkmalListe.Liste.Bogen
        sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biHaupt
        ' Each panel's visibility follows the Boolean returned by its user control's go.
        pnlHauptBogen.Visible = ucHauptBogen.go(clsProfil.ProfilTyp.ptFaehigkeit, sm.FaehigkeitenListe.AnzeigeModus)
        If sm.FaehigkeitenListe.AnzeigeModus = clsBogenGenerator.AnzeigeModus.amNormal Then
            pnlMelbaLogo.Visible = False
            pnlMelbaLogo1.Visible = False
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail1
            pnlBogen1.Visible = ucBogen1.go(clsProfil.ProfilTyp.ptFaehigkeit, clsBogenGenerator.AnzeigeModus.amNormal)
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail2
            pnlBogen2.Visible = ucBogen2.go(clsProfil.ProfilTyp.ptFaehigkeit, clsBogenGenerator.AnzeigeModus.amNormal)
            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail3
            pnlBogen3.Visible = ucBogen3.go(clsProfil.ProfilTyp.ptFaehigkeit, clsBogenGenerator.AnzeigeModus.amNormal)

            sm.MerkmalListe.Liste.Bogen = clsLMerkmale.BogenId.biDetail4
            pnlBogen4.Visible = ucBogen4.go(clsProfil.ProfilTyp.ptFaehigkeit, clsBogenGenerator.AnzeigeModus.amNormal)
            ' This uses the main Bogen view with line breaks on. The panel shows only if at least
            ' one remark row was added.
            pnlBemerkungen.Visible = anzeigenBemerkungen(sm.MerkmalListe.Liste.getAsBogen, True)
        Else
            ' In any mode other than amNormal, the detail sheets, the remarks and the header label
            ' are hidden.
            pnlMeltenorBogens.Visible = False
            Lan__DHauptmerkmale.Visible = False
        End If
        sm.MerkmalListe.Liste.Bogen = alteBogenId


    End Sub

    ''' <summary>
    ''' This recurses into every control, including children of matched ones. Checks run in order,
    ''' so the exact "lblName" is tested before the "lblName" prefix. Every branch except txtP
    ''' assumes a Label and would throw InvalidCastException on another control type.
    ''' </summary>
    Private Sub transferFaehigkeitToSeite(ByVal contr As System.Web.UI.Control)
        Dim c As System.Web.UI.Control
        For Each c In contr.Controls
            If Not IsNothing(c.ID) Then
                Dim txt As String
                txt = c.ID
                If txt.StartsWith("txtP") Then
                    If TypeOf (c) Is System.Web.UI.WebControls.Label Then
                        ' Text after the first underscore is dropped, so several labels can show
                        ' the same value. For example, "txtPBeruf_2" becomes "txtPBeruf", and the
                        ' property name passed on is "Beruf".
                        txt = txt.Split("_".ToCharArray)(0)
                        DirectCast(c, System.Web.UI.WebControls.Label).Text = _
                        strToHTMLBR(dataToString(getEigenschaftValue(fae, txt.Substring(4))))
                    End If
                ElseIf txt.StartsWith("txtKlientVollname") Then
                    DirectCast(c, System.Web.UI.WebControls.Label).Text = _
                        strToHTML(fae.KlientVollname) & ", " & fae.Stand.ToShortDateString()
                ElseIf txt = "lblName" Then
                    DirectCast(c, System.Web.UI.WebControls.Label).Text = rm.getMeldung("MName:", True, Nothing)
                ElseIf txt.StartsWith("lblName") Then
                    DirectCast(c, System.Web.UI.WebControls.Label).Text = rm.getMeldung("MNameNr", True, Nothing)
                ElseIf txt = "txtICD_Diagnose" Then
                    DirectCast(c, System.Web.UI.WebControls.Label).Text = strToHTMLBR(fae.ICD_Diagnose)
                End If

            End If
            transferFaehigkeitToSeite(c)
        Next
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub

    Private Sub abbrechen()
        ' sm.referer is set only on the first non-postback entry in Page_Load.
        Response.Redirect(sm.referer)
    End Sub

    Private Sub btnAbbrechen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' A clsMerkmal qualifies when it has its own remark or its DetailListe reports remarks. When
    ''' Umbruch is set, a spacer row goes before every qualifying entry except the first. Detail
    ''' lists are recursed into without spacers, and their result is ignored. For example, if A and
    ''' C of A, B, C qualify, the rows are A, A's details, spacer, C, C's details.
    ''' </summary>
    Private Function anzeigenBemerkungen(ByVal MListe As clsLMerkmale, ByVal Umbruch As Boolean) As Boolean
        Dim M As clsMerkmal
        Dim ret As Boolean = False
        For Each M In MListe.GetValueList
            If M.Bemerkung <> "" Or M.DetailListe.bemerkungen Then
                If Umbruch And ret Then
                    addBemerkungUmbruch()
                End If
                addBemerkung(M)
                anzeigenBemerkungen(M.DetailListe.getAsBogen, False)
                ret = True
            End If
        Next
        Return ret
    End Function

    Private Sub addBemerkung(ByVal M As clsMerkmal)
        Dim tr As New System.Web.UI.WebControls.TableRow
        Dim tc1 As New System.Web.UI.WebControls.TableCell
        Dim tc2 As New System.Web.UI.WebControls.TableCell

        Dim lab1 As New Label
        Dim lab3 As New Label
        tr.VerticalAlign = VerticalAlign.Top

        tc1.Attributes.Add("width", "50%")
        ' Entries with a VaterMerkmal are detail rows; the text is set before the name is appended
        ' so the indent comes first.
        If Not IsNothing(M.VaterMerkmal) Then
            lab1.Text = "&nbsp;&nbsp;&nbsp;&nbsp;"
        End If
        lab1.CssClass = "kopf"
        lab1.Text &= M.Merkmalname
        lab3.CssClass = "anzeige"
        lab3.Text = strToHTMLBR(M.Bemerkung)
        tc1.Controls.Add(lab1)
        tc2.Controls.Add(lab3)
        tr.Cells.Add(tc1)
        tr.Cells.Add(tc2)
        tBemerkungen.Rows.Add(tr)
    End Sub

    Private Sub addBemerkungUmbruch()
        Dim tr As New System.Web.UI.WebControls.TableRow
        Dim tc1 As New System.Web.UI.WebControls.TableCell

        ' The spacer spans both columns of the name and remark layout.
        tc1.ColumnSpan = 2
        tc1.Text = "&nbsp"


        tr.Cells.Add(tc1)
        tr.CssClass = "cFormRow"
        tBemerkungen.Rows.Add(tr)
    End Sub

#End Region

End Class
