Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports nornetia.Merkmale
Imports nornetia.Profile

''' <summary>
''' Ability profiles and the feature sheet: through the running site, then the
''' rules of the features in process.
''' </summary>
Public Class SheetTests

#Region "Jobs through the site"

    ''' <summary>
    ''' Loads the admin from the shared site's root folder, so objects created or read here use the
    ''' same store as the running pages.
    ''' </summary>
    Private Shared Function Benutzer() As clsBenutzer
        Return TestDaten.Laden(Site.Standard.Root, TestDaten.Admin)
    End Function

    ''' <summary>
    ''' A new client (stored through the adapter) and, through the pages, a new ability profile of
    ''' it: client chosen in the list, new profile, its data, then its main sheet.
    ''' </summary>
    Private Shared Function NeuesProfil(ByVal name As String, ByRef k As clsKlient) As Browser
        ' The client is stored directly through the adapter before any page is visited, so it
        ' already exists when the list page selects it by its ID.
        k = New clsKlient(Benutzer())
        k.Zuname = name
        k.Vorname = "Test"
        Benutzer().DB.add(k)
        Dim b = Site.Standard.Angemeldet()
        ' The first visit, with cmd=1 and the client ID, chooses the client. The second, plain
        ' visit loads the list page whose form holds btnNeueFaehigkeit, because Sende always posts
        ' the form of the current page.
        b.Gehe("../faehigkeiten/faehigkeitenListe.aspx?cmd=1:" & k.ID)
        b.Gehe("../faehigkeiten/faehigkeitenListe.aspx")
        b.Sende("btnNeueFaehigkeit")
        ' The overriding field fills txtPAuftraggeber with the client's name. The first test later
        ' reads it back as f.Auftraggeber.
        b.Sende("btnMerkmale", New Dictionary(Of String, String) From {{"txtPAuftraggeber", name}})
        ' Every caller posts its next commands against this sheet, so the sequence must end here.
        Assert.EndsWith("faehigkeitMerkmale.aspx", b.Adresse.AbsolutePath)
        Return b
    End Function

    ''' <summary>
    ''' The tests rely on Count and GetByIndex(0), so each one builds its own client with an empty
    ''' list of profiles.
    ''' </summary>
    Private Shared Function Profile(ByVal k As clsKlient) As clsLFaehigkeiten
        Return Benutzer().DB.getLFaehigkeiten(ObjektRecht.orLESEN, k)
    End Function

    <Fact>
    Public Sub FaehigkeitsprofilAnlegenSpeichernUndWiederOeffnen()
        Dim k As clsKlient = Nothing
        Dim b = NeuesProfil("Anlegen", k)
        ' Remark boxes as a browser posts them back: 17 typed, 22 opened and left empty, then two
        ' more rounds.
        b.Sende("Command:1:-1:0:17")
        ' The remark carries a CRLF so the round trip of line breaks is checked. The checks at the
        ' end show that the text is stored on 17, not on 22.
        b.Sende("Command:1:-1:0:22", New Dictionary(Of String, String) From {{"MerkmalBogen$BemerkungWert:0:1", "a" & vbCrLf & "b"}})
        b.Sende("Command:1:-1:0:22")
        ' Only 17 gets a value (4) and 22 stays unrated, so the confirmation page reports "nicht
        ' beurteilt".
        b.Sende("btnSpeichern", New Dictionary(Of String, String) From {{"Wert:0:1", "17:4"}})
        Assert.Contains("nicht beurteilt", b.Html)
        ' After this save with cbAuto checked, the unrated 22 is read back with BModus "K" and an
        ' empty remark.
        b.Sende("btnJa", New Dictionary(Of String, String) From {{"cbAuto", "on"}})
        Assert.Contains("wurde gespeichert", b.Html)
        ' Index 0 is this profile, because the client was created fresh in NeuesProfil.
        Dim f = CType(Profile(k).GetByIndex(0), clsFaehigkeit)
        Assert.Equal("Anlegen", f.Auftraggeber)
        Dim l = Benutzer().DB.getLMerkmale(f)
        Assert.Equal(4, l(17).Wert)
        Assert.Equal("K", l(22).BModus)
        Assert.Equal("a" & vbCrLf & "b", l(17).Bemerkung)
        Assert.Equal("", l(22).Bemerkung)
        b.Sende("btnListeAlleFaehigkeiten")
        ' Reopening the profile by its ID through the list must show the stored 17:4 radio as
        ' checked, so the value makes the trip from the store back into the sheet.
        b.Gehe("faehigkeitenListe.aspx?UcListecmd=1:" & f.ID)
        Assert.Matches("value=""17:4""[^>]*checked", b.Html)
    End Sub

    <Fact>
    Public Sub BogenHauptUndDetailwerteBemerkungHilfeUndMelba()
        Dim k As clsKlient = Nothing
        Dim b = NeuesProfil("Bogen", k)
        ' 9 is not on the 0..5 scale of feature 22 and is not taken.
        b.Sende("Command:0:-1:1:17", New Dictionary(Of String, String) From {{"Wert:0:1", "17:4"}, {"Wert:0:2", "22:9"}})
        Assert.Contains("Detailanalyse (1)", b.Html)
        ' Back on the main sheet with detail 1 rated 2: 17 drops from 4 to 2, following its lowest
        ' detail, and is marked with detailBewertet.gif.
        b.Sende("Command:0:-1:0:17:1", New Dictionary(Of String, String) From {{"Wert:1:1", "1:2"}})
        Assert.Contains("Hauptmerkmale", b.Html)
        Assert.Matches("value=""17:2""[^>]*checked", b.Html)
        Assert.Contains("detailBewertet.gif", b.Html)
        ' No radio of 22 is checked, so the out-of-scale 9 was dropped.
        Assert.DoesNotMatch("value=""22:[0-9]""[^>]*checked", b.Html)
        b.Sende("Command:1:-1:0:17")
        ' A Command:5 post with a target leads to the help anchor M17. The remark and the K mode
        ' posted with it must still be there on the return below.
        b.Sende("Command:5:../dokumentation/Definitionen-Faehigkeiten.aspx#M17", New Dictionary(Of String, String) From {{"MerkmalBogen$BemerkungWert:0:1", "Notiz"}, {"MerkmalBogen$BMWert:0:3", "K"}})
        Assert.EndsWith("Definitionen-Faehigkeiten.aspx", b.Adresse.AbsolutePath)
        Assert.Contains("name=""M17""", b.Html)
        b.Gehe("../faehigkeiten/faehigkeitMerkmale.aspx")
        Assert.Contains("value=""Notiz""", b.Html)
        Assert.Contains("<option selected=""selected"" value=""K"">", b.Html)
        ' In the view toggled here the sheet has no radios and shows X cells.
        b.Sende("btn_AnzeigeModus")
        Assert.DoesNotContain("type=""radio""", b.Html)
        Assert.Contains(">X</td>", b.Html)
        ' Back from the Melba view, the new profile can be saved again.
        b.Sende("btn_AnzeigeModus")
        Assert.Contains("name=""btnSpeichern""", b.Html)
    End Sub

    <Fact>
    Public Sub FaehigkeitsprofilDruckenDuplizierenLoeschen()
        Dim k As clsKlient = Nothing
        Dim b = NeuesProfil("Kopie", k)
        ' The value 3 on 17 is what both copies are later checked for.
        b.Sende("btnSpeichern", New Dictionary(Of String, String) From {{"Wert:0:1", "17:3"}})
        b.Sende("btnJa", New Dictionary(Of String, String) From {{"cbAuto", "on"}})
        b.Sende("btnZurueckFaehigkeitsmerkmale")
        b.Sende("btnDruckenFae")
        Assert.EndsWith("faehigkeitDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains("Kopie, Test", b.Html)
        Assert.Contains(">X</td>", b.Html)
        b.Gehe("faehigkeitDaten.aspx")
        ' An empty stand date makes duplication fail with a date error. The data page is loaded
        ' again before the second try, because Sende posts whatever form the current page holds.
        b.Sende("btnDublizieren", New Dictionary(Of String, String) From {{"txtStandTag", ""}})
        Assert.Contains("Fehler im Datum", b.Html)
        b.Gehe("faehigkeitDaten.aspx")
        b.Sende("btnDublizieren")
        Assert.Contains("wurde dupliziert", b.Html)
        Assert.Equal(2, Profile(k).Count)
        For Each f As clsFaehigkeit In Profile(k).GetValueList
            Assert.Equal(3, Benutzer().DB.getLMerkmale(f)(17).Wert)
        Next
        b.Sende("btnZurueckFaehigkeitsmerkmale")
        ' Deleting from the sheet removes one of the two profiles; only the count is checked, not
        ' which one went.
        b.Sende("btnLoeschen")
        b.Sende("btnJa")
        Assert.Contains("wurde gel", b.Html)
        Assert.Equal(1, Profile(k).Count)
    End Sub

    <Fact>
    Public Sub HilfeseitenHabenJedenAnkerUndKontexthilfe()
        ' A blank profile of an unsaved client is enough to fetch the full feature list from the
        ' store.
        Dim l = Benutzer().DB.getLMerkmale(New clsFaehigkeit(New clsKlient(Benutzer())))
        Dim b = Site.Standard.Angemeldet()
        ' Both definition pages must carry an M<MID> anchor for every feature, plus the group help
        ' anchor wherever GruppeHelpId is set.
        For Each seite In {"Definitionen-Faehigkeiten.aspx", "Definitionen-Anforderungen.aspx"}
            b.Gehe("../dokumentation/" & seite)
            For Each m As clsMerkmal In l.getAlleMerkmale.GetValueList
                Assert.Contains("name=""M" & m.MID & """", b.Html)
                If m.GruppeHelpId <> "" Then Assert.Contains("name=""" & m.GruppeHelpId & """", b.Html)
            Next
        Next
        ' Context help starts off, and the two buttons switch it on and off again. This is checked
        ' by the kontextHilfe id in the raw HTML.
        b.Gehe("../faehigkeiten/faehigkeitenListe.aspx?alle=1")
        Assert.DoesNotContain("id=""kontextHilfe""", b.Html)
        b.Sende("btnKontextHilfe")
        Assert.Contains("id=""kontextHilfe""", b.Html)
        b.Sende("btnKontextHilfeAus")
        Assert.DoesNotContain("id=""kontextHilfe""", b.Html)
    End Sub

#End Region

#Region "Rules in process"

    ''' <summary>
    ''' No page or store is involved. The profile only gives the features built by Nr an owner and
    ''' rights.
    ''' </summary>
    Private Shared Function Faehigkeit() As clsFaehigkeit
        Dim f As New clsFaehigkeit(New clsKlient(TestDaten.NeuerBenutzer("bogen", False)))
        f.Rechte = ObjektRecht.orLOESCHEN
        Return f
    End Function

    ''' <summary>A numeric feature; with a parent it is a detail on sheet DA1.</summary>
    Private Shared Function Nr(ByVal p As clsProfil, ByVal vater As clsMerkmal, ByVal mid As Integer, ByVal min As Integer, ByVal max As Integer) As clsMerkmalNr
        ' BogenLfdnr is set to the MID so that Bogen can use it as the list key. A detail is
        ' registered in its parent's DetailListe under its MID.
        Dim m As New clsMerkmalNr(p, vater)
        m.MID = mid
        m.Min = min
        m.Max = max
        m.BogenLfdnr = mid
        If vater IsNot Nothing Then
            m.Bogen = clsLMerkmale.BogenId.biDetail1
            vater.DetailListe.add(mid, m)
        End If
        Return m
    End Function

    ''' <summary>
    ''' Depth-first flattening that includes the root, so the checks find radios, rows and literals
    ''' at any depth of the generated sheet.
    ''' </summary>
    Private Shared Function Steuerelemente(ByVal c As Control) As IEnumerable(Of Control)
        Dim l As New List(Of Control) From {c}
        For Each k As Control In c.Controls
            l.AddRange(Steuerelemente(k))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Renders a one-feature list on the feature's own sheet and profile type.
    ''' </summary>
    Private Shared Function Bogen(ByVal m As clsMerkmal, ByVal modus As clsBogenGenerator.AnzeigeModus) As Control
        Dim l As New clsLMerkmale
        l.add(m.BogenLfdnr, m)
        Return New clsBogenGenerator().getBogen(m.ProfilTyp, m.Bogen, l, 0, modus)
    End Function

    <Fact>
    Public Sub DetailwertZiehtDasHauptmerkmalNach()
        ' Ability: the main feature keeps the lowest detail value.
        Dim h = Nr(Faehigkeit(), Nothing, 1, 0, 5)
        Dim d = Nr(h.Profil, h, 2, 0, 5)
        Dim d2 = Nr(h.Profil, h, 3, 0, 5)
        h.Wert = 4
        d.Wert = 2
        Assert.Equal(2, h.Wert)
        d2.Wert = 5
        Assert.Equal(2, h.Wert)
        Assert.True(h.manuellgeaendert() = False)
        ' Requirement: the highest detail value.
        Dim a As New clsAnforderung(New clsFirma(TestDaten.NeuerBenutzer("bogen", False)))
        a.Rechte = ObjektRecht.orLOESCHEN
        ' For the requirement, ha is 2, then da is set to 4, so ha becomes 4.
        Dim ha = Nr(a, Nothing, 1, 0, 5)
        Dim da = Nr(a, ha, 2, 0, 5)
        ha.Wert = 2
        da.Wert = 4
        Assert.Equal(4, ha.Wert)
        ' The detail-rated main feature is marked on the sheet.
        Assert.Contains(Steuerelemente(Bogen(ha, clsBogenGenerator.AnzeigeModus.amNormal)), Function(c) TypeOf c Is LiteralControl AndAlso CType(c, LiteralControl).Text.Contains("detailBewertet.gif"))
    End Sub

    <Fact>
    Public Sub KeineBeurteilungLeertDenWertUndDieDetails()
        ' Setting d to 3 gives h 3. Setting K on h clears it (Wert reads -100 when unset) and
        ' carries K down to d.
        Dim h = Nr(Faehigkeit(), Nothing, 1, 0, 5)
        Dim d = Nr(h.Profil, h, 2, 0, 5)
        d.Wert = 3
        Assert.Equal(3, h.Wert)
        h.BModus = "K"
        Assert.False(h.Gesetzt)
        Assert.Equal(-100, h.Wert)
        Assert.Equal("K", d.BModus)
        Assert.False(d.Gesetzt)
        ' A detail value lifts the K of its main feature again.
        d.Wert = 1
        Assert.Equal("", h.BModus)
        Assert.Equal(1, h.Wert)
        ' Without a value only K or "" are kept; unrated features get K on request.
        Dim l As New clsLMerkmale
        ' The feature o on the scale 1..5 has no value, so "A" is not kept. In l, h has the value
        ' 1 and o is unrated, giving a count of 1. BmModusSetzen("K") marks only o and leaves h's
        ' "" alone.
        Dim o = Nr(h.Profil, Nothing, 5, 1, 5)
        o.BModus = "A"
        Assert.Equal("", o.BModus & "")
        l.add(1, h)
        l.add(5, o)
        Assert.Equal(1, l.anzahlNichtBeurteilt())
        l.BmModusSetzen("K")
        Assert.Equal(0, l.anzahlNichtBeurteilt())
        Assert.Equal("", h.BModus)
    End Sub

    <Fact>
    Public Sub JaNeinUndTextMerkmaleWerdenGespeichert()
        ' Both start unset; any assignment, including 0, sets them. getDT writes the yes/no value
        ' to Wert as Long, and the text to TextWert with Wert left DBNull.
        Dim f = Faehigkeit()
        Dim jn As New clsMerkmalJN(f, Nothing)
        jn.MID = 7
        Dim t As New clsMerkmalTxt(f, Nothing)
        t.MID = 8
        Assert.False(jn.Gesetzt)
        Assert.False(t.Gesetzt)
        Assert.Equal("N", jn.Beschriftung.GetValue(0))
        jn.Wert = 0
        t.Wert = "frei"
        Assert.True(jn.Gesetzt)
        Assert.True(t.Gesetzt)
        Dim l As New clsLMerkmale
        l.add(1, jn)
        l.add(2, t)
        Dim dt = l.getDT()
        Assert.Equal(0L, dt.Rows(0)("Wert"))
        Assert.Equal("frei", dt.Rows(1)("TextWert"))
        Assert.Equal(DBNull.Value, dt.Rows(1)("Wert"))
        ' The yes/no row offers the radios 7:0 and 7:1, the text row a box named after the row.
        Dim c = Steuerelemente(Bogen(jn, clsBogenGenerator.AnzeigeModus.amNormal))
        Assert.True(c.OfType(Of HtmlInputRadioButton).Single(Function(r) r.ID = "7:0").Checked)
        Assert.Equal("Wert:0:0", c.OfType(Of HtmlInputRadioButton).First.Name)
    End Sub

    <Fact>
    Public Sub WertAusserhalbDerSkalaWirdNichtAngezeigt()
        ' Marked osLoad before 7 is assigned, as a loaded value would be. The sheet still draws
        ' only the radios 1..5 and checks none.
        Dim m = Nr(Faehigkeit(), Nothing, 4, 1, 5)
        m.State = clsBaseDbObject.ObjectState.osLoad
        m.Wert = 7
        Dim radios = Steuerelemente(Bogen(m, clsBogenGenerator.AnzeigeModus.amNormal)).OfType(Of HtmlInputRadioButton).ToList
        Assert.Equal({"4:1", "4:2", "4:3", "4:4", "4:5"}, radios.Select(Function(r) r.ID).ToArray)
        Assert.DoesNotContain(radios, Function(r) r.Checked)
    End Sub

    <Fact>
    Public Sub MelbaModusZeigtDieMelbaSkala()
        ' Worked numbers: on the Melba scale 17 has the range 1..3, and its value 4 reads as 3.
        ' For 30 the value 0 reads as 1, while Wert(False) keeps the plain 0.
        Dim f = Faehigkeit()
        Dim m17 = Nr(f, Nothing, 17, 0, 5)
        Dim m30 = Nr(f, Nothing, 30, 0, 5)
        m17.Wert = 4
        m30.Wert = 0
        Assert.Equal(3, m17.Max(True))
        Assert.Equal(1, m17.Min(True))
        Assert.Equal(3, m17.Wert(True))
        Assert.Equal(1, m30.Wert(True))
        Assert.Equal(0, m30.Wert(False))
        ' Melba draws the columns 1..5 with an X at the Melba value and no inputs.
        m17.BogenLfdnr(True) = 1
        Dim c = Steuerelemente(Bogen(m17, clsBogenGenerator.AnzeigeModus.amMelba))
        Assert.Empty(c.OfType(Of HtmlInputRadioButton))
        Dim zeile = c.OfType(Of WebControls.TableRow).Last
        Assert.Equal(6, zeile.Cells.Count)
        Assert.Equal("X", zeile.Cells(3).Text)
    End Sub

#End Region

End Class
