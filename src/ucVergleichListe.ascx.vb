' Renders a list of profile comparisons as a sortable grid and carries out the commands its links
' and buttons send back. A hosting page calls go with the list to show. go works out from which
' session list it was given whether the entries are temporary or search results, and sets button
' visibility. It then copies posted checkbox states into the items' select flags and either runs a
' command taken from the cmd request value or rebuilds the grid with getDaten. Commands and
' checkboxes are encoded in request names and values as the control ID, a Command number and a
' comparison ID separated by colons. The sort order is kept in the session, separately for
' temporary and stored lists, and the button handlers either redirect or rebuild the grid
' themselves.
Imports System.Web.UI.WebControls
Imports nornetia.Merkmale.clsLMerkmale
Imports nornetia.Merkmale.clsLMerkmale.BogenId
Imports nornetia.Profile
Imports nornetia.Profile.clsVergleich
Imports nornetia.Profile.clsProfil
Imports nornetia.Hilfsklassen.clsConverter
Imports nornetia.Hilfsklassen.clsUtilites
Imports nornetia.Hilfsklassen
Partial Public MustInherit Class ucVergleichListe
    Inherits System.Web.UI.UserControl

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents btnAktualisieren As System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents Liste As waiGrid
    Protected WithEvents btnVergleicheLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnVergleicheSpeichern As System.Web.UI.WebControls.Button

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Aufruf der Designer-Methode ist für den ASP.NET Web Form-Designer erforderlich.
        'Nicht mit dem Code-Editor ändern.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Session manager, resource manager and data source are assigned only in go; every other
    ''' method and the button handlers use them, so go must run before any of them.
    ''' </summary>
    Private sm As clsSessionMan
    Private rm As clsResourceManager
    Private DatenQuelle As clsLBaseDBObject
    Private myName As String
    ''' <summary>
    ''' True only when the shown list is the session comparison list and the temporary-comparisons
    ''' session flag is set; it decides which sort setting is used, which right enables a checkbox
    ''' and whether saving is offered.
    ''' </summary>
    Private temporaer As Boolean = False
    ''' <summary>
    ''' Set when the list is the search manager's temporary results; every row then gets a checkbox
    ''' whatever its rights.
    ''' </summary>
    Private RechtBeimAuswahlIgnorieren As Boolean
    ''' <summary>
    ''' The numeric values travel in URLs and field names, e.g. cmd=2:17 or Command:5:17, so
    ''' renumbering them breaks links and checkboxes already rendered.
    ''' </summary>
    Private Enum Command
        cmVergleich = 1
        cmprofillinks = 2
        cmProfilrechts = 3
        cmSort = 4
        cmSelect = 5
        cmSelectAll = 6
    End Enum

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

    End Sub
    ''' <summary>
    ''' Entry point called by the hosting page with the list to display; it decides the mode, then
    ''' dispatches exactly one of select-all, a cmd command or a plain rebuild.
    ''' </summary>
    Public Sub go(ByVal DS As clsLBaseDBObject)
        sm = New clsSessionMan(Session)
        rm = sm.Resourcemanager
        DatenQuelle = DS
        myName = getSeiteName(Me)
        ' Reference comparison, not equality: only the very list object held in the session counts
        ' as the comparison list.
        If DatenQuelle Is sm.VergleichListe.Liste Then
            temporaer = sm.Flag(SessionFlags.flTempVergleiche)
        End If
        If DatenQuelle Is sm.SucheMan.TemporaereErgebnisse Then RechtBeimAuswahlIgnorieren = True
        ' With no entries nothing can be deleted or saved; in temporary mode the refresh button
        ' stays reachable so the user can leave, e.g. after every temporary entry was saved.
        If DatenQuelle.Count < 1 Then
            btnVergleicheLoeschen.Visible = False
            btnVergleicheSpeichern.Visible = False
            btnAktualisieren.Visible = temporaer
        Else
            btnVergleicheLoeschen.Visible = True
            btnVergleicheSpeichern.Visible = temporaer
        End If
        ' Posted checkbox states are copied into the items first so later commands see the current
        ' selection; when select-all was pressed this is skipped and the selection is left to
        ' alleWaehlen.
        If IsPostBack AndAlso Request.Item(ID & "Command:" & (Command.cmSelectAll)) = "" Then
            auswahlSetzen()
        End If
        ' cmd comes from sort, profile and comparison links, e.g. '4:LStand' splits into
        ' {"4","LStand"} and '1:17' opens comparison 17.
        Dim c As String = Request.Item(ID & "cmd")
        If Request.Item(ID & "Command:" & (Command.cmSelectAll)) <> "" Then
            alleWaehlen()
        ElseIf c <> "" Then
            Dim cmds() As String = c.Split(":".ToCharArray)
            doCommand(cmds)
        ElseIf Request.Item(btnVergleicheLoeschen.UniqueID) = "" And Request.Item(btnVergleicheSpeichern.UniqueID) = "" Then
            getDaten()
        End If
    End Sub
    ''' <summary>
    ''' Builds a DataTable from the data source, adds display columns filled per row, applies the
    ''' session sort order and defines the grid columns by hand before binding; with an empty source
    ''' it only hides the grid.
    ''' </summary>
    Private Sub getDaten()
        Dim Spalte As DataColumn

        Dim Datentabelle As DataTable
        Dim hlColumn As HyperLinkColumn
        Dim bColumn As BoundColumn
        Dim SortSpalte As String

        ' 25 pairs of source field name and caption text; only BearbeitungsDatum gets caption text
        ' here.
        Dim Spalten(24, 1) As String

        Dim Zeile As DataRow

        Datentabelle = New DataTable
        If DatenQuelle.Count = 0 Then
            Liste.Visible = False
            Exit Sub
        End If
        Liste.columns.Clear()
        Formatierungen()
        Dim chgMeldung As String = rm.getMeldung("MAlle", True)
        Spalten(0, 0) = "vid"
        Spalten(0, 1) = ""
        Spalten(1, 0) = "LAnzeigeOhneStand"
        Spalten(1, 1) = ""
        Spalten(2, 0) = "LStand"
        Spalten(2, 1) = ""
        Spalten(3, 0) = "RAnzeigeOhneStand"
        Spalten(3, 1) = ""
        Spalten(4, 0) = "RStand"
        Spalten(4, 1) = ""
        Spalten(5, 0) = "AnzHM"
        Spalten(5, 1) = ""
        Spalten(6, 0) = "AnzHMUeber"
        Spalten(6, 1) = ""
        Spalten(7, 0) = "AnzHMUnter"
        Spalten(7, 1) = ""
        Spalten(8, 0) = "AnzDM"
        Spalten(8, 1) = ""
        Spalten(9, 0) = "AnzDMUeber"
        Spalten(9, 1) = ""
        Spalten(10, 0) = "AnzDMUnter"
        Spalten(10, 1) = ""
        Spalten(11, 0) = "Rechte"
        Spalten(11, 1) = ""
        Spalten(12, 0) = "RechtLoeschen"
        Spalten(12, 1) = ""
        Spalten(13, 0) = "RechtBesitzer"
        Spalten(13, 1) = ""
        Spalten(14, 0) = "Flags"
        Spalten(14, 1) = ""
        Spalten(15, 0) = "LProfiltyp"
        Spalten(15, 1) = ""
        Spalten(16, 0) = "RProfiltyp"
        Spalten(16, 1) = ""
        Spalten(17, 0) = "LProfil"
        Spalten(17, 1) = ""
        Spalten(18, 0) = "RProfil"
        Spalten(18, 1) = ""
        Spalten(19, 0) = "BearbeitungsDatum"
        Spalten(19, 1) = rm.getMeldung("MStand", True)
        Spalten(20, 0) = "profilVergleichTyp"
        Spalten(20, 1) = ""
        Spalten(21, 0) = "LProfilTyp"
        Spalten(21, 1) = ""
        Spalten(22, 0) = "RProfilTyp"
        Spalten(22, 1) = ""
        Spalten(23, 0) = "LLinkState"
        Spalten(23, 1) = ""
        Spalten(24, 0) = "RLinkState"
        Spalten(24, 1) = ""
        Datentabelle = getDataTableFromList(DatenQuelle, Spalten)

        'die neuen Spalten
        Spalte = New DataColumn("RechtText", GetType(String))
        ' RechtText gets a caption and so its own generic sortable column in the loop further
        ' down; the other added columns keep an empty caption and appear only through the
        ' hand-built columns.
        Spalte.Caption = rm.getMeldung("MRechte", True)
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("Auswahl", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("AnzHMDM", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("AnzHMUeberUnter", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("AnzDMUeberUnter", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("LProfilBild", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("RProfilBild", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("ProfilBild", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("LProfilLink", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        Spalte = New DataColumn("RProfilLink", GetType(String))
        Spalte.Caption = ""
        Datentabelle.Columns.Add(Spalte)

        ' Each row gets its HTML fragments: checkbox, count texts, icons and profile links.
        For Each Zeile In Datentabelle.Rows

            Zeile("RechtText") = rm.getMeldung(getRechtText(CType(Zeile("Rechte"), Integer)), True)
            ' A checkbox appears only for search results, for rows the user may delete in a stored
            ' list, or for rows the user owns in a temporary list; other rows leave Auswahl empty
            ' and cannot be selected. Bit 1 of Flags decides whether it is rendered checked.
            If RechtBeimAuswahlIgnorieren Or (CBool(Zeile("RechtLoeschen")) And Not temporaer) Or (CBool(Zeile("RechtBesitzer")) And temporaer) Then
                ' With control ID 'lst' and vid 17 the name is 'lstCommand:5:17', the same name
                ' auswahlSetzen reads back.
                Zeile("Auswahl") = "<input type=""checkbox"" name='" & ID & "Command:" & (Command.cmSelect) & ":" & Zeile("vid").ToString & "' " & getCheckBoxZustandFromBoolean((CType(Zeile("Flags"), Integer) And 1) <> 0) & ">"
            End If

            ' E.g. anzHM 12 and anzDM 3 give '12(3)'.
            Zeile("AnzHMDM") = Zeile("anzHM").ToString & "(" & Zeile("anzDM").ToString & ")"

            Dim profilVergleichTyp As clsVergleich.pvTyp = CType(Zeile("profilVergleichTyp"), clsVergleich.pvTyp)
            Zeile("ProfilBild") = nornetia.Hilfsklassen.clsUtilites.getVergleichProfilBild(profilVergleichTyp, rm)
            Dim leftsign As String, rightsign As String
            ' For the two listed comparison types the over and under counts are swapped in the row
            ' itself and the signs reversed: over 4, under 1 shows '+4/-1' normally but '-1/+4'
            ' here. Because the row values change, sorting on AnzHMUeber uses the swapped numbers
            ' too.
            Select Case profilVergleichTyp
                Case clsVergleich.pvTyp.pvtA_AAmin, clsVergleich.pvTyp.pvtF_FFmin
                    Dim tempObj As Object
                    tempObj = Zeile("anzHMUeber")
                    Zeile("anzHMUeber") = Zeile("anzHMUnter")
                    Zeile("anzHMUnter") = tempObj

                    tempObj = Zeile("anzDMUeber")
                    Zeile("anzDMUeber") = Zeile("anzDMUnter")
                    Zeile("anzDMUnter") = tempObj

                    leftsign = "-"
                    rightsign = "+"
                Case Else
                    leftsign = "+"
                    rightsign = "-"
            End Select

            Zeile("AnzHMUeberUnter") = leftsign & Zeile("anzHMUeber").ToString & "/" & rightsign & Zeile("anzHMUnter").ToString
            Zeile("AnzDmUeberUnter") = leftsign & Zeile("anzDMUeber").ToString & "/" & rightsign & Zeile("anzDMUnter").ToString

            Zeile("LProfilBild") = getProfilBild(CType(Zeile("LProfilTyp"), ProfilTyp), CType(Zeile("LLinkState"), linkState))
            Zeile("RProfilBild") = getProfilBild(CType(Zeile("RProfilTyp"), ProfilTyp), CType(Zeile("RLinkState"), linkState))
            ' Rows whose link state is lsError show the name as plain text; otherwise it links
            ' back with cmd=2:vid for the left profile or 3:vid for the right one. Names are
            ' HTML-encoded either way.
            If CType(Zeile("LLinkState"), linkState) <> linkState.lsError Then
                Zeile("LProfilLink") = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmprofillinks & ":" & CType(Zeile("vid"), Integer) & "'>" & Server.HtmlEncode(Zeile("LAnzeigeOhneStand").ToString) & "</a>"
            Else
                Zeile("LProfilLink") = Server.HtmlEncode(Zeile("LAnzeigeOhneStand").ToString)
            End If
            If CType(Zeile("RLinkState"), linkState) <> linkState.lsError Then
                Zeile("RProfilLink") = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmProfilrechts & ":" & CType(Zeile("vid"), Integer) & "'>" & Server.HtmlEncode(Zeile("RAnzeigeOhneStand").ToString) & "</a>"
            Else
                Zeile("RProfilLink") = Server.HtmlEncode(Zeile("RAnzeigeOhneStand").ToString)
            End If


        Next


        ' The stored sort string may end in ' desc'; its first word must name a table column,
        ' otherwise the session setting is reset to profilVergleichTyp ascending before it is
        ' used.
        If temporaer Then
            SortSpalte = sm.VergleichListe.TemporaereSortierung
            If IsNothing(Datentabelle.Columns(SortSpalte.Split(" ".ToCharArray).GetValue(0).ToString)) Then
                sm.VergleichListe.TemporaereSortierung = Spalten(20, 0)
            End If
            SortSpalte = sm.VergleichListe.TemporaereSortierung
        Else
            SortSpalte = sm.VergleichListe.Sortierung
            If IsNothing(Datentabelle.Columns(SortSpalte.Split(" ".ToCharArray).GetValue(0).ToString)) Then
                sm.VergleichListe.Sortierung = Spalten(20, 0)
            End If
            SortSpalte = sm.VergleichListe.Sortierung
        End If

        Datentabelle.DefaultView.Sort = SortSpalte

        ' Ties on AnzHMUeber are broken by AnzHM, but only for the ascending string, since
        ' 'AnzHMUeber desc' does not match.
        If SortSpalte = "AnzHMUeber" Then Datentabelle.DefaultView.Sort &= ", AnzHM"

        'hier jetzt spalten hinzufügen
        hlColumn = New HyperLinkColumn
        ' Columns are defined by hand in display order; each header is a link sending cmd=4:field
        ' plus the current sort icon, and sortieren reverses the direction when the same field
        ' arrives twice.
        hlColumn.HeaderStyle.Wrap = False
        hlColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        hlColumn.DataTextField = "ProfilBild"
        hlColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":profilVergleichTyp'>" & rm.getMeldung("MVergleich", True) & getSortBild("profilVergleichTyp") & "</a>"
        hlColumn.DataNavigateUrlField = "vid"
        ' The comparison icon links to cmd=1:vid, which goToVergleich handles.
        hlColumn.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & Command.cmVergleich & ":" & "{0}"
        Liste.columns.Add(hlColumn)

        hlColumn = New HyperLinkColumn
        hlColumn.HeaderStyle.Wrap = False
        hlColumn.DataTextField = "LProfilLink"
        hlColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":LAnzeigeOhneStand'>" & rm.getMeldung("MProfil1", True) & getSortBild("LAnzeigeOhneStand") & "</a>"
        Liste.columns.Add(hlColumn)

        bColumn = New BoundColumn
        bColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        bColumn.DataField = "LProfilBild"
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":LProfilTyp'>" & rm.getMeldung("MTyp", True) & getSortBild("LProfilTyp") & "</a>"
        Liste.columns.Add(bColumn)

        bColumn = New BoundColumn
        bColumn.DataField = "LStand"
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":" & bColumn.DataField & "'>" & rm.getMeldung("MStand", True) & getSortBild(bColumn.DataField) & "</a>"
        ' Dates are shown in the short date format from the shared helper.
        bColumn.DataFormatString = getShortDateFormatString()
        Liste.columns.Add(bColumn)

        hlColumn = New HyperLinkColumn
        hlColumn.HeaderStyle.Wrap = False
        hlColumn.DataTextField = "RProfilLink"
        hlColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":RAnzeigeOhneStand'>" & rm.getMeldung("MProfil2", True) & getSortBild("RAnzeigeOhneStand") & "</a>"
        Liste.columns.Add(hlColumn)

        bColumn = New BoundColumn
        bColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        bColumn.DataField = "RProfilBild"
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":RProfilTyp'>" & rm.getMeldung("MTyp", True) & getSortBild("RProfilTyp") & "</a>"
        Liste.columns.Add(bColumn)


        bColumn = New BoundColumn
        bColumn.DataField = "RStand"
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":" & bColumn.DataField & "'>" & rm.getMeldung("MStand", True) & getSortBild(bColumn.DataField) & "</a>"
        bColumn.DataFormatString = getShortDateFormatString()
        Liste.columns.Add(bColumn)

        bColumn = New BoundColumn
        bColumn.HeaderStyle.Wrap = False
        bColumn.DataField = "AnzHMDM"
        ' The combined HM(DM) column sorts on AnzHM alone.
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":AnzHM'>HM<br>&nbsp;(DM)" & getSortBild("AnzHM") & "</a>"
        Liste.columns.Add(bColumn)

        bColumn = New BoundColumn
        bColumn.HeaderStyle.Wrap = False
        bColumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
        bColumn.ItemStyle.Wrap = False
        bColumn.DataField = "AnzHMUeberUnter"
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":AnzHMUeber'>HM" & getSortBild("AnzHMUeber") & "</a>"
        Liste.columns.Add(bColumn)

        bColumn = New BoundColumn
        bColumn.HeaderStyle.Wrap = False
        bColumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
        bColumn.ItemStyle.Wrap = False
        bColumn.DataField = "AnzDMUeberUnter"
        bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":AnzDMUeber'>DM" & getSortBild("AnzDMUeber") & "</a>"
        Liste.columns.Add(bColumn)
        ' Every table column with a non-empty caption gets an extra generic sortable column,
        ' appended after the fixed ones; the date fields among them get the short date format.
        For Each Spalte In Datentabelle.Columns
            If Spalte.Caption <> "" Then
                bColumn = New BoundColumn
                bColumn.DataField = Spalte.ColumnName
                bColumn.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & Command.cmSort & ":" & Spalte.ColumnName & "'>" & Spalte.Caption & getSortBild(Spalte.ColumnName) & "</a>"
                Select Case Spalte.ColumnName
                    Case "BearbeitungsDatum", "LStand", "RStand"
                        bColumn.DataFormatString = getShortDateFormatString()
                End Select
                Liste.columns.Add(bColumn)
            End If
        Next
        bColumn = New BoundColumn
        ' The select-all submit button sits in the header; go checks for its name, ID plus
        ' 'Command:6', to call alleWaehlen.
        bColumn.HeaderText = "<input type=""submit"" name='" & ID & "Command:" & (Command.cmSelectAll) & "' value='" & chgMeldung & "'>"
        bColumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
        bColumn.DataField = "Auswahl"
        bColumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        ' AddAt(0) puts the checkbox column first although it is created last.
        Liste.columns.AddAt(0, bColumn)

        Liste.datasource = Datentabelle
        Liste.DataBind()
    End Sub
    ''' <summary>
    ''' Same field sent again reverses the direction: old 'LStand' plus 'LStand' gives 'LStand
    ''' desc', and then 'LStand' differs from 'LStand desc', so it becomes 'LStand' again. A
    ''' different field starts ascending.
    ''' </summary>
    Private Sub sortieren(ByVal Sortierung As String)


        Dim alteSortierung As String
        If temporaer Then
            alteSortierung = sm.VergleichListe.TemporaereSortierung
        Else
            alteSortierung = sm.VergleichListe.Sortierung
        End If
        ' On a postback the sort setting is left unchanged and the grid is only rebuilt.
        If IsPostBack Then
            getDaten()
        Else
            ' An empty field leaves the sort setting unchanged.
            If Sortierung <> "" Then
                Dim status As Integer = Sortierung.CompareTo(alteSortierung)
                If status = 0 Then
                    alteSortierung &= " desc"
                Else
                    alteSortierung = Sortierung
                End If
                If temporaer Then
                    sm.VergleichListe.TemporaereSortierung = alteSortierung
                Else
                    sm.VergleichListe.Sortierung = alteSortierung
                End If
            End If
            ' On the search page the browser is sent to a URL without cmd, so the next request
            ' just rebuilds the grid; the go value varies with the current time and #ergebnisse
            ' jumps to the results anchor.
            If myName = "suche.aspx" Then
                Response.Redirect(myName & "?go=" & Now.GetHashCode.ToString & "&#ergebnisse")
            Else
                getDaten()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cmd(0) is the Command number; Cmd(1) is the comparison ID used as key into the data source,
    ''' or the field name when sorting. Numbers not listed here are ignored.
    ''' </summary>
    Private Sub doCommand(ByVal Cmd() As String)
        Dim profilId As Integer
        Select Case CType(Cmd(0), Command)
            Case Command.cmVergleich
                goToVergleich(CType(Cmd(1), Integer))
            Case Command.cmprofillinks
                ' The left or right profile of the comparison is opened: ptAnforderung profiles go
                ' to goToAnforderung, every other type to goToFaehigkeit.
                profilId = CType(DatenQuelle.item(CType(Cmd(1), Integer)), clsVergleich).LProfil
                If CType(DatenQuelle.item(CType(Cmd(1), Integer)), clsVergleich).LProfilTyp = ProfilTyp.ptAnforderung Then
                    goToAnforderung(profilId, CType(Cmd(1), Integer))
                Else
                    goToFaehigkeit(profilId, CType(Cmd(1), Integer))
                End If
            Case Command.cmProfilrechts
                profilId = CType(DatenQuelle.item(CType(Cmd(1), Integer)), clsVergleich).RProfil
                If CType(DatenQuelle.item(CType(Cmd(1), Integer)), clsVergleich).RProfilTyp = ProfilTyp.ptAnforderung Then
                    goToAnforderung(profilId, CType(Cmd(1), Integer))
                Else
                    goToFaehigkeit(profilId, CType(Cmd(1), Integer))
                End If
            Case Command.cmSort
                sortieren(Cmd(1))
        End Select
    End Sub
    ''' <summary>
    ''' Makes the comparison the session's selected item and hands its MerkmalListe to the shared
    ''' list, clearing the shared list when the comparison has none so no earlier entries remain;
    ''' the view is reset to the main sheet with no selected entry.
    ''' </summary>
    Private Sub goToVergleich(ByVal vergleichId As Integer)
        sm.VergleichListe.SelectedItem = CType(DatenQuelle.item(vergleichId), clsVergleich)
        If sm.VergleichListe.SelectedItem.MerkmalListe.Count > 0 Then
            sm.MerkmalListe.Liste = sm.VergleichListe.SelectedItem.MerkmalListe
        Else
            sm.MerkmalListe.Liste.Clear()
        End If
        sm.MerkmalListe.Liste.Bogen = BogenId.biHaupt
        sm.MerkmalListe.Liste.SelectedID = 0
        Response.Redirect("../vergleiche/vergleichMerkmale.aspx")
    End Sub
    ''' <summary>
    ''' Tries a read-right load first and falls back to getBeispielProfil; when both return nothing
    ''' the user gets a message and the grid is rebuilt instead of redirecting.
    ''' </summary>
    Private Sub goToAnforderung(ByVal profilId As Integer, ByVal vid As Integer)
        'nur wenn das recht gesetzt ist kann da das Anforderungsprofil geladen werden
        sm.AnforderungenListe.SelectedItem = sm.Benutzer.DB.getAnforderung(ObjektRecht.orLESEN, profilId)
        If IsNothing(sm.AnforderungenListe.SelectedItem) Then
            sm.AnforderungenListe.SelectedItem = sm.Benutzer.DB.getBeispielProfil(profilId)
        End If
        If IsNothing(sm.AnforderungenListe.SelectedItem) Then
            lblMeldung.Text = rm.getMeldung("MAnforderungsprofilIstNichtVerfuegbar", True)
            getDaten()
        Else
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(sm.AnforderungenListe.SelectedItem)
            Response.Redirect("../anforderungen/anforderungMerkmale.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Unlike goToAnforderung there is no fallback: without a read-right load the message is shown
    ''' and the grid rebuilt.
    ''' </summary>
    Private Sub goToFaehigkeit(ByVal profilId As Integer, ByVal vid As Integer)
        'nur wenn das recht gesetzt ist kann da das Fähigkeitsprofil geladen werden
        sm.FaehigkeitenListe.SelectedItem = sm.Benutzer.DB.getFaehigkeit(ObjektRecht.orLESEN, profilId)
        If Not IsNothing(sm.FaehigkeitenListe.SelectedItem) Then
            sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(sm.FaehigkeitenListe.SelectedItem)
            Response.Redirect("../faehigkeiten/faehigkeitMerkmale.aspx")
        Else
            lblMeldung.Text = rm.getMeldung("MFaehigkeitsprofilIstNichtVerfuegbar", True)
            getDaten()
        End If
    End Sub

    ''' <summary>
    ''' Reads the same sort setting, temporary or stored, that getDaten applies, so the icon matches
    ''' the actual order.
    ''' </summary>
    Private Function getSortBild(ByVal Feld As String) As String
        Dim SortSpalte As String
        If temporaer Then
            SortSpalte = sm.VergleichListe.TemporaereSortierung
        Else
            SortSpalte = sm.VergleichListe.Sortierung
        End If
        Return clsUtilites.getSortBild(SortSpalte, Feld)

    End Function
    ''' <summary>
    ''' Concatenates a type icon and a link-state icon; lsError and unlisted types add nothing, so
    ''' an unlisted type with lsError yields an empty string.
    ''' </summary>
    Private Function getProfilBild(ByVal Typ As ProfilTyp, ByVal LinkState As linkState) As String
        Dim Bild As String = ""
        Select Case Typ
            Case ProfilTyp.ptAnforderung
                Bild = "<img src='../../bilder/Anf.gif' border='0' alt='A' title='" & rm.getMeldung("MAnforderungsprofil", True) & "'>"
            Case ProfilTyp.ptFaehigkeit
                Bild = "<img src='../../bilder/Fae.gif' border='0' alt='F' title='" & rm.getMeldung("MFaehigkeitsprofil", True) & "'>"
        End Select
        Select Case LinkState
            Case linkState.lsChanged
                Bild &= "<img src='../../bilder/linkProfilChanged.gif' border='0' alt='!' title='" & rm.getMeldung("MProfilGeaendert", True) & "'>"
            Case linkState.lsUnavailable
                Bild &= "<img src='../../bilder/linkProfilUnavailable.gif' border='0' alt='x' title='" & rm.getMeldung("MProfilNichtVerfügbar", True) & "'>"
            Case linkState.lsOk
                Bild &= "<img src='../../bilder/linkProfilOK.gif' border='0' alt=''>"
        End Select
        Return Bild
    End Function
    ''' <summary>
    ''' The data source marks its items, then the grid is rebuilt so the checkboxes show the new
    ''' flags.
    ''' </summary>
    Private Sub alleWaehlen()
        DatenQuelle.alleWaehlen()
        getDaten()
    End Sub
    ''' <summary>
    ''' Every item's select flag is overwritten from the posted form, including items that had no
    ''' checkbox rendered; the field names match those built in getDaten.
    ''' </summary>
    Private Sub auswahlSetzen()
        Dim prefix As String = ID & "Command:"
        Dim v As clsVergleich
        For Each v In DatenQuelle.GetValueList
            v.Flag(DbObjectFlags.flSelect) = getBooleanFromCheckBoxZustand(Request.Params(prefix & (Command.cmSelect) & ":" & CType(v.VID, String)))
        Next
    End Sub

    ''' <summary>
    ''' Needs at least one selected item; the list is then stored as the session comparison list for
    ''' the delete page to work on.
    ''' </summary>
    Private Sub btnVergleicheLoeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVergleicheLoeschen.Click
        Dim v As clsVergleich
        Dim rb As Boolean = False
        For Each v In DatenQuelle.Values
            If v.Flag(DbObjectFlags.flSelect) Then rb = True
        Next
        If rb Then
            sm.VergleichListe.Liste = CType(DatenQuelle, clsLVergleiche)
            Response.Redirect("../vergleiche/vergleichLoeschen.aspx")
        Else
            getDaten()
            ' The message is set after the rebuild and is shown together with the grid.
            lblMeldung.Text = rm.getMeldung("MBitteMindestensEinProfilAuswaehlen", True)
        End If
    End Sub


    ''' <summary>
    ''' Acts only in temporary mode. It walks the list by index, stores each selected comparison
    ''' with add or save depending on its state, and removes it from the list; the first error stops
    ''' the loop and its message is shown.
    ''' </summary>
    Private Sub btnVergleicheSpeichern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVergleicheSpeichern.Click
        Dim Index As Integer
        Dim pv As clsVergleich
        Dim so As Boolean = False
        Index = 0
        If temporaer Then
            Dim Merkmale As nornetia.Merkmale.clsLMerkmale
            so = False
            ' This preset message stays when nothing was selected; each successful save replaces
            ' it.
            lblMeldung.Text = rm.getMeldung("MBitteMindestensEinProfilAuswaehlen", True)
            Do
                pv = CType(DatenQuelle.GetByIndex(Index), clsVergleich)

                If pv.Flag(DbObjectFlags.flSelect) Then
                    Merkmale = pv.MerkmalListe
                    Try
                        Select Case CType(pv, clsProfil).State
                            Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                                sm.Benutzer.DB.add(pv, Merkmale)
                            Case clsBaseDbObject.ObjectState.osModified
                                sm.Benutzer.DB.save(pv, Merkmale)
                            Case Else
                                sm.Benutzer.DB.save(pv, Merkmale)
                        End Select
                        pv.Flag(DbObjectFlags.flSelect) = False
                        DatenQuelle.RemoveAt(Index)
                        ' RemoveAt shifts the next item into this slot; stepping back lets the
                        ' Index += 1 below land on it. E.g. A selected, then B, C: A is saved at
                        ' 0, Index goes to -1 then 0, and B is checked next.
                        Index -= 1
                        lblMeldung.Text = rm.getMeldung("MDatenwurdengespeichert", True)
                        so = True
                    Catch ex As Exception
                        so = False
                        lblMeldung.Text = strToHTMLBR(ex.Message)
                        Exit Do
                    End Try

                End If
                Index += 1
                If Index >= DatenQuelle.Count Then Exit Do
            Loop
            ' Once everything is saved only the refresh button remains, matching what go shows for
            ' an empty temporary list.
            If DatenQuelle.Count < 1 Then
                btnAktualisieren.Visible = True
                btnVergleicheLoeschen.Visible = False
                btnVergleicheSpeichern.Visible = False
            End If
            getDaten()
        End If
    End Sub
    ''' <summary>
    ''' Shown once every temporary result is saved: leaves the temporary results and shows the stored
    ''' comparisons of the type, read again from the database.
    ''' </summary>
    Private Sub btnAktualisieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAktualisieren.Click
        ' Clearing the flag makes go treat the comparison list as stored on the next page.
        sm(SessionFlags.flTempVergleiche) = False
        sm.VergleichListe.aktualisieren()
        Response.Redirect("../vergleiche/vergleicheListe.aspx")
    End Sub
    Private Sub Formatierungen()

        ' Grid styling by CSS class; rows alternate between 'high' and 'low'.
        Liste.CssClass = "daten"
        Liste.HeaderStyle.CssClass = "titel"
        Liste.ItemStyle.CssClass = "high"
        Liste.AlternatingItemStyle.CssClass = "low"
    End Sub
End Class
