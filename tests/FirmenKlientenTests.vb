Imports nornetia.Profile

''' <summary>
''' Companies and clients through the running site, and the rules of their pages:
''' required fields, the Stand date, the client's GdB range, read-only objects.
''' </summary>
Public Class FirmenKlientenTests

    Private Shared Function Neu(ByVal art As String) As String
        ' The first eight hex digits of a new GUID make each name unique across runs on the shared
        ' site, so a lookup by name finds only this test's object.
        Return art & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>Posted name of the form field (select or radio) that offers the value.</summary>
    Private Shared Function FeldMit(ByVal b As Browser, ByVal wert As String) As String
        ' The first select whose option list contains the value wins, and its name is returned.
        ' Singleline lets .*? run across lines up to the closing tag.
        For Each m As Match In Regex.Matches(b.Html, "<select[^>]*name=""([^""]+)""(.*?)</select>", RegexOptions.Singleline)
            If m.Groups(2).Value.Contains("value=""" & wert & """") Then Return m.Groups(1).Value
        Next
        For Each m As Match In Regex.Matches(b.Html, "<input[^>]*value=""" & wert & """[^>]*>")
            ' Without a matching select, the first radio input carrying that value supplies the
            ' name. Nothing comes back when neither is found.
            If m.Value.Contains("type=""radio""") Then Return Browser.Attribut(m.Value, "name")
        Next
        Return Nothing
    End Function

    ''' <summary>The page as text, with the entities of encoded messages decoded.</summary>
    Private Shared Function Eingabe(ByVal b As Browser, ByVal name As String) As String
        ' Returns the whole markup of the first input tag with exactly this name, or an empty
        ' string if there is none. The name is escaped, so characters such as $ in generated
        ' control names match literally.
        Return Regex.Match(b.Html, "<input[^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value
    End Function

    Private Shared Function Admin() As clsBenutzer
        ' Loading through the shared site's root means the tests read exactly what the pages
        ' wrote.
        Return TestDaten.Laden(Site.Standard.Root, TestDaten.Admin)
    End Function

    Private Shared Function FirmaInDb(ByVal name As String) As clsFirma
        ' Scans every firm the admin can read and returns the first with that name, or Nothing.
        ' The names from Neu keep this unambiguous.
        For Each f As clsFirma In Admin().DB.getLFirmen(ObjektRecht.orLESEN).Values
            If f.FirmaAbteilung = name Then Return f
        Next
        Return Nothing
    End Function

    Private Shared Function KlientInDb(ByVal zuname As String) As clsKlient
        For Each k As clsKlient In Admin().DB.getLKlienten(ObjektRecht.orLESEN).Values
            If k.Zuname = zuname Then Return k
        Next
        Return Nothing
    End Function

    Private Shared Function FirmaFelder(ByVal b As Browser, ByVal name As String) As Dictionary(Of String, String)
        ' The size and branch controls are found by their option values on the current page, so b
        ' must already show the firm form. Stand is posted as three separate boxes, which the
        ' first test expects to come back as one date.
        Return New Dictionary(Of String, String) From {
            {"txtPFirmaAbteilung", name}, {"txtStandTag", "3"}, {"txtStandMonat", "4"}, {"txtStandJahr", "2024"},
            {"txtPStrasse", "Hauptstr. 1"}, {"txtPPLZ", "12345"}, {"txtPOrt", "Altstadt"},
            {FeldMit(b, "mittlereBetriebe"), "mittlereBetriebe"}, {FeldMit(b, "Sonstige"), "Sonstige"},
            {"txtBrancheDetail", "Imkerei"}}
    End Function

    Private Shared Function KlientFelder(ByVal b As Browser, ByVal zuname As String) As Dictionary(Of String, String)
        ' FeldMit(b, "3") finds the status control by its option value 3; the first client test
        ' then expects k.Status to be 3.
        Return New Dictionary(Of String, String) From {
            {"txtPZuname", zuname}, {"txtPVorname", "Erika"}, {FeldMit(b, "Herr"), "Herr"},
            {"txtGeburtsdatumTag", "9"}, {"txtGeburtsdatumMonat", "11"}, {"txtGeburtsdatumJahr", "1970"},
            {"txtStandTag", "1"}, {"txtStandMonat", "6"}, {"txtStandJahr", "2024"}, {"txtPGDB_Behinderung", "50"},
            {"txtPStrasse", "Weg 2"}, {"txtPPLZ", "54321"}, {"txtPOrt", "Altstadt"}, {FeldMit(b, "3"), "3"}}
    End Function

    <Fact>
    Public Sub FirmaAnlegenAendernListeDruckenLoeschen()
        Dim name = Neu("Firma")
        Dim b = Site.Standard.Angemeldet()
        ' The path is relative to the welcome page that Angemeldet ends on, hence the step up with
        ' "..".
        b.Gehe("../firmen/firmenListe.aspx")
        b.Sende("btnNeueFirma")
        Assert.EndsWith("seiten/firmen/firma.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnSpeichern", FirmaFelder(b, name))
        Assert.Contains("Firma wurde gespeichert.", b.Text)
        Dim f = FirmaInDb(name)
        Assert.Equal("mittlereBetriebe", f.Betriebsgroesse)
        Assert.Equal("Sonstige", f.Branche)
        Assert.Equal("Imkerei", f.BrancheDetail)
        ' The day, month and year boxes posted by FirmaFelder are combined into a single Stand
        ' date.
        Assert.Equal(#4/3/2024#, f.Stand)

        ' Another branch than "Sonstige" drops the detail text.
        Dim branche = Regex.Match(b.Html, "<option[^>]*value=""((?!Sonstige"")[^""]+)""").Groups(1).Value
        ' The branch control is again found through its "Sonstige" option, which it still offers;
        ' it now gets the other branch.
        b.Sende("btnSpeichern", New Dictionary(Of String, String) From {{"txtPOrt", "Neustadt"}, {FeldMit(b, "Sonstige"), branche}})
        Assert.Contains("Firma wurde gespeichert.", b.Text)
        f = FirmaInDb(name)
        Assert.Equal("Neustadt", f.Ort)
        Assert.Equal(branche, f.Branche)
        ' Once the branch is no longer "Sonstige", the stored detail text is empty.
        Assert.True(String.IsNullOrEmpty(f.BrancheDetail))
        ' After the print page opened beside it, this page's form still posts with its own view state.
        Dim seite = b.Html, adresse = b.Adresse
        b.Gehe("firmaDrucken.aspx")
        b.Html = seite : b.Adresse = adresse
        b.Sende("btnSpeichern", New Dictionary(Of String, String) From {{"txtPOrt", "Mittelstadt"}})
        Assert.Equal("Mittelstadt", FirmaInDb(name).Ort)

        b.Gehe("firmenListe.aspx")
        Assert.Contains(name, b.Html)
        Assert.Contains("Mittelstadt", b.Html)
        ' List command 1 with the FIID opens that firm, confirmed by its name in a value
        ' attribute.
        b.Gehe("firmenListe.aspx?UcListecmd=1:" & f.FIID)
        Assert.Contains("value=""" & name & """", b.Html)
        b.Sende("btnDruckenFirma")
        Assert.EndsWith("seiten/firmen/firmaDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains(name, b.Html)
        ' The print page spells the size as "mittlere Betriebe", while the stored value is
        ' "mittlereBetriebe".
        Assert.Contains("mittlere Betriebe", b.Text)
        ' Cancelling the print page leads back to the firm form, where deleting asks for
        ' confirmation, given with btnJa.
        b.Sende("btnAbbrechen")
        Assert.EndsWith("seiten/firmen/firma.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnLoeschen")
        b.Sende("btnJa")
        Assert.Contains("Firma wurde gelöscht.", b.Text)
        Assert.Null(FirmaInDb(name))
    End Sub

    <Fact>
    Public Sub KlientAnlegenAendernListeDruckenLoeschen()
        Dim zuname = Neu("Muster")
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("../klienten/klientenListe.aspx")
        b.Sende("btnNeuerKlient")
        Assert.EndsWith("seiten/klienten/klient.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnSpeichern", KlientFelder(b, zuname))
        Assert.Contains("Klient wurde gespeichert.", b.Text)
        Dim k = KlientInDb(zuname)
        Assert.Equal("Herr", k.Anrede)
        Assert.Equal(3, k.Status)
        Assert.Equal(#11/9/1970#, k.Geburtsdatum)

        ' The status control is found through its option "3", the value it currently holds, and
        ' set to 5.
        b.Sende("btnSpeichern", New Dictionary(Of String, String) From {{FeldMit(b, "Frau"), "Frau"}, {FeldMit(b, "3"), "5"}, {"txtPOrt", "Neustadt"}})
        Assert.Contains("Klient wurde gespeichert.", b.Text)
        k = KlientInDb(zuname)
        Assert.Equal("Frau", k.Anrede)
        Assert.Equal(5, k.Status)
        Assert.Equal("Neustadt", k.Ort)

        b.Gehe("klientenListe.aspx")
        Assert.Contains(zuname, b.Html)
        b.Gehe("klientenListe.aspx?UcListecmd=1:" & k.KID)
        Assert.Contains("value=""" & zuname & """", b.Html)
        b.Sende("btnDruckenKlient")
        Assert.EndsWith("seiten/klienten/klientDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains(zuname, b.Html)
        ' For the status set above, the print page is expected to show "unbefristet beschäftigt".
        Assert.Contains("unbefristet beschäftigt", b.Text)
        b.Sende("btnAbbrechen")
        b.Sende("btnLoeschen")
        b.Sende("btnJa")
        Assert.Contains("Klient wurde gelöscht.", b.Text)
        Assert.Null(KlientInDb(zuname))
    End Sub

    <Fact>
    Public Sub FirmaOhnePflichtfeldOderMitFalschemStandWirdNichtGespeichert()
        Dim name = Neu("Firma")
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("../firmen/firmenListe.aspx")
        b.Sende("btnNeueFirma")
        Dim felder = FirmaFelder(b, name)
        ' An empty Ort alone is enough to get the required-fields message.
        felder("txtPOrt") = ""
        b.Sende("btnSpeichern", felder)
        Assert.Contains("Bitte füllen Sie alle erforderlichen Felder aus.", b.Text)
        felder("txtPOrt") = "Altstadt"
        ' Day 30 does not exist in month 2, so the date check rejects the form.
        felder("txtStandTag") = "30"
        felder("txtStandMonat") = "2"
        b.Sende("btnSpeichern", felder)
        Assert.Contains("Fehler im Datum", b.Text)
        ' Neither post stored a firm.
        Assert.Null(FirmaInDb(name))
    End Sub

    <Fact>
    Public Sub KlientMitGdBUeber100WirdNichtGespeichert()
        Dim zuname = Neu("Muster")
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("../klienten/klientenListe.aspx")
        b.Sende("btnNeuerKlient")
        Dim felder = KlientFelder(b, zuname)
        ' 101 lies just above the top of the 0-to-100 range named in the message.
        felder("txtPGDB_Behinderung") = "101"
        b.Sende("btnSpeichern", felder)
        Assert.Contains("Bitte eine Zahl zwischen 0 und 100", b.Text)
        Assert.Null(KlientInDb(zuname))
    End Sub

    ''' <summary>
    ''' A company and a client of the admin, which the second user may only read: their pages show
    ''' locked fields and no save button.
    ''' </summary>
    <Fact>
    Public Sub NurLesendeSehenGesperrteFelderOhneSpeichern()
        Dim a = Admin()
        Dim f As New clsFirma(a)
        ' Firm and client are stored directly through the admin's adapter, not through the pages.
        f.FirmaAbteilung = Neu("Firma") : f.Strasse = "Hauptstr. 1" : f.PLZ = "12345" : f.Ort = "Altstadt" : f.Stand = Today
        a.DB.add(f)
        Dim k As New clsKlient(a)
        k.Zuname = Neu("Muster") : k.Vorname = "Erika" : k.Strasse = "Weg 2" : k.PLZ = "54321" : k.Ort = "Altstadt"
        k.Geburtsdatum = #11/9/1970# : k.Stand = Today
        a.DB.add(k)
        Dim zweiter = TestDaten.Laden(Site.Standard.Root, TestDaten.Zweiter)
        ' Both grants are written between startTransaction and commit.
        a.DB.startTransaction()
        a.DB.addRecht_T(f.FIID, zweiter.BID, ObjektRecht.orLESEN)
        a.DB.addRecht_T(k.KID, zweiter.BID, ObjektRecht.orLESEN)
        a.DB.commit()

        Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
        b.Gehe("../firmen/firmenListe.aspx")
        ' The list page is opened first, and the command URL is then resolved relative to it, as
        ' in the other tests.
        b.Gehe("firmenListe.aspx?UcListecmd=1:" & f.FIID)
        ' Eingabe returns the input tag itself, so the assertion checks its attributes.
        Assert.Contains("readonly", Eingabe(b, "txtPFirmaAbteilung"))
        Assert.Matches("<select[^>]*disabled", b.Html)
        Assert.DoesNotContain("name=""btnSpeichern""", b.Html)
        b.Gehe("../klienten/klientenListe.aspx")
        b.Gehe("klientenListe.aspx?UcListecmd=1:" & k.KID)
        Assert.Contains("readonly", Eingabe(b, "txtPZuname"))
        ' Anrede is found as an input tag here, and it must carry disabled.
        Assert.Contains("disabled", Eingabe(b, "Anrede"))
        Assert.DoesNotContain("name=""btnSpeichern""", b.Html)
    End Sub
End Class
