Imports System.Net
Imports nornetia.Profile

''' <summary>
''' Service and administration: installation, login, user and session administration, password,
''' language, logoff (through the running site), and the adapter calls the installation rests on.
''' </summary>
Public Class ServiceTests

    ''' <summary>The decoded text of the page's element with this id (a label's message).</summary>
    Private Shared Function Meldung(ByVal b As Browser, ByVal id As String) As String
        ' Captures the text between the opening tag of the element with this id and the next "<",
        ' HTML-decoded. The result is empty when no such element exists.
        Return WebUtility.HtmlDecode(Regex.Match(b.Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Private Shared Function Admin() As clsBenutzer
        Return TestDaten.Laden(Site.Standard.Root, TestDaten.Admin)
    End Function

    ''' <summary>A user of the shared site, stored by the admin with his AdminID, as benutzer.aspx does.</summary>
    Private Shared Function Anlegen(ByVal id As String) As clsBenutzer
        Dim b = TestDaten.NeuerBenutzer(id, False)
        ' The user is stored through the admin's adapter, because addBenutzer from a non-admin
        ' throws, as the later test shows. The LizenzMELTENOR value is needed for the completeness
        ' check to pass.
        b.AdminID = TestDaten.Admin
        b.LizenzMELTENOR = "L-1"
        Admin().DB.addBenutzer(b)
        Return b
    End Function

    Private Shared Function Formular(ByVal id As String, ByVal vorname As String) As Dictionary(Of String, String)
        ' A complete form for creating the administrator. Tests pass an empty first name to
        ' trigger the required-field check; the software licence given here is refused as invalid.
        Return Felder("txtBenutzerID", id, "txtVorname", vorname, "txtZuname", "Zuname", "txtInstitution", "Institut",
                      "txtLizenzMELTENOR", "L-1", "txtLizenzSoftware", "0000-1111-2222-3333-4444",
                      "txtKennwort1", "geheim12", "txtKennwort2", "geheim12")
    End Function

    <Fact>
    Public Sub InstallationVerlangtAlleFelderUndEineGueltigeLizenz()
        Using s As New Site(False)
            Dim b = s.Browser()
            b.Gehe("seiten/service/login.aspx")
            Assert.Contains("Administrator anlegen", b.Html)
            ' The empty first name is caught before the licence is checked.
            b.Sende("btnAnlegen", Formular("admin1", ""))
            Assert.Contains("Bitte füllen Sie alle erforderlichen Felder aus.", b.Text)
            b.Sende("btnAnlegen", Formular("admin1", "Vorname"))
            Assert.Contains("Ihre Softwarelizenz ist nicht gültig.", b.Text)
            ' After the refused licence nothing is stored: there is no parameter file and the user
            ' list is empty.
            Assert.False(File.Exists(Path.Combine(s.Root, "db", "parameter.par")))
            Assert.Equal(0, TestDaten.Adapter(s.Root).getBenutzerListe().Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AnmeldungWeistAbZaehltFehlversucheUndPrueftDieLizenz()
        Dim u = Anlegen("svlogin")
        Dim b = Site.Standard.Browser()
        b.Gehe("seiten/service/login.aspx")
        Dim anmelden = Sub(id As String, kw As String) b.Sende("btnAnmelden", Felder("txtBenutzerID", id, "txtKennwort", kw))
        ' Each login failure is read from the label lblFehlerLogin: a missing ID, an unknown user,
        ' then the right password but no valid licence.
        anmelden("", "")
        Assert.Equal("Die BenutzerID fehlt.", Meldung(b, "lblFehlerLogin"))
        anmelden("niemand", "geheim12")
        Assert.Equal("Ihre Eingabe ist ungültig.", Meldung(b, "lblFehlerLogin"))
        anmelden("svlogin", TestDaten.Kennwort)
        Assert.Equal("Ihre Softwarelizenz ist nicht gültig.", Meldung(b, "lblFehlerLogin"))
        ' After the licence failure, the page offers a licence box.
        Assert.Contains("name=""txtLizenzSoftware""", b.Html)
        b.Sende("btnAnmelden", Felder("txtBenutzerID", "svlogin", "txtKennwort", TestDaten.Kennwort, "txtLizenzSoftware", "1234-5678-9ABC-DEF0-1234"))
        Assert.Equal("Ihre Softwarelizenz ist nicht gültig.", Meldung(b, "lblFehlerLogin"))
        Assert.EndsWith("service/login.aspx", b.Adresse.AbsolutePath)
        ' The refused licence is not stored; the user's LizenzSoftware stays empty.
        Assert.Equal("", Admin().DB.getBenutzer(u.BID).LizenzSoftware)
        ' the typed licence stays in the text box (view state): a new browser logs in without it
        b = Site.Standard.Browser()
        b.Gehe("seiten/service/login.aspx")
        For i = 1 To 5
            anmelden("svlogin", "falsch")
            Assert.Equal("Ihre Eingabe ist ungültig.", Meldung(b, "lblFehlerLogin"))
        Next
        ' Five wrong passwords are counted exactly.
        Assert.Equal(5, Admin().DB.getBenutzer(u.BID).AnzahlLoginFehl)
        ' After those five, even the right password is rejected with the too-many-attempts
        ' message.
        anmelden("svlogin", TestDaten.Kennwort)
        Assert.Equal("Die Anzahl der falschen Versuche ist überschritten.", Meldung(b, "lblFehlerLogin"))

        Dim a = Admin()
        Dim g = a.DB.getBenutzer(u.BID)
        ' Status 255 gets the locked-account message.
        g.Status = 255
        a.DB.speicherBenutzer(g)
        anmelden("svlogin", TestDaten.Kennwort)
        Assert.Equal("Ihr Konto ist gesperrt. Wenden Sie sich bitte an Ihren Administrator.", Meldung(b, "lblFehlerLogin"))
        g.Status = 0
        ' With the status reset and GueltigBis set to the day before today, the account counts as
        ' expired.
        g.GueltigBis = Today.AddDays(-1)
        a.DB.speicherBenutzer(g)
        anmelden("svlogin", TestDaten.Kennwort)
        Assert.Equal("Ihr Konto ist nicht mehr gültig.", Meldung(b, "lblFehlerLogin"))
    End Sub

    <Fact>
    Public Sub BenutzerlisteSortiertNachDenVierSpalten()
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("benutzerliste.aspx?menu=true")
        ' The lambda reads b.Html anew on every call, collecting the link texts of the
        ' benutzer.aspx?bid= links.
        Dim ids = Function() Regex.Matches(b.Html, "benutzer\.aspx\?bid=\d+"">([^<]*)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        Dim auf = ids()
        Assert.Contains(TestDaten.Zweiter, auf)
        ' The default order is ascending by user ID, ignoring case.
        Assert.Equal(auf.OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase), auf)
        ' Requesting the current sort column again reverses the order and shows the descending
        ' icon.
        b.Gehe("benutzerliste.aspx?sortierung=benutzerid")
        Assert.Equal(Enumerable.Reverse(auf), ids())
        Assert.Contains("sortDesc.gif", b.Html)
        ' Each column is requested right after a different one, so each comes up ascending.
        For Each spalte In {"vorname", "zuname", "letzterlogin", "benutzerid"}
            b.Gehe("benutzerliste.aspx?sortierung=" & spalte)
            Assert.Matches("sortierung=" & spalte & "'>[^<]*&nbsp;<img src='../../bilder/sortAsc.gif'", b.Html)
        Next
    End Sub

    <Fact>
    Public Sub NeuerUndGeaenderterBenutzerScheiternAnDerLizenz()
        Dim u = Anlegen("svbearbeiten")
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("benutzerliste.aspx")
        b.Sende("btnNeuerBenutzer")
        ' A new user is opened with bid=-1.
        Assert.EndsWith("benutzer.aspx?bid=-1", b.Adresse.PathAndQuery)
        b.Sende("btnAnlegen", Formular("svneu", "Vorname"))
        Assert.Contains("Ihre Softwarelizenz ist nicht gültig.", b.Text)
        ' The refused licence leaves no stored user.
        Assert.Null(TestDaten.Laden(Site.Standard.Root, "svneu"))

        b.Gehe("benutzer.aspx?bid=" & u.BID)
        Assert.Contains("value=""svbearbeiten""", b.Html)
        b.Sende("btnSpeichern", Felder("txtVorname", "Anders"))
        Assert.Contains("Ihre Softwarelizenz ist nicht gültig.", b.Text)
        ' Only the first name was posted, and the stored one stays "Test", the value NeuerBenutzer
        ' gives.
        Assert.Equal("Test", Admin().DB.getBenutzer(u.BID).Vorname)
    End Sub

    <Fact>
    Public Sub GeloeschterBenutzerUebergibtSeineObjekte()
        Dim u = Anlegen("svloeschen")
        ' A separate load gives an adapter acting as the new user, so he owns the firm created
        ' next.
        Dim eigen = TestDaten.Laden(Site.Standard.Root, "svloeschen")
        Dim f As New clsFirma(eigen)
        f.FirmaAbteilung = "Firma von svloeschen"
        eigen.DB.add(f)
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("benutzer.aspx?bid=" & u.BID)
        b.Sende("btnLoeschen")
        Assert.EndsWith("service/benutzerLoeschen.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnJa")
        ' The confirmation message counts one transferred object: the single firm.
        Assert.Contains("Es wurden 1 Objekte übergeben.", b.Text)
        Assert.Null(TestDaten.Laden(Site.Standard.Root, "svloeschen"))
        ' The admin now owns the firm.
        Assert.NotNull(Admin().DB.getFirma(ObjektRecht.orBESITZER, f.FIID))
    End Sub

    <Fact>
    Public Sub AdminMeldetEineAndereSitzungAb()
        Dim z = Site.Standard.Angemeldet(TestDaten.Zweiter)
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("benutzer_session.aspx?menu=true")
        ' The pattern finds the second user's cell, then the first field after it named
        ' "cmd:2:...". That checkbox is ticked and posted to end the session.
        Dim zeile = Regex.Match(b.Html, "<td[^>]*>" & TestDaten.Zweiter & "</td>.*?name='(cmd:2:[^']+)'", RegexOptions.Singleline)
        Assert.True(zeile.Success)
        b.Sende("btnBenutzerAbmelden", Felder(zeile.Groups(1).Value, "on"))
        Assert.DoesNotContain(zeile.Groups(1).Value, b.Html)
        ' Z's session is gone, so the guarded page sends him to login.
        z.Gehe("loginWelcome.aspx")
        Assert.EndsWith("service/login.aspx", z.Adresse.AbsolutePath)
    End Sub

    <Fact>
    Public Sub DoppelteAnmeldungUndKomprimieren()
        ' A separate site keeps compacting and the double-login setting away from the shared site.
        Using s As New Site(True)
            TestDaten.Einrichten(s.Root)
            Dim z = s.Angemeldet(TestDaten.Zweiter)
            Dim b = s.Angemeldet()
            b.Gehe("benutzer_session.aspx")
            b.Sende("btnKomprimieren")
            ' The first press is refused while Z is logged in.
            Assert.Contains("Es gibt noch angemeldete Benutzer.", b.Html)
            ' The button toggles the setting; the adapter confirms it between the two presses.
            b.Sende("btnDoppelteAnmeldung")
            Assert.Contains("Doppelte Anmeldung ist erlaubt.", b.Html)
            Assert.True(TestDaten.Laden(s.Root, TestDaten.Admin).DB.DoppelteAnmeldung)
            b.Sende("btnDoppelteAnmeldung")
            Assert.Contains("Doppelte Anmeldung ist nicht erlaubt.", b.Html)
            ' The second press goes ahead while Z is still logged in. It keeps both users and ends
            ' Z's session.
            b.Sende("btnKomprimieren")
            Assert.Contains("Datenbank wurde komprimiert.", b.Html)
            Assert.Equal(2, TestDaten.Adapter(s.Root).getBenutzerListe().Rows.Count)
            z.Gehe("loginWelcome.aspx")
            Assert.EndsWith("service/login.aspx", z.Adresse.AbsolutePath)
        End Using
    End Sub

    <Fact>
    Public Sub KennwortAendernPrueftAltesUndNeuesKennwort()
        Anlegen("svkennwort")
        Dim b = Site.Standard.Angemeldet("svkennwort")
        ' The menu offers the password change to this non-admin user.
        Assert.Contains("kennwortAendern.aspx", b.Html)
        b.Gehe("kennwortAendern.aspx?menu=true")
        Dim aendern = Sub(alt As String, neu As String, wiederholt As String) b.Sende("btnAendern", Felder("txtKennwortAlt", alt, "txtKennwort1", neu, "txtKennwort2", wiederholt))
        ' The old password is checked first, then old against new, then the minimum length of 6,
        ' then the repetition.
        aendern("falsch12", "neues123", "neues123")
        Assert.Contains("Kennwort ist falsch.", b.Text)
        aendern(TestDaten.Kennwort, TestDaten.Kennwort, TestDaten.Kennwort)
        Assert.Contains("Altes und neues Kennwort sind gleich.", b.Text)
        aendern(TestDaten.Kennwort, "kurz", "kurz")
        Assert.Contains("Kennwort muss mindestens aus 6 Zeichen bestehen.", b.Text)
        aendern(TestDaten.Kennwort, "neues123", "anders12")
        Assert.Contains("Kennwortbestätigung fehlgeschlagen", b.Text)
        aendern(TestDaten.Kennwort, "neues123", "neues123")
        Assert.Contains("Daten wurden gespeichert.", b.Text)
        ' The stored password now matches the new one.
        Assert.True(TestDaten.Laden(Site.Standard.Root, "svkennwort").Kennwort.gleich("neues123"))

        Dim l = Site.Standard.Browser()
        l.Gehe("seiten/service/login.aspx")
        ' Login with the new password gets past the password check and stops only at the licence.
        l.Sende("btnAnmelden", Felder("txtBenutzerID", "svkennwort", "txtKennwort", "neues123"))
        Assert.Contains("Ihre Softwarelizenz ist nicht gültig.", l.Text)
    End Sub

    <Fact>
    Public Sub SpracheWaehlenSpeichertDieSprache()
        Anlegen("svsprache")
        ' The language is set to English first, so storing German is a visible change.
        TestDaten.Laden(Site.Standard.Root, "svsprache").DB.setBenutzerSprache("en")
        Dim b = Site.Standard.Angemeldet("svsprache")
        b.Gehe("benutzer_sprache.aspx?menu=true")
        Assert.Contains("value=""de""", b.Html)
        ' Posting without fields sends the preselected choice, which is expected to be German.
        b.Sende("btnAuswaehlen")
        Assert.Contains("Die Sprache wurde gespeichert.", b.Text)
        Assert.Equal("de", TestDaten.Laden(Site.Standard.Root, "svsprache").Sprache)
    End Sub

    <Fact>
    Public Sub AbmeldenBeendetDieSitzung()
        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("abmelden.aspx")
        Assert.EndsWith("service/login.aspx", b.Adresse.AbsolutePath)
        ' After logoff, the guarded page sends the browser back to login.
        b.Gehe("loginWelcome.aspx")
        Assert.EndsWith("service/login.aspx", b.Adresse.AbsolutePath)
    End Sub

    <Fact>
    Public Sub VerwaltungsseitenNurFuerAdmins()
        Dim z = Site.Standard.Angemeldet(TestDaten.Zweiter)
        z.Gehe("benutzerliste.aspx")
        ' A non-admin asking for the user list is sent to login.
        Assert.EndsWith("service/login.aspx", z.Adresse.AbsolutePath)
        ' A fresh login is made, because the previous browser ended on the login page.
        z = Site.Standard.Angemeldet(TestDaten.Zweiter)
        z.Gehe("benutzer_session.aspx")
        ' The session page opens for him, but without the button to log other users off.
        Assert.DoesNotContain("btnBenutzerAbmelden", z.Html)
    End Sub

    ''' <summary>
    ''' What btnAnlegen does for ACCESS2002 once the licence check has passed (db.login is skipped
    ''' here: its licence check is not passed): admin, example firm, new database password, parameter file.
    ''' </summary>
    <Fact>
    Public Sub InstallationLegtAdminBeispielfirmaKennwortUndParameterDateiAn()
        ' The installation runs in its own temporary folder, which the Finally block deletes.
        Dim ordner = Path.Combine(Path.GetTempPath(), "inst-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Try
            Dim mdb = Path.Combine(ordner, "meltenor.mdb")
            File.Copy(Path.Combine(Site.Repo, "src", "db", "meltenor.mdb"), mdb)
            Dim pd As New clsDateiParameter(Path.Combine(ordner, "parameter.par"))
            Dim bnt As New clsBenutzer("", "")
            bnt.Admin = True
            bnt.BenutzerID = "admin1"
            bnt.Zuname = "Zuname" : bnt.Vorname = "Vorname" : bnt.Institution = "Institut"
            bnt.DBAdapter = "Access2002"
            bnt.setSprachen("de;en")
            bnt.Kennwort.Wert = "geheim12"
            ' The adapter opens the copy with the password currently held by the parameter object.
            Dim dba As New clsDBAdapterAccess2002(pd.ParamDBAccessKennwort, mdb)
            dba.createAdmin(bnt)
            ' the user as dba.login returns it (with its BID), which createBeispielfirma makes the owner
            TestDaten.AdapterBenutzer(dba, dba.getBenutzer(CInt(dba.getBenutzerListe().Rows(0)("BID"))))
            dba.createBeispielfirma(bnt)
            ' The password returned by verschluesseln replaces the old one in the parameters and
            ' is saved first. Admin ID, adapter and languages follow in a second save.
            pd.ParamDBAccessKennwort = dba.verschluesseln(mdb, Path.Combine(ordner, "imbacompact.mdb"), pd.ParamDBAccessKennwort)
            pd.saveParameters()
            pd.ParamAdminID = bnt.BenutzerID
            pd.ParamDbAdapter = bnt.DBAdapter
            pd.ParamSprachen = bnt.getStringSprache
            pd.saveParameters()

            Dim gelesen As New clsDateiParameter(Path.Combine(ordner, "parameter.par"))
            ' The file is read back and its protection checked before its values are trusted in
            ' the assertions.
            gelesen.parameterSchutzPruefen()
            Assert.Equal(8, gelesen.ParamDBAccessKennwort.Length)
            Assert.Equal("admin1", gelesen.ParamAdminID)
            Assert.Equal("de;en", gelesen.ParamSprachen)
            ' Opening the database with the stored password proves that the file and the database
            ' agree.
            Dim db As New clsDBAdapterAccess2002(gelesen.ParamDBAccessKennwort, mdb)
            Dim liste = db.getBenutzerListe()
            Assert.Equal(1, liste.Rows.Count)
            Dim a = db.getBenutzer(CInt(liste.Rows(0)("BID")))
            Assert.True(a.Admin)
            Assert.True(a.Kennwort.gleich("geheim12"))
            TestDaten.AdapterBenutzer(db, a)
            Assert.Equal("Beispielfirma", db.getBeispielFirma().FirmaAbteilung)
        Finally
            Directory.Delete(ordner, True)
        End Try
    End Sub

    <Fact>
    Public Sub NurDerAdminLegtBenutzerAnUndSpeichertSie()
        Dim z = TestDaten.Laden(Site.Standard.Root, TestDaten.Zweiter)
        Dim n = TestDaten.NeuerBenutzer("svnichtadmin", False)
        ' A non-admin gets the error "FMFehler" both for adding a user and for saving one.
        Assert.Equal("FMFehler", Assert.Throws(Of clsMeltenorException)(Function() z.DB.addBenutzer(n)).Message)
        Assert.Equal("FMFehler", Assert.Throws(Of clsMeltenorException)(Function() z.DB.speicherBenutzer(z)).Message)

        Dim u = Anlegen("svneuerbenutzer")
        ' add assigns a positive BID to the stored user.
        Assert.True(u.BID > 0)
        Dim eigen = TestDaten.Laden(Site.Standard.Root, "svneuerbenutzer")
        ' A user stored by the admin has an example firm of his own.
        Assert.NotNull(eigen.DB.getBeispielFirma())
        Dim a = Admin()
        Dim g = a.DB.getBenutzer(u.BID)
        g.Institution = "Anderes Institut"
        a.DB.speicherBenutzer(g)
        Assert.Equal("Anderes Institut", a.DB.getBenutzer(u.BID).Institution)
    End Sub

    <Fact>
    Public Sub PflichtfelderUndLizenzDesBenutzers()
        Dim b As New clsBenutzer("admin", "geheim12")
        b.Admin = True
        ' A five-character ID such as "admin" is too short for an administrator. "admin1", with
        ' six characters, passes this check.
        Assert.Equal("FMAdminIDIstZuKurz", Assert.Throws(Of clsMeltenorException)(Function() b.vollstaenidgFuerBenutzerSpeichern()).Message)
        b.BenutzerID = "admin1" : b.Vorname = "V" : b.Zuname = "Z" : b.Institution = "I" : b.DBAdapter = "Access2002"
        b.setSprachen("de")
        ' Every field except LizenzMELTENOR is filled, and that one field still gives the fill-in
        ' message.
        Assert.Equal("FMBittefuellenSiealleFelderaus", Assert.Throws(Of clsMeltenorException)(Function() b.vollstaenidgFuerBenutzerSpeichern()).Message)
        b.LizenzMELTENOR = "L-1"
        Assert.True(b.vollstaenidgFuerBenutzerSpeichern())
        b.LizenzSoftware = "0000-1111-2222-3333-4444"
        ' The completeness check passes, but the software licence given here is refused.
        Assert.False(b.softwareLizenzPruefen())
        Dim n = TestDaten.NeuerBenutzer("benutzer1", False)
        n.LizenzMELTENOR = "L-1"
        ' A user from NeuerBenutzer still lacks fields for this check, even with LizenzMELTENOR
        ' set.
        Assert.Equal("FMBittefuellenSiealleFelderaus", Assert.Throws(Of clsMeltenorException)(Function() n.vollstaenidgFuerBenutzerSpeichern()).Message)
        Assert.False(n.softwareLizenzPruefen())
    End Sub
End Class
