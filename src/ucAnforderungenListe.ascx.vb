' Renders clsAnforderung items from a data source into a grid and turns links and form fields
' posted back to the page into navigation, sorting and selection. The host calls go on each
' request. It sets up the session helpers and stores the source. On a multi-select postback it
' copies checkbox states into the items. It then handles select-all, a parsed command or plain
' rendering. Commands travel as "<ID>cmd=<number>:<argument>" in link URLs or as form field names
' "<ID>Command:<number>[:<id>]". The sort order and the selected item live in the session manager,
' so pages reached by Response.Redirect can read them.
Imports System.Data.DataSet


Imports nornetia.Profile.clsAnforderung
Imports nornetia.Hilfsklassen
Imports System.Web.UI.WebControls

Public MustInherit Class ucAnforderungenListe
    Inherits System.Web.UI.UserControl

    Protected WithEvents Liste As waiGrid
    Protected WithEvents btnNeueAnforderung As Button


    Dim sm As Hilfsklassen.clsSessionMan
    Dim rm As Hilfsklassen.clsResourceManager


    Dim myName As String
    Dim firma As Profile.clsFirma
    ''' <summary>
    ''' Set to True only by Formatierungen when no firma is known; it adds the FirmenName field and
    ''' a company link column.
    ''' </summary>
    Dim firmenName As Boolean = False
    Dim DatenQuelle As clsLBaseDBObject
    Dim MultiSelect As Boolean = False

    ''' <summary>
    ''' Must run before any other member because it assigns sm, rm, myName and DatenQuelle, which
    ''' they all use.
    ''' </summary>
    Public Sub go(ByVal DS As clsLBaseDBObject)



        sm = New Hilfsklassen.clsSessionMan(MyBase.Session)
        rm = sm.Resourcemanager
        myName = Hilfsklassen.clsUtilites.getSeiteName(Me)

        DatenQuelle = DS
        MultiSelect = DatenQuelle.flag(LBaseDBObjectFlags.flMultiSelection)

        ' Posted checkbox states are applied first, unless the select-all button was pressed,
        ' because alleWaehlen would override them anyway.
        If MyBase.IsPostBack And MultiSelect = True Then
            If MyBase.Request(ID + "Command:" + CInt(Command.cmSelectAll).ToString) = "" Then
                auswahlSetzen()
            End If

        End If

        ' This is a reference comparison: only the search's temporary result object clears firma,
        ' which hides the new button and shows the company column.
        If DatenQuelle Is sm.SucheMan.TemporaereErgebnisse Then
            firma = Nothing
        Else

            firma = sm.FirmenListe.SelectedItem
        End If

        Dim tmpCmd As String = MyBase.Request(ID & "cmd")

        ' The select-all button wins over a cmd parameter, and with neither present the list is
        ' just rendered.
        If Not MyBase.Request(ID + "Command:" + CInt(Command.cmSelectAll).ToString) = "" Then
            alleWaehlen()
        ElseIf Not tmpCmd = "" Then
            ' For example, "4:Stand" splits into {"4","Stand"} and sorts by Stand, while "2:17"
            ' opens item 17's data page.
            Dim cmd As String() = tmpCmd.Split(":".ToCharArray)
            doCommand(cmd)
        Else
            getDaten()
        End If

    End Sub

    Private Sub Formatierungen()

        Liste.CssClass = "daten"
        Liste.HeaderStyle.CssClass = "titel"
        Liste.ItemStyle.CssClass = "high"
        Liste.AlternatingItemStyle.CssClass = "low"

        ' With no firma, the new button is hidden and company names are shown; with a firma whose
        ' FIID is 0, only the button is hidden.
        If firma Is Nothing Then
            btnNeueAnforderung.Visible = False
            firmenName = True
        ElseIf firma.FIID = 0 Then
            btnNeueAnforderung.Visible = False
        End If

    End Sub


    Private Sub getDaten()

        Dim c As DataColumn

        Formatierungen()

        ' An empty source hides the grid and builds no columns at all.
        If DatenQuelle.Count = 0 Then
            Liste.Visible = False
            Exit Sub
        End If

        If Not DatenQuelle.flag(LBaseDBObjectFlags.flSelectAll) = True Then
        End If


        Dim alleWaehlen As String = rm.getMeldung("MAlle")

        ' Each row pairs a source field with a caption. Rows 1 and 7 keep empty names when the
        ' company or multi-select fields are not wanted. Only Stand has a caption, which later
        ' makes it the only automatically bound column.
        Dim DBS As String(,) = New String(7, 1) {}
        Dim Daten As New DataTable

        DBS(0, 0) = "id"
        DBS(0, 1) = ""
        If firmenName Then
            DBS(1, 0) = "FirmenName"
            DBS(1, 1) = ""
        End If

        DBS(2, 0) = "Taetigkeit"
        DBS(2, 1) = ""
        DBS(3, 0) = "Stand"
        DBS(3, 1) = rm.getMeldung("MStand")
        DBS(4, 0) = "ErstelltVon"
        DBS(4, 1) = ""
        DBS(5, 0) = "Rechte"
        DBS(5, 1) = ""
        DBS(6, 0) = "BesitzerId"
        DBS(6, 1) = ""
        If MultiSelect Then
            DBS(7, 0) = "Flags"
            DBS(7, 1) = ""
        Else
            DBS(7, 0) = ""
            DBS(7, 1) = ""
        End If

        Daten = clsConverter.getDataTableFromList(DatenQuelle, DBS)


        ' Filled per row below and named as the TitleField of the Taetigkeit link column.
        c = New DataColumn("title", Type.GetType("System.String"))
        c.Caption = ""
        Daten.Columns.Add(c)

        If MultiSelect Then
            c = New DataColumn("Auswahl", GetType(String))
            c.Caption = ""
            Daten.Columns.Add(c)
        End If


        Dim r As DataRow
        For Each r In Daten.Rows
            r("title") = rm.getMeldung("MErstelltVon") + ": " + clsConverter.dataToString(r("erstelltvon")) + vbNewLine + rm.getMeldung("MRechte") + ": " + rm.getMeldung(clsConverter.getRechtText(CType(r("Rechte"), Integer)))
            If MultiSelect Then
                ' For control ID "uc1" and row id 17, the name is "uc1Command:5:17", which is the
                ' same name auswahlSetzen reads back. The box is checked when bit 1 of Flags is
                ' set.
                r("Auswahl") = "<input type=""checkbox"" name='" & ID & "Command:" & (CInt(Command.cmSelect)).ToString & ":" & r("id").ToString & "' " + clsConverter.getCheckBoxZustandFromBoolean((CInt(r("Flags")) And 1) <> 0) + ">"
            End If
        Next


        Dim sort As String = sm.AnforderungenListe.Sortierung

        ' The stored sort may be "Stand desc", so only its first word is checked. A field missing
        ' from the table resets the sort to Taetigkeit, so DefaultView.Sort does not get an
        ' unknown column.
        If IsNothing(Daten.Columns(sort.Split(" ".ToCharArray).GetValue(0).ToString)) Then
            sm.AnforderungenListe.Sortierung = DBS(2, 0)
        End If

        Daten.DefaultView.Sort = sm.AnforderungenListe.Sortierung


        ' Icon link per row, for example id 17 gives "<page>?<ID>cmd=1:17", which doCommand routes
        ' to goToMerkmale.
        Dim c1 As New HyperLinkColumn
        c1.HeaderStyle.Width = Unit.Percentage(10)
        c1.Text = "<img src='../../bilder/bogen.gif' border='0' alt='" & rm.getMeldung("MMerkmale") & "'>"

        c1.ItemStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center

        c1.DataNavigateUrlField = "ID"

        c1.DataNavigateUrlFormatString = myName & "?" & MyBase.ID & "cmd=" & CInt(Command.cmMerkmale) & ":{0}"

        Liste.columns.Add(c1)


        Dim myHScolumn As New WAIHyperLinkColumn

        myHScolumn.ItemStyle.Wrap = True

        myHScolumn.HeaderStyle.Width = Unit.Percentage(60)

        myHScolumn.DataTextField = "Taetigkeit"

        myHScolumn.TitleField = "title"

        myHScolumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort).ToString & ":" & myHScolumn.DataTextField & "'>" & rm.getMeldung("MTaetigkeit") & getSortBild(myHScolumn.DataTextField) & "</a>"

        myHScolumn.DataTextFormatString = "{0}"

        myHScolumn.DataNavigateUrlField = "ID"

        myHScolumn.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & CInt(Command.cmProfilDaten) & ":{0}"

        Liste.columns.Add(myHScolumn)


        ' The company link uses BesitzerId rather than the row id, so goToFirma receives the
        ' owner's id.
        If firmenName Then


            Dim myHScolumn2 As New HyperLinkColumn

            myHScolumn2.ItemStyle.Wrap = True

            myHScolumn2.HeaderStyle.Width = Unit.Percentage(30)

            myHScolumn2.DataTextField = "FirmenName"

            myHScolumn2.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort).ToString & ":" & myHScolumn2.DataTextField & "'>" & rm.getMeldung("MFirma") & getSortBild(myHScolumn2.DataTextField) & "</a>"

            myHScolumn2.DataTextFormatString = "{0}"

            myHScolumn2.DataNavigateUrlField = "BesitzerId"

            myHScolumn2.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & CInt(Command.cmFirma) & ":{0}"

            Liste.columns.Add(myHScolumn2)

        End If


        Dim BC As BoundColumn

        ' Only columns with a non-empty caption become bound columns. This skips id, title,
        ' Auswahl and the other helper fields, and Stand is shown as a short date.
        For Each c In Daten.Columns
            If Not c.Caption = "" Then

                BC = New BoundColumn
                BC.DataField = c.ColumnName
                BC.ItemStyle.Wrap = True
                BC.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort).ToString & ":" & c.ColumnName & "'>" & c.Caption & getSortBild(c.ColumnName) & "</a>"

                Select Case c.ColumnName
                    Case "Stand"
                        BC.DataFormatString = clsConverter.getShortDateFormatString
                End Select

                Liste.Columns.Add(BC)

            End If
        Next

        If MultiSelect Then
            BC = New BoundColumn
            BC.HeaderText = "<input type=""submit"" name='" & ID & "Command:" & (CInt(Command.cmSelectAll)).ToString & "' value='" & alleWaehlen & "'>"
            BC.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            BC.DataField = "Auswahl"
            BC.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' Inserted at position 0 so the checkboxes come first. The header's submit button name
            ' is the one go checks to trigger select-all.
            Liste.Columns.AddAt(0, BC)
        End If


        Liste.datasource = Daten
        Liste.DataBind()

    End Sub

    ''' <summary>
    ''' A postback only re-renders. On a link request, choosing the current field appends " desc".
    ''' For example, "Stand" becomes "Stand desc"; choosing Stand again compares unequal and resets
    ''' it to "Stand", which toggles the direction.
    ''' </summary>
    Private Sub sortieren(ByVal Sortierung As String)

        If MyBase.IsPostBack Then

            getDaten()
        Else

            If Not Sortierung = "" Then
                Dim tmp As Integer = Sortierung.CompareTo(sm.AnforderungenListe.Sortierung)
                If tmp = 0 Then
                    sm.AnforderungenListe.Sortierung += " desc"
                Else
                    sm.AnforderungenListe.Sortierung = Sortierung
                End If
            End If

            ' On suche.aspx the page redirects to a URL without the cmd parameter, with a changing
            ' go value and an anchor on the results.
            If myName = "suche.aspx" Then
                MyBase.Response.Redirect(myName & "?go=" & Now.GetHashCode().ToString & "&#ergebnisse")
            Else
                getDaten()
            End If
        End If
    End Sub

    Private Sub btnNeueAnforderung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeueAnforderung.Click
        goToProfilDaten(-1)
    End Sub

    ''' <summary>
    ''' Numbers other than 1 to 4 do nothing here; selection commands are handled in go instead.
    ''' </summary>
    Private Sub doCommand(ByVal Cmd() As String)

        Select Case CInt(Cmd(0))
            Case Command.cmFirma
                goToFirma(CInt(Cmd(1)))
            Case Command.cmMerkmale
                goToMerkmale(CInt(Cmd(1)))
            Case Command.cmProfilDaten
                goToProfilDaten(CInt(Cmd(1)))
            Case Command.cmSort
                sortieren(Cmd(1))
        End Select


    End Sub

    Private Sub goToFirma(ByVal Id As Integer)

        ' The selection is made by id first, and the company is loaded from the database only if
        ' that leaves SelectedItem empty.
        sm.FirmenListe.SelectedID = Id

        If IsNothing(sm.FirmenListe.SelectedItem) Then
            sm.FirmenListe.SelectedItem = sm.Benutzer.DB.getFirma(ObjektRecht.orLESEN, Id)
        End If


        MyBase.Response.Redirect("../firmen/firma.aspx")

    End Sub

    Private Sub goToProfilDaten(ByVal Id As Integer)

        ' The new button passes -1, which creates a fresh item for the currently selected company;
        ' otherwise the item is looked up in DatenQuelle by id.
        If Id < 0 Then
            sm.AnforderungenListe.SelectedItem = New Profile.clsAnforderung(sm.FirmenListe.SelectedItem)
        Else
            sm.AnforderungenListe.SelectedItem = CType(DatenQuelle.item(Id), Profile.clsAnforderung)
        End If

        ' The Merkmale list is stored in the session before the redirect so the target page can
        ' use it.
        sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(sm.AnforderungenListe.SelectedItem)


        MyBase.Response.Redirect("../anforderungen/anforderungDaten.aspx")


    End Sub

    Private Sub goToMerkmale(ByVal Id As Integer)

        sm.AnforderungenListe.SelectedItem = CType(DatenQuelle.item(Id), Profile.clsAnforderung)

        sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(sm.AnforderungenListe.SelectedItem)


        MyBase.Response.Redirect("../anforderungen/anforderungMerkmale.aspx")

    End Sub

    Private Function getSortBild(ByVal Feld As String) As String


        Return clsUtilites.getSortBild(sm.AnforderungenListe.Sortierung, Feld)


    End Function

    ''' <summary>
    ''' Marks every item in the source, then re-renders so the checkboxes show the new state.
    ''' </summary>
    Private Sub alleWaehlen()

        DatenQuelle.alleWaehlen()

        getDaten()

    End Sub

    Private Sub auswahlSetzen()

        Dim prefix As String = MyBase.ID & "Command:"

        For Each Cnt As clsBaseDbObject In DatenQuelle.GetValueList

            ' Browsers omit unchecked boxes, so an unchecked item's flag comes from however
            ' getBooleanFromCheckBoxZustand treats a missing value.
            Cnt.flag(DbObjectFlags.flSelect) = clsConverter.getBooleanFromCheckBoxZustand(MyBase.Request.Params(prefix & CType(Command.cmSelect, Integer).ToString & ":" & Cnt.ID))

        Next
    End Sub

    ''' <summary>
    ''' These numbers are embedded in link URLs and form field names, so changing them breaks the
    ''' round trip.
    ''' </summary>
    Private Enum Command As Integer
        cmMerkmale = 1
        cmProfilDaten = 2
        cmFirma = 3
        cmSort = 4
        cmSelect = 5
        cmSelectAll = 6
    End Enum

#Region " Vom Web-Formular-Designer generierter Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web-Formular-Designer verlangt diesen Methodenaufruf.
        '  Den Code nicht mit dem Code-Editor bearbeiten.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Left empty because rendering is driven entirely by the host calling go.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
    End Sub

End Class
