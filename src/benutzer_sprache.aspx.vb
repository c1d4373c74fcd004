' Lets the logged-in user pick the interface language from those listed in the parameter file.
' Page_Load rebuilds the dropdown on every request and selects the user's stored language. On the
' button, the choice is written to the session user and to the database. The thread culture is
' also switched, so the same response is rendered in the new language.
Imports System.Globalization
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen
Imports System.IO

Public Class benutzerssprache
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
#Region " EventHandles "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me) 'diese Zeile nach der Seitendeklaration einsetzen
        Lan__BenutzerSpracheMeldung.Visible = False
        sprachListeErstellen()
        auswahlZeigen(sm.Benutzer.Sprache)
    End Sub
#End Region
#Region " Button Click Handler"
    Private Sub btnAuswaehlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAuswaehlen.Click
        ' Page_Load has already rebuilt the list and reselected the stored language before this
        ' handler runs, so the posted choice is read from the raw form value.
        Dim sprache As String = Request("drpSprachen")
        If sprache <> "" Then
            sm.Benutzer.Sprache = sprache
            auswahlZeigen(sm.Benutzer.Sprache)
            ' Setting the culture here makes the rest of this response use the new language
            ' without waiting for the next request.
            Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(sm.Benutzer.Sprache)
            Threading.Thread.CurrentThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentCulture
            sm.Benutzer.DB.setBenutzerSprache(sm.Benutzer.Sprache)
            Lan__BenutzerSpracheMeldung.Visible = True
            Nav.createDokumentationLink()
        End If
    End Sub

#End Region
#Region " Private Methoden "
    Private Sub sprachListeErstellen()
        Dim p As New clsDateiParameter(Server.MapPath("..\..\db\parameter.par"))
        Dim sprachen() As String = p.ParamSprachen.Split(";".ToCharArray)
        Dim i As Integer
        Dim sprache As String
        Try
            drpSprachen.Items.Clear()
            For i = 0 To sprachen.GetUpperBound(0)
                ' Entries are trimmed and lowercased, so " EN " becomes "en"; empty entries from
                ' ";;" or a trailing ";" are skipped.
                sprache = CStr(sprachen.GetValue(i)).Trim.ToLower
                If sprache <> "" Then
                    ' A language is listed only if its satellite resource assembly exists under
                    ' bin; "de" is accepted without that file.
                    If File.Exists(Server.MapPath("..\..\bin\" & sprache & "\nornetia.resources.dll")) Or sprache = "de" Then
                        ' The thread culture is switched to each language in turn; the Finally
                        ' block restores the user's language even if an exception stops the loop.
                        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(sprache)
                        Threading.Thread.CurrentThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentCulture
                        Dim ci As New CultureInfo(sprache)
                        ' The culture's display name is the visible text, and the language code is
                        ' the value matched by auswahlZeigen.
                        Dim item As New ListItem(ci.DisplayName, sprache)
                        drpSprachen.Items.Add(item)
                    End If
                End If
            Next
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex.Message, True)
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(sm.Benutzer.Sprache)
            Threading.Thread.CurrentThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentCulture
        End Try

    End Sub
    ''' <summary>
    ''' Selects the first item whose value equals the code; if none matches, the selection is left
    ''' unchanged.
    ''' </summary>
    Private Sub auswahlZeigen(ByVal sprache As String)
        Dim i As Integer
        For i = 0 To drpSprachen.Items.Count - 1
            If drpSprachen.Items(i).Value = sprache Then
                drpSprachen.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
#End Region

End Class
