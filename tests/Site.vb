Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A copy of the built site in a temporary folder (with the test-only sign-in page and this
''' assembly in its bin), served by the repository's start script on free loopback ports.
''' </summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly Url As String
    ''' <summary>
    ''' These environment variables are passed to every run of the start script, so starting and
    ''' stopping address the same folder and ports.
    ''' </summary>
    Private ReadOnly Umgebung As New Dictionary(Of String, String)

    ''' <summary>The shared site of the page tests: parameter file, admin and a second user.</summary>
    Public Shared ReadOnly Property Standard As Site
        Get
            ' Created once per process. The assembly attribute disables parallel test runs, so the
            ' tests reach this one at a time.
            If _Standard Is Nothing Then
                _Standard = New Site(True)
                TestDaten.Einrichten(_Standard.Root)
                ' Both events call Dispose. It returns early once Root is deleted, so a second
                ' call does nothing.
                AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() _Standard.Dispose()
                AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() _Standard.Dispose()
            End If
            Return _Standard
        End Get
    End Property
    Private Shared _Standard As Site

    Public Shared ReadOnly Property Repo As String
        Get
            ' Walks up from the test assembly's folder to the first folder that holds a file named
            ' start.
            Dim d = Path.GetDirectoryName(GetType(Site).Assembly.Location)
            Do Until File.Exists(Path.Combine(d, "start"))
                d = Path.GetDirectoryName(d)
            Loop
            Return d
        End Get
    End Property

    Public Sub New(ByVal mitParameterDatei As Boolean)
        ' A GUID gives each instance its own folder, so sites never share files.
        Root = Path.Combine(Path.GetTempPath(), "nornetia-" & Guid.NewGuid().ToString("N"))
        Kopieren(Path.Combine(Repo, "src"), Root)
        ' The files of tests/site are copied over src, replacing any file with the same name.
        Kopieren(Path.Combine(Repo, "tests", "site"), Root)
        File.Copy(GetType(Site).Assembly.Location, Path.Combine(Root, "bin", "nornetia.Tests.dll"), True)
        Dim par = Path.Combine(Root, "db", "parameter.par")
        ' Any parameter file from the copy is removed. A new one is written only when
        ' mitParameterDatei is True.
        If File.Exists(par) Then File.Delete(par)
        If mitParameterDatei Then
            Dim dp As New clsDateiParameter(par)
            dp.ParamDbAdapter = "ACCESS2002"
            dp.ParamAdminID = TestDaten.Admin
            dp.ParamSprachen = "de"
            dp.saveParameters()
        End If
        ' Two separate free ports are taken, one for the web server and one for FastCGI.
        Dim port = FreierPort()
        Umgebung("NORNETIA_SITE") = Root
        Umgebung("NORNETIA_PORT") = port.ToString
        Umgebung("NORNETIA_FCGI_PORT") = FreierPort().ToString
        Umgebung("NORNETIA_RUN") = Path.Combine(Root, ".run")
        Umgebung("NORNETIA_NOBUILD") = "1"
        ' Starten blocks until the script exits, and only then is Url set.
        Starten("")
        Url = "http://127.0.0.1:" & port & "/"
    End Sub

    ''' <summary>Starts the site again, e.g. after a change of its web.config.</summary>
    Public Sub Neustart()
        Starten("")
    End Sub

    ''' <summary>
    ''' Each run gets the same Umgebung. With "stop" as its argument, Dispose uses it to stop the
    ''' site.
    ''' </summary>
    Private Sub Starten(ByVal arg As String)
        Dim psi As New ProcessStartInfo(Path.Combine(Repo, "start"), arg)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        For Each kv In Umgebung
            psi.EnvironmentVariables(kv.Key) = kv.Value
        Next
        Using p = Process.Start(psi)
            ' Output is read to the end before WaitForExit, so a full pipe cannot block the
            ' script.
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub

    Private Shared Function FreierPort() As Integer
        ' Port 0 lets the system choose a free port. The listener is stopped right away so that
        ' the site can bind the port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreierPort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' Recursive copy that overwrites existing files and skips obj and .run folders at any depth.
    ''' </summary>
    Private Shared Sub Kopieren(ByVal von As String, ByVal nach As String)
        Directory.CreateDirectory(nach)
        For Each f In Directory.GetFiles(von)
            File.Copy(f, Path.Combine(nach, Path.GetFileName(f)), True)
        Next
        For Each d In Directory.GetDirectories(von)
            If Path.GetFileName(d) <> "obj" AndAlso Path.GetFileName(d) <> ".run" Then Kopieren(d, Path.Combine(nach, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>A new browser session on this site.</summary>
    Public Function Browser() As Browser
        Return New Browser(Url)
    End Function

    ''' <summary>A browser session signed in as the given user through the test-only page.</summary>
    Public Function Angemeldet(Optional ByVal benutzerID As String = TestDaten.Admin) As Browser
        Dim b = Browser()
        b.Gehe("seiten/service/testAnmeldung.aspx?id=" & benutzerID)
        Return b
    End Function

    ''' <summary>
    ''' Stops the site before deleting its folder. A failed delete is ignored, and the folder stays.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Directory.Exists(Root) Then Return
        Starten("stop")
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' Minimal browser: keeps cookies, follows redirects, and posts the last page's form the way a
''' browser does (hidden fields, text fields, checked boxes, selected options, the pressed button).
''' </summary>
Public Class Browser
    Private ReadOnly Basis As Uri
    ''' <summary>
    ''' One container for all requests, so the session cookie from the sign-in page goes along with
    ''' later requests.
    ''' </summary>
    Private ReadOnly Kekse As New CookieContainer
    ''' <summary>
    ''' The body of the last response. Sende parses its form, and relative URLs resolve against
    ''' Adresse, the final URL.
    ''' </summary>
    Public Html As String = ""
    Public Adresse As Uri
    Public Status As Integer

    ''' <summary>The page with its HTML entities decoded, for checking texts.</summary>
    Public ReadOnly Property Text As String
        Get
            Return WebUtility.HtmlDecode(Html)
        End Get
    End Property

    Public Sub New(ByVal url As String)
        Basis = New Uri(url)
        Adresse = Basis
    End Sub

    Public Function Gehe(ByVal url As String) As String
        ' Relative to the current page, so paths such as "../faehigkeiten/..." work from anywhere
        ' on the site.
        Return Anfrage(New Uri(Adresse, url), Nothing, Nothing)
    End Function

    ''' <summary>Posts the page's form with the named button pressed; felder overrides values.</summary>
    Public Function Sende(ByVal knopf As String, Optional ByVal felder As IDictionary(Of String, String) = Nothing,
                          Optional ByVal dateiFeld As String = Nothing, Optional ByVal datei As Byte() = Nothing) As String
        Dim werte As New List(Of KeyValuePair(Of String, String))
        ' Group 3 takes the text up to the next tag, which for a textarea is its content.
        For Each m As Match In Regex.Matches(Html, "<(input|select|textarea)\b([^>]*)>(.*?)(?=</select>|</textarea>|<)", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim attr = m.Groups(2).Value
            Dim name = Attribut(attr, "name")
            If name Is Nothing Then Continue For
            ' An input without a type counts as text.
            Dim typ = If(Attribut(attr, "type"), "text").ToLower
            Select Case m.Groups(1).Value.ToLower
                Case "select"
                    ' For a select, the options up to </select> are searched. The selected option
                    ' is posted, otherwise the first one.
                    Dim ende = Html.IndexOf("</select>", m.Index, StringComparison.OrdinalIgnoreCase)
                    Dim optionen = Html.Substring(m.Index, ende - m.Index)
                    Dim gewaehlt = Regex.Match(optionen, "<option[^>]*selected[^>]*>", RegexOptions.IgnoreCase)
                    If Not gewaehlt.Success Then gewaehlt = Regex.Match(optionen, "<option[^>]*>", RegexOptions.IgnoreCase)
                    If gewaehlt.Success Then werte.Add(New KeyValuePair(Of String, String)(name, If(Attribut(gewaehlt.Value, "value"), "")))
                Case "textarea"
                    ' a browser drops the line break right after <textarea>
                    werte.Add(New KeyValuePair(Of String, String)(name, WebUtility.HtmlDecode(Regex.Replace(m.Groups(3).Value, "^\r?\n", ""))))
                Case Else
                    ' Buttons and file fields are never posted from the scan; only the pressed
                    ' button is added below.
                    If typ = "submit" OrElse typ = "button" OrElse typ = "image" OrElse typ = "file" Then Continue For
                    ' Unchecked boxes and radios are left out. A checked checkbox without a value
                    ' posts "on".
                    If (typ = "checkbox" OrElse typ = "radio") AndAlso Not Regex.IsMatch(attr, "\bchecked\b", RegexOptions.IgnoreCase) Then Continue For
                    werte.Add(New KeyValuePair(Of String, String)(name, If(Attribut(attr, "value"), If(typ = "checkbox", "on", ""))))
            End Select
        Next
        ' An override replaces every entry with the same name, and a Nothing value removes the
        ' field.
        If felder IsNot Nothing Then
            For Each kv In felder
                werte.RemoveAll(Function(w) w.Key = kv.Key)
                If kv.Value IsNot Nothing Then werte.Add(kv)
            Next
        End If
        If knopf IsNot Nothing Then
            ' The button name may carry a prefix ending in "$", and the full name found is what
            ' gets posted. On failure, the message shows the page text without its tags, styles
            ' and scripts.
            Dim k = Regex.Match(Html, "<input[^>]*name=""([^""]*\$)?" & Regex.Escape(knopf) & """[^>]*>")
            Assert.True(k.Success, "Knopf " & knopf & " fehlt auf " & Adresse.ToString & vbLf & Regex.Replace(Regex.Replace(Html, "(?s)<(style|script).*?</\1>|<[^>]*>", " "), "\s+", " "))
            werte.Add(New KeyValuePair(Of String, String)(Attribut(k.Value, "name"), If(Attribut(k.Value, "value"), "")))
        End If
        Dim form = Regex.Match(Html, "<form[^>]*>", RegexOptions.IgnoreCase)
        ' Without an action attribute the form posts back to the current address.
        Dim ziel = New Uri(Adresse, WebUtility.HtmlDecode(If(Attribut(form.Value, "action"), Adresse.ToString)))
        If datei Is Nothing Then
            ' The form is URL-encoded when no file is given.
            Dim daten = String.Join("&", werte.Select(Function(w) Uri.EscapeDataString(w.Key) & "=" & Uri.EscapeDataString(w.Value)))
            Return Anfrage(ziel, System.Text.Encoding.UTF8.GetBytes(daten), "application/x-www-form-urlencoded")
        End If
        ' multipart/form-data with the file, as a browser posts an upload form
        Dim grenze = "----nornetia" & Guid.NewGuid().ToString("N")
        Dim teile As New MemoryStream
        Dim schreibe = Sub(t As String)
                           Dim x = System.Text.Encoding.UTF8.GetBytes(t)
                           teile.Write(x, 0, x.Length)
                       End Sub
        For Each w In werte
            schreibe("--" & grenze & vbCrLf & "Content-Disposition: form-data; name=""" & w.Key & """" & vbCrLf & vbCrLf & w.Value & vbCrLf)
        Next
        schreibe("--" & grenze & vbCrLf & "Content-Disposition: form-data; name=""" & dateiFeld & """; filename=""datei""" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
        teile.Write(datei, 0, datei.Length)
        schreibe(vbCrLf & "--" & grenze & "--" & vbCrLf)
        Return Anfrage(ziel, teile.ToArray, "multipart/form-data; boundary=" & grenze)
    End Function

    Public Shared Function Attribut(ByVal tag As String, ByVal name As String) As String
        ' Takes a double- or single-quoted value. Only one of the two groups matches, so joining
        ' them yields the value, which is then decoded.
        Dim m = Regex.Match(tag, "\b" & name & "\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return WebUtility.HtmlDecode(m.Groups(2).Value & m.Groups(3).Value)
    End Function

    Private Function Anfrage(ByVal ziel As Uri, ByVal daten As Byte(), ByVal art As String) As String
        Dim req = CType(WebRequest.Create(ziel), HttpWebRequest)
        req.CookieContainer = Kekse
        req.UserAgent = "nornetia-tests"
        ' The Referer is the current page, as with a browser navigation.
        req.Referer = Adresse.ToString
        req.Timeout = 120000
        If daten IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = art
            Dim bytes = daten
            Using s = req.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using resp
            Status = CInt(resp.StatusCode)
            ' ResponseUri is the address after any redirect, so later relative URLs resolve
            ' against the page actually shown.
            Adresse = resp.ResponseUri
            Using r As New StreamReader(resp.GetResponseStream(), System.Text.Encoding.UTF8)
                Html = r.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function
End Class
