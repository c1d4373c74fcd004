Imports System.Net
Imports System.Net.Sockets
Imports nornetia.Profile

''' <summary>
''' Exchange and the jobs around it: export and import of .meltenor files (with the duplicate
''' check), the old-data import, the error mail and the page-text harvest.
''' </summary>
Public Class AustauschTests

    ''' <summary>
    ''' A site of this class's own whose web.config sends error mail to 127.0.0.1 and names the
    ''' admin for the example-profile exchange (restarted by the start script after the change).
    ''' </summary>
    Private Shared ReadOnly Property EigeneSite As Site
        Get
            ' The site is made once and kept for all tests of this class; the ProcessExit handler
            ' disposes it when the test process ends. The config is changed before Neustart, so
            ' the restarted site reads the new values.
            If _EigeneSite Is Nothing Then
                Dim s As New Site(True)
                TestDaten.Einrichten(s.Root)
                Dim cfg = Path.Combine(s.Root, "web.config"), t = File.ReadAllText(cfg)
                For Each kv In {"Feedback=true", "FeedbackSender=fehler@localhost", "FeedbackEMail=admin@localhost", "SMTPServer=127.0.0.1", _
                                "BenutzerExportBeispielprofile=admin", "BenutzerImportBeispielprofileVorschlaege=admin"}
                    Dim k = kv.Split("="c)
                    t = Regex.Replace(t, "key=""" & k(0) & """ value=""[^""]*""", "key=""" & k(0) & """ value=""" & k(1) & """")
                Next
                File.WriteAllText(cfg, t)
                s.Neustart()
                AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() s.Dispose()
                _EigeneSite = s
            End If
            Return _EigeneSite
        End Get
    End Property
    ''' <summary>
    ''' Stays Nothing until EigeneSite is first read.
    ''' </summary>
    Private Shared _EigeneSite As Site

    ''' <summary>A database file made with the given statements through the Jet stand-in in nornetia.dll.</summary>
    Private Shared Sub DatenbankAnlegen(ByVal pfad As String, ByVal sql As String)
        ' The folder and an empty file are made before the connection opens on that path.
        Directory.CreateDirectory(Path.GetDirectoryName(pfad))
        File.WriteAllBytes(pfad, New Byte() {})
        Dim a = GetType(clsDbAdapter).Assembly
        ' The connection and command types are looked up by name in the assembly that holds
        ' clsDbAdapter and used through late binding.
        Dim c As Object = Activator.CreateInstance(a.GetType("System.Data.OleDb.OleDbConnection"))
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & pfad
        c.Open()
        ' The text is split at every ';', so no statement may hold a ';' inside a literal. Empty
        ' pieces, such as those from a leading or trailing ';', are skipped.
        For Each s In sql.Split(";"c)
            If s.Trim <> "" Then Activator.CreateInstance(a.GetType("System.Data.OleDb.OleDbCommand"), s, c).ExecuteNonQuery()
        Next
        c.Close()
    End Sub

    Private Shared Function Meldung(ByVal b As Browser) As String
        ' This takes the decoded inner text of the lblMeldung span. If the page has no such span,
        ' the group is empty and the result is "", which the context-help test relies on.
        Return WebUtility.HtmlDecode(Regex.Match(b.Html, "<span id=""lblMeldung""[^>]*>(.*?)</span>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    Private Shared Sub Hochladen(ByVal b As Browser, ByVal datei As Byte(), ByVal kennwort As String)
        ' The password goes in txtPWD and the file bytes in the upload field uploadImportdatei,
        ' together with the btnImport button.
        b.Sende("btnImport", New Dictionary(Of String, String) From {{"txtPWD", kennwort}}, "uploadImportdatei", datei)
    End Sub

    ''' <summary>An export file as export.aspx writes it: the DataSet as UTF-16 XML with schema, DES-encrypted.</summary>
    Private Shared Function Exportdatei(ByVal empfaenger As String, ByVal kennwort As String) As Byte()
        ' The file names one recipient: a single ExportBenutzer row whose BenutzerID is
        ' empfaenger. The import test uses this both for a wrong password and for a recipient
        ' other than the one signed in.
        Dim ds As New DataSet("NORNETIAExport")
        ds.Namespace = "NORNETIA"
        ds.Tables.Add("ExportBenutzer").Columns.Add("BenutzerID")
        ds.Tables(0).Rows.Add(empfaenger)
        Dim klar As New MemoryStream, geheim As New MemoryStream
        ds.WriteXml(New Xml.XmlTextWriter(klar, Text.Encoding.Unicode), XmlWriteMode.WriteSchema)
        Dim c As New clsCrypto
        ' Pwd is set before verschluesseln, which writes the encrypted form of klar into geheim.
        c.Pwd = kennwort
        c.verschluesseln(klar, geheim)
        Return geheim.ToArray
    End Function

    Private Shared Function NeueFirma(ByVal b As clsBenutzer, ByVal name As String) As clsFirma
        ' The function's name serves as its result variable. Branche and Stand are fixed, so
        ' companies from both users match apart from their owner.
        NeueFirma = New clsFirma(b)
        NeueFirma.FirmaAbteilung = name
        NeueFirma.Branche = "Handel"
        NeueFirma.Stand = New Date(2024, 1, 2)
        b.DB.add(NeueFirma)
    End Function

    Private Shared Function NeuerKlient(ByVal b As clsBenutzer, ByVal vorname As String, ByVal zuname As String) As clsKlient
        ' The client is built the same way, with a fixed birth date.
        NeuerKlient = New clsKlient(b)
        NeuerKlient.Vorname = vorname
        NeuerKlient.Zuname = zuname
        NeuerKlient.Geburtsdatum = New Date(1980, 1, 1)
        b.DB.add(NeuerKlient)
    End Function

    <Fact>
    Public Sub ExportAnZweitenUndImportMitDublette()
        Dim root = Site.Standard.Root
        Dim a = TestDaten.Laden(root, TestDaten.Admin), z = TestDaten.Laden(root, TestDaten.Zweiter)
        Dim f = NeueFirma(a, "Tauschfirma"), k = NeuerKlient(a, "Erika", "Tausch")
        ' The second user already owns a company and a client with the same data, so the import
        ' has to offer a match for each.
        Dim fz = NeueFirma(z, "Tauschfirma"), kz = NeuerKlient(z, "Erika", "Tausch")

        Dim b = Site.Standard.Angemeldet()
        b.Gehe("../importexport/exportAuswahl.aspx?auswahl=kombination")
        ' The combination selection takes the company first and then the client; the page then
        ' counts the two objects selected.
        b.Sende("btnKlienten", Felder("UcListeCommand:4:" & f.FIID, "on"))
        b.Sende("btnWeiter", Felder("UcListeCommand:4:" & k.KID, "on"))
        Assert.Contains("2 Objekte f&#252;r Export ausgew&#228;hlt.", b.Html)
        ' Row -1 names the second user as recipient, and both password fields carry the same
        ' value.
        b.Sende("btnExport", Felder("-1", TestDaten.Zweiter, "txtPWD1", "tausch123", "txtPWD2", "tausch123"))
        Dim link = Regex.Match(b.Html, "id=""LinkExportdatei"" href=""([^""]+)""").Groups(1).Value
        ' The file is fetched with a separate WebClient, outside the browser, from the link the
        ' export page shows.
        Dim datei = New WebClient().DownloadData(New Uri(b.Adresse, link))

        Dim bz = Site.Standard.Angemeldet(TestDaten.Zweiter)
        bz.Gehe("../importexport/import.aspx?menu=true")
        Hochladen(bz, datei, "tausch123")
        Assert.True(bz.Adresse.AbsolutePath.EndsWith("importexport/importAbgleich.aspx"), bz.Html)
        ' For each of the second user's existing duplicates, the match page offers a db: option
        ' with its id.
        Assert.Contains("value='db:" & kz.KID & "'", bz.Html)
        Assert.Contains("value='db:" & fz.FIID & "'", bz.Html)
        ' Opened again, the page offers the same choice.
        bz.Gehe("importAbgleich.aspx")
        Assert.Contains("value='db:" & kz.KID & "'", bz.Html)
        ' The client is kept as stored, the company is taken from the file (the checked default).
        bz.Sende("btnUebernehmen", Felder("G" & k.KID, "db:" & kz.KID))
        Assert.Contains("Der Import war erfolgreich.", bz.Html)
        Assert.Equal(2, z.DB.getLFirmen(ObjektRecht.orBESITZER).suchen("Tauschfirma").Count)
        Assert.Equal(1, z.DB.getLKlienten(ObjektRecht.orLESEN).suchen("Erika", "Tausch").Count)
    End Sub

    <Fact>
    Public Sub ExportPrueftEmpfaengerKennwortUndZustimmung()
        Dim root = Site.Standard.Root
        Dim a = TestDaten.Laden(root, TestDaten.Admin), z = TestDaten.Laden(root, TestDaten.Zweiter)
        Dim f = NeueFirma(a, "Lesefirma")
        ' The second user only gets read access to the admin's company, which makes the owner's
        ' consent necessary for the export.
        a.DB.startTransaction()
        a.DB.addRecht_T(f.FIID, z.BID, ObjektRecht.orLESEN)
        a.DB.commit()

        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("../importexport/exportAuswahl.aspx?auswahl=firmen")
        b.Sende("btnWeiter", Felder("UcListeCommand:4:" & f.FIID, "on"))
        Assert.True(b.Html.Contains("id=""RowSensibleDaten"""), b.Html)
        ' Three recipient rows are added. The page then has 6 such text fields; deleting row -2
        ' leaves 5, and the entry that was in row -3 moves into row -2.
        b.Sende("btnNeueZeilenEinfuegen", Felder("-1", TestDaten.Admin, "-2", "weg", "-3", "dritter"))
        Assert.Equal(6, Regex.Matches(b.Html, "type='text' class='cbtn'").Count)
        b.Sende(Nothing, Felder("D-2", "Löschen"))
        Assert.Contains("name='-2' value='dritter'", b.Html)
        Assert.Equal(5, Regex.Matches(b.Html, "type='text' class='cbtn'").Count)

        ' The checks run in this order, each with its own message: mismatched confirmation, a
        ' password shorter than 8 characters (tausch has 6), no recipient, and missing owner
        ' consent. Only the last request, with consent ticked, produces the file link.
        b.Sende("btnExport", Felder("txtPWD1", "tausch123", "txtPWD2", "tausch124"))
        Assert.Equal("Kennwortbestätigung fehlgeschlagen", Meldung(b))
        b.Sende("btnExport", Felder("txtPWD1", "tausch", "txtPWD2", "tausch"))
        Assert.Equal("Kennwort muss mindestens aus 8 Zeichen bestehen.", Meldung(b))
        b.Sende("btnExport", Felder("-1", "", "-2", "", "txtPWD1", "tausch123", "txtPWD2", "tausch123"))
        Assert.Equal("Bitte mindestens eine BenutzerID angeben.", Meldung(b))
        b.Sende("btnExport", Felder("-1", TestDaten.Admin, "txtPWD1", "tausch123", "txtPWD2", "tausch123"))
        Assert.Equal("Zustimmung des Besitzers fehlt.", Meldung(b))
        b.Sende("btnExport", Felder("-1", TestDaten.Admin, "txtPWD1", "tausch123", "txtPWD2", "tausch123", "cbExportSensibleDaten", "on"))
        Assert.Contains("id=""LinkExportdatei"" href=""../../export/Export-", b.Html)
    End Sub

    <Fact>
    Public Sub BeispielprofileGehenOhneFormularInDieDatei()
        ' Only this site names the admin for the example-profile exchange in web.config.
        Dim a = TestDaten.Laden(EigeneSite.Root, TestDaten.Admin)
        Dim p As New clsAnforderung(a.DB.getBeispielFirma)
        p.Taetigkeit = "Beispieltätigkeit"
        p.MerkmalListe = a.DB.getLMerkmale(p)
        a.DB.add(p, p.MerkmalListe)

        Dim b = EigeneSite.Angemeldet()
        b.Gehe("../importexport/exportAuswahl.aspx?menu=true")
        Assert.Contains("auswahl=beispielprofilevorschlag", b.Html)
        b.Gehe("exportAuswahl.aspx?auswahl=beispielprofile")
        ' Choosing the example profile leads straight to the file link, with no recipient form or
        ' export button.
        b.Sende("btnWeiter", Felder("UcListeCommand:5:" & p.ID, "on"))
        Assert.DoesNotContain("btnExport", b.Html)
        Dim link = Regex.Match(b.Html, "id=""LinkExportdatei"" href=""([^""]+)""").Groups(1).Value
        Assert.NotEmpty(New WebClient().DownloadData(New Uri(b.Adresse, link)))
        b.Gehe("import.aspx")
        Assert.Contains("id=""rbBeispielprofile""", b.Html)
        Assert.Contains("id=""rbBeispielprofileVorschlag""", b.Html)

        ' The second user is not named in those settings, so neither page offers the
        ' example-profile options to it.
        Dim z = EigeneSite.Angemeldet(TestDaten.Zweiter)
        z.Gehe("../importexport/exportAuswahl.aspx")
        Assert.DoesNotContain("auswahl=beispielprofile", z.Html)
        z.Gehe("import.aspx")
        Assert.DoesNotContain("rbBeispielprofile", z.Html)
    End Sub

    <Fact>
    Public Sub ImportWeistFalschesKennwortUndFremdeEmpfaengerAb()
        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("../importexport/import.aspx?menu=true")
        Hochladen(b, Exportdatei(TestDaten.Zweiter, "richtig12"), "falsch123")
        Assert.Equal("Ungültiges Passwort", Meldung(b))
        ' With the right password, a file made for the admin is still refused for the second user,
        ' and the page stays on import.aspx.
        Hochladen(b, Exportdatei(TestDaten.Admin, "richtig12"), "richtig12")
        Assert.EndsWith("importexport/import.aspx", b.Adresse.AbsolutePath)
        Assert.Equal("Importdaten passen nicht zum Benutzer.", Meldung(b))
    End Sub

    <Fact>
    Public Sub KontexthilfeAufDerImportseiteStartetKeinenImport()
        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("../importexport/import.aspx?menu=true")
        ' Showing and hiding the context help both post back, yet neither sets a message.
        b.Sende("btnKontextHilfe")
        Assert.Contains("id=""kontextHilfe""", b.Html)
        Assert.Equal("", Meldung(b))
        b.Sende("btnKontextHilfeAus")
        Assert.DoesNotContain("id=""kontextHilfe""", b.Html)
        Assert.Equal("", Meldung(b))
    End Sub

    ''' <summary>
    ''' The old database holds one user altuser and one company (number 2). Its profile (3) refers
    ''' to company 2, and there is one client (7). Each of the three objects has a rights row for
    ''' altuser.
    ''' </summary>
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
        ' There are at most 120 reloads, 500 ms apart, so about a minute. If the step is still
        ' running after that, the sub just returns and the next assertion fails.
        For i = 1 To 120
            If Not Meldung(b).Contains("läuft") Then Exit Sub
            Threading.Thread.Sleep(500)
            b.Gehe("alteimbaimport.aspx")
        Next
    End Sub

    <Fact>
    Public Sub AlteDatenbankWirdSchrittweiseUebernommen()
        Dim s = EigeneSite
        ' The appended statement gives profile 3 a feature row of 160 characters in each column.
        ' Its leading ';' only makes an empty piece, which is skipped.
        DatenbankAnlegen(Path.Combine(s.Root, "alteDB", "meltenor.mdb"), AlteDatenbank & _
            ";INSERT INTO AMerkmWerte VALUES (3, '" & New String("3"c, 160) & "', '" & New String("X"c, 160) & "')")
        Dim b = s.Angemeldet()
        ' The import page is reached through the link on the page shown after signing in.
        b.Gehe(Regex.Match(b.Html, "[^""]*alteimbaimport.aspx[^""]*").Value)
        ' Companies, profiles and clients are imported in this order. Each button must be on the
        ' page before it is pressed, and each step must finish first.
        For Each knopf In {"btnFirmenImportieren", "btnAnforderungenImportieren", "btnKlientenImportieren"}
            Assert.Matches("name=""" & knopf & """ value=""[^""]*"" id=", b.Html)
            b.Sende(knopf)
            SchrittAbwarten(b)
            Assert.Contains("Import wurde durchgeführt.", Meldung(b))
        Next
        ' The option value of the user whose text contains zweiter is used to assign the old user
        ' altuser to that account.
        Dim zweiter = Regex.Match(b.Html, "<option value=""(\d+)"">[^<]*zweiter").Groups(1).Value
        b.Sende("btnEinordnen", New Dictionary(Of String, String) From {{"Benutzer:altuser", zweiter}})
        SchrittAbwarten(b)
        Assert.StartsWith("Import ist abgeschlossen.", Meldung(b))

        Dim z = TestDaten.Laden(s.Root, TestDaten.Zweiter), a = TestDaten.Laden(s.Root, TestDaten.Admin)
        ' Everything altuser owned now belongs to the second user, and none of it to the admin.
        Assert.Equal(1, z.DB.getLFirmen(ObjektRecht.orBESITZER).suchen("Alte Firma").Count)
        Assert.Equal(0, a.DB.getLFirmen(ObjektRecht.orBESITZER).suchen("Alte Firma").Count)
        Assert.Equal(1, z.DB.getLKlienten(ObjektRecht.orBESITZER).suchen("Kurt", "Alt").Count)
        ' Single requires that the second user owns exactly one profile on this site, the one
        ' imported from the old data.
        Dim lm = z.DB.getLMerkmale(z.DB.getLAnforderungen(ObjektRecht.orBESITZER, Nothing).Values.Cast(Of clsAnforderung).Single())
        Assert.Equal(2, lm(22).Wert)
        Assert.Equal(3, lm(40).Wert)
        ' Once the import is finished, the welcome page no longer links to it.
        b.Gehe("loginWelcome.aspx")
        Assert.DoesNotContain("alteimbaimport.aspx", b.Html)
    End Sub

    ''' <summary>A one-message SMTP sink: answers every command with 250 and returns the mail text.</summary>
    Private Shared Function MailEmpfangen(ByVal l As TcpListener) As String
        ' The reader decodes UTF-8 and the writer sends ASCII lines ending in CRLF. AutoFlush
        ' pushes each reply out before the next read.
        Using c = l.AcceptTcpClient(), r As New StreamReader(c.GetStream(), Text.Encoding.UTF8), w As New StreamWriter(c.GetStream(), Text.Encoding.ASCII)
            w.NewLine = vbCrLf
            w.AutoFlush = True
            w.WriteLine("220 localhost")
            Dim mail As New Text.StringBuilder, zeile As String = r.ReadLine()
            ' The loop ends on QUIT or when the client closes the connection. Any other command,
            ' DATA included once its body is read, gets 250.
            Do Until zeile Is Nothing OrElse zeile.ToUpper.StartsWith("QUIT")
                If zeile.ToUpper.StartsWith("DATA") Then
                    w.WriteLine("354 weiter")
                    zeile = r.ReadLine()
                    ' The body lines up to the single "." are collected as the mail text.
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
            ' The sink is started before the faulty request, so the site's mail connection is
            ' accepted.
            Dim post = Task.Run(Function() MailEmpfangen(l))
            Dim b = EigeneSite.Browser()
            b.Gehe("seiten/service/login.aspx")
            ' A postback with a forged event argument makes the login page fail with status 500.
            ' The mail then names the page path and an ArgumentException.
            b.Sende(Nothing, New Dictionary(Of String, String) From {{"__EVENTTARGET", "btnAnmelden"}, {"__EVENTARGUMENT", "verfälscht"}})
            Assert.Equal(500, b.Status)
            ' The test waits up to 60 seconds for the mail to arrive.
            Assert.True(post.Wait(60000))
            Assert.Contains("Subject: Meltenor Error", post.Result)
            Assert.Contains("Path: /seiten/service/login.aspx", post.Result)
            Assert.Contains("Exception.Type: System.ArgumentException", post.Result)
        Finally
            ' Stopping the listener in Finally frees port 25 even when an assertion fails.
            l.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SeitentexteWerdenGesammelt()
        Dim root = Site.Standard.Root
        Dim mdb = Path.Combine(root, "resources", "resources.mdb")
        ' resources.mdb is created from resources.sql in the site's resources folder before the
        ' page is visited.
        DatenbankAnlegen(mdb, File.ReadAllText(Path.Combine(root, "resources", "resources.sql")))
        Try
            Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
            b.Gehe("../importexport/import.aspx")
        Finally
            ' The file is moved away in Finally, so it never stays under its original name, even
            ' if the page fails.
            File.Move(mdb, mdb & ".geerntet")
        End Try
        ' The moved file is turned into a resource stream for language de. Its keys, in lower
        ' case, are read into texte, where a later entry with the same key overwrites an earlier
        ' one.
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
