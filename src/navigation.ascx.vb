' Renders the site navigation bar as a user control. On each load it builds a session manager from
' the ASP.NET session and sends requests without a user to the login page. It then shows or hides
' menu items by admin rights and login state. The host page sets typ before Load runs to choose
' which menu section is highlighted by colour. Last, it points the documentation link at a
' language-specific PDF if one exists, falls back to the default PDF, and hides the link when
' neither file is found.
Imports nornetia.Hilfsklassen
Imports nornetia.Hilfsklassen.clsConverter
Public MustInherit Class navigation
    Inherits System.Web.UI.UserControl
    Public sm As clsSessionMan
    ''' <summary>
    ''' Defaults to mtKein, so no section is coloured unless the host page assigns typ before this
    ''' control's Load event.
    ''' </summary>
    Public typ As menutyp = menutyp.mtKein
    Protected liAbmelden As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected liDokumentation As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected liBenutzerverwaltung As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected liAlteMeltenorImportieren As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected liSessionvewaltung As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected liNeuAnmelden As System.Web.UI.HtmlControls.HtmlGenericControl


#Region " Vom Web Form Designer generierter Code "

    Protected WithEvents lblBenutzer As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Lan__NavPersoenlicheOrdner As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__NavAnzeigenBearbeiten As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavAnforderungen As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__NavFirmen As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavAnforderungsprofile As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavBeispielprofile As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavDefinitionen As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavFaehigkeiten As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__NavKlienten As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavFaehikgeitsprofile As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavDefinitionen_2 As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavProfilvergleich As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__NavDurchfuehren As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavProfilvergleiche As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavService As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__NavAlteMeltenorImportieren As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavBerechtigungen As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavBenutzerverwaltung As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavSessionverwaltung As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavImportieren As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavExportieren As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavKennwortAendern As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavSpracheWaehlen As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavKonakt As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavNeuAnmelden As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavAbmelden As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavDokumentation As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavLinks As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__NavExterneLinks As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Lan__NavFremdImport As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents PnlNavFremdImport As Global.System.Web.UI.WebControls.Panel

    'HINWEIS: Die folgende Methode ist für den Web Form Designer erforderlich
    'Die Methode kann mit dem Web Form Designer modifiziert werden.  
    'Das Codemodul nicht mit dem Editor modifizieren.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Für diesen Aufruf ist der ASP.NET Web Form-Designer erforderlich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' initialisieren der SessionVariable
        sm = New clsSessionMan(Session)
        ' An expiry of zero minutes makes the browser fetch the bar again instead of reusing a
        ' cached copy whose item visibility may no longer match the session.
        Response.Expires = 0

        If sm.Benutzer Is Nothing Then
            ' Redirect with only a URL ends the response, so the sm.Benutzer accesses below are
            ' not reached when no user is stored.
            Response.Redirect("../../seiten/service/login.aspx")
        End If
        ' Hidden first so that only the admin branch can make the old-data import item visible.
        liAlteMeltenorImportieren.Visible = False
        If sm.Benutzer.Admin Then
            'nur der Admin hat Benutzerverwaltung
            liBenutzerverwaltung.Visible = True  'Navigationsleist link sichtbar
            liSessionvewaltung.Visible = True ' Link zur Sessionverwaltung sichtbar machen
            ' Visible only while the database has no imported old data and the old database file
            ' exists; see importMoeglich.
            liAlteMeltenorImportieren.Visible = importMoeglich()   ' Link zur Altdatenübernahme sichtbar machen

        Else
            ' andere können sich nicht abmelden
            liAbmelden.Visible = False
            liBenutzerverwaltung.Visible = False  ' Link zur Benutzerverwaltung unsichtbar 
            liSessionvewaltung.Visible = False
        End If

        ' Runs after the admin block and overrides its liAbmelden setting. For a non-admin user
        ' with Login True, the logout item is hidden above and shown again here, so login state
        ' alone decides the logout and re-login items.
        If sm.Login Then
            'wenn die Session eingeloggt ist wird diese Variable auf true gesetzt !!
            liAbmelden.Visible = True
            liNeuAnmelden.Visible = False
        Else
            'sonst ist die Variable auf false indem abgemeldet oder Kennwort geändert,
            liAbmelden.Visible = False
            liNeuAnmelden.Visible = True
        End If


        'Anzeige von Email Vorname und Nachname in der Kopfleiste
        lblBenutzer.Text = strToHTML(sm.Benutzer.BenutzerID)

        ' Colouring and the documentation link come after the visibility rules;
        ' createDokumentationLink may still hide liDokumentation.
        Farbewaehlen()
        createDokumentationLink()

    End Sub

    Private Sub Farbewaehlen()

        ' Each section gets its own inline text colour. Only the selected item is changed and the
        ' others keep their markup styling.
        Select Case typ
            Case navigation.menutyp.mtAnforderung
                Lan__NavAnforderungen.Attributes.Add("Style", "color:#FFFF00")
            Case navigation.menutyp.mtFaehigkeit
                Lan__NavFaehigkeiten.Attributes.Add("Style", "color:#DCE2EF")
            Case navigation.menutyp.mtService
                Lan__NavService.Attributes.Add("Style", "color: #DDDDDD")
            Case navigation.menutyp.mtVergleich
                Lan__NavProfilvergleich.Attributes.Add("Style", "color:#CFEDCB")
            Case navigation.menutyp.mtKein
                'nop
        End Select


    End Sub

    ''' <summary>
    ''' Returns False as soon as the database reports the old data as imported. Otherwise Dir
    ''' returns an empty string when no file matches, so the result is True only if the old database
    ''' file exists two folders above the current page's folder.
    ''' </summary>
    Private Function importMoeglich() As Boolean
        If sm.Benutzer.DB.AlteDatenImportiert Then Return False

        Return Dir(MapPath(".") & "\..\..\alteDB\meltenor.mdb") <> ""
    End Function


    ''' <summary>
    ''' Selects the menu section to highlight. mtKein is the first member and the default, and it
    ''' leaves every item uncoloured.
    ''' </summary>
    Public Enum menutyp
        mtKein
        mtAnforderung
        mtFaehigkeit
        mtVergleich
        mtService
    End Enum

    ''' <summary>
    ''' Builds a relative path to the documentation PDF from the user's language. For example, with
    ''' Sprache "en", sprache_text becomes "_en", so it first looks for
    ''' ..\dokumentation\dokumentation_en.pdf next to the current page. If that is missing, it uses
    ''' ..\dokumentation\dokumentation.pdf.
    ''' </summary>
    Public Sub createDokumentationLink()
        Dim sprache_text As String = ""

        Dim new_datei_string As String = "dokumentation"
        sprache_text = sm.Benutzer.Sprache
        Dim new_datei_name As String = "..\dokumentation\" & new_datei_string
        If sm.Benutzer.Sprache <> "de" Then
            sprache_text = "_" & sm.Benutzer.Sprache
        End If

        ' MapPath(".") resolves the current request's folder, so the check is made relative to the
        ' page that hosts the control, not to the control's own folder.
        If Dir(MapPath(".") & "\" & new_datei_name & sprache_text & ".pdf") <> "" Then
            new_datei_name = new_datei_name & sprache_text & ".pdf"
        Else
            new_datei_name = new_datei_name & ".pdf"
        End If

        ' A second check is needed because the fallback file may also be missing. The href turns
        ' backslashes into forward slashes so the browser resolves the same relative path as a
        ' URL.
        If Dir(MapPath(".") & "\" & new_datei_name) <> "" Then
            Lan__NavDokumentation.HRef = new_datei_name.Replace("\", "/")
        Else
            ' Both the anchor and its list item are hidden so that no empty bullet is left in the
            ' menu.
            Lan__NavDokumentation.Visible = False
            liDokumentation.Visible = False
        End If


    End Sub

End Class
