Imports System.Collections.Specialized
Imports System.Reflection
Imports System.Web
Imports System.Web.SessionState
Imports nornetia.ObjektSuche
Imports nornetia.Profile

''' <summary>
''' Search, personal folders and rights: one test per job through the running
''' site, then the search rules in process (criteria entered as the search form posts them, the
''' WhereClause they build run through the adapter).
''' </summary>
Public Class SucheOrdnerRechteTests

    ''' <summary>A name part no other test uses, so searches find only this test's objects.</summary>
    Private Shared Function Kennung() As String
        ' The GUID's "N" form is 32 hex digits without hyphens, and only its first 8 are kept
        ' behind the prefix. Every client, company and folder name a test builds from this is very
        ' unlikely to appear in other tests' data, so Contains and DoesNotContain checks on shared
        ' pages see only this test's rows.
        Return "Sx" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Shared Function Laden(Optional ByVal id As String = TestDaten.Admin) As clsBenutzer
        ' Each call goes through TestDaten.Laden, which opens a new adapter on the standard site's
        ' database. Two calls therefore return separate user objects with separate adapters.
        Return TestDaten.Laden(Site.Standard.Root, id)
    End Function

    ''' <summary>
    ''' A user of these tests only: its saved search criteria and folder tree stay out of the way
    ''' of the other tests' admin sessions.
    ''' </summary>
    Private Const Eigener As String = "suchtest"

    Private Shared Function EigenerBenutzer() As clsBenutzer
        ' Locking on the class's Type makes the lookup and the add one step for threads of this
        ' process. Two tests starting together cannot both find the user missing and both add it.
        SyncLock GetType(SucheOrdnerRechteTests)
            ' The admin's adapter stores the user, built by NeuerBenutzer as a non-admin.
            If Laden(Eigener) Is Nothing Then Laden().DB.addBenutzer(TestDaten.NeuerBenutzer(Eigener, False))
        End SyncLock
        ' The user is loaded again after the add, so the caller gets the stored user with its
        ' adapter set, not the unsaved object handed to addBenutzer.
        Return Laden(Eigener)
    End Function

    ''' <summary>A session of the user b, as the search classes take it.</summary>
    Private Shared Function Sitzung(ByVal b As clsBenutzer) As clsSessionMan
        ' The arguments build an in-process container with id "s", empty item and static-object
        ' collections, a 20-minute timeout, new-session set, cookie mode and write access. No HTTP
        ' request is needed for it.
        Dim c As New HttpSessionStateContainer("s", New SessionStateItemCollection, New HttpStaticObjectsCollection, 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        ' HttpSessionState has no public constructor, so reflection calls its non-public instance
        ' constructor that takes the container. The session's indexer then reads and writes the
        ' container's items.
        Dim ss = CType(Activator.CreateInstance(GetType(HttpSessionState), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {c}, Nothing), HttpSessionState)
        ss("Benutzer") = b
        Return New clsSessionMan(ss)
    End Function

    Private Shared Function NeuerKlient(ByVal b As clsBenutzer, ByVal zuname As String, Optional ByVal erstellt As Date = Nothing) As clsKlient
        Dim k As New clsKlient(b)
        k.Zuname = zuname
        k.Vorname = "Test"
        ' A Date left at Nothing is 1/1/0001, so Year > 1 separates a passed date from the
        ' default, and ErstelltAm is only set when one was given. A date in year 1 would be
        ' ignored as well.
        If erstellt.Year > 1 Then k.ErstelltAm = erstellt
        b.DB.add(k)
        Return k
    End Function

    Private Shared Function NeueFirma(ByVal b As clsBenutzer, ByVal name As String) As clsFirma
        Dim f As New clsFirma(b)
        ' FirmaAbteilung is the only text set, and it is the name the tests search for and look
        ' for in pages.
        f.FirmaAbteilung = name
        b.DB.add(f)
        Return f
    End Function

    ''' <summary>The ticked selection boxes of a list control for the given object IDs.</summary>
    Private Shared Function Ankreuzen(ByVal b As Browser, ByVal ParamArray ids() As Integer) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each id In ids
            ' The name must end in "Command:", digits, ":", the ID and then a quote. For ID 5, a
            ' box named "…Command:3:15" does not match, because the digits before the colon cannot
            ' take the "1".
            Dim m = Regex.Match(b.Html, "<input type=""checkbox"" name=['""]([^'""]*Command:\d+:" & id & ")['""]")
            Assert.True(m.Success, "Auswahlfeld für " & id & " fehlt")
            ' "on" is what a browser posts for a ticked checkbox that has no value attribute. A
            ' repeated ID only sets the same key again.
            d(m.Groups(1).Value) = "on"
        Next
        Return d
    End Function

    ''' <summary>OSID of the folder tree entry with this name, from its select link.</summary>
    Private Shared Function Osid(ByVal b As Browser, ByVal name As String) As String
        ' The link text must equal the escaped name exactly, up to the next "<". The number may be
        ' negative.
        Dim m = Regex.Match(b.Html, "CMDSelectElement=(-?\d+)""[^>]*>" & Regex.Escape(name) & "<")
        Assert.True(m.Success, "Ordner " & name & " fehlt")
        Return m.Groups(1).Value
    End Function

#Region "Durch die laufende Seite"
    <Fact>
    Public Sub KlientenWerdenNachNamenGesuchtUndDieAuswahlAnDieListeUebergeben()
        Dim a = EigenerBenutzer()
        Dim t = Kennung()
        Dim alpha = NeuerKlient(a, t & "Alpha"), beta = NeuerKlient(a, t & "Beta")
        NeuerKlient(a, t & "Gamma")
        Dim b = Site.Standard.Angemeldet(Eigener)
        b.Gehe("/seiten/klienten/klientenListe.aspx")
        b.Sende("btnSuchenKlientenNeu")
        Assert.EndsWith("/suche/suche.aspx", b.Adresse.AbsolutePath)

        ' Index -1 is the empty entry row, and the value typed there becomes the first stored row,
        ' which later posts address as index 0.
        b.Sende("btnAddKriterium", Felder("Kriterium:Zuname:-1", t & "Alpha"))
        ' The operator field pairs the row index with code 2, which the in-process test shows
        ' becomes loOr. The search therefore asks for Alpha or Beta.
        b.Sende("btnSuchen", Felder("Kriterium:Zuname:-1", t & "Beta", "Kriterium:Operator:-1", "-1:2"))
        Assert.Contains(t & "Beta", b.Html)
        Assert.DoesNotContain(t & "Gamma", b.Html)

        ' Alpha and Beta are ticked, so the client list afterwards shows the handed-over selection
        ' without Gamma.
        b.Sende("btnAuswahlUebergeben", Ankreuzen(b, alpha.KID, beta.KID))
        Assert.EndsWith("/klienten/klientenListe.aspx", b.Adresse.AbsolutePath)
        Assert.Contains(t & "Alpha", b.Html)
        Assert.DoesNotContain(t & "Gamma", b.Html)
    End Sub

    <Fact>
    Public Sub AnforderungsprofileWerdenNachEinemMerkmalswertGefunden()
        Dim a = EigenerBenutzer()
        Dim t = Kennung()
        Dim f = NeueFirma(a, t)
        Dim m22 As Merkmale.clsMerkmal = Nothing
        For Each w In {2, 4}
            Dim p As New clsAnforderung(f)
            p.Taetigkeit = t & "Wert" & w
            Dim lm = a.DB.getLMerkmale(p)
            lm(22).Wert = w
            ' m22 only supplies Bogen and BogenLfdnr, used to find the feature's value checkbox on
            ' the search page.
            m22 = lm(22)
            a.DB.add(p, lm)
        Next
        Dim b = Site.Standard.Angemeldet(Eigener)
        b.Gehe("/seiten/anforderungen/anforderungenListe.aspx?alle=1")
        b.Sende("btnSuchenAnfNeu")
        b.Sende("b_tnErweiterteSuche")
        ' The field name ends in SuchWert, the feature's Bogen number, its BogenLfdnr and the
        ' value 4. It is the box that selects value 4 of feature 22.
        Dim feld = Regex.Match(b.Html, "name=""([^""]*SuchWert:" & CInt(m22.Bogen) & ":" & m22.BogenLfdnr & ":4)""")
        Assert.True(feld.Success, "Suchwert 4 des Merkmals 22 fehlt")

        ' The Taetigkeit criterion keeps out other tests' profiles, and the ticked value 4 must
        ' drop the profile stored with 2.
        b.Sende("btnSuchen", Felder("Kriterium:Taetigkeit:-1", t, feld.Groups(1).Value, "on"))
        Assert.Contains(t & "Wert4", b.Html)
        Assert.DoesNotContain(t & "Wert2", b.Html)
    End Sub

    <Fact>
    Public Sub OrdnerNehmenObjekteAufUndWerdenAmSitzungsendeGespeichert()
        Dim a = EigenerBenutzer()
        Dim t = Kennung()
        Dim eins = NeueFirma(a, t & "Eins"), zwei = NeueFirma(a, t & "Zwei")
        Dim b = Site.Standard.Angemeldet(Eigener)
        b.Gehe("/seiten/ordnerverwaltung/ordnerverwaltung.aspx?menu=true")
        ' Root is selected first, so the folders that follow are created from it.
        b.Gehe("ordnerverwaltung.aspx?CMDSelectElement=" & Osid(b, "Root"))
        For Each n In {"A", "B"}
            b.Sende("btnCreateTree")
            b.Sende("btnDoCreateFolder", Felder("txtFolderName", t & n))
        Next
        b.Gehe("ordnerverwaltung.aspx?CMDSelectElement=" & Osid(b, t & "A"))
        b.Sende("btnAddItem")
        b.Sende("btnFirmen")
        Assert.EndsWith("/importexport/objektWaehlen.aspx", b.Adresse.AbsolutePath)
        ' Both companies are chosen for folder A, and the page then links to Zwei as an element of
        ' type Fi.
        b.Sende("btnWeiter", Ankreuzen(b, eins.FIID, zwei.FIID))
        Assert.Contains("CMDGoToElement=" & zwei.FIID & "&Typ=Fi", b.Html)

        b.Sende("btnRenameElement")
        b.Sende("btnDoRename", Felder("txtNewName", t & "C"))
        b.Sende("btnMoveElement")
        ' The selected folder, now named C, is moved to B by posting B's OSID as the move target.
        b.Sende("btnDoMoveElement", Felder("lstMoveTarget", Osid(b, t & "B")))

        ' A new sign-in of the same user ends this session; Session_End saves the tree.
        Site.Standard.Angemeldet(Eigener)
        b.Gehe("ordnerverwaltung.aspx")
        Dim zeilen As DataRow() = Nothing
        ' Session_End may finish after the new sign-in returns. The stored tree is therefore read
        ' up to 50 times, 100 ms apart (about 5 s), until exactly one folder named C exists.
        For i = 1 To 50
            ' Each round loads the user again and reads the saved folder rows anew, so a tree read
            ' before the save cannot satisfy the check.
            Dim dt = New clsOrdnerstruktur(EigenerBenutzer().DB.getOrdner(), "").saveElements()
            zeilen = dt.Select("Bezeichnung='" & t & "C'")
            If zeilen.Length = 1 Then
                ' C's parent, found by its VaterOSID, must be B, which shows the move was saved.
                Assert.Equal(t & "B", dt.Select("OSID=" & zeilen(0)("VaterOSID").ToString)(0)("Bezeichnung"))
                Assert.Equal(2, dt.Select("VaterOSID=" & zeilen(0)("OSID").ToString & " AND Typ='Fi'").Length)
                Exit For
            End If
            Threading.Thread.Sleep(100)
        Next
        ' If the loop ran out, this fails with the count from the last reading.
        Assert.Equal(1, zeilen.Length)

        ' A new session reads the saved tree. Opening B, then C, then company Eins must reach that
        ' company's page.
        b = Site.Standard.Angemeldet(Eigener)
        b.Gehe("/seiten/ordnerverwaltung/ordnerverwaltung.aspx?menu=true")
        b.Gehe("ordnerverwaltung.aspx?CMDOpenTree=" & Osid(b, t & "B"))
        b.Gehe("ordnerverwaltung.aspx?CMDOpenTree=" & Osid(b, t & "C"))
        b.Gehe("ordnerverwaltung.aspx?CMDGoToElement=" & eins.FIID & "&Typ=Fi")
        Assert.EndsWith("/firmen/firma.aspx", b.Adresse.AbsolutePath)
        Assert.Contains(t & "Eins", b.Html)
    End Sub

    <Fact>
    Public Sub LeserechtZeigtDieFirmaDemZweitenNurZumLesen()
        Dim t = Kennung()
        Dim f = NeueFirma(Laden(), t)
        Dim z = Laden(TestDaten.Zweiter)
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("/seiten/firmen/firmenListe.aspx?UcListecmd=1:" & f.FIID)
        b.Sende("btnRechte")
        Assert.EndsWith("/berechtigungen/Rechteverwaltung.aspx", b.Adresse.AbsolutePath)
        ' The radio field named after the second user's BID is posted with "1". The grant is then
        ' checked through that user's adapter with orLESEN.
        b.Sende("btnAenderungenUebernehmen", Felder("rdBID" & z.BID, "1"))
        Assert.NotNull(z.DB.getFirma(ObjektRecht.orLESEN, f.FIID))

        Dim zb = Site.Standard.Angemeldet(TestDaten.Zweiter)
        zb.Gehe("/seiten/firmen/firmenListe.aspx?UcListecmd=1:" & f.FIID)
        Assert.EndsWith("/firmen/firma.aspx", zb.Adresse.AbsolutePath)
        ' The lookahead requires the name anywhere in the tag. "readonly" is then searched from
        ' the tag's start, so attribute order does not matter.
        Assert.Matches("<input(?=[^>]*name=""txtPFirmaAbteilung"")[^>]*readonly", zb.Html)
        Assert.DoesNotContain("name=""btnSpeichern""", zb.Html)
    End Sub

    <Fact>
    Public Sub BesitzWirdNachRueckfrageUebergeben()
        Dim a = Laden()
        Dim f = NeueFirma(a, Kennung())
        Dim z = Laden(TestDaten.Zweiter)
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("/seiten/importexport/objektWaehlen.aspx?Typ=RECHTE&menu=true")
        b.Sende("btnWeiter", Ankreuzen(b, f.FIID))
        ' No button name is given; the button is posted as a field whose name carries the
        ' receiving user's BID. Ownership must not move before the confirmation.
        b.Sende(Nothing, Felder("btnuebergabe" & z.BID, "Besitz übergeben"))
        Assert.Null(z.DB.getFirma(ObjektRecht.orBESITZER, f.FIID))

        ' After confirming with rgrpNeuesRecht at 1, the former owner keeps a read right, as the
        ' last assert checks.
        b.Sende("btnJa", Felder("rgrpNeuesRecht", "1"))
        Assert.NotNull(z.DB.getFirma(ObjektRecht.orBESITZER, f.FIID))
        Assert.Null(a.DB.getFirma(ObjektRecht.orBESITZER, f.FIID))
        Assert.NotNull(a.DB.getFirma(ObjektRecht.orLESEN, f.FIID))
    End Sub
#End Region

#Region "Suchregeln im Prozess"
    ''' <summary>
    ''' One view turns posted pairs into criteria for all searches of a test.
    ''' </summary>
    Private ReadOnly Ansicht As New clsSuchKriterienView

    ''' <summary>Enters criteria as the search form posts them (field name, value, ...).</summary>
    Private Sub Eingeben(ByVal S As clsSuche, ByVal ParamArray paare() As String)
        Dim p As New NameValueCollection
        ' Pairs are read two at a time, so an odd count throws when paare(i + 1) is read. A
        ' repeated field name keeps its last value.
        For i = 0 To paare.Length - 1 Step 2
            p(paare(i)) = paare(i + 1)
        Next
        Ansicht.kriterienEingabeBearbeiten(S, p)
    End Sub

    Private Shared Function Namen(ByVal L As clsLBaseDBObject) As String()
        ' This throws if a hit is not a clsKlient. Sorting lets the asserts compare fixed arrays
        ' regardless of the order the database returns.
        Return L.Values.Cast(Of clsKlient)().Select(Function(k) k.Zuname).OrderBy(Function(n) n).ToArray
    End Function

    <Fact>
    Public Sub KriterienWerdenMitOderUndUndNichtVerknuepft()
        Dim a = Laden()
        Dim t = Kennung()
        For Each n In {"Alpha", "Beta", "Gamma"}
            NeuerKlient(a, t & n)
        Next

        Dim S As New clsSucheKlient
        Eingeben(S, "Kriterium:Zuname:-1", t & "Alpha")
        ' The first row is posted back as index 0 while Beta enters as a new row joined by code 2.
        Eingeben(S, "Kriterium:Zuname:0", t & "Alpha", "Kriterium:Zuname:-1", t & "Beta", "Kriterium:Operator:-1", "-1:2")
        Assert.Equal({t & "Alpha", t & "Beta"}, Namen(a.DB.suchen(S)))
        ' A search while the first row is empty keeps the "oder" of the second, which the form
        ' shows again once empty rows are shown.
        Eingeben(S, "Kriterium:Zuname:0", "", "Kriterium:Zuname:1", t & "Beta", "Kriterium:Operator:1", "1:2")
        Assert.Equal({t & "Beta"}, Namen(a.DB.suchen(S)))
        Assert.Equal(LogOperatop.loOr, S(1).Operator.Operator)

        S = New clsSucheKlient
        Eingeben(S, "Kriterium:Zuname:-1", t)
        ' The "Gamma" row joined by code 1 with Nicht ticked only removes Gamma from the t
        ' matches, leaving Alpha and Beta.
        Eingeben(S, "Kriterium:Zuname:0", t, "Kriterium:Zuname:-1", "Gamma", "Kriterium:Operator:-1", "-1:1", "Kriterium:Nicht:-1", "on")
        Assert.Equal({t & "Alpha", t & "Beta"}, Namen(a.DB.suchen(S)))
    End Sub

    <Fact>
    Public Sub ErstelltAmVonBisSchliesstBeideTageEin()
        Dim a = Laden()
        Dim t = Kennung()
        NeuerKlient(a, t & "Alt", #3/15/2001#)
        NeuerKlient(a, t & "Neu")

        Dim S As New clsSucheKlient
        ' The same day as both from and until still finds the 15 March client, so both bounds are
        ' inclusive.
        Eingeben(S, "Kriterium:Zuname:-1", t,
                 "Kriterium:TagVon:-1", "15", "Kriterium:MonatVon:-1", "3", "Kriterium:JahrVon:-1", "2001",
                 "Kriterium:TagBis:-1", "15", "Kriterium:MonatBis:-1", "3", "Kriterium:JahrBis:-1", "2001")
        Assert.Equal({t & "Alt"}, Namen(a.DB.suchen(S)))

        ' With the until day before the from day, no creation date can match.
        S(0).ErstelltAmBis = #3/14/2001#
        Assert.Empty(Namen(a.DB.suchen(S)))
    End Sub

    <Fact>
    Public Sub MerkmalswerteGeltenEinzelnOderAlsBereichAuchNachDemLaden()
        Dim a = EigenerBenutzer()
        Dim t = Kennung()
        Dim k = NeuerKlient(a, t)
        For Each w In {1, 3, 5}
            Dim p As New clsFaehigkeit(k)
            p.Hauptdiagnose = t & w
            Dim lm = a.DB.getLMerkmale(p)
            lm(22).Wert = w
            a.DB.add(p, lm)
        Next
        ' Database hits are also filtered by ergebnisPruefen, so feature values checked in process
        ' decide the result too.
        Dim Treffer = Function(S As clsSuche) a.DB.suchen(S).Values.Cast(Of clsFaehigkeit)() _
            .Where(Function(p) S.ergebnisPruefen(a.DB, p)).Select(Function(p) p.Hauptdiagnose).OrderBy(Function(n) n).ToArray

        Dim S1 As New clsSucheFaehigkeit(Sitzung(a))
        Eingeben(S1, "Kriterium:Hauptdiagnose:-1", t)
        S1.ErweiterteSuche = True
        S1.SuchProfil.MerkmalListe(22).SuchWerte.Add("3")
        Assert.Equal({t & "3"}, Treffer(S1))
        ' A second search value of the same feature widens the match: value 3 or value 5.
        S1.SuchProfil.MerkmalListe(22).SuchWerte.Add("5")
        Assert.Equal({t & "3", t & "5"}, Treffer(S1))

        ' Saved and loaded as the search page does it; the features without values stay free.
        a.DB.save(S1)
        Dim S2 As New clsSucheFaehigkeit(Sitzung(a))
        a.DB.getSuchKriterien(S2)
        ' The feature list is taken from the catalogue after loading. Identical hits show that the
        ' stored search values came back and that the other features stay unrestricted.
        S2.SuchProfil.MerkmalListe = a.DB.getLMerkmale(S2.SuchProfil)
        Assert.Equal({t & "3", t & "5"}, Treffer(S2))
    End Sub

    <Fact>
    Public Sub BeispielprofilKriterienSuchenUndWerdenWiederGeladen()
        Dim a = EigenerBenutzer()
        Dim t = Kennung()
        Dim S As New clsSucheBeispielProfile(Sitzung(a))
        Eingeben(S, "Kriterium:Taetigkeit:-1", t)
        ' No profile carries the new Taetigkeit, so the search must come back empty; only the
        ' saved criterion matters here.
        Assert.Empty(a.DB.suchen(S).Values)
        a.DB.save(S)
        S = New clsSucheBeispielProfile(Sitzung(a))
        a.DB.getSuchKriterien(S)
        Assert.Equal(t, CType(S(0), clsSuchKriteriumAnforderung).Taetigkeit)
    End Sub

    <Fact>
    Public Sub LeereKriterienZaehlenNichtUndDasErsteGefuellteVerliertSeinenOperator()
        Dim a = Laden()
        Dim t = Kennung()
        NeuerKlient(a, t & "Alpha")
        NeuerKlient(a, t & "Beta")

        Dim S As New clsSucheKlient
        ' A row with only Nicht ticked has no value and adds no criterion.
        Eingeben(S, "Kriterium:Nicht:-1", "on")
        Assert.Equal(0, S.Count)
        Eingeben(S, "Kriterium:Zuname:-1", t & "Gamma")
        Eingeben(S, "Kriterium:Zuname:0", "")
        ' With its only row emptied, the search no longer filters, so the other client is found.
        Assert.Contains(t & "Beta", Namen(a.DB.suchen(S)))

        ' The first filled row drops its "oder". The result is then Alpha alone rather than Alpha
        ' combined with everything the empty row would match.
        Eingeben(S, "Kriterium:Zuname:0", "", "Kriterium:Zuname:-1", t & "Alpha", "Kriterium:Operator:-1", "-1:2")
        Assert.Equal({t & "Alpha"}, Namen(a.DB.suchen(S)))
    End Sub
#End Region

End Class
