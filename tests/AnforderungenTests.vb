Imports nornetia.Profile

''' <summary>
''' Requirement profiles: create, rate, save, list, duplicate into another company, print,
''' delete through the running site, then the rules the save rests on.
''' </summary>
Public Class AnforderungenTests

    ''' <summary>
    ''' Each call loads the user again through TestDaten.Laden from the standard site's root, so the
    ''' helpers below get a fresh object whenever they call it.
    ''' </summary>
    Private Shared Function Benutzer(Optional ByVal id As String = TestDaten.Admin) As clsBenutzer
        Return TestDaten.Laden(Site.Standard.Root, id)
    End Function

    Private Shared Function NeueFirma(ByVal name As String) As clsFirma
        ' The company is built for one loaded user and stored through the database of another
        ' load. Only its name is set per test; the other fields are fixed.
        Dim f As New clsFirma(Benutzer())
        f.FirmaAbteilung = name
        f.Strasse = "Weg 1"
        f.PLZ = "12345"
        f.Ort = "Ort"
        Benutzer().DB.add(f)
        Return f
    End Function

    ''' <summary>A profile of f stored through the adapter: feature 17 rated 3, the rest K.</summary>
    Private Shared Function Gespeichert(ByVal f As clsFirma, ByVal taetigkeit As String) As clsAnforderung
        ' The feature list is fetched for the unsaved profile and passed to add with it, so the
        ' profile and its ratings are stored together. Feature 17's value of 3 is read back from a
        ' copy in DuplizierenInEineAndereFirma.
        Dim db = Benutzer().DB
        Dim a As New clsAnforderung(f)
        a.Taetigkeit = taetigkeit
        Dim l = db.getLMerkmale(a)
        l(17).Wert = 3
        l.BmModusSetzen("K")
        db.add(a, l)
        Return a
    End Function

    Private Shared Function Profile(ByVal f As clsFirma) As clsLAnforderungen
        ' Only profiles of company f that the admin may at least read are listed. Each test
        ' creates its own company, so Count and GetByIndex(0) see only that test's profiles.
        Return Benutzer().DB.getLAnforderungen(ObjektRecht.orLESEN, f)
    End Function

    ''' <summary>Signed in, company f chosen (its list link), then its requirement list.</summary>
    Private Shared Function ListeDerFirma(ByVal f As clsFirma, Optional ByVal id As String = TestDaten.Admin) As Browser
        Dim b = Site.Standard.Angemeldet(id)
        ' The cmd=1 request picks company f. The following plain request loads the list for that
        ' choice, and the assertions run against that list page.
        b.Gehe("../anforderungen/anforderungenListe.aspx?cmd=1:" & f.FIID)
        b.Gehe("../anforderungen/anforderungenListe.aspx")
        Return b
    End Function

    ''' <summary>Gives user bid read access to object rid, committed at once.</summary>
    Private Shared Sub Lesen(ByVal rid As Integer, ByVal bid As Integer)
        Dim db = Benutzer().DB
        ' The right is committed before the browser sends any request, so the site sees it on the
        ' next page.
        db.addRecht_T(rid, bid, ObjektRecht.orLESEN)
        db.commit()
        db.Dispose()
    End Sub

    <Fact>
    Public Sub AnlegenBewertenSpeichernUndListen()
        Dim f = NeueFirma("Anf Lager")
        Dim b = ListeDerFirma(f)
        b.Sende("btnNeueAnforderung")
        Assert.EndsWith("anforderungDaten.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnMerkmale", Felder("txtPTaetigkeit", "Lagerist", "meltenorDrpArbeitsmarkt$drpArbeitsmarkt", "2", "meltenorDrpNotwendigeQualifikationen$l", "Ausbildungsberuf"))
        Assert.EndsWith("anforderungMerkmale.aspx", b.Adresse.AbsolutePath)
        ' The field value 17:4 rates feature 17 with 4, and the stored list below reads back 4.
        ' The other features stay unrated, so the page asks first instead of saving.
        b.Sende("btnSpeichern", Felder("Wert:0:1", "17:4"))
        ' Unrated features: nothing is stored before the answer.
        Assert.Contains("nicht beurteilt", b.Html)
        Assert.Equal(0, Profile(f).Count)
        ' Answering yes with cbAuto set stores the profile. Feature 22 was never touched, yet it
        ' reads back with mode K.
        b.Sende("btnJa", Felder("cbAuto", "on"))
        Assert.Contains("wurde gespeichert", b.Html)
        Dim a = Profile(f).GetByIndex(0)
        Assert.Equal("Lagerist", a.Taetigkeit)
        Assert.Equal("2", a.Arbeitsmarkt)
        Assert.Equal("Ausbildungsberuf", a.NotwendigeQualifikationen)
        Dim l = Benutzer().DB.getLMerkmale(a)
        Assert.Equal(4, l(17).Wert)
        Assert.Equal("K", l(22).BModus)
        b.Sende("btnListeAlleAnforderungen")
        ' The list of all profiles shows the company name as a link followed by a closing bracket,
        ' and links the profile through cmd=2 with its AID.
        Assert.Contains("Anf Lager</a>)", b.Html)
        Assert.Contains("UcListecmd=2:" & a.AID & """", b.Html)
        b.Gehe("anforderungenListe.aspx?alle=1")
        Assert.Contains("UcListecmd=2:" & a.AID & """", b.Html)
        Assert.Contains(">Anf Lager</a>", b.Html)
    End Sub

    <Fact>
    Public Sub ProfildatenAendernPruefenUndSpeichern()
        Dim f = NeueFirma("Anf Aendern")
        Dim a = Gespeichert(f, "Fahrer")
        Dim b = ListeDerFirma(f)
        ' UcListecmd=2 opens the profile's data page; DruckenUndLoeschen uses cmd=1 to open the
        ' features page instead.
        b.Gehe("anforderungenListe.aspx?UcListecmd=2:" & a.AID)
        Assert.Contains("value=""Fahrer""", b.Html)
        ' 31 February fails the date check. The page stays on anforderungDaten.aspx and nothing is
        ' saved.
        b.Sende("btnSpeichern", Felder("txtPTaetigkeit", "Kraftfahrer", "txtStandTag", "31", "txtStandMonat", "2"))
        Assert.Contains("Fehler im Datum", b.Html)
        Assert.EndsWith("anforderungDaten.aspx", b.Adresse.AbsolutePath)
        ' All features rated: saved at once, as an update of the same profile.
        b.Sende("btnSpeichern", Felder("txtStandTag", "1"))
        Assert.Contains("wurde gespeichert", b.Html)
        ' The stored profile keeps its AID, so the save updated it rather than adding a second
        ' one.
        Assert.Equal(a.AID, Profile(f).GetByIndex(0).AID)
        Assert.Equal("Kraftfahrer", Profile(f).GetByIndex(0).Taetigkeit)
    End Sub

    <Fact>
    Public Sub LeserSiehtDieProfildatenNurLesend()
        Dim f = NeueFirma("Anf Lesen")
        Dim a = Gespeichert(f, "Pfleger")
        Dim z = Benutzer(TestDaten.Zweiter)
        ' The second user gets read rights on both the company and the profile. With them the data
        ' page opens, but only read-only and without save or delete buttons.
        Lesen(f.FIID, z.BID)
        Lesen(a.AID, z.BID)
        Dim b = ListeDerFirma(f, TestDaten.Zweiter)
        b.Gehe("anforderungenListe.aspx?UcListecmd=2:" & a.AID)
        Assert.Matches("<input[^>]*readonly[^>]*name=""txtPTaetigkeit""", b.Html)
        Assert.Matches("name=""meltenorDrpArbeitsmarkt\$drpArbeitsmarkt""[^>]*disabled=""disabled""", b.Html)
        Assert.DoesNotContain("name=""btnSpeichern""", b.Html)
        Assert.DoesNotContain("name=""btnLoeschen""", b.Html)
    End Sub

    ''' <summary>The copy gets a new id and its own rights: the reader of the original may not see it.</summary>
    <Fact>
    Public Sub DuplizierenInEineAndereFirma()
        Dim f = NeueFirma("Anf Quelle")
        Dim f2 = NeueFirma("Anf Ziel")
        Dim a = Gespeichert(f, "Monteur")
        Dim z = Benutzer(TestDaten.Zweiter)
        ' The reader may read the source company, the target company and the original profile, but
        ' gets nothing on the copy.
        For Each rid In {f.FIID, f2.FIID, a.AID}
            Lesen(rid, z.BID)
        Next
        Dim b = ListeDerFirma(f)
        b.Gehe("anforderungenListe.aspx?UcListecmd=2:" & a.AID)
        b.Sende("btnDuplizieren", Felder("txtPTaetigkeit", "Monteur Kopie"))
        ' The choice page lists the target company as a radio option whose value is its FIID.
        Assert.Matches("<input type=""radio"" name=""F""[^>]*value=""" & f2.FIID & """>", b.Html)
        b.Sende("btnUebernehmen", Felder("F", f2.FIID.ToString))
        Assert.Contains("wurde dupliziert", b.Html)
        Dim k = Profile(f2).GetByIndex(0)
        Assert.NotEqual(a.AID, k.AID)
        Assert.Equal("Monteur Kopie", k.Taetigkeit)
        ' The rating of 3 that Gespeichert set on feature 17 travels with the copy.
        Assert.Equal(3, Benutzer().DB.getLMerkmale(k)(17).Wert)
        Assert.Equal("Monteur", Profile(f).GetByIndex(0).Taetigkeit)
        ' The copy belongs to the admin who made it. The second user cannot read it, though it can
        ' still read the original.
        Assert.Equal(ObjektRecht.orBESITZER, k.Rechte)
        Assert.Null(z.DB.getAnforderung(ObjektRecht.orLESEN, k.AID))
        Assert.NotNull(z.DB.getAnforderung(ObjektRecht.orLESEN, a.AID))
        b.Sende("btnListeAlleAnforderungen")
        Assert.Contains("Anf Ziel</a>)", b.Html)
        Assert.Contains("Monteur Kopie", b.Html)
    End Sub

    <Fact>
    Public Sub DruckenUndLoeschen()
        Dim f = NeueFirma("Anf Druck")
        Dim a = Gespeichert(f, "Koch")
        Dim b = ListeDerFirma(f)
        b.Gehe("anforderungenListe.aspx?UcListecmd=1:" & a.AID)
        Assert.EndsWith("anforderungMerkmale.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnDruckenAnf")
        Assert.EndsWith("anforderungDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains("Anf Druck", b.Html)
        ' The print page carries at least one table cell holding X.
        Assert.Contains(">X</td>", b.Html)
        b.Sende("btnAbbrechen")
        Assert.EndsWith("anforderungMerkmale.aspx", b.Adresse.AbsolutePath)
        ' Deleting needs the yes answer before the profile is gone from the company's list.
        b.Sende("btnLoeschen")
        b.Sende("btnJa")
        Assert.Contains("wurde gel", b.Html)
        Assert.Equal(0, Profile(f).Count)
    End Sub

    <Fact>
    Public Sub BeispielprofileDerBeispielfirma()
        Dim z = Benutzer(TestDaten.Zweiter)
        ' The profile belongs to the example company and is stored with its unrated feature list.
        ' Finally removes it again, so other tests never see it.
        Dim a As New clsAnforderung(z.DB.getBeispielFirma)
        a.Taetigkeit = "Beispieltaetigkeit"
        z.DB.add(a, z.DB.getLMerkmale(a))
        Try
            Dim b = Site.Standard.Angemeldet(TestDaten.Zweiter)
            ' With alle=2 the list shows the example profiles. It offers a search for new example
            ' profiles but no button for a new requirement profile.
            b.Gehe("../anforderungen/anforderungenListe.aspx?alle=2")
            Assert.Contains("Beispieltaetigkeit", b.Html)
            Assert.Contains("name=""SuchenBeisp$btnSuchenBeispNeu""", b.Html)
            Assert.DoesNotContain("btnNeueAnforderung", b.Html)
        Finally
            z.DB.delete(a)
        End Try
    End Sub
End Class
