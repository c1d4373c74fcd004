Imports nornetia.Hilfsklassen
Imports nornetia.Profile

''' <summary>
''' User control that lists clients in a waiGrid, built like ucFirmenListe. The page must call go
''' on every request, because go creates the session and resource managers that every other method
''' uses.
''' </summary>
Public MustInherit Class ucKlientenListe
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnNeuerKlient As System.Web.UI.WebControls.Button
    Protected WithEvents Liste As waiGrid

    Dim sm As clsSessionMan
    Dim rm As clsResourceManager
    Private myName As String

    Private DatenQuelle As clsLBaseDBObject
    Private MultiSelect As Boolean = False

    ''' <summary>
    ''' These values appear in URLs and form field names: "?&lt;ID&gt;cmd=1:42" opens client 42,
    ''' the checkbox "&lt;ID&gt;Command:4:42" selects it, the submit "&lt;ID&gt;Command:5" selects
    ''' all.
    ''' </summary>
    Private Enum Command
        cmKlient = 1
        cmFaehigkeiten = 2
        cmSort = 3
        cmSelect = 4
        cmSelectAll = 5
    End Enum

    Public Sub go(ByVal DS As clsLBaseDBObject)
        sm = New clsSessionMan(Session)
        rm = sm.Resourcemanager
        myName = clsUtilites.getSeiteName(Me)
        DatenQuelle = DS
        MultiSelect = DatenQuelle(LBaseDBObjectFlags.flMultiSelection)

        ' Posted checkbox states are copied onto the clients before any command runs, unless
        ' select-all was pressed, which marks every client anyway.
        If IsPostBack And MultiSelect Then
            If Request(ID & "Command:" & CInt(Command.cmSelectAll)) = "" Then
                auswahlSetzen()
            End If
        End If

        Dim Cmd As String = Request(ID & "cmd")
        If Not Request(ID & "Command:" & CInt(Command.cmSelectAll)) = "" Then
            alleWaehlen()
        ElseIf Not Cmd = "" Then
            doCommand(Cmd.Split(CType(":", Char)))
        Else
            getDaten()
        End If
    End Sub

    Private Sub getDaten()
        Dim col As DataColumn
        Dim bc As BoundColumn
        Dim Dcol As DataColumn
        ' Field name in column 0, caption in column 1; only captioned fields become bound columns.
        Dim arrFelder(8, 1) As String
        Dim dtKlienten As DataTable

        If DatenQuelle.Count = 0 Then
            Liste.Visible = False
            Exit Sub
        End If

        Formatierungen()

        arrFelder(0, 0) = "Kid"
        arrFelder(0, 1) = ""
        arrFelder(1, 0) = "Zuname"
        arrFelder(1, 1) = ""
        arrFelder(2, 0) = "Vorname"
        arrFelder(2, 1) = ""
        arrFelder(3, 0) = "Ort"
        arrFelder(3, 1) = rm.getMeldung("MOrt", True)
        arrFelder(4, 0) = "AnzFaehigkeiten"
        arrFelder(4, 1) = ""
        arrFelder(5, 0) = "Stand"
        arrFelder(5, 1) = rm.getMeldung("MStand", True)
        arrFelder(6, 0) = "Erstelltvon"
        arrFelder(6, 1) = ""
        arrFelder(7, 0) = "Rechte"
        arrFelder(7, 1) = ""
        If MultiSelect Then
            arrFelder(8, 0) = "Flags"
        Else
            arrFelder(8, 0) = ""
        End If
        arrFelder(8, 1) = ""

        dtKlienten = clsConverter.getDataTableFromList(DatenQuelle, arrFelder)

        ' Without a caption the title column gets no column of its own; it feeds the tooltip of
        ' the name links through TitleField.
        Dcol = New DataColumn("title", GetType(String))
        Dcol.Caption = ""
        dtKlienten.Columns.Add(Dcol)
        If MultiSelect Then
            Dcol = New DataColumn("Auswahl", GetType(String))
            Dcol.Caption = ""
            dtKlienten.Columns.Add(Dcol)
        End If

        Dim dr As DataRow
        For Each dr In dtKlienten.Rows
            dr("AnzFaehigkeiten") = clsConverter.nz(dr("AnzFaehigkeiten"), 0)
            dr("title") = rm.getMeldung("MErstelltVon", True) & ": " & clsConverter.dataToString(dr("erstelltvon")) & vbCrLf & rm.getMeldung("MRechte", True) & ": " & rm.getMeldung(clsConverter.getRechtText(CInt(dr("Rechte"))), True)
            If MultiSelect Then
                ' The name must match the one auswahlSetzen reads back.
                dr("Auswahl") = "<input type=""checkbox"" name='" & ID & "Command:" & CInt(Command.cmSelect) & ":" & dr("kid").ToString & "' " & clsConverter.getCheckBoxZustandFromBoolean(CInt(dr("Flags")) And DbObjectFlags.flSelect) & ">"
            End If
        Next

        ' Only the first word of the stored sort ("Zuname" of "Zuname desc") is checked; an
        ' unknown column falls back to Zuname.
        If IsNothing(dtKlienten.Columns(sm.KlientenListe.Sortierung.Split(CType(" ", Char)).GetValue(0).ToString)) Then
            sm.KlientenListe.Sortierung = arrFelder(1, 0)
        End If
        dtKlienten.DefaultView.Sort = sm.KlientenListe.Sortierung

        Dim hc As New HyperLinkColumn
        hc.ItemStyle.HorizontalAlign = HorizontalAlign.Center
        hc.HeaderStyle.Width = Unit.Percentage(10)
        hc.DataTextField = "AnzFaehigkeiten"
        hc.DataTextFormatString = "# {0} #"
        hc.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort) & ":" & hc.DataTextField & "'>" & rm.getMeldung("MProfile", True) & getSortBild(hc.DataTextField) & "</a>"
        hc.DataNavigateUrlField = "Kid"
        hc.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & CInt(Command.cmFaehigkeiten) & ":{0}"
        Liste.columns.Add(hc)

        Dim Feld As String
        For Each Feld In New String() {"Zuname", "Vorname"}
            Dim cc As New WAIHyperLinkColumn
            cc.ItemStyle.Wrap = True
            cc.HeaderStyle.Width = Unit.Percentage(30)
            cc.DataTextField = Feld
            cc.TitleField = "title"
            cc.DataTextFormatString = "{0}"
            cc.DataNavigateUrlField = "Kid"
            cc.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort) & ":" & Feld & "'>" & rm.getMeldung("M" & Feld, True) & getSortBild(Feld) & "</a>"
            cc.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & CInt(Command.cmKlient) & ":{0}"
            Liste.columns.Add(cc)
        Next

        For Each col In dtKlienten.Columns
            If Not col.Caption = "" Then
                bc = New BoundColumn
                bc.DataField = col.ColumnName
                bc.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort) & ":" & col.ColumnName & "'>" & col.Caption & getSortBild(col.ColumnName) & "</a>"
                If col.ColumnName = "Stand" Then bc.DataFormatString = clsConverter.getShortDateFormatString
                Liste.columns.Add(bc)
            End If
        Next

        If MultiSelect Then
            bc = New BoundColumn
            bc.HeaderText = "<input type=""submit"" name='" & ID & "Command:" & CInt(Command.cmSelectAll) & "' value='" & rm.getMeldung("MAlle", True) & "'>"
            bc.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            bc.DataField = "Auswahl"
            bc.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' The selection column comes first.
            Liste.columns.AddAt(0, bc)
        End If

        Liste.datasource = dtKlienten
        Liste.DataBind()
    End Sub

    ''' <summary>
    ''' Sort links are plain GET requests; clicking the sorted field again reverses the order. On
    ''' the search page the redirect drops the cmd from the URL and jumps to the results.
    ''' </summary>
    Private Sub sortieren(ByVal Sortierung As String)
        If IsPostBack Then
            getDaten()
            Exit Sub
        End If
        If Not Sortierung = "" Then
            If Sortierung.CompareTo(sm.KlientenListe.Sortierung) = 0 Then
                sm.KlientenListe.Sortierung &= " desc"
            Else
                sm.KlientenListe.Sortierung = Sortierung
            End If
        End If
        If myName = "suche.aspx" Then
            Response.Redirect(myName & "?go=" & Now.GetHashCode.ToString & "&#ergebnisse")
        Else
            getDaten()
        End If
    End Sub

    Private Sub doCommand(ByVal Cmd() As String)
        Select Case CInt(Cmd(0))
            Case Command.cmKlient : goToKlient(CInt(Cmd(1)))
            Case Command.cmFaehigkeiten : goToFaehigkeiten(CInt(Cmd(1)))
            Case Command.cmSort : sortieren(Cmd(1))
        End Select
    End Sub

    ''' <summary>
    ''' A negative Id, as passed by btnNeuerKlient, starts a new client for the current user.
    ''' </summary>
    Private Sub goToKlient(ByVal Id As Integer)
        If Id < 0 Then
            sm.KlientenListe.SelectedItem = New clsKlient(sm.Benutzer)
        Else
            sm.KlientenListe.SelectedItem = CType(DatenQuelle.item(Id), clsKlient)
        End If
        Response.Redirect("../klienten/klient.aspx")
    End Sub

    Private Sub goToFaehigkeiten(ByVal Id As Integer)
        sm.KlientenListe.SelectedItem = CType(DatenQuelle.item(Id), clsKlient)
        Response.Redirect("../faehigkeiten/faehigkeitenListe.aspx")
    End Sub

    Private Function getSortBild(ByVal Feld As String) As String
        Return clsUtilites.getSortBild(sm.KlientenListe.Sortierung, Feld)
    End Function

    Private Sub alleWaehlen()
        DatenQuelle.alleWaehlen()
        getDaten()
    End Sub

    Private Sub auswahlSetzen()
        Dim prefix As String = ID & "Command:" & CInt(Command.cmSelect) & ":"
        Dim K As clsBaseDbObject
        For Each K In DatenQuelle.GetValueList
            K(DbObjectFlags.flSelect) = clsConverter.getBooleanFromCheckBoxZustand(Request.Params(prefix & K.ID))
        Next
    End Sub

    Private Sub btnNeuerKlient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeuerKlient.Click
        goToKlient(-1)
    End Sub

    Private Sub Formatierungen()
        Liste.CssClass = "daten" : Liste.HeaderStyle.CssClass = "titel" : Liste.ItemStyle.CssClass = "high" : Liste.AlternatingItemStyle.CssClass = "low"
    End Sub
End Class
