' Renders a DataTable as a plain HTML table with column-scoped header cells, instead of using a
' DataGrid's own rendering. Render opens the table, then Ueberschriften writes one header row and
' Zeilen one row per record of the table's DefaultView. Both methods walk the same columns
' collection. Callers fill columns with BoundColumn, HyperLinkColumn or WAIHyperLinkColumn objects
' and set datasource before the page renders. Columns of any other type get empty cells.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen

Public MustInherit Class waiGrid
    Inherits System.Web.UI.UserControl

#Region " Vom Web Form-Designer generierter Code "

    'Der Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'HINWEIS: Die folgende Prozedurdeklaration ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten mit dem Web Form-Designer ist möglich.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode wird vom Web Form-Designer benötigt.
        'Sie kann mit dem Code-Editor geändert werden.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Der zum Initialisieren der Seite erforderliche Benutzercode
    End Sub

    ''' <summary>
    ''' Of these style objects only CssClass is read: ItemStyle for odd data rows,
    ''' AlternatingItemStyle for even ones, HeaderStyle for the header row.
    ''' </summary>
    Public Property ItemStyle() As TableItemStyle = New TableItemStyle
    Public Property AlternatingItemStyle() As TableItemStyle = New TableItemStyle
    Public Property CssClass As String
    Public Property HeaderStyle As TableItemStyle = New TableItemStyle
    Public Property summary As String
    ''' <summary>
    ''' Rows are read through DefaultView, so its sort and row filter decide row order and which
    ''' rows appear; with Nothing only the header row is written.
    ''' </summary>
    Public Property datasource As DataTable

    ''' <summary>
    ''' Overrides the user control's normal rendering without calling the base, so child controls
    ''' from the .ascx markup are not written.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.WriteBeginTag("table")
        writer.WriteAttribute("summary", summary)
        writer.WriteAttribute("class", CssClass)
        writer.WriteAttribute("border", "1")
        writer.WriteAttribute("cellspacing", "0")
        writer.WriteAttribute("rules", "all")

        ' WriteBeginTag leaves the tag open for attributes, so the closing bracket must be written
        ' separately; the same pattern is used for every tag below.
        writer.Write(HtmlTextWriter.TagRightChar)
        writer.WriteLine()

        Ueberschriften(writer)
        Zeilen(writer)

        writer.WriteEndTag("table")
    End Sub

    ''' <summary>
    ''' A DataGridColumnCollection needs an owner grid; this grid exists only for that and is never
    ''' rendered.
    ''' </summary>
    Private referenceGrid As New DataGrid ' ...only used as reference for columns
    ''' <summary>
    ''' Holds the columns in the order they are added, which is the order of the output cells.
    ''' </summary>
    Private columnList As New ArrayList
    Public columns As DataGridColumnCollection = New DataGridColumnCollection(referenceGrid, columnList)

    Private Sub Ueberschriften(ByVal writer As HtmlTextWriter)
        writer.Indent += 1

        writer.WriteBeginTag("tr")
        writer.WriteAttribute("class", HeaderStyle.CssClass)
        writer.Write(HtmlTextWriter.TagRightChar)
        writer.WriteLine()

        writer.Indent += 1

        For Each aColumn As DataGridColumn In columns

            writer.WriteBeginTag("th")
            ' Header alignment follows the column's ItemStyle, not its HeaderStyle, so headers
            ' line up with their data; an unset alignment becomes left here but is left out in
            ' data cells.
            If aColumn.ItemStyle.HorizontalAlign <> HorizontalAlign.NotSet Then
                writer.WriteAttribute("align", aColumn.ItemStyle.HorizontalAlign.ToString)
            Else
                writer.WriteAttribute("align", "left")
            End If
            ' Wrap defaults to True, so nowrap appears only where a column turns wrapping off.
            If aColumn.HeaderStyle.Wrap = False Then writer.WriteAttribute("nowrap", "nowrap")
            If Not aColumn.HeaderStyle.Width.IsEmpty Then writer.WriteAttribute("width", aColumn.HeaderStyle.Width.ToString)
            writer.WriteAttribute("scope", "col")
            writer.Write(HtmlTextWriter.TagRightChar)
            writer.Write(aColumn.HeaderText)
            writer.WriteEndTag("th")
            writer.WriteLine()
        Next


        writer.Indent -= 1

        writer.WriteEndTag("tr")
        writer.WriteLine()

        writer.Indent -= 1
    End Sub

    Private Sub Zeilen(ByVal writer As HtmlTextWriter)
        ' Counts rows from 1 so the first row is odd: rows 1 and 3 get ItemStyle, row 2 gets
        ' AlternatingItemStyle.
        Dim iZaehler As Integer = 0
        Dim nr As Integer
        Dim Aktuell As DataRowView ' Aktuelle Zeile.
        Dim strDatenausgabe As String
        Dim strLinktext, strLink As String
        Dim Link As HyperLinkColumn
        Dim bounduntagLink As BoundColumn

        writer.Indent += 1

        If datasource Is Nothing Then Exit Sub

        For nr = 0 To datasource.DefaultView.Count - 1

            Aktuell = datasource.DefaultView(nr)
            iZaehler += 1

            writer.WriteBeginTag("tr")
            If iZaehler Mod 2 = 1 Then ' Ungerade
                writer.WriteAttribute("class", ItemStyle.CssClass)
            Else
                writer.WriteAttribute("class", AlternatingItemStyle.CssClass)
            End If
            writer.Write(HtmlTextWriter.TagRightChar)
            writer.WriteLine()

            writer.Indent += 1

            For Each aColumn As DataGridColumn In columns
                writer.WriteBeginTag("td")
                If aColumn.ItemStyle.HorizontalAlign <> HorizontalAlign.NotSet Then
                    writer.WriteAttribute("align", aColumn.ItemStyle.HorizontalAlign.ToString)
                End If
                If aColumn.ItemStyle.Wrap = False Then writer.WriteAttribute("nowrap", "nowrap")
                ' A column that is neither bound nor a hyperlink falls through both branches and
                ' yields an empty cell.
                writer.Write(HtmlTextWriter.TagRightChar)

                If TypeOf aColumn Is BoundColumn Then
                    bounduntagLink = CType(aColumn, BoundColumn)
                    ' A format string such as "{0:d}" is applied to the field value. The value is
                    ' written as given, as a DataGrid BoundColumn does: callers put markup into
                    ' bound columns (checkboxes, radios, links) and encode texts themselves.
                    If bounduntagLink.DataFormatString <> "" Then
                        ' For example "{0:N2}" with the value 1234.5 gives "1,234.50" under an
                        ' English culture, since String.Format uses the current culture.
                        strDatenausgabe = String.Format(bounduntagLink.DataFormatString, Aktuell(bounduntagLink.DataField))
                    Else
                        strDatenausgabe = clsConverter.dataToString(clsConverter.nz(Aktuell(bounduntagLink.DataField), ""))
                    End If
                    writer.Write(strDatenausgabe)
                ElseIf TypeOf aColumn Is HyperLinkColumn Or TypeOf aColumn Is WAIHyperLinkColumn Then

                    Link = CType(aColumn, HyperLinkColumn)
                    ' A fixed Text takes priority over DataTextField and is written as given. Field
                    ' texts are written as given too: the lists' tables (getDataTableFromList) hold
                    ' them HTML-encoded already.
                    If Link.Text <> "" Then
                        strLinktext = Link.Text
                    Else
                        If Link.DataTextFormatString <> "" Then
                            strLinktext = String.Format(Link.DataTextFormatString, Aktuell(Link.DataTextField))
                        Else
                            strLinktext = clsConverter.dataToString(clsConverter.nz(Aktuell(Link.DataTextField), ""))
                        End If
                    End If

                    ' Without DataNavigateUrlField the text is written with no anchor; the
                    ' column's NavigateUrl property is not read anywhere.
                    If Link.DataNavigateUrlField <> "" Then
                        If Link.DataNavigateUrlFormatString <> "" Then
                            ' For example "details.aspx?id={0}" with a field value of 42 gives
                            ' "details.aspx?id=42".
                            strLink = String.Format(Link.DataNavigateUrlFormatString, Aktuell(Link.DataNavigateUrlField))
                        Else
                            strLink = clsConverter.dataToString(clsConverter.nz(Aktuell(Link.DataNavigateUrlField), ""))
                        End If
                        writer.WriteBeginTag("A")
                        ' The True argument HTML-encodes the URL, unlike the link text, which is
                        ' written as given.
                        writer.WriteAttribute("href", strLink, True)
                        If TypeOf aColumn Is WAIHyperLinkColumn Then
                            ' A TitleField of Nothing omits the title attribute; a set name must
                            ' be a column of the data table for the row lookup to succeed.
                            If Not (CType(aColumn, WAIHyperLinkColumn).TitleField Is Nothing) Then
                                writer.WriteAttribute("title", clsConverter.dataToString(Aktuell(CType(aColumn, WAIHyperLinkColumn).TitleField)), True)
                            End If
                        End If
                        writer.Write(HtmlTextWriter.TagRightChar)
                        writer.Write(strLinktext)
                        writer.WriteEndTag("a")
                    Else
                        writer.Write(strLinktext)
                    End If
                End If

                writer.WriteEndTag("td")
                writer.WriteLine()
            Next

            ' Indent changes only affect how output lines are indented, not the table structure.
            writer.Indent -= 1

            writer.WriteEndTag("tr")
            writer.WriteLine()
        Next


        writer.Indent -= 1
    End Sub
End Class
