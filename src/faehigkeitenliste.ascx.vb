' Shows a list of ability records from a clsLBaseDBObject as a DataGrid, with link columns,
' sortable headers and optional checkbox multi-selection. The hosting page must call go with the
' data source on every request, because go fills all fields and then selects all, runs the command
' from the request value "<ID>cmd=<command>:<id>", or just builds the grid. Links point back to
' the same page with such a command. The sort order lives in the session's
' FaehigkeitenListe.Sortierung. Navigation commands store the chosen item in session state and
' then redirect to another page.
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen

Public MustInherit Class ucFaehigkeitenListe
    Inherits System.Web.UI.UserControl
    Private sm As nornetia.Hilfsklassen.clsSessionMan
    Private rm As clsResourceManager
    Private myName As String
    Private klient As nornetia.Profile.clsKlient
    ''' <summary>
    ''' Set to True by Formatierungen when no client is selected, which adds the client surname and
    ''' first name columns.
    ''' </summary>
    Private klientName As Boolean = False
    Private DatenQuelle As clsLBaseDBObject
    ''' <summary>
    ''' Copied from the data source's flMultiSelection flag in go; it adds the checkbox column and
    ''' the select-all button.
    ''' </summary>
    Private MultiSelect As Boolean = False

#Region " Vom Web Form-Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich.
        '        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The numeric values are written into rendered links and field names and read back from the
    ''' request, so changing them breaks pages already sent to a browser.
    ''' </summary>
    Private Enum Command
        cmMerkmale = 1
        cmProfilDaten = 2
        cmKlient = 3
        cmSort = 4
        cmSelect = 5
        cmSelectAll = 6
    End Enum

    ''' <summary>
    ''' Must run before any other method here, since sm, rm, myName, DatenQuelle and klient are only
    ''' set in this method.
    ''' </summary>
    Public Sub go(ByVal DS As clsLBaseDBObject)
        Me.sm = New clsSessionMan(Session)
        Me.rm = Me.sm.Resourcemanager
        myName = clsUtilites.getSeiteName(Me)
        DatenQuelle = DS
        MultiSelect = DatenQuelle.Flag(LBaseDBObjectFlags.flMultiSelection)
        ' Copies posted checkbox states into the item flags, except when the select-all button was
        ' pressed, because every item gets selected then anyway.
        If IsPostBack And MultiSelect Then
            If Request.Item(Me.ID & "Command:" & Command.cmSelectAll) = "" Then
                auswahlSetzen()
            End If
        End If
        ' Temporary search results get no client, so Formatierungen hides the new-ability button
        ' and shows the client name columns.
        If DatenQuelle Is sm.SucheMan.TemporaereErgebnisse Then
            klient = Nothing
        Else
            klient = sm.KlientenListe.SelectedItem
        End If
        ' A missing value compares equal to "" in Visual Basic, so a plain request falls through
        ' to getDaten.
        Dim s As String = CStr(Request.Item(Me.ID & "cmd"))
        If Request.Item(Me.ID & "Command:" & Command.cmSelectAll) <> "" Then
            alleWaehlen()
        ElseIf s <> "" Then
            ' For example "2:15" splits into {"2","15"}, which doCommand handles by opening the
            ' profile data of item 15.
            Dim parameter() As String = s.Split(CType(":", Char))
            doCommand(parameter)
        Else
            getDaten()
        End If
    End Sub

    ''' <summary>
    ''' Must run before the columns are built, since it decides klientName.
    ''' </summary>
    Private Sub Formatierungen()
        Me.Liste.CssClass = "daten"
        Me.Liste.HeaderStyle.CssClass = "titel"
        Me.Liste.ItemStyle.CssClass = "high"
        Me.Liste.AlternatingItemStyle.CssClass = "low"
        If Me.klient Is Nothing Then
            btnNeueFaehigkeit.Visible = False
            klientName = True
        End If
    End Sub

    Private Sub getDaten()
        Dim ColA As DataColumn
        Dim Col As DataColumn
        ' Each row pairs a data field name with a header caption. Only fields with a non-empty
        ' caption later get a visible bound column.
        Dim Spalten(7, 1) As String
        Dim Faehigkeiten As New DataTable()
        Dim LnkCol As BoundColumn
        Dim BQuelle As clsLBaseDBObject = Me.DatenQuelle
        Dim LinkCol As HyperLinkColumn
        Dim LinkCol2 As WAIHyperLinkColumn
        Dim Sort As String

        Formatierungen()
        ' An empty list hides the grid and binds nothing.
        If BQuelle.Count = 0 Then
            Liste.Visible = False
        Else
            If BQuelle.Flag(LBaseDBObjectFlags.flSelectAll) = False Then
            End If
            Dim AuswahlAllesT As String = Me.rm.getMeldung("MAlle")
            Spalten(0, 0) = "id"
            Spalten(0, 1) = ""
            If Me.klientName Then
                Spalten(1, 0) = "KlientZuname"
                Spalten(1, 1) = ""
                Spalten(2, 0) = "KlientVorname"
                Spalten(2, 1) = ""
            End If
            Spalten(3, 0) = "Stand"
            Spalten(3, 1) = Me.rm.getMeldung("MStand")
            Spalten(4, 0) = "ErstelltVon"
            Spalten(4, 1) = ""
            Spalten(5, 0) = "Rechte"
            Spalten(5, 1) = ""
            Spalten(6, 0) = "BesitzerId"
            Spalten(6, 1) = ""
            If Me.MultiSelect Then
                Spalten(7, 0) = "Flags"
                Spalten(7, 1) = ""
            Else
                Spalten(7, 0) = ""
                Spalten(7, 1) = ""
            End If
            Faehigkeiten = clsConverter.getDataTableFromList(BQuelle, Spalten)
            ColA = New DataColumn("title", System.Type.GetType("System.String"))

            ColA.Caption = ""
            Faehigkeiten.Columns.Add(ColA)

            If Me.MultiSelect Then
                ColA = New DataColumn("Auswahl", GetType(String))
                ColA.Caption = ""
                Faehigkeiten.Columns.Add(ColA)
            End If
            Dim dr As DataRow
            For Each dr In Faehigkeiten.Rows
                ' Tooltip text for the profile-data link: creator and rights, separated by a
                ' carriage return.
                dr.Item("title") = Me.rm.getMeldung("MErstelltVon") & ": " & clsConverter.dataToString(dr.Item("erstelltvon")) & Chr(13) & Me.rm.getMeldung("MRechte") & ": " & Me.rm.getMeldung(clsConverter.getRechtText(CInt(dr.Item("Rechte"))))
                If Me.MultiSelect Then
                    ' The checkbox name "<ID>Command:5:<id>" is the one auswahlSetzen reads back.
                    ' The box is checked when bit 1 of Flags is set.
                    dr.Item("Auswahl") = "<input type=""checkbox"" name='" & Me.ID & "Command:" & Command.cmSelect & ":" & dr.Item("id").ToString & "' " & clsConverter.getCheckBoxZustandFromBoolean((CInt(dr.Item("Flags")) And 1) <> 0) & ">"
                End If
            Next

            Sort = sm.FaehigkeitenListe.Sortierung
            ' The stored order may carry a suffix, as in "Stand desc", so only the first word is
            ' checked against the table's columns. An unknown column falls back to a default.
            If IsNothing(Faehigkeiten.Columns.Item(Sort.Split(CType(" ", Char)).GetValue(0).ToString)) Then
                If Me.klientName Then
                    sm.FaehigkeitenListe.Sortierung = "KlientZuname"
                Else
                    sm.FaehigkeitenListe.Sortierung = "Stand"
                End If
            End If
            Faehigkeiten.DefaultView.Sort = sm.FaehigkeitenListe.Sortierung

            LinkCol = New HyperLinkColumn
            LinkCol.HeaderStyle.Width = Unit.Percentage(10)
            LinkCol.Text = "<img src='../../bilder/bogen.gif' border='0' alt='" & rm.getMeldung("MMerkmale") & "'>"
            LinkCol.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            LinkCol.DataNavigateUrlField = "ID"
            ' {0} is replaced by the row ID. An ID of 15 gives "?<ID>cmd=1:15", which go passes to
            ' goToMerkmale.
            LinkCol.DataNavigateUrlFormatString = myName & "?" & Me.ID & "cmd=" & Command.cmMerkmale & ":{0}"
            Me.Liste.columns.Add(LinkCol)
            LinkCol2 = New WAIHyperLinkColumn
            LinkCol2.HeaderStyle.Width = Unit.Percentage(10)
            LinkCol2.TitleField = "title"
            LinkCol2.Text = rm.getMeldung("MProfilFaehigkeitsDaten")
            LinkCol2.DataNavigateUrlFormatString = myName & "?" & Me.ID & "cmd=" & Command.cmProfilDaten & ":{0}"
            LinkCol2.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            LinkCol2.DataNavigateUrlField = "ID"
            Me.Liste.columns.Add(LinkCol2)

            If Me.klientName Then
                'Namensspalten
                LinkCol = New HyperLinkColumn
                LinkCol.ItemStyle.Wrap = True
                LinkCol.HeaderStyle.Width = Unit.Percentage(60)
                LinkCol.DataTextField = "KlientZuname"
                ' The header link sends a sort command for this field, and getSortBild adds the
                ' direction marker when this field is the current sort.
                LinkCol.HeaderText = "<a href='" & myName & "?" & Me.ID & "cmd=" & Command.cmSort & ":" & LinkCol.DataTextField & "'>" & rm.getMeldung("MZuname") & getSortBild(LinkCol.DataTextField) & "</a>"
                LinkCol.DataTextFormatString = "{0}"
                ' The name links to the owning client's ID, not to the ability's ID.
                LinkCol.DataNavigateUrlField = "BesitzerId"
                LinkCol.DataNavigateUrlFormatString = myName & "?" & Me.ID & "cmd=" & Command.cmKlient & ":{0}"
                Me.Liste.columns.Add(LinkCol)
                'Namensspalten
                LinkCol = New HyperLinkColumn
                LinkCol.ItemStyle.Wrap = True
                LinkCol.HeaderStyle.Width = Unit.Percentage(60)
                LinkCol.DataTextField = "KlientVorname"
                LinkCol.HeaderText = "<a href='" & myName & "?" & Me.ID & "cmd=" & Command.cmSort & ":" & LinkCol.DataTextField & "'>" & rm.getMeldung("MVorname") & getSortBild(LinkCol.DataTextField) & "</a>"
                LinkCol.DataTextFormatString = "{0}"
                LinkCol.DataNavigateUrlField = "BesitzerId"
                LinkCol.DataNavigateUrlFormatString = myName & "?" & Me.ID & "cmd=" & Command.cmKlient & ":{0}"
                Me.Liste.columns.Add(LinkCol)
            End If

            ' The title and Auswahl columns have empty captions, so they never become visible
            ' columns here.
            For Each Col In Faehigkeiten.Columns
                If Col.Caption <> "" Then
                    LnkCol = New BoundColumn
                    LnkCol.DataField = Col.ColumnName
                    LnkCol.HeaderText = "<a href='" & myName & "?" & Me.ID & "cmd=" & Command.cmSort & ":" & Col.ColumnName & "'>" & Col.Caption & getSortBild(Col.ColumnName) & "</a>"
                    Select Case Col.ColumnName
                        ' The Stand date is shown in the converter's short date format.
                        Case "Stand" : LnkCol.DataFormatString = clsConverter.getShortDateFormatString()
                    End Select
                    Me.Liste.columns.Add(LnkCol)
                End If
            Next

            If Me.MultiSelect Then
                LnkCol = New BoundColumn
                ' The header is a submit button whose name go checks to trigger alleWaehlen.
                LnkCol.HeaderText = "<input type=""submit"" name='" & Me.ID & "Command:" & Command.cmSelectAll & "' value='" & AuswahlAllesT & "'>"
                LnkCol.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
                LnkCol.DataField = "Auswahl"
                LnkCol.ItemStyle.HorizontalAlign = HorizontalAlign.Center
                ' Inserted at position 0 so that the checkbox column comes first.
                Me.Liste.columns.AddAt(0, LnkCol)
            End If

            Me.Liste.datasource = Faehigkeiten
            Me.Liste.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' On a postback the requested field is ignored and the grid is just rebuilt.
    ''' </summary>
    Private Sub sortieren(ByVal Sortierung As String)
        If IsPostBack Then
            getDaten()
        Else
            If Sortierung <> "" Then
                ' Clicking the current field again reverses the order. With "Stand" stored, a
                ' click on Stand gives "Stand desc". The next click compares "Stand" with "Stand
                ' desc", finds them unequal and stores "Stand" again.
                Select Case Sortierung.CompareTo(sm.FaehigkeitenListe.Sortierung)
                    Case 0 : sm.FaehigkeitenListe.Sortierung &= " desc"
                    Case Else : sm.FaehigkeitenListe.Sortierung = Sortierung
                End Select
            End If
            If myName = "suche.aspx" Then
                ' On the search page it redirects to a fresh URL that jumps to the results anchor
                ' instead of rendering in place.
                Response.Redirect(myName & "?go=" & Now.GetHashCode.ToString & "&#ergebnisse")
            Else
                getDaten()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cmd(1) must exist, and the parts must be numeric where CInt is used. An unknown command
    ''' number builds no grid at all.
    ''' </summary>
    Private Sub doCommand(ByVal Cmd() As String)
        Select Case CInt(Cmd(0))
            Case Command.cmKlient : goToKlient(CInt(Cmd(1)))
            Case Command.cmMerkmale : goToMerkmale(CInt(Cmd(1)))
            Case Command.cmProfilDaten : goToProfilDaten(CInt(Cmd(1)))
            Case Command.cmSort : sortieren(Cmd(1))
        End Select
    End Sub

    ''' <summary>
    ''' Sets the selected ID first. If the client list does not then hold that client, it loads the
    ''' client from the database with read rights.
    ''' </summary>
    Private Sub goToKlient(ByVal Id As Integer)
        sm.KlientenListe.SelectedID = Id
        If IsNothing(sm.KlientenListe.SelectedItem) Then
            sm.KlientenListe.SelectedItem = sm.Benutzer.DB.getKlient(nornetia.ObjektRecht.orLESEN, Id)
        End If
        Response.Redirect("../klienten/klient.aspx")
    End Sub

    ''' <summary>
    ''' A negative ID, as sent by the new-ability button, creates a new ability for the currently
    ''' selected client instead of looking one up.
    ''' </summary>
    Private Sub goToProfilDaten(ByVal Id As Integer)
        If Id < 0 Then
            sm.FaehigkeitenListe.SelectedItem = New nornetia.Profile.clsFaehigkeit(sm.KlientenListe.SelectedItem)
        Else
            sm.FaehigkeitenListe.SelectedItem = CType(Me.DatenQuelle.item(Id), nornetia.Profile.clsFaehigkeit)
        End If
        ' Loads the characteristics of the chosen profile into the session before leaving, for the
        ' target page to use.
        sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(CType(sm.FaehigkeitenListe.SelectedItem, nornetia.Profile.clsProfil))
        Response.Redirect("../faehigkeiten/faehigkeitDaten.aspx")
    End Sub

    Private Sub goToMerkmale(ByVal Id As Integer)
        sm.FaehigkeitenListe.SelectedItem = CType(Me.DatenQuelle.item(Id), nornetia.Profile.clsFaehigkeit)
        sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(CType(sm.FaehigkeitenListe.SelectedItem, nornetia.Profile.clsProfil))
        Response.Redirect("../faehigkeiten/faehigkeitMerkmale.aspx")
    End Sub

    Private Sub btnNeueFaehigkeit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeueFaehigkeit.Click
        goToProfilDaten(-1)
    End Sub

    Private Function getSortBild(ByVal Feld As String) As String
        Return clsUtilites.getSortBild(sm.FaehigkeitenListe.Sortierung, Feld)
    End Function

    Private Sub alleWaehlen()
        Me.DatenQuelle.alleWaehlen()
        getDaten()
    End Sub

    ''' <summary>
    ''' Browsers send no value for unchecked boxes, so for those items the converter receives
    ''' nothing for the name.
    ''' </summary>
    Private Sub auswahlSetzen()
        Dim Prefix As String = Me.ID & "Command:"
        For Each B As clsBaseDbObject In Me.DatenQuelle.GetValueList
            B.Flag(DbObjectFlags.flSelect) = clsConverter.getBooleanFromCheckBoxZustand(Request.Params.Item(Prefix & Command.cmSelect & ":" & B.ID))
        Next
    End Sub

End Class
