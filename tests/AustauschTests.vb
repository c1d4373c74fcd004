Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports nornetia.Profile

''' <summary>
''' Exchange and the jobs around it: export and import of .meltenor files (with the duplicate
''' check), the old-data import, the error mail and the page-text harvest.
''' </summary>
Public Class AustauschTests

    ''' <summary>A database file made with the given statements through the Jet stand-in in nornetia.dll.</summary>
    Private Shared Sub DatenbankAnlegen(ByVal pfad As String, ByVal sql As String)
        Directory.CreateDirectory(Path.GetDirectoryName(pfad))
        File.WriteAllBytes(pfad, New Byte() {})
        Dim a = GetType(clsDbAdapter).Assembly
        Dim c As Object = Activator.CreateInstance(a.GetType("System.Data.OleDb.OleDbConnection"))
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & pfad
        c.Open()
        For Each s In sql.Split(";"c)
            If s.Trim <> "" Then Activator.CreateInstance(a.GetType("System.Data.OleDb.OleDbCommand"), s, c).ExecuteNonQuery()
        Next
        c.Close()
    End Sub

    Private Shared Function Meldung(ByVal b As Browser) As String
        Return WebUtility.HtmlDecode(Regex.Match(b.Html, "<span id=""lblMeldung""[^>]*>(.*?)</span>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    ''' <summary>Posts the import form as multipart/form-data with the file (the harness posts url-encoded only).</summary>
    Private Shared Sub Hochladen(ByVal b As Browser, ByVal datei As Byte(), ByVal kennwort As String)
        Dim grenze = "----nornetia" & Guid.NewGuid().ToString("N")
        Dim teile As New IO.MemoryStream
        Dim schreibe = Sub(t As String)
                           Dim x = Text.Encoding.UTF8.GetBytes(t)
                           teile.Write(x, 0, x.Length)
                       End Sub
        Dim felder As New List(Of KeyValuePair(Of String, String))
        For Each m As Match In Regex.Matches(b.Html, "<input type=""hidden""[^>]*>")
            felder.Add(New KeyValuePair(Of String, String)(Browser.Attribut(m.Value, "name"), If(Browser.Attribut(m.Value, "value"), "")))
        Next
        felder.Add(New KeyValuePair(Of String, String)("txtPWD", kennwort))
        felder.Add(New KeyValuePair(Of String, String)("btnImport", "Importieren"))
        For Each f In felder
            schreibe("--" & grenze & vbCrLf & "Content-Disposition: form-data; name=""" & f.Key & """" & vbCrLf & vbCrLf & f.Value & vbCrLf)
        Next
        schreibe("--" & grenze & vbCrLf & "Content-Disposition: form-data; name=""uploadImportdatei""; filename=""export.meltenor""" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
        teile.Write(datei, 0, datei.Length)
        schreibe(vbCrLf & "--" & grenze & "--" & vbCrLf)
        Dim req = CType(WebRequest.Create(New Uri(b.Adresse, "import.aspx")), HttpWebRequest)
        req.CookieContainer = CType(GetType(Browser).GetField("Kekse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(b), CookieContainer)
        req.UserAgent = "nornetia-tests"
        req.Referer = b.Adresse.ToString
        req.Method = "POST"
        req.ContentType = "multipart/form-data; boundary=" & grenze
        Using s = req.GetRequestStream()
            teile.WriteTo(s)
        End Using
        Using resp = CType(req.GetResponse(), HttpWebResponse), r As New StreamReader(resp.GetResponseStream(), Text.Encoding.UTF8)
            b.Adresse = resp.ResponseUri
            b.Html = r.ReadToEnd()
        End Using
    End Sub

    ''' <summary>An export file as export.aspx writes it: the DataSet as UTF-16 XML with schema, DES-encrypted.</summary>
    Private Shared Function Exportdatei(ByVal empfaenger As String, ByVal kennwort As String) As Byte()
        Dim ds As New DataSet("NORNETIAExport")
        ds.Namespace = "NORNETIA"
        ds.Tables.Add("ExportBenutzer").Columns.Add("BenutzerID")
        ds.Tables(0).Rows.Add(empfaenger)
        Dim klar As New MemoryStream, geheim As New MemoryStream
        ds.WriteXml(New Xml.XmlTextWriter(klar, Text.Encoding.Unicode), XmlWriteMode.WriteSchema)
        Dim c As New clsCrypto
        c.Pwd = kennwort
        c.verschluesseln(klar, geheim)
        Return geheim.ToArray
    End Function

    <Fact>
    Public Sub ImportWeistFalschesKennwortUndFremdeEmpfaengerAb()
        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("../importexport/import.aspx?menu=true")
        Hochladen(b, Exportdatei(TestDaten.Zweiter, "richtig12"), "falsch123")
        Assert.Equal("Ungültiges Passwort", Meldung(b))
        Hochladen(b, Exportdatei(TestDaten.Admin, "richtig12"), "richtig12")
        Assert.EndsWith("importexport/import.aspx", b.Adresse.AbsolutePath)
        Assert.Equal("Importdaten passen nicht zum Benutzer.", Meldung(b))
    End Sub

    <Fact>
    Public Sub KontexthilfeAufDerImportseiteStartetKeinenImport()
        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("../importexport/import.aspx?menu=true")
        b.Sende("btnKontextHilfe")
        Assert.Contains("id=""kontextHilfe""", b.Html)
        Assert.Equal("", Meldung(b))
        b.Sende("btnKontextHilfeAus")
        Assert.DoesNotContain("id=""kontextHilfe""", b.Html)
        Assert.Equal("", Meldung(b))
    End Sub

    Private Const AlteDatenbank As String = _
        "CREATE TABLE Benutzer (BenutzerName text, BenZuname text, BenVorname text, Institution text);" & _
        "CREATE TABLE Firmen (FaNr int, Firma text, Branche text, AnzahlMA int, Strasse text, NPlz text, Plz text, Ort text, Telefon text, Bemerkung text, ErstelltVon text, ErstelltAm datetime, VeraendertVon text, VeraendertAm datetime, Lizenzschlüssel text);" & _
        "CREATE TABLE Klienten (KlientNr int, Anrede text, Titel text, Zuname text, Vorname text, Geburtsdatum datetime, ICD_Diagnose text, Hauptdiagnose text, Diagnose text, GDB_Behinderung text, Strasse text, NPlz text, PLZ text, Ort text, Telefon text, Familienstand text, AnzahlKinder int, Taetigkeit text, Status int, Arbeitsunfaehig int, BetrArzt text, RehaMassnahmen text, Berufsanamnese text, Bemerkungen text, schwerbehindert int, ErstelltVon text, ErstelltAm datetime, VeraendertVon text, VeraendertAm datetime);" & _
        "CREATE TABLE Anforderungen (AIdent int, FaNr int, Branche text, Taetigkeit text, TaetigkeitBeschr text, TaetigkeitBeschr2 text, TaetigkeitBeschr3 text, TaetigkeitBeschr4 text, Ansprechpartner text, Telefon text, Qualifikationen text, Einkommen text, Bemerkung text, ErstelltVon text, ErstelltAm datetime, Lizenz text, VeraendertVon text, VeraendertAm datetime);" & _
        "CREATE TABLE AMerkmWerte (AIdent int, BWert text, Bmodus text); CREATE TABLE AMerkmText (AIdent int, MerkmalNr int, MerkmalText text);" & _
        "CREATE TABLE ABemerkungen (AIdent int, NrMerkmal int, NrFolge int, Bemerkung text); CREATE TABLE Faehigkeiten (FIdent int, KlientNr int); CREATE TABLE Vergleiche (VIdent int);" & _
        "CREATE TABLE FirmenZugrRechte (Benutzername text, Ident int, Rechte int); CREATE TABLE KlientenZugrRechte (Benutzername text, Ident int, Rechte int);" & _
        "CREATE TABLE AZugrRechte (Benutzername text, Ident int, Rechte int); CREATE TABLE FZugrRechte (Benutzername text, Ident int, Rechte int); CREATE TABLE VZugrRechte (Benutzername text, Ident int, Rechte int);" & _
        "INSERT INTO Benutzer VALUES ('altuser', 'Alt', 'Anna', 'Amt');" & _
        "INSERT INTO Firmen (FaNr, Firma, Branche, AnzahlMA, Ort, ErstelltAm, VeraendertAm) VALUES (2, 'Alte Firma', 'Unbekannt', 12, 'Bonn', '2004-01-02', '2004-02-03');" & _
        "INSERT INTO Anforderungen (AIdent, FaNr, Taetigkeit, ErstelltAm, VeraendertAm) VALUES (3, 2, 'Lagerarbeit', '2004-01-02', '2004-02-03');" & _
        "INSERT INTO Klienten (KlientNr, Zuname, Vorname, Geburtsdatum, ErstelltAm, VeraendertAm) VALUES (7, 'Alt', 'Kurt', '1970-05-06', '2004-01-02', '2004-02-03');" & _
        "INSERT INTO FirmenZugrRechte VALUES ('altuser', 2, 4); INSERT INTO AZugrRechte VALUES ('altuser', 3, 4); INSERT INTO KlientenZugrRechte VALUES ('altuser', 7, 4)"

    ''' <summary>Reloads the import page until the running step reports its end.</summary>
    Private Shared Sub SchrittAbwarten(ByVal b As Browser)
        For i = 1 To 120
            If Not Meldung(b).Contains("läuft") Then Exit Sub
            Threading.Thread.Sleep(500)
            b.Gehe("alteimbaimport.aspx")
        Next
    End Sub

    <Fact>
    Public Sub AlteDatenbankWirdSchrittweiseUebernommen()
        Using s As New Site(True)
            TestDaten.Einrichten(s.Root)
            DatenbankAnlegen(Path.Combine(s.Root, "alteDB", "meltenor.mdb"), AlteDatenbank & _
                ";INSERT INTO AMerkmWerte VALUES (3, '" & New String("3"c, 160) & "', '" & New String("X"c, 160) & "')")
            Dim b = s.Angemeldet()
            b.Gehe(Regex.Match(b.Html, "[^""]*alteimbaimport.aspx[^""]*").Value)
            For Each knopf In {"btnFirmenImportieren", "btnAnforderungenImportieren", "btnKlientenImportieren"}
                Assert.Matches("name=""" & knopf & """ value=""[^""]*"" id=", b.Html)
                b.Sende(knopf)
                SchrittAbwarten(b)
                Assert.Contains("Import wurde durchgeführt.", Meldung(b))
            Next
            Dim zweiter = Regex.Match(b.Html, "<option value=""(\d+)"">[^<]*zweiter").Groups(1).Value
            b.Sende("btnEinordnen", New Dictionary(Of String, String) From {{"Benutzer:altuser", zweiter}})
            SchrittAbwarten(b)
            Assert.StartsWith("Import ist abgeschlossen.", Meldung(b))

            Dim z = TestDaten.Laden(s.Root, TestDaten.Zweiter), a = TestDaten.Laden(s.Root, TestDaten.Admin)
            Assert.Equal(1, z.DB.getLFirmen(ObjektRecht.orBESITZER).suchen("Alte Firma").Count)
            Assert.Equal(0, a.DB.getLFirmen(ObjektRecht.orBESITZER).suchen("Alte Firma").Count)
            Assert.Equal(1, z.DB.getLKlienten(ObjektRecht.orBESITZER).suchen("Kurt", "Alt").Count)
            Dim lm = z.DB.getLMerkmale(z.DB.getLAnforderungen(ObjektRecht.orBESITZER, Nothing).Values.Cast(Of clsAnforderung).Single())
            Assert.Equal(2, lm(22).Wert)
            Assert.Equal(3, lm(40).Wert)
            b.Gehe("loginWelcome.aspx")
            Assert.DoesNotContain("alteimbaimport.aspx", b.Html)
        End Using
    End Sub

    ''' <summary>A one-message SMTP sink: answers every command with 250 and returns the mail text.</summary>
    Private Shared Function MailEmpfangen(ByVal l As TcpListener) As String
        Using c = l.AcceptTcpClient(), r As New StreamReader(c.GetStream(), Text.Encoding.UTF8), w As New StreamWriter(c.GetStream(), Text.Encoding.ASCII)
            w.NewLine = vbCrLf
            w.AutoFlush = True
            w.WriteLine("220 localhost")
            Dim mail As New Text.StringBuilder, zeile As String = r.ReadLine()
            Do Until zeile Is Nothing OrElse zeile.ToUpper.StartsWith("QUIT")
                If zeile.ToUpper.StartsWith("DATA") Then
                    w.WriteLine("354 weiter")
                    zeile = r.ReadLine()
                    Do Until zeile Is Nothing OrElse zeile = "."
                        mail.AppendLine(zeile)
                        zeile = r.ReadLine()
                    Loop
                End If
                w.WriteLine("250 ok")
                zeile = r.ReadLine()
            Loop
            w.WriteLine("221 ende")
            Return mail.ToString
        End Using
    End Function

    <Fact>
    Public Sub SeitenfehlerKommtPerMail()
        ' Mono's System.Web.Mail always dials port 25 of SMTPServer.
        Dim l As New TcpListener(IPAddress.Loopback, 25)
        l.Start()
        Try
            Using s As New Site(True)
                Dim cfg = Path.Combine(s.Root, "web.config")
                File.WriteAllText(cfg, File.ReadAllText(cfg).Replace("""Feedback"" value=""false""", """Feedback"" value=""true""") _
                    .Replace("""FeedbackSender"" value=""""", """FeedbackSender"" value=""fehler@localhost""") _
                    .Replace("""FeedbackEMail"" value=""""", """FeedbackEMail"" value=""admin@localhost""") _
                    .Replace("""SMTPServer"" value=""""", """SMTPServer"" value=""127.0.0.1"""))
                GetType(Site).GetMethod("Starten", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(s, {""})
                Dim post = Task.Run(Function() MailEmpfangen(l))
                Dim b = s.Browser()
                b.Gehe("seiten/service/login.aspx")
                b.Sende(Nothing, New Dictionary(Of String, String) From {{"__EVENTTARGET", "btnAnmelden"}, {"__EVENTARGUMENT", "verfälscht"}})
                Assert.Equal(500, b.Status)
                Assert.True(post.Wait(60000))
                Assert.Contains("Subject: Meltenor Error", post.Result)
                Assert.Contains("Path: /seiten/service/login.aspx", post.Result)
                Assert.Contains("Exception.Type: System.ArgumentException", post.Result)
            End Using
        Finally
            l.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SeitentexteWerdenGesammelt()
        Dim root = Site.Standard.Root
        Dim mdb = Path.Combine(root, "resources", "resources.mdb")
        DatenbankAnlegen(mdb, File.ReadAllText(Path.Combine(root, "resources", "resources.sql")))
        Try
            Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
            b.Gehe("../importexport/import.aspx")
        Finally
            File.Move(mdb, mdb & ".geerntet")
        End Try
        Dim res = New clsResourcesDB().createResource("de", mdb & ".geerntet", root & "/")
        Dim texte As New Dictionary(Of String, String)
        Using r As New Resources.ResourceReader(res)
            For Each e As DictionaryEntry In r
                texte(CStr(e.Key)) = CStr(e.Value)
            Next
        End Using
        Assert.Equal("Importieren", texte("lan__ueberschriftimport"))
        Assert.Equal("Kontexthilfe einblenden", texte("btnkontexthilfe"))
        Assert.Equal("Persönliche Ordner", texte("lan__navpersoenlicheordner"))
    End Sub

End Class
