' A user control that shows a list of companies from a clsLBaseDBObject in a waiGrid and carries
' out commands that come back in request parameters. The host page calls go. On postback, go
' applies the posted checkbox or radio selections. It then selects all, runs the command in the
' "<ID>cmd" parameter (open a company, open its requirements, sort), or builds the grid. getDaten
' turns the source into a DataTable and adds column links that post those commands to the same
' page. The session object sm.FirmenListe holds the sort expression and the chosen company across
' requests.
Imports Anforderungen.Data
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen
Imports nornetia.Profile


Public MustInherit Class ucFirmenListe
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnNeueFirma As System.Web.UI.WebControls.Button
    Protected WithEvents Liste As waiGrid

#Region " Vom Web Form-Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten mit dem Web Form-Designer ist möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form-Designer erforderlich
        'Nicht mit dem Code-Editor bearbeiten
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' sm, rm, myName and DatenQuelle are set only in go, so go must run before any other member
    ''' here.
    ''' </summary>
    Dim sm As clsSessionMan
    Dim rm As clsResourceManager
    Private myName As String

    Private DatenQuelle As clsLBaseDBObject
    Private MultiSelect As Boolean = False
    Private SingleSelect As Boolean = False
    Dim Hyperlinks As Boolean = True


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Posted selections are applied before the command runs, so sorting or opening a company keeps
    ''' the user's checkbox state. The step is skipped when the select-all button was pressed,
    ''' because alleWaehlen then marks every entry anyway.
    ''' </summary>
    Public Sub go(ByVal DS As clsLBaseDBObject)
        sm = New clsSessionMan(Session)

        rm = sm.Resourcemanager

        myName = clsUtilites.getSeiteName(Me)
        DatenQuelle = DS
        MultiSelect = DatenQuelle(LBaseDBObjectFlags.flMultiSelection)
        SingleSelect = DatenQuelle(LBaseDBObjectFlags.flSingleSelection)

        If SingleSelect Then
            btnNeueFirma.Visible = False
        Else
            btnNeueFirma.Visible = True
        End If

        If IsPostBack And (MultiSelect Or SingleSelect) Then
            If Request(ID & "Command:" & CInt(Command.cmSelectAll)) = "" Then
                auswahlSetzen()
            End If
        End If


        ' The value has the form "<command number>:<argument>". For example, "3:Ort" sorts by Ort
        ' and "1:42" opens company 42. After the split, Cmd(0) is the command and Cmd(1) is the
        ' argument.
        Dim Cmd As String = Request(ID & "cmd")

        If Not Request(ID & "Command:" & CInt(Command.cmSelectAll)) = "" Then
            alleWaehlen()
        ElseIf Not Cmd = "" Then
            Dim myCmd() As String = Cmd.Split(CType(":", Char))
            doCommand(myCmd)
        Else
            getDaten()
        End If
    End Sub

    ''' <summary>
    ''' Stores the hyperlink setting, then hands the company list to the general overload.
    ''' </summary>
    Public Sub go(ByVal DS As clsLFirmen, ByVal HyperlinksAnzeigen As Boolean)
        Hyperlinks = HyperlinksAnzeigen
        go(CType(DS, clsLBaseDBObject))
    End Sub




    ''' <summary>
    ''' An empty source hides the grid and returns before any columns are added to it.
    ''' </summary>
    Private Sub getDaten()
        Dim col As DataColumn

        Dim sortiert As Boolean

        Dim bc As BoundColumn
        Dim Dcol As DataColumn


        ' Each row holds a field name in column 0 and a caption in column 1. Only rows with a
        ' caption become bound columns in the loop further down. Row 7 names Flags only when a
        ' selection mode is active; otherwise it stays empty.
        Dim arrFelder(7, 1) As String

        Dim dtFirmen As New DataTable

        If DatenQuelle.Count = 0 Then
            Liste.Visible = False
            Exit Sub
        End If

        Formatierungen()

        If Not DatenQuelle(LBaseDBObjectFlags.flSelectAll) Then

        End If

        Dim ButtonAuswahlInhalt As String = rm.getMeldung("MAlle", True)

        arrFelder(0, 0) = "Fiid"
        arrFelder(0, 1) = ""
        arrFelder(1, 0) = "FirmaAbteilung"
        arrFelder(1, 1) = ""
        arrFelder(2, 0) = "Ort"
        arrFelder(2, 1) = rm.getMeldung("MOrt", True)

        arrFelder(3, 0) = "AnzAnforderungen"
        arrFelder(3, 1) = ""
        arrFelder(4, 0) = "Stand"
        arrFelder(4, 1) = rm.getMeldung("MStand", True)
        arrFelder(5, 0) = "Erstelltvon"
        arrFelder(5, 1) = ""
        arrFelder(6, 0) = "Rechte"
        arrFelder(6, 1) = ""
        If MultiSelect Or SingleSelect Then
            arrFelder(7, 0) = "Flags"
            arrFelder(7, 1) = ""
        Else
            arrFelder(7, 0) = ""
            arrFelder(7, 1) = ""
        End If

        dtFirmen = clsConverter.getDataTableFromList(DatenQuelle, arrFelder)


        ' "title" has an empty caption, so it never becomes a visible column. Its text is used as
        ' the tooltip through cc.TitleField.
        Dcol = New DataColumn("title", Type.GetType("System.String"))
        Dcol.Caption = ""
        dtFirmen.Columns.Add(Dcol)

        If MultiSelect Or SingleSelect Then
            Dcol = New DataColumn("Auswahl", GetType(String))
            Dcol.Caption = ""
            dtFirmen.Columns.Add(Dcol)
        End If

        Dim dUser As DataRow


        For Each dUser In dtFirmen.Rows
            ' A missing requirement count is shown as 0.
            dUser("AnzAnforderungen") = clsConverter.nz(dUser("AnzAnforderungen"), 0)
            dUser("title") = rm.getMeldung("MErstelltVon", True) & ": " & clsConverter.dataToString(dUser("erstelltvon")) & vbCrLf & rm.getMeldung("MRechte", True) & ": " & rm.getMeldung(clsConverter.getRechtText(CInt(dUser("Rechte"))), True)


            sortiert = True
            If MultiSelect Then
                ' The checkbox name is "<ID>Command:4:<fiid>", which auswahlSetzen builds again to
                ' read the posted state. The radio buttons all share one name, so only one can be
                ' chosen, and each one's value carries the fiid.
                dUser("Auswahl") = "<input type=""checkbox"" name='" & ID & "Command:" & CInt(Command.cmSelect) & ":" & dUser("fiid").ToString & "' " & clsConverter.getCheckBoxZustandFromBoolean(CInt(dUser("Flags")) And DbObjectFlags.flSelect) & ">"
            ElseIf SingleSelect Then
                dUser("Auswahl") = "<input type=""radio"" name=""F"" " & clsConverter.getCheckBoxZustandFromBoolean(CInt(dUser("Flags")) And DbObjectFlags.flSelect) & " value=""" & dUser("fiid").ToString & """>"
            End If
        Next

        ' Only the first word of the stored expression is checked, for example "Ort" in "Ort
        ' desc". If no column has that name, sorting falls back to FirmaAbteilung.
        Dim sortierung As String = sm.FirmenListe.Sortierung
        If IsNothing(dtFirmen.Columns(sortierung.Split(CType(" ", Char)).GetValue(0).ToString)) Then
            sm.FirmenListe.Sortierung = arrFelder(1, 0)
        End If


        dtFirmen.DefaultView.Sort = sm.FirmenListe.Sortierung

        ' Without single selection, the count links to the requirements page and the company name
        ' links to the company page. With single selection, both fields get captions instead, so
        ' the loop below shows them as plain bound columns.
        If Not SingleSelect Then
            Dim hc As New HyperLinkColumn
            hc.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            hc.DataNavigateUrlField = "Fiid"

            hc.DataTextField = "AnzAnforderungen"
            hc.HeaderStyle.Width = Unit.Percentage(10)
            hc.DataTextFormatString = "# {0} #"

            ' Each header is a link that sends cmSort with the field name. getSortBild adds the
            ' marker for the current order.
            hc.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort) & ":" & hc.DataTextField & "'>" & rm.getMeldung("MProfile", True) & getSortBild(hc.DataTextField) & "</a>"
            hc.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & CInt(Command.cmAnforderungen) & ":{0}"

            Liste.columns.Add(hc)

            Dim cc As New WAIHyperLinkColumn
            cc.ItemStyle.Wrap = True
            cc.HeaderStyle.Width = Unit.Percentage(60)
            cc.DataTextField = "FirmaAbteilung"
            cc.TitleField = "title"
            cc.DataTextFormatString = "{0}"

            cc.DataNavigateUrlField = "Fiid"
            cc.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort) & ":" & cc.DataTextField & "'>" & rm.getMeldung("MFirma", True) & getSortBild(cc.DataTextField) & "</a>"
            cc.DataNavigateUrlFormatString = myName & "?" & ID & "cmd=" & CInt(Command.cmFirma) & ":{0}"
            Liste.columns.Add(cc)
        Else
            dtFirmen.Columns("FirmaAbteilung").Caption = rm.getMeldung("MFirma", True)
            dtFirmen.Columns("AnzAnforderungen").Caption = rm.getMeldung("MAnzAnf", True)
        End If


        ' Only columns with a caption are shown. Stand is formatted as a short date.
        For Each col In dtFirmen.Columns
            If Not col.Caption = "" Then
                bc = New BoundColumn
                bc.DataField = col.ColumnName

                bc.HeaderText = "<a href='" & myName & "?" & ID & "cmd=" & CInt(Command.cmSort) & ":" & col.ColumnName & "'>" & col.Caption & getSortBild(col.ColumnName) & "</a>"

                Select Case col.ColumnName
                    Case "Stand"
                        bc.DataFormatString = clsConverter.getShortDateFormatString

                End Select

                Liste.columns.Add(bc)
            End If
        Next

        ' The selection column is inserted at index 0 so it appears first. In multi-select mode,
        ' its header is a submit button named with cmSelectAll, and go checks for that name.
        If MultiSelect Or SingleSelect Then
            bc = New BoundColumn
            If MultiSelect Then
                bc.HeaderText = "<input type=""submit"" name='" & ID & "Command:" & CInt(Command.cmSelectAll) & "' value='" & ButtonAuswahlInhalt & "'>"
            Else
                bc.HeaderText = rm.getMeldung("MAuswahl", True)
            End If

            bc.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            bc.DataField = "Auswahl"
            bc.ItemStyle.HorizontalAlign = HorizontalAlign.Center

            Liste.columns.AddAt(0, bc)
        End If

        Liste.datasource = dtFirmen
        Liste.DataBind()


    End Sub

    ''' <summary>
    ''' On postback the grid is rebuilt without changing the order. Otherwise, clicking the current
    ''' field appends " desc". For example, "Ort" becomes "Ort desc". Clicking Ort again compares
    ''' "Ort" with "Ort desc", finds them unequal, and resets the order to "Ort" ascending.
    ''' </summary>
    Private Sub sortieren(ByVal Sortierung As String)
        If IsPostBack Then
            getDaten()
            Exit Sub
        Else


            Dim i As Integer
            If Not Sortierung = "" Then ' anders sortieren

                ' gleiche Sortierung vorhanden - dann invertieren
                i = Sortierung.CompareTo(sm.FirmenListe.Sortierung)

                If i = 0 Then
                    sm.FirmenListe.Sortierung &= " desc"
                Else
                    sm.FirmenListe.Sortierung = Sortierung
                End If
            End If

            ' On suche.aspx the page redirects to itself with a changing value and jumps to the
            ' "ergebnisse" anchor. Other pages rebuild the grid in place.
            If myName = "suche.aspx" Then
                Response.Redirect(myName & "?go=" & Now.GetHashCode.ToString & "&#ergebnisse")
            Else
                getDaten()
            End If

        End If

    End Sub

    Private Sub doCommand(ByVal Cmd() As String)
        ' Depending on the command, Cmd(1) is a company id or a column name.
        Select Case CType(Cmd(0), Integer)

            Case CType(Command.cmFirma, Integer)
                goToFirma(CType(Cmd(1), Integer))

            Case CInt(Command.cmAnforderungen)
                goToAnforderungen(CType(Cmd(1), Integer))

            Case CInt(Command.cmSort)
                sortieren(Cmd(1))

        End Select
    End Sub

    ''' <summary>
    ''' These numbers are written into links and field names, and go and auswahlSetzen parse them
    ''' back. Changing a value changes what the rendered HTML sends.
    ''' </summary>
    Private Enum Command
        cmFirma = 1
        cmAnforderungen = 2
        cmSort = 3
        cmSelect = 4
        cmSelectAll = 5
    End Enum

    Private Sub goToAnforderungen(ByVal Id As Integer)

        ' The entry is looked up by the fiid from the link before the redirect.
        sm.FirmenListe.SelectedItem = CType(DatenQuelle.item(Id), clsFirma)

        Response.Redirect("../anforderungen/anforderungenListe.aspx")
    End Sub

    Private Sub goToFirma(ByVal Id As Integer)
        ' A negative id, as sent by btnNeueFirma, creates a new company for the current user
        ' instead of looking one up.
        If Id < 0 Then
            sm.FirmenListe.SelectedItem = New clsFirma(sm.Benutzer)
        Else
            sm.FirmenListe.SelectedItem = CType(DatenQuelle.item(Id), clsFirma)
        End If
        Response.Redirect("../firmen/firma.aspx")
    End Sub

    Private Function getSortBild(ByVal Feld As String) As String
        Return clsUtilites.getSortBild(sm.FirmenListe.Sortierung, Feld)
    End Function

    Private Sub alleWaehlen()
        DatenQuelle.alleWaehlen()
        getDaten()
    End Sub

    ''' <summary>
    ''' In multi-select mode, each company's select flag is set from the posted state of its own
    ''' checkbox. In single-select mode, only the company whose ID equals the posted radio value is
    ''' flagged, and its ID is also stored as SelectedID. Every other company is cleared.
    ''' </summary>
    Private Sub auswahlSetzen()
        Dim prefix As String = ID & "Command:"
        Dim Firma As clsFirma
        For Each Firma In DatenQuelle.GetValueList


            If MultiSelect Then
                Firma(DbObjectFlags.flSelect) = clsConverter.getBooleanFromCheckBoxZustand(Request.Params(prefix & CInt(Command.cmSelect) & ":" & CInt(Firma.ID)))


            ElseIf SingleSelect Then

                If CInt(Request("f")) = Firma.ID Then
                    Firma(DbObjectFlags.flSelect) = True
                    sm.FirmenListe.SelectedID = Firma.ID
                Else
                    Firma(DbObjectFlags.flSelect) = False
                End If
            End If
        Next
    End Sub

    Private Sub btnNeueFirma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeueFirma.Click
        goToFirma(-1)
    End Sub

    Private Sub Formatierungen()
        ' Sets the table, header and alternating row styles through CSS classes.
        Liste.CssClass = "daten" : Liste.HeaderStyle.CssClass = "titel" : Liste.ItemStyle.CssClass = "high" : Liste.AlternatingItemStyle.CssClass = "low"
    End Sub
End Class
