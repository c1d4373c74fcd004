' Shows administrators the logged-in sessions held in the application-wide Sessions table and lets
' them sort the list, log other sessions out, switch double login on or off and compact an Access
' database. Every request passes through Page_Load, which checks the admin flag and may apply a
' sort command from the query string. Display is then built by setAnzeige and getDaten, either in
' Page_Load or at the end of the click handlers. All reads and writes of the shared table happen
' between Application.Lock and UnLock, because other sessions use the same table.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports nornetia.Datenbank
Imports nornetia.Hilfsklassen

Public Class benutzerSession
    Inherits clsMeltenorPage

#Region " Vom Webforms-Designer generierter Code "

    'Hinweis: Die folgende Platzhalterdeklaration ist für den Web Form-Designer erforderlich.
    'Entfernen oder verschieben Sie sie nicht.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Initialisieren Sie Ihre Seite.
        InitializeComponent()
    End Sub

#End Region
#Region " Private Member "
    ''' <summary>
    ''' Wrapper around the Application object; it holds the shared Sessions table and the
    ''' DoppelteAnmeldung flag.
    ''' </summary>
    Private am As Hilfsklassen.clsApplicationMan
    ''' <summary>
    ''' Numbers that travel in request keys: 1 comes from sort links in the column headers, and 2
    ''' comes from the checkbox names used to log out sessions.
    ''' </summary>
    Private Enum Command
        cmSort = 1
        cmDrop = 2
    End Enum
#End Region
#Region " Private Methoden "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me) 'diese Zeile nach der Seitendeklaration einsetzen
        am = New Hilfsklassen.clsApplicationMan(Application)
        ' Non-admins get an invisible page and no further processing.
        If sm.Benutzer.Admin = False Then
            Me.Visible = False
            Exit Sub
        End If
        lblMeldung.Visible = False
        Liste.CssClass = "daten"
        Liste.HeaderStyle.CssClass = "titel"
        Liste.ItemStyle.CssClass = "high"
        Liste.AlternatingItemStyle.CssClass = "low"

        Dim cmd As String = Request("cmd")
        If Not cmd = "" Then
            ' A header link sends, for example, "1:Benutzer", which splits into {"1", "Benutzer"}.
            Dim pCmd() As String = cmd.Split(":".ToCharArray)
            doCommand(pCmd)
        End If
        ' Those two click handlers call setAnzeige themselves after changing state, so building
        ' here as well would add the columns twice and show stale data.
        If Request("btnDoppelteAnmeldung") = "" And _
            Request("btnBenutzerAbmelden") = "" Then
            setAnzeige()
        End If
        ' Database compaction is offered only for the Access adapter.
        If TypeOf sm.Benutzer.DB Is clsDBAdapterAccess2002 Then
            pnlDatenbankverwaltung.Visible = True
        End If
    End Sub
    Private Sub setAnzeige()
        If am.DoppelteAnmeldung Then
            lblDoppelteAnmeldung.ForeColor = Drawing.Color.Red
            lblDoppelteAnmeldung.Text = rm.getMeldung("MDoppelteAnmeldungIstErlaubt", True)
        Else
            lblDoppelteAnmeldung.Text = rm.getMeldung("MDoppelteAnmeldungIstNichtErlaubt", True)
        End If
        getDaten()
    End Sub
    Private Sub getDaten()
        ' Each row pairs a DataTable column with its translated header; an empty header gives a
        ' column without a sort link, as for the checkbox column "html".
        Dim spalten(,) As String = {{"Benutzer", rm.getMeldung("MBenutzer", True)}, _
                                    {"BenutzerId", rm.getMeldung("MBenutzerID", True)}, _
                                    {"IP", "IP"}, _
                                    {"Hostname", "Host"}, _
                                    {"Sessionstart", rm.getMeldung("MSessionstart", True)}, _
                                    {"LetzterZugriff", rm.getMeldung("MLetzterZugriff", True)}, _
                                    {"html", ""}}


        ' Only the first word of the stored sort is checked, so "LetzterZugriff desc" is checked
        ' as "LetzterZugriff"; an unknown column falls back to sorting by user.
        If IsNothing(am.Sessions.Columns(sm.SessionsSortierung.Split(" ".ToCharArray).GetValue(0).ToString)) Then
            sm.SessionsSortierung = spalten(0, 0)
        End If
        Try
            am._Application.Lock()
            am.Sessions.DefaultView.RowFilter = "Anmeldung=1"
            am.Sessions.DefaultView.Sort = sm.SessionsSortierung

            ' The admin's own session cannot be logged out, so the button only appears when at
            ' least one other session is logged in.
            btnBenutzerAbmelden.Visible = am.Sessions.DefaultView.Count > 1
            Dim row As DataRow

            For Each row In am.Sessions.Rows
                ' Builds a checkbox named, for example, "cmd:2:<SessionID>"; btnUserAbmelden_Click
                ' reads these names back.
                row("html") = "<input type='checkbox' name='cmd:" & CInt(Command.cmDrop) & ":" & row("SessionID").ToString & "'"
                ' The current session's box is disabled, so it is never posted.
                If row("SessionID").ToString = Session.SessionID Then row("html") &= " disabled "
                row("html") &= ">"
            Next

            Dim i As Integer
            Dim Spalte As BoundColumn
            For i = 0 To spalten.GetUpperBound(0)
                Spalte = New BoundColumn
                Spalte.DataField = spalten(i, 0)
                Spalte.ItemStyle.Wrap = False
                If Not spalten(i, 1) = "" Then
                    ' The link reloads the page with cmd=1:<column>, which sortieren uses to set
                    ' or reverse the order.
                    Spalte.HeaderText = "<a href='" & myName & "?cmd=" & CInt(Command.cmSort) & ":" & Spalte.DataField & "'>" & spalten(i, 1) & getSortBild(Spalte.DataField) & "</a>"
                End If
                Liste.columns.Add(Spalte)
            Next
            Liste.datasource = am.Sessions
            Liste.DataBind()
        Finally
            am._Application.UnLock()
        End Try

    End Sub
    Private Sub doCommand(ByVal Cmd() As String)
        ' Only sorting is handled here; logging out (cmDrop) goes through the button handler.
        Select Case CType(CInt(Cmd(0)), Command)
            Case Command.cmSort
                sortieren(Cmd(1))

        End Select
    End Sub
    Private Sub sortieren(ByVal Sortierung As String)
        ' Clicking the current column appends " desc". For example, "Benutzer" becomes "Benutzer
        ' desc". Clicking again no longer matches, so the sort goes back to "Benutzer" ascending.
        If Not Sortierung = "" Then
            Dim intCompare As Integer
            intCompare = Sortierung.CompareTo(sm.SessionsSortierung)
            If intCompare = 0 Then
                sm.SessionsSortierung &= " desc"
            Else
                sm.SessionsSortierung = Sortierung
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the arrow for the column whose name equals the stored sort, ascending for an exact
    ''' match and descending for "&lt;Feld&gt; desc"; other columns get an empty string.
    ''' </summary>
    Private Function getSortBild(ByVal Feld As String) As String
        If sm.SessionsSortierung.CompareTo(Feld) = 0 Then
            Return "&nbsp;<img src='../../bilder/sortAsc.gif' border='0' alt='asc'>"
        ElseIf sm.SessionsSortierung.CompareTo(Feld & " desc") = 0 Then
            Return "&nbsp;<img src='../../bilder/sortDesc.gif' border='0' alt='desc'>"
        Else
            Return ""
        End If
    End Function
#End Region
#Region " EventHandles "
    Private Sub btnUserAbmelden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBenutzerAbmelden.Click
        If sm.Benutzer.Admin = False Then Exit Sub
        Dim row As DataRow
        Try
            am._Application.Lock()
            am.Sessions.DefaultView.RowFilter = "Anmeldung=1"
            ' Every row is visited. A session is marked only when its checkbox was posted, and the
            ' admin's own session is always skipped.
            For Each row In am.Sessions.Rows
                With row
                    If Not Request("cmd:" & CInt(Command.cmDrop) & ":" & .Item("SessionID").ToString) = "" Then
                        If .Item("SessionID").ToString <> Session.SessionID Then
                            ' -1 instead of 1 drops the row from the Anmeldung=1 view.
                            .Item("Anmeldung") = -1
                        End If
                    End If
                End With
            Next
        Finally
            am._Application.UnLock()
        End Try
        setAnzeige()
    End Sub

    Private Sub btnDoppelteAnmeldung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoppelteAnmeldung.Click
        If sm.Benutzer.Admin = False Then Exit Sub
        Dim row As DataRow
        Try
            Application.Lock()
            ' Toggles the setting in the database and in application state. Turning it off marks
            ' every other session with -1, whoever it belongs to.
            If am.DoppelteAnmeldung = True Then
                sm.Benutzer.DB.DoppelteAnmeldung = False
                am.DoppelteAnmeldung = False
                For Each row In am.Sessions.Rows
                    With row
                        If .Item("SessionID").ToString <> Session.SessionID Then
                            .Item("Anmeldung") = -1
                        End If
                    End With
                Next
            Else
                sm.Benutzer.DB.DoppelteAnmeldung = True
                am.DoppelteAnmeldung = True
            End If
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
            lblMeldung.Visible = True
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
            lblMeldung.Visible = True
        Finally
            Application.UnLock()
            ' Runs on success and on failure, so the display always reflects the current state.
            setAnzeige()
        End Try
    End Sub

    Private Sub btnAnzeigeAktualisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnzeigeAktualisieren.Click

    End Sub

    Private Sub btnKomprimieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKomprimieren.Click
        If sm.Benutzer.Admin = False Then Exit Sub
        If TypeOf sm.Benutzer.DB Is clsDBAdapterAccess2002 Then
            Try
                am._Application.Lock()
                am.Sessions.DefaultView.RowFilter = "Anmeldung=1"
                ' Compaction is refused while any session other than the admin's is logged in; the
                ' thrown key "FMEsGibtBenutzer" is translated in the catch block below.
                If am.Sessions.DefaultView.Count > 1 Then
                    Throw New clsMeltenorException("FMEsGibtBenutzer")
                Else
                    CType(sm.Benutzer.DB, clsDBAdapterAccess2002).komprimieren()
                    lblMeldung.Text = rm.getMeldung("MDBWurdeKomprimiert", True)
                End If
            Catch ex As clsMeltenorException
                lblMeldung.Text = rm.getMeldung(ex)
            Catch ex As Exception
                lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
            Finally
                am._Application.UnLock()
                lblMeldung.Visible = True
            End Try
        End If
    End Sub
#End Region

End Class
