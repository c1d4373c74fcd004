' Runs a step-by-step import of records from an old Access database into the current database.
' Page_Load keeps one import object in the session and reads the counts per object type from it.
' Each start button instead builds a fresh import object and calls ImportStarten for a single
' type. Progress is read from shared members of the import class (ProcessType, ProcessInfo,
' ImportBeginn, wurdeImportiert), so every request sees the same running import. While a step
' runs, seiteAnzeigen injects a client script that posts the form back every ten seconds. Each
' postback redraws the progress until ProcessInfo is set and the next step is unlocked.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class alteMeltenorImport
    Inherits clsMeltenorPage

    ''' <summary>
    ''' Copy of the session's import object, set in Page_Load only when it could be created;
    ''' seiteAnzeigen and benutzerAnzeigen read counts and old users from it.
    ''' </summary>
    Private imp As nornetia.altImport.clsAltImport

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich.
        'Nicht mit dem Code-Editor bearbeiten.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Client script that starts a ten-second timer and then submits form1, so the page posts back
    ''' and seiteAnzeigen redraws the progress. Its line 'test reload vorhanden is the marker
    ''' refreshSetzen searches for, so the script is inserted only once.
    ''' </summary>
    Const vbscript As String = _
    "" & vbCrLf & _
    "<script language=""vbscript"">" & vbCrLf & _
    " call init() " & vbCrLf & _
    " sub init() " & vbCrLf & _
    " 'test reload vorhanden " & vbCrLf & _
    " call window.setinterval(""aktualisieren"", 10000, ""vbscript"") " & vbCrLf & _
    " end sub " & vbCrLf & _
    " sub aktualisieren() " & vbCrLf & _
    " call window.clearInterval " & vbCrLf & _
    " call form1.submit() " & vbCrLf & _
    " end sub " & vbCrLf & _
    " </script>" & vbTab & vbCrLf

    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents pnlBenutzerListe As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlBenutzer As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__SchrittBenutzer As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__SchrittFirmen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__SchrittKlienten As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__SchrittAnforderungen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__SchrittFaehigkeiten As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__SchrittVergleiche As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__SchrittRechte As System.Web.UI.WebControls.Label
    Protected WithEvents btnEinordnen As System.Web.UI.WebControls.Button
    Protected WithEvents btnFirmenImportieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnKlientenImportieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnAnforderungenImportieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnFaehigkeitenImportieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnVergleicheImportieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnImportAnhalten As System.Web.UI.WebControls.Button

    Protected WithEvents Lan__Info As System.Web.UI.WebControls.Label

    Protected WithEvents Lan__BenutzerEinordnen As System.Web.UI.WebControls.Label

#Region " properties "

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ok As Boolean = True
        sm.validateMe(Me)

        ' The session import object is created once and reused on later postbacks. If creation
        ' fails, the message is shown and every button is disabled, so no step can start.
        If Not sm.Benutzer.DB.AlteDatenImportiert Then
            If IsNothing(sm.altImport) Then
                Try
                    sm.altImport = createImpObjekt()
                Catch meltenor As Hilfsklassen.clsMeltenorException
                    lblMeldung.Text = rm.getMeldung(meltenor)
                    ok = False
                Catch ex As Exception
                    lblMeldung.Text = nornetia.Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
                    ok = False
                End Try
            End If
            If ok Then
                imp = sm.altImport

                seiteAnzeigen()
            Else
                disableButtons(Me)
            End If
        Else
            lblMeldung.Text = sm.Resourcemanager.getMeldung("MImportIstAbgeschlossen")
            ' The extra hint about compacting is added only when the database adapter is the
            ' Access 2002 one.
            If TypeOf sm.Benutzer.DB Is Datenbank.clsDBAdapterAccess2002 Then
                lblMeldung.Text &= " " & sm.Resourcemanager.getMeldung("MKomprimierenDatenbank")
            End If
            disableButtons(Me)
        End If
    End Sub

    ''' <summary>
    ''' Each call builds a new import object; the button handlers call ImportStarten on such a fresh
    ''' object, not on the session copy held in imp.
    ''' </summary>
    Private Function createImpObjekt() As altImport.clsAltImport
        ' The old database is expected at alteDB\meltenor.mdb, two folders above the page's folder.
        Dim imp As altImport.clsAltImport = _
                        New altImport.clsAltImport("targetni", _
                            Server.MapPath(".") _
                            & "\..\..\alteDB\meltenor.mdb", sm)
        Return imp

    End Function

    ''' <summary>
    ''' Walks the whole control tree depth-first, so buttons nested inside panels or tables are
    ''' disabled too, not only direct children of the page.
    ''' </summary>
    Private Sub disableButtons(ByVal Contr As System.Web.UI.Control)
        Dim c As System.Web.UI.Control
        For Each c In Contr.Controls
            If TypeOf c Is System.Web.UI.WebControls.Button Then
                CType(c, System.Web.UI.WebControls.Button).Enabled = False
            End If
            disableButtons(c)
        Next
    End Sub

    ''' <summary>
    ''' Inserts the reload script into the page's first control, which must be a LiteralControl
    ''' holding the markup up to the head tag, or the cast throws. The uppercase search for the
    ''' marker keeps it to one insertion, and nothing is inserted if &lt;/HEAD&gt; is not found
    ''' after position 0.
    ''' </summary>
    Private Sub refreshSetzen()
        Dim pos As Integer = 0
        With CType(Me.Page.Controls(0), LiteralControl)
            If .Text.ToUpper.IndexOf("'TEST RELOAD VORHANDEN") < 0 Then
                pos = .Text.ToUpper.IndexOf("</HEAD>")
                If pos > 0 Then
                    .Text = .Text.Insert(pos, vbscript)
                End If
            End If
        End With

    End Sub

    Private Sub seiteAnzeigen()
        btnImportAnhalten.Visible = False

        ' With no import running, at most one button is enabled: the first of Firmen,
        ' Anforderungen, Klienten, Faehigkeiten, Vergleiche that still has records. For example,
        ' with FirmenAnzahl 0 and AnforderungenAnzahl 12, only the Anforderungen button is
        ' enabled. Users come last and are shown as a mapping table instead of a button.
        If nornetia.altImport.clsAltImport.ProcessType = nornetia.altImport.clsAltImport.Objekte.oNothing Then
            btnFirmenImportieren.Enabled = False
            btnAnforderungenImportieren.Enabled = False
            btnKlientenImportieren.Enabled = False
            btnFaehigkeitenImportieren.Enabled = False
            btnVergleicheImportieren.Enabled = False

            If imp.FirmenAnzahl > 0 Then
                btnFirmenImportieren.Enabled = True
            ElseIf imp.AnforderungenAnzahl > 0 Then
                btnAnforderungenImportieren.Enabled = True
            ElseIf imp.KlientenAnzahl > 0 Then
                btnKlientenImportieren.Enabled = True
            ElseIf imp.FaehigkeitenAnzahl > 0 Then
                btnFaehigkeitenImportieren.Enabled = True
            ElseIf imp.VergleichAnzahl > 0 Then
                btnVergleicheImportieren.Enabled = True
            ElseIf imp.BenutzerAnzahl > 0 Then
                benutzerAnzeigen()
            Else
                lblMeldung.Text = rm.getMeldung("MEsGibtKeinObjektZumImport")
            End If
        Else
            Dim text As String
            Dim objektText As String
            Dim objektAnzahl As Integer

            ' Picks the localized label and the total record count for the type currently being
            ' imported.
            Select Case nornetia.altImport.clsAltImport.ProcessType
                Case nornetia.altImport.clsAltImport.Objekte.oFirma
                    objektText = rm.getMeldung("MFirmen")
                    objektAnzahl = imp.FirmenAnzahl
                Case nornetia.altImport.clsAltImport.Objekte.oAnforderung
                    objektText = rm.getMeldung("MAnforderungen")
                    objektAnzahl = imp.AnforderungenAnzahl
                Case nornetia.altImport.clsAltImport.Objekte.oKlient
                    objektText = rm.getMeldung("MKlienten")
                    objektAnzahl = imp.KlientenAnzahl
                Case nornetia.altImport.clsAltImport.Objekte.oFaehigkeit
                    objektText = rm.getMeldung("MFaehigkeiten")
                    objektAnzahl = imp.FaehigkeitenAnzahl
                Case nornetia.altImport.clsAltImport.Objekte.oVergleich
                    objektText = rm.getMeldung("MVergleiche")
                    objektAnzahl = imp.VergleichAnzahl
                Case nornetia.altImport.clsAltImport.Objekte.oBenutzer
                    objektText = rm.getMeldung("MBenutzer")
                    objektAnzahl = imp.BenutzerAnzahl
            End Select

            ' An empty ProcessInfo means the step is still running. The reload script is injected,
            ' inputs and buttons are locked, and only the stop button stays usable.
            If nornetia.altImport.clsAltImport.ProcessInfo = "" Then
                Dim td As TimeSpan
                Dim gtm As TimeSpan
                refreshSetzen()
                disableFelder(Me)
                disableButtons(Me)
                btnImportAnhalten.Visible = True
                btnImportAnhalten.Enabled = True
                ' Elapsed time since the shared ImportBeginn; only its Hours, Minutes and Seconds
                ' parts are shown in the message.
                td = Now.Subtract(nornetia.altImport.clsAltImport.ImportBeginn)
                text = objektText & ": " & _
                    rm.getMeldung _
                    ("MWurdenImportiert", "[" & _
                        td.Hours.ToString & ":" & _
                        td.Minutes.ToString & ":" & _
                        td.Seconds.ToString & "]", _
                        imp.getAnzahlBearbeitet(nornetia.altImport.clsAltImport.ProcessType).ToString, _
                        objektAnzahl.ToString)

                'Fortschritt:
                '7109:3423
                'total : fortschritt = anzahl total : anzahl bearbeitet
                'Also anzahlbearbeitet = anzahl total * fortschritt/total
                'timepassed bis anzahlbearbeitet = anzahlrestlich * Timepassed/anzbearbeitet
                If nornetia.altImport.clsAltImport.wurdeImportiert Then
                    ' Projects the total duration by scaling the elapsed ticks by total over
                    ' processed. For example, 7109 records with 3423 processed after 10 minutes
                    ' gives 7109 × 10 / 3423 ≈ 20.8 minutes. The If above skips this while the
                    ' processed count is zero, which also avoids dividing by zero.
                    gtm = New TimeSpan(objektAnzahl * td.Ticks / nornetia.altImport.clsAltImport.wurdeImportiert)

                    With gtm
                        text &= "<br>" & rm.getMeldung("MGeschaetzteZeit", "[" & _
                            CStr(.Hours) & ":" & _
                            CStr(.Minutes) & ":" & _
                            CStr(.Seconds) & "]", _
                            True)
                    End With
                End If
                lblMeldung.Text = text
            Else
                ' A non-empty ProcessInfo ends the step: its text is shown and ProcessType is
                ' reset to oNothing. The method then calls itself once, now taking the first
                ' branch, which unlocks the next step.
                lblMeldung.Text = objektText & ": " & nornetia.altImport.clsAltImport.ProcessInfo
                nornetia.altImport.clsAltImport.ProcessType = nornetia.altImport.clsAltImport.Objekte.oNothing
                seiteAnzeigen()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a table with one row per old user and a dropdown of new users in each. Returns the
    ''' number of old-user rows, or 0 when there are none and the panel is hidden.
    ''' </summary>
    Private Function benutzerAnzeigen() As Integer
        Dim row As DataRow
        Dim cell As TableCell
        Dim tbl As New Table
        Dim dr As DropDownList
        Dim i As Integer = -1
        Dim dt As DataTable
        Dim r As DataRow
        Dim tr As TableRow

        pnlBenutzerListe.Controls.Clear()
        tbl.CssClass = "daten"
        dt = _
            sm.Benutzer.DB.getBenutzerListe
        dt.DefaultView.Sort = "Zuname"


        For Each r In dt.Rows
            With r
                ' The Vorname column is overwritten with "Vorname Zuname, Institution", so the
                ' dropdowns show that combined text.
                r("Vorname") = .Item("Vorname").ToString & " " & .Item("Zuname").ToString & ", " & .Item("Institution").ToString
            End With
        Next
        'Den eigenen Benutzer eliminieren, man braucht sowas wie ADMIN oder so:
        dt.DefaultView.RowFilter = "BID=" & sm.Benutzer.ID.ToString
        ' With the filter on BID, DefaultView(0) is the logged-in user's row, so that row must
        ' exist in the list returned by getBenutzerListe.
        dt.DefaultView(0).Delete()
        dt.DefaultView.RowFilter = ""
        ' Adds an empty row. With the view sorted by Zuname it sorts first, so SelectedIndex 0
        ' preselects an entry with an empty value, which btnEinordnen_Click treats as not mapped.
        dt.Rows.Add(dt.NewRow)


        'Überschrift
        tr = New TableRow
        tr.CssClass = "titel"
        cell = New TableCell
        cell.Text = rm.getMeldung("MAlteBenutzer")
        tr.Cells.Add(cell)
        cell = New TableCell
        cell.Text = rm.getMeldung("MNeueBenutzer")
        tr.Cells.Add(cell)
        tbl.Rows.Add(tr)

        Try
            For Each row In imp.getBenutzer.Rows
                tr = New TableRow
                cell = New TableCell
                cell.Text = row.Item("BenVorname").ToString
                tr.Cells.Add(cell)

                cell = New TableCell

                tr.Cells.Add(cell)
                dr = New DropDownList
                ' The prefix "Benutzer:" plus the old user name is how btnEinordnen_Click finds
                ' these dropdowns among the posted form keys.
                dr.ID = "Benutzer:" & row.Item("BenutzerName").ToString
                ' Every dropdown is bound to the same table, so each old user can be mapped to any
                ' remaining new user.
                dr.DataSource = dt
                dr.DataTextField = "Vorname"
                dr.DataValueField = "BID"
                dr.DataBind()
                dr.SelectedIndex = 0
                cell.Controls.Add(dr)
                tbl.Rows.Add(tr)
            Next
            ' The header row is subtracted, so i counts old users; a header plus 3 users gives 3.
            i = tbl.Rows.Count - 1
            If i > 0 Then
                pnlBenutzerListe.Controls.Add(tbl)
                pnlBenutzer.Visible = True
            Else
                i = 0
                pnlBenutzer.Visible = False
            End If
        Catch meltenor As Hilfsklassen.clsMeltenorException
            lblMeldung.Text = rm.getMeldung(meltenor)
        Catch ex As Exception
            lblMeldung.Text = nornetia.Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try

        Return i
    End Function

    ''' <summary>
    ''' Starts the user import only if at least one posted "Benutzer:" dropdown has a non-empty
    ''' value, and passes the whole Request.Params collection, with all mappings, to ImportStarten.
    ''' With none chosen, the thrown exception is caught below and shown as the localized
    ''' FMOrdnenSieDieBenutzernEin message.
    ''' </summary>
    Private Sub btnEinordnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEinordnen.Click
        Dim s As String
        Dim ok As Boolean = False
        Try
            For Each s In Request.Params.AllKeys
                If Not IsNothing(s) AndAlso s.StartsWith("Benutzer:") _
                    AndAlso Request.Params(s).ToString <> "" Then
                    createImpObjekt.ImportStarten(nornetia.altImport.clsAltImport.Objekte.oBenutzer, Request.Params)
                    ok = True
                    Exit For
                End If
            Next
            If ok Then
                seiteAnzeigen()
            Else
                Throw New Hilfsklassen.clsMeltenorException("FMOrdnenSieDieBenutzernEin")
            End If
        Catch meltenor As Hilfsklassen.clsMeltenorException
            lblMeldung.Text = rm.getMeldung(meltenor)
        Catch ex As Exception
            lblMeldung.Text = nornetia.Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Common handler for the five single-type buttons. It starts the import of that type on a
    ''' fresh import object with no parameters, then redraws so the progress view and reload script
    ''' appear at once. Errors of the import class are shown localized, and any other exception as
    ''' its message passed through strToHTMLBR.
    ''' </summary>
    Private Sub importieren(ByVal typ As nornetia.altImport.clsAltImport.Objekte)

        Try
            createImpObjekt.ImportStarten(typ, Nothing)
            seiteAnzeigen()
        Catch meltenor As Hilfsklassen.clsMeltenorException
            lblMeldung.Text = rm.getMeldung(meltenor)
        Catch ex As Exception
            lblMeldung.Text = nornetia.Hilfsklassen.clsConverter.strToHTMLBR(ex.Message)
        End Try

    End Sub

    Private Sub btnFirmenImportieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirmenImportieren.Click
        importieren(nornetia.altImport.clsAltImport.Objekte.oFirma)
    End Sub

    Private Sub btnKlientenImportieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKlientenImportieren.Click
        importieren(nornetia.altImport.clsAltImport.Objekte.oKlient)
    End Sub

    Private Sub btnAnforderungenImportieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnforderungenImportieren.Click
        importieren(nornetia.altImport.clsAltImport.Objekte.oAnforderung)
    End Sub

    Private Sub btnFaehigkeitenImportieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFaehigkeitenImportieren.Click
        importieren(nornetia.altImport.clsAltImport.Objekte.oFaehigkeit)
    End Sub

    Private Sub btnVergleicheImportieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVergleicheImportieren.Click
        importieren(nornetia.altImport.clsAltImport.Objekte.oVergleich)
    End Sub

    ''' <summary>
    ''' Sets the shared Anhalten flag on the import class, then redraws the page with the current
    ''' progress.
    ''' </summary>
    Private Sub btnImportAnhalten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportAnhalten.Click
        nornetia.altImport.clsAltImport.Anhalten = True
        Me.seiteAnzeigen()
    End Sub
End Class
