' Sets up each request and rewrites the rendered page for the pages derived from it. On Load it
' creates the session helper, switches the thread culture to the user's language, turns off
' caching and, on a menu call, empties the return stack. On PreRender it numbers tab indexes,
' translates labelled controls when translateSeiten is "true", and rewrites the leading markup
' through aendernHEAD. View state is kept in the session per request path, Unload scans the page
' into the resources database when translateSeiten is "false", and subclasses use disableFelder,
' AbbrechenBasis and druckVorbereiten.
Imports System.Web.UI.Page
Imports System.web.ui
Imports System.web.ui.WebControls
Imports System.web.ui.htmlControls
Imports System.Threading

Public Class clsMeltenorPage
    Inherits System.Web.UI.Page

    Public sm As Hilfsklassen.clsSessionMan
    Public rm As Hilfsklassen.clsResourceManager
    Public myName As String
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        sm = New Hilfsklassen.clsSessionMan(Session)
        rm = sm.Resourcemanager

        'ermitteln ob Sprache gesetzt
        If Not sm.Benutzer.Sprache Is Nothing Then
            ' Only the two-letter code is compared. A culture of de-DE with Sprache "de" is left
            ' alone; otherwise CreateSpecificCulture("de") yields de-DE for both formatting and
            ' resources. A Sprache such as "de-CH" never equals the two-letter code, so it is
            ' applied again on every request.
            If thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName.ToLower = sm.Benutzer.Sprache.ToLower Then
            Else
                thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture(sm.Benutzer.Sprache)
                thread.CurrentThread.CurrentUICulture = thread.CurrentThread.CurrentCulture
            End If
        End If
        'cache cleanen
        Response.Cache.SetSlidingExpiration(True)
        ' A max-age of zero, no server caching and no-store together keep browsers and proxies
        ' from reusing this response.
        Response.Cache.SetMaxAge(New System.TimeSpan(0, 0, 0))
        'Sets the maximum length of time that proxies may cache the page
        Response.Cache.SetProxyMaxAge(New System.TimeSpan(0, 0, 0))
        Response.Cache.SetNoServerCaching()
        Response.Cache.SetNoStore()
        ' Stored for Unload, which passes it to the resource scan.
        myName = Hilfsklassen.clsUtilites.getSeiteName(Me)
        'wenn menü aufgerufen wird - rücksprungfunktion plätten
        If Request.Item("menu") = "true" Then
            ' Request.Item also looks at form fields and cookies, not only the query string;
            ' "menu=true" empties the stack that AbbrechenBasis consults.
            sm.abbruchStack.clear()
        End If
    End Sub

    ''' <summary>
    ''' Inserts into the leading markup, two characters before the first "&lt;SCRIPT" or else before
    ''' "&lt;/HEAD&gt;", both matched case-insensitively. It adds the print stylesheet unless
    ''' "IMBADRUCK" already occurs, a UTF-8 charset meta unless "CHARSET" already occurs, and always
    ''' the three no-cache metas.
    ''' </summary>
    Private Function aendernHEAD(ByVal s As String) As String
        Dim pos As Integer = 0
        If s.ToUpper.IndexOf("IMBADRUCK") = -1 Then

            pos = s.ToUpper.IndexOf("<SCRIPT")
            If pos = -1 Then
                pos = s.ToUpper.IndexOf("</HEAD>")
            End If
            ' With no anchor, pos stays -1 and nothing is inserted.
            If pos > 0 Then
                s = s.Insert(pos - 2, vbTab & vbTab & "<link href=""../../meltenorDruck.css"" type=""text/css"" rel=""stylesheet"" media=""print"">" & vbCrLf)
            End If
        End If

        If s.ToUpper.IndexOf("CHARSET") = -1 Then

            ' The position is searched again after each insert. Because inserted text precedes the
            ' anchor, each new block lands right after the previous one, giving the stylesheet,
            ' then the charset, then the cache metas.
            pos = s.ToUpper.IndexOf("<SCRIPT")
            If pos = -1 Then
                pos = s.ToUpper.IndexOf("</HEAD>")
            End If
            If pos > 0 Then
                s = s.Insert(pos - 2, vbTab & vbTab & "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & vbCrLf)
            End If
        End If

        pos = s.ToUpper.IndexOf("<SCRIPT")
        If pos = -1 Then
            pos = s.ToUpper.IndexOf("</HEAD>")
        End If
        If pos > 0 Then
            Dim scriptFragment As String = vbTab & vbTab & "<meta http-equiv=""Cache-Control"" content=""no-cache"">" & vbCrLf
            scriptFragment &= vbTab & vbTab & "<meta http-equiv=""Pragma"" content=""no-cache"">" & vbCrLf
            scriptFragment &= vbTab & vbTab & "<meta http-equiv=""Expires"" content=""-1"">" & vbCrLf
            s = s.Insert(pos - 2, scriptFragment)
        End If

        ' html tag setzen
        s = s.Replace("<HTML>", "<html lang='" & sm.Benutzer.Sprache & "'>")
        ' Only a bare <HTML> or <html> tag gets the lang attribute; a tag with attributes or in
        ' mixed case is left as it is.
        s = s.Replace("<html>", "<html lang='" & sm.Benutzer.Sprache & "'>")
        Return s
    End Function

    ''' <summary>
    ''' Scans the page into the resources database only when translateSeiten is "false" and the .mdb
    ''' file exists, the opposite setting to the translation in PreRender. The setting has to be
    ''' present, because Trim on a missing value raises an exception.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload

        'translate seite
        If System.Configuration.ConfigurationSettings.AppSettings.Item("translateSeiten").Trim.ToLower = "false" Then
            'check ob db vorhanden
            If System.IO.File.Exists(Server.MapPath("..\..\resources\resources.mdb")) Then
                Dim db As New clsResourcesDB
                db.scanSeite((Me.Page), myName, Server.MapPath("..\..\resources\resources.mdb"))
            End If
        End If
    End Sub

    Protected Overrides Function LoadPageStateFromPersistenceMedium() As Object
        ' The view state is kept in the session under a key of its own for each page, so a
        ' postback never loads what another page saved.
        Return Session("ViewState" & Request.Path)
    End Function

    ''' <summary>
    ''' Nothing goes to the client; the saved state stays in the session until the next save from
    ''' the same path replaces it.
    ''' </summary>
    Protected Overrides Sub SavePageStateToPersistenceMedium(ByVal viewState As Object)
        Session("ViewState" & Request.Path) = viewState
    End Sub

    ''' <summary>
    ''' Writes the page without indentation: Mono puts the writer's tabs before the text of a
    ''' multi-line box, and the browser would post them back as part of the text.
    ''' </summary>
    Protected Overrides Function CreateHtmlTextWriter(ByVal tw As System.IO.TextWriter) As HtmlTextWriter
        Return New HtmlTextWriter(tw, "")
    End Function

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        'tabIndexVergeben
        Dim myLng As Long = 0
        tabIndexVergeben(Me.Page, myLng)

        'translate seite
        If System.Configuration.ConfigurationSettings.AppSettings.Item("translateSeiten").Trim.ToLower = "true" Then
            Translate((Me.Page))
        End If
        ' Controls(0) must be a LiteralControl, the static markup before the first server control,
        ' which holds the head that aendernHEAD edits; any other first control makes the cast
        ' fail.
        Dim s As String = CType(Me.Page.Controls(0), LiteralControl).Text
        CType(Me.Page.Controls(0), LiteralControl).Text = aendernHEAD(s)

    End Sub

    ''' <summary>
    ''' Depth-first over visible controls only, so the children of a hidden control keep their
    ''' indexes. Controls that already have a positive TabIndex are left alone without advancing the
    ''' counter: a TextBox, a Button with 5 and a DropDownList get 1, 5 and 2.
    ''' </summary>
    Private Sub tabIndexVergeben(ByVal contr As Control, ByRef i As Long)
        Dim CurrControl As Control

        For Each CurrControl In contr.Controls

            If CurrControl.Visible Then
                If TypeOf CurrControl Is TextBox Or TypeOf CurrControl Is DropDownList _
                Or TypeOf CurrControl Is Button Or TypeOf CurrControl Is RadioButton _
                Or TypeOf CurrControl Is CheckBox Then
                    If CType(CurrControl, WebControl).TabIndex <= 0 Then
                        i += 1
                        CType(CurrControl, WebControl).TabIndex = i
                    End If
                End If
                tabIndexVergeben(CurrControl, i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Derives an access key from the ID prefix: btnSpeichern gives S, Lan__Name gives N, txtPOrt
    ''' gives O, txtName gives N, and anything else gives its first character. txtP is tested before
    ''' txt so that the P is skipped. DropDownLists and controls that already have a key are left
    ''' alone, and unlike tabIndexVergeben this walk also visits hidden controls.
    ''' </summary>
    Private Sub AccessKeysVergeben(ByVal contr As Control)
        Dim CurrControl As Control

        For Each CurrControl In contr.Controls

            If TypeOf CurrControl Is TextBox Or TypeOf CurrControl Is DropDownList _
            Or TypeOf CurrControl Is Button Or TypeOf CurrControl Is RadioButton _
            Or TypeOf CurrControl Is CheckBox Then
                If CType(CurrControl, WebControl).AccessKey = "" And Not TypeOf CurrControl Is DropDownList Then
                    If Left(CurrControl.ID, 3) = "btn" Then
                        CType(CurrControl, WebControl).AccessKey = Mid(CurrControl.ID, 4, 1)
                    ElseIf Left(CurrControl.ID, 5) = "Lan__" Then
                        CType(CurrControl, WebControl).AccessKey = Mid(CurrControl.ID, 6, 1)
                    ElseIf Left(CurrControl.ID, 4) = "txtP" Then
                        CType(CurrControl, WebControl).AccessKey = Mid(CurrControl.ID, 5, 1)
                    ElseIf Left(CurrControl.ID, 3) = "txt" Then
                        CType(CurrControl, WebControl).AccessKey = Mid(CurrControl.ID, 4, 1)
                    Else
                        CType(CurrControl, WebControl).AccessKey = Left(CurrControl.ID, 1)
                    End If
                End If
            End If
            'vergeben der accesskeys
            AccessKeysVergeben(CurrControl)
        Next

    End Sub

    ''' <summary>
    ''' Only IDs beginning with Lan__ or btn are looked up. Labels and generic HTML elements call
    ''' getString with True, and buttons and anchors call it with False. A result equal to the ID
    ''' counts as untranslated and leaves the text unchanged. Every child is visited, whatever its
    ''' ID.
    ''' </summary>
    Private Sub Translate(ByVal contr As Control)
        Dim CurrControl As Control
        Dim s As String
        For Each CurrControl In contr.Controls

            If Left(CurrControl.Id, 5) = "Lan__" Or _
            Left(CurrControl.Id, 3) = "btn" Then
                If TypeOf CurrControl Is System.Web.UI.WebControls.Label Then
                    s = rm.getString(CurrControl.Id, True)
                    If s <> CurrControl.Id Then _
                    CType(CurrControl, System.Web.UI.WebControls.Label).Text = s

                ElseIf TypeOf CurrControl Is System.Web.UI.WebControls.Button Then
                    s = rm.getString(CurrControl.Id, False)
                    If s <> CurrControl.Id Then _
                    CType(CurrControl, System.Web.UI.WebControls.Button).Text = s

                ElseIf TypeOf CurrControl Is System.Web.UI.HtmlControls.HtmlAnchor Then
                    s = rm.getString(CurrControl.Id, False)
                    If s <> CurrControl.Id Then _
                    CType(CurrControl, System.Web.UI.HtmlControls.HtmlAnchor).InnerText = s

                ElseIf TypeOf CurrControl Is System.Web.UI.HtmlControls.HtmlGenericControl Then
                    s = rm.getString(CurrControl.Id, True)
                    ' tesen ob wir haben was übersetzt werden soll
                    If s <> CurrControl.Id Then _
                    CType(CurrControl, System.Web.UI.HtmlControls.HtmlGenericControl).InnerHtml = s

                End If

            End If
            Translate(CurrControl)
        Next
    End Sub

#Region "Felder haendeln"
    ''' <summary>
    ''' sperrt alle felder
    ''' </summary>
    Friend Sub disableFelder(ByVal Contr As Control)
        Dim CurrControl As Control
        For Each CurrControl In Contr.Controls
            ' Only controls with an ID are changed, but children are visited either way. Type
            ' checks run in order and the first match wins. Text boxes become read-only, and the
            ' project's list controls are switched off through their enabled property, which for
            ' drpBetriebsgroesse and c disables the inner list.
            If Not IsNothing(CurrControl.ID) Then
                If TypeOf (CurrControl) Is Web.UI.WebControls.TextBox Then
                    CType(CurrControl, System.Web.UI.WebControls.TextBox).ReadOnly = True
                ElseIf TypeOf (CurrControl) Is Web.UI.WebControls.DropDownList Then
                    CType(CurrControl, System.Web.UI.WebControls.DropDownList).Enabled = False
                ElseIf TypeOf (CurrControl) Is c Then
                    CType(CurrControl, c).enabled = False
                ElseIf TypeOf (CurrControl) Is drpNotwendigeQualifikationen Then
                    CType(CurrControl, drpNotwendigeQualifikationen).enabled = False
                ElseIf TypeOf (CurrControl) Is drpStatus Then
                    CType(CurrControl, drpStatus).enabled = False
                ElseIf TypeOf (CurrControl) Is optFrauHerr Then
                    CType(CurrControl, optFrauHerr).enabled = False
                ElseIf TypeOf (CurrControl) Is drpBranchen Then
                    CType(CurrControl, drpBranchen).enabled = False
                ElseIf TypeOf (CurrControl) Is drpBetriebsgroesse Then
                    CType(CurrControl, drpBetriebsgroesse).enabled = False

                ElseIf TypeOf (CurrControl) Is System.Web.UI.WebControls.RadioButton Then
                    CType(CurrControl, System.Web.UI.WebControls.RadioButton).Enabled = False
                    'Andere Steuerelemente können nicht schreibgeschützt werden

                ElseIf TypeOf (CurrControl) Is System.Web.UI.HtmlControls.HtmlInputRadioButton Then
                    CType(CurrControl, System.Web.UI.HtmlControls.HtmlInputRadioButton).Disabled = True
                ElseIf TypeOf (CurrControl) Is System.Web.UI.HtmlControls.HtmlInputCheckBox Then
                    CType(CurrControl, System.Web.UI.HtmlControls.HtmlInputCheckBox).Disabled = True

                End If
            End If
            disableFelder(CurrControl)
        Next

    End Sub
#End Region

#Region "buttons haendeln"

    ''' <summary>
    ''' verwaltet den rücksprung
    ''' </summary>
    Protected Sub AbbrechenBasis()
        ' When seiteAbbrechen returns False, the user is sent to the folder management page;
        ' Response.Redirect ends the request there.
        If Not sm.abbruchStack.seiteAbbrechen(Me) Then
            Response.Redirect("../ordnerverwaltung/ordnerverwaltung.aspx")
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Returns True by default. darfDrucken in clsUcDrucken reads this value, so an override that
    ''' returns False turns printing off for that page's print control.
    ''' </summary>
    Public Overridable Function druckVorbereiten() As Boolean
        Return True
    End Function
End Class
