' Confirms and carries out the deletion of stored comparisons, either a single comparison or every
' selected one. Page_Load picks the mode from the page name in the referer kept in the session. A
' referer from vergleichMerkmale.aspx means a single delete of the list's selected item, and any
' other page means a list delete, shown as a table of the entries to remove. btnJa_Click then runs
' deleteListe or deleteEinzeln according to the mode Page_Load set on the same request. Both paths
' remove the entry from the folder management when present, delete it in the database only when
' its state is unchanged or modified, and drop it from the session list.
Option Strict On
Option Explicit On 

Imports System.Web.UI.WebControls
Imports System.Drawing
Imports nornetia.Hilfsklassen

Public Class vergleichLoeschen
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für die Unterstützung des Web Form Designers erforderlich.
        '         Das Bearbeiten mit dem Code-Editor ist hier nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the comparison currently being handled. getVergleicheNamen uses it as its loop
    ''' variable, so after that call it refers to the last list entry, and both delete methods
    ''' overwrite it.
    ''' </summary>
    Private ver As Profile.clsVergleich
    ''' <summary>
    ''' Starts False on each request, because every request gets a new page object. Page_Load sets
    ''' it before the button click events run, so btnJa_Click sees the mode of the current request.
    ''' </summary>
    Private bMultiDelete As Boolean = False

    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnNein As System.Web.UI.WebControls.Button
    Protected WithEvents btnListeVergleiche As System.Web.UI.WebControls.Button
    Protected WithEvents pnlLoeschen As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlVergleichNamen As System.Web.UI.WebControls.Panel
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__VergleichLoeschentext As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__MenueNavigation As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__VergleichLoeschen As System.Web.UI.HtmlControls.HtmlGenericControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        sm.validateMe(Me)
        ' The referer is saved only on the first request, because on postbacks it would name this
        ' page itself. btnNein_Click and the mode check below both rely on the saved value.
        If Not IsPostBack Then
            ' Referenz auf die Listeseite binden
            sm.referer = Request.ServerVariables("HTTP_REFERER")
            Lan__MenueNavigation.Visible = False
            pnlLoeschen.Visible = True
        End If

        Dim seitenName As String = clsUtilites.extractSeiteName(sm.referer)

        If seitenName = "vergleichMerkmale.aspx" Then
            ' Delete von der Seite vergleichMerkmale.aspx aufgerufen
            pnlVergleichNamen.Visible = False
        Else
            'Für DeleteListe
            bMultiDelete = True
            Lan__VergleichLoeschentext.Visible = True
            ' The table is rebuilt and added on every request, postbacks included, because ASP.NET
            ' does not restore controls that were added in code.
            Dim t As Table = getVergleicheNamen()
            ' When no entry is both selected and deletable, the confirmation panel is hidden so
            ' nothing can be confirmed, and a message and the navigation are shown instead.
            If t.Rows.Count < 1 Then
                lblMeldung.Text = rm.getMeldung("FMKeinAuswahl", True)
                Lan__MenueNavigation.Visible = True
                Lan__VergleichLoeschentext.Visible = False
                pnlLoeschen.Visible = False
            Else
                pnlVergleichNamen.Visible = True
                pnlVergleichNamen.Controls.Add(t)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one row for each list entry that is selected and may be deleted, in the list's own
    ''' order. Each row has three cells: the short date of Stand in brackets followed by the left
    ''' display text, the separator "&lt;=&gt;", and the right display text. Display texts pass
    ''' through clsConverter.strToHTML because Label.Text is written unencoded. Returns an empty
    ''' table when no entry qualifies.
    ''' </summary>
    Function getVergleicheNamen() As Table
        Dim tbl As New Table
        Dim thisRow As TableRow
        Dim thisCell As TableCell
        Dim thisLbl As Label

        For Each ver In sm.VergleichListe.Liste.GetValueList
            If ver.Flag(DbObjectFlags.flSelect) AndAlso ver.RechtLoeschen Then

                thisRow = New TableRow

                thisCell = New TableCell
                thisLbl = New Label
                thisLbl.CssClass = "ctextlabel"
                thisLbl.ForeColor = Color.Red
                thisLbl.Text = "[" & ver.Stand.ToShortDateString & "] " & clsConverter.strToHTML(ver.LAnzeige)
                thisCell.Controls.Add(thisLbl)

                thisRow.Cells.Add(thisCell)

                thisCell = New TableCell
                thisLbl = New Label
                thisLbl.CssClass = "ctextlabel"
                thisLbl.ForeColor = Color.Red
                thisLbl.Text = "<=>"
                thisCell.Controls.Add(thisLbl)
                thisRow.Cells.Add(thisCell)

                thisCell = New TableCell
                thisLbl = New Label
                thisLbl.CssClass = "ctextlabel"
                thisLbl.ForeColor = Color.Red
                thisLbl.Text = clsConverter.strToHTML(ver.RAnzeige)
                thisCell.Controls.Add(thisLbl)
                thisRow.Cells.Add(thisCell)

                tbl.Rows.Add(thisRow)
            End If
        Next
        Return tbl
    End Function

    Private Sub btnNein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNein.Click
        ' Returns to the page saved on the first request, not to this page's own postback.
        Response.Redirect(sm.referer)
    End Sub

    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        If bMultiDelete Then
            deleteListe()
        Else
            deleteEinzeln()
        End If

    End Sub


    Private Sub deleteListe()
        Dim i As Integer = 0
        Dim b As Boolean = False
        ' Walks the list by index and reads Count anew on each pass. Each removal shifts later
        ' entries down, so i is decremented to read the shifted entry next. For example, with
        ' three entries and the one at index 0 deleted, i goes to -1 and then 0, which now holds
        ' the former second entry.
        Do
            ver = sm.VergleichListe.Liste.GetByIndex(i)
            If ver.Flag(DbObjectFlags.flSelect) AndAlso ver.RechtLoeschen Then
                If sm.Ordnerverwaltung IsNot Nothing Then sm.Ordnerverwaltung.Ordnerverwaltung.deleteObjekt(ver.ID)
                Try
                    ' Entries in any other state are only dropped from the list, not deleted in
                    ' the database.
                    Select Case ver.State
                        Case clsBaseDbObject.ObjectState.osNotModified, clsBaseDbObject.ObjectState.osModified
                            sm.Benutzer.DB.delete(ver)
                    End Select
                    ver.Flag(DbObjectFlags.flSelect) = False
                    sm.VergleichListe.Liste.RemoveAt(i)
                    i = i - 1
                    b = True
                Catch ex As clsMeltenorException
                    b = False
                    lblMeldung.Text = rm.getMeldung(ex)
                    Exit Do
                Catch ex As Exception
                    b = False
                    lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
                    Exit Do
                End Try
            End If
            i = i + 1
        Loop Until i >= sm.VergleichListe.Liste.Count

        ' b is false when nothing was deleted or an exception stopped the loop. In that case
        ' the table is replaced to show the entries that remain.
        If b Then
            pnlLoeschen.Visible = False
            Lan__VergleichLoeschentext.Visible = False
            pnlVergleichNamen.Visible = False
            lblMeldung.Text = rm.getMeldung("MVergleicheWurdenGeloescht", True)
            Lan__MenueNavigation.Visible = True
        Else
            ' Replaces the panel's first control with a freshly built table, so it lists only the
            ' entries that are still selected.
            If pnlVergleichNamen.Controls.Count > 0 Then
                pnlVergleichNamen.Controls.RemoveAt(0)
            End If
            pnlVergleichNamen.Controls.Add(getVergleicheNamen)
        End If
    End Sub

    Private Sub deleteEinzeln()
        Try
            ' Uses the list's selected item rather than the selected flags, and removes the entry
            ' from the list with its ID as the key.
            ver = CType(sm.VergleichListe.SelectedItem, Profile.clsVergleich)
            ' A missing delete right is raised as clsMeltenorException so the catch below shows its
            ' message.
            If Not ver.RechtLoeschen Then
                Throw New clsMeltenorException("FMRechteverletzung")
            End If
            If sm.Ordnerverwaltung IsNot Nothing Then sm.Ordnerverwaltung.Ordnerverwaltung.deleteObjekt(ver.ID)
            Select Case ver.State
                Case clsBaseDbObject.ObjectState.osNotModified, clsBaseDbObject.ObjectState.osModified
                    sm.Benutzer.DB.delete(ver)
            End Select
            sm.VergleichListe.Liste.Remove(ver.ID)
            ' Pops one entry from sm.abbruchStack, but only after the delete and the list removal
            ' have succeeded.
            sm.abbruchStack.pop()
            Lan__VergleichLoeschentext.Visible = False
            pnlLoeschen.Visible = False
            lblMeldung.Text = rm.getMeldung("MVergleichWurdeGeloescht", True)
            Lan__MenueNavigation.Visible = True
        Catch ex As clsMeltenorException
            ' On any failure the confirmation panel stays visible with the message, and the
            ' navigation stays hidden.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = ex.Message
        End Try
    End Sub

    Private Sub btnListeVergleiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListeVergleiche.Click
        ' Leads to the comparison list page.
        Response.Redirect("vergleicheListe.aspx")
    End Sub
End Class
