Imports System.Web.UI.WebControls

Public Class listebenutzer
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den ASP.NET Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents dgBenutzerListe As waiGrid
    Protected WithEvents btnNeuerBenutzer As System.Web.UI.WebControls.Button
    Protected WithEvents Lan__ListeDerBenutzer As System.Web.UI.HtmlControls.HtmlGenericControl

    'HINWEIS: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Sie kann mit dem Web Form-Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It checks the user and works out the sort order from the query
    ''' string. On a first, non-postback request it also loads the user list, builds the grid and
    ''' binds it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put your code here
        sm.validateMe(Me)
        ' Only administrators may see the list, and everyone else is sent to the login page.
        If Not (sm.Benutzer.Admin) Then
            Response.Redirect("login.aspx")
        End If

        ' The sort parameter comes from the header links built in SpaltenErzeugen, and without one
        ' the list falls back to ascending by BenutzerID.
        If Request("sortierung") <> "" Then
            sm.BenutzerListe.Sortierung = getSortierung(Request("sortierung"))
        Else
            sm.BenutzerListe.Sortierung = "BenutzerID"
        End If

        If Not (IsPostBack) Then
            ' The list is read from the database only on a first request and kept in
            ' sm.BenutzerListe, so postbacks do not query again.
            sm.BenutzerListe.ListeBenutzer = sm.Benutzer.DB.getBenutzerListe()

        End If
        If Not (Page.IsPostBack) Then
            ' Columns are added in code, so they are created once here together with the first
            ' binding.
            SpaltenErzeugen()
            Dim oTable As DataTable
            oTable = sm.BenutzerListe.ListeBenutzer
            ' The grid binds through the table's DefaultView, so this sort string, such as "zuname
            ' desc", sets the row order.
            oTable.DefaultView.Sort = sm.BenutzerListe.Sortierung

            dgBenutzerListe.ItemStyle.CssClass = "high"
            dgBenutzerListe.AlternatingItemStyle.CssClass = "low"
            dgBenutzerListe.HeaderStyle.CssClass = "low"

            dgBenutzerListe.datasource = oTable
            dgBenutzerListe.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Adds four columns to the grid. Each header is a link that reloads the page with its sort
    ''' key, followed by the string getSortBild returns for that field.
    ''' </summary>
    Private Sub SpaltenErzeugen()
        Dim oColumn As System.Web.UI.WebControls.BoundColumn
        Dim oLinkColumn As HyperLinkColumn
        Dim Space As String

        Space = ""

        oLinkColumn = New HyperLinkColumn
        oLinkColumn.HeaderStyle.Font.Bold = True
        ' Set before the header text is built, so getSortBild receives "BenutzerID" for this
        ' column.
        oLinkColumn.DataTextField = "BenutzerID"

        oLinkColumn.HeaderText = Space & "<a href='benutzerliste.aspx?sortierung=benutzerid'>" & rm.getMeldung("MBenutzerID") & getSortBild(oLinkColumn.DataTextField) & "</a>"

        ' The ID cell links to benutzer.aspx with the row's bid value in place of {0}.
        oLinkColumn.DataNavigateUrlField = "bid"
        oLinkColumn.DataTextField = "BenutzerID"
        oLinkColumn.DataTextFormatString = "{0}"
        oLinkColumn.DataNavigateUrlFormatString = "benutzer.aspx?bid={0}"
        dgBenutzerListe.columns.Add(oLinkColumn)

        oColumn = New BoundColumn
        oColumn.HeaderStyle.Font.Bold = True
        oColumn.DataField = "Vorname"
        oColumn.HeaderText = Space & "<a href='benutzerliste.aspx?sortierung=vorname'>" & rm.getMeldung("MVorname") & getSortBild(oColumn.DataField) & "</a>"
        dgBenutzerListe.columns.Add(oColumn)

        oColumn = New BoundColumn
        oColumn.HeaderStyle.Font.Bold = True
        oColumn.DataField = "Zuname"
        oColumn.HeaderText = Space & "<a href='benutzerliste.aspx?sortierung=zuname'>" & rm.getMeldung("MZuname") & getSortBild(oColumn.DataField) & "</a>"
        dgBenutzerListe.columns.Add(oColumn)

        oColumn = New BoundColumn
        oColumn.HeaderStyle.Font.Bold = True
        oColumn.DataField = "letzterLogin"
        oColumn.HeaderText = Space & "<a href='benutzerliste.aspx?sortierung=letzterlogin'>" & rm.getMeldung("MLetzterLogin") & getSortBild(oColumn.DataField) & "</a>"
        dgBenutzerListe.columns.Add(oColumn)
    End Sub

    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNeuerBenutzer.Click
        ' An ID of -1 asks the detail page for a new user instead of an existing one.
        sm.BenutzerListe.SelectedID = -1
        Response.Clear()
        Response.Redirect("benutzer.aspx?bid=-1")
    End Sub

    Private Function getSortBild(ByVal Feld As String) As String
        Return Hilfsklassen.clsUtilites.getSortBild(sm.BenutzerListe.Sortierung, Feld)
    End Function

    ''' <summary>
    ''' Toggles direction against the current value of sm.BenutzerListe.Sortierung, compared
    ''' case-insensitively. If it is "vorname", a click on vorname gives "vorname desc". If it is
    ''' "vorname desc", the strings differ, so the result is plain "vorname" again.
    ''' </summary>
    Private Function getSortierung(ByVal Sortierung As String) As String
        If Sortierung <> "" Then
            Select Case Sortierung.ToUpper.CompareTo(sm.BenutzerListe.Sortierung.ToUpper)
                Case 0
                    Return Sortierung & " desc"
                Case Else
                    Return Sortierung
            End Select
        End If
    End Function
End Class
