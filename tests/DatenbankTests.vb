Imports System.Reflection
Imports System.Web
Imports System.Web.SessionState
Imports nornetia.Profile
Imports nornetia.ObjektSuche

''' <summary>
''' The Access adapter over the Jet stand-in, in process on a fresh copy of the built
''' src/db/meltenor.mdb (admin, example firm and second user as the installation stores them).
''' </summary>
Public Class DatenbankTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder named by a fresh GUID. xUnit creates a new class
    ''' instance for every Fact, so every test starts from an untouched copy of the database, and
    ''' tests never share one file.
    ''' </summary>
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "db-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Pfad is built from Ordner. Visual Basic runs field initialisers in declaration order, so
    ''' Ordner must stay declared first.
    ''' </summary>
    Private ReadOnly Pfad As String = Path.Combine(Ordner, "db", "meltenor.mdb")

    Public Sub New()
        ' File.Copy does not create folders, so the db subfolder has to exist before the copy.
        Directory.CreateDirectory(Path.GetDirectoryName(Pfad))
        ' Copying from the repository's built file means no test ever writes to the source
        ' database.
        File.Copy(Path.Combine(Site.Repo, "src", "db", "meltenor.mdb"), Pfad)
        ' Einrichten runs after the copy, so whatever it stores lands in this instance's private
        ' copy.
        TestDaten.Einrichten(Ordner)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes files the tests create beside the copy, such as the
        ' ".neu" file from verschluesseln and alt.mdb.
        Directory.Delete(Ordner, True)
    End Sub

    Private Function Laden(ByVal id As String) As clsBenutzer
        ' Users loaded here are bound to this instance's folder, so their DB adapters work on the
        ' private copy.
        Return TestDaten.Laden(Ordner, id)
    End Function

    Private Function NeueFirma(ByVal b As clsBenutzer) As clsFirma
        Dim f As New clsFirma(b)
        ' The Stand date set here is the one SucheFindetFirmaNachStand searches for.
        f.FirmaAbteilung = "Firma Eins"
        f.Branche = "Handel"
        f.Stand = New Date(2024, 1, 2)
        ' After add, the firm's FIID is used by callers to read it back and to grant rights on it.
        b.DB.add(f)
        Return f
    End Function

    Private Function NeueAnforderung(ByVal f As clsFirma) As clsAnforderung
        Dim a As New clsAnforderung(f)
        a.Taetigkeit = "Tätigkeit A"
        ' The list is attached to MerkmalListe before any value is set. The same list object is
        ' passed to add, so its values are stored with the request.
        Dim lm = f.Benutzer.DB.getLMerkmale(a)
        a.MerkmalListe = lm
        ' These indices and values are test data. AnforderungBehaeltIhreMerkmalwerte reads back
        ' exactly these: plain values, a detail entry, a text detail and a remark.
        lm(22).Wert = 2
        lm(17).DetailListe(1).Wert = 4
        lm(100).Wert = 1
        lm(110).DetailListe(157).Wert = "Text 157"
        lm(40).Bemerkung = "Bem 40"
        f.Benutzer.DB.add(a, lm)
        Return a
    End Function

    <Fact>
    Public Sub FirmaUndKlientWerdenGespeichertUndGelesen()
        Dim a = Laden(TestDaten.Admin)
        Dim f = NeueFirma(a)
        Dim k As New clsKlient(a)
        k.Zuname = "Muster"
        k.Geburtsdatum = New Date(1980, 5, 6)
        a.DB.add(k)
        Assert.Equal("Handel", a.DB.getFirma(ObjektRecht.orLESEN, f.FIID).Branche)
        Assert.Equal(New Date(1980, 5, 6), a.DB.getKlient(ObjektRecht.orLESEN, k.KID).Geburtsdatum)
    End Sub

    <Fact>
    Public Sub AnforderungBehaeltIhreMerkmalwerte()
        Dim a = Laden(TestDaten.Admin)
        Dim id = NeueAnforderung(NeueFirma(a)).ID
        ' The list is fetched anew from the stored request, so the assertions check what was
        ' written rather than the objects filled in NeueAnforderung.
        Dim lm = a.DB.getLMerkmale(a.DB.getAnforderung(ObjektRecht.orLESEN, id))
        Assert.Equal(2, lm(22).Wert)
        Assert.Equal(4, lm(17).DetailListe(1).Wert)
        Assert.Equal(1, lm(100).Wert)
        Assert.Equal("Text 157", CStr(lm(110).DetailListe(157).Wert))
        Assert.Equal("Bem 40", lm(40).Bemerkung)
        ' lm(23) is never assigned in NeueAnforderung, and the test expects it to come back as
        ' -100.
        Assert.Equal(-100, lm(23).Wert)
    End Sub

    <Fact>
    Public Sub SpeichernAendertMerkmalwerte()
        Dim a = Laden(TestDaten.Admin)
        ' The request is read back first, so save works on a loaded object rather than the one add
        ' created.
        Dim p = a.DB.getAnforderung(ObjektRecht.orLESEN, NeueAnforderung(NeueFirma(a)).ID)
        Dim lm = a.DB.getLMerkmale(p)
        p.MerkmalListe = lm
        lm(23).Wert = 5
        ' save gets the whole list. The check that lm(22) keeps its value shows that changing one
        ' entry leaves the others as stored.
        a.DB.save(p, lm)
        lm = a.DB.getLMerkmale(p)
        Assert.Equal(5, lm(23).Wert)
        Assert.Equal(2, lm(22).Wert)
    End Sub

    ''' <summary>The rights editor's query joins names with &amp; and a two-argument IIf.</summary>
    <Fact>
    Public Sub RechteverwaltungNenntBenutzerUndRechte()
        Dim a = Laden(TestDaten.Admin)
        Dim d = TestDaten.NeuerBenutzer("dritter", False)
        ' With no institution, the joined name has one part fewer: the admin's row shows three
        ' comma-separated parts, this user's only two.
        d.Institution = Nothing
        a.DB.addBenutzer(d)
        Dim p = NeueAnforderung(NeueFirma(a))
        ' RechteTable is searched with Rows.Find by BID, which needs BID to be its primary key.
        Dim rt = a.DB.getRechtverwaltung(a.BID, p.ID, "").RechteTable
        Dim z = Laden(TestDaten.Zweiter)
        Assert.Equal("admin, Test, Test", rt.Rows.Find(a.BID)("Benutzer"))
        Assert.Equal(CInt(ObjektRecht.orBESITZER), CInt(rt.Rows.Find(a.BID)("Recht")))
        Assert.Equal("dritter, Test", rt.Rows.Find(d.BID)("Benutzer"))
        ' The second user was never granted anything, so his row is expected at orKEIN.
        Assert.Equal(CInt(ObjektRecht.orKEIN), CInt(rt.Rows.Find(z.BID)("Recht")))
    End Sub

    <Fact>
    Public Sub LeserechtZeigtDemZweitenDasObjektAberNichtAlsBesitzer()
        Dim a = Laden(TestDaten.Admin)
        Dim f = NeueFirma(a)
        Dim p = NeueAnforderung(f)
        Dim z = Laden(TestDaten.Zweiter)
        ' Before any grant, the second user gets Nothing for the request.
        Assert.Null(z.DB.getAnforderung(ObjektRecht.orLESEN, p.ID))
        Dim rv = a.DB.getRechtverwaltung(a.BID, p.ID, "")
        ' setRecht only changes the loaded rights object; nothing reaches the database until
        ' saveRechtverwaltung.
        rv.setRecht(z.BID, ObjektRecht.orLESEN)
        a.DB.saveRechtverwaltung(rv)
        Assert.Equal("Tätigkeit A", z.DB.getAnforderung(ObjektRecht.orLESEN, p.ID).Taetigkeit)
        ' The grant is made on the request only, yet the second user can also read its firm.
        Assert.NotNull(z.DB.getFirma(ObjektRecht.orLESEN, f.FIID))
        ' Read access does not count as ownership: the second user's owner list is empty, while
        ' the admin's holds the one request.
        Assert.Equal(0, z.DB.getLAnforderungen(ObjektRecht.orBESITZER, Nothing).Count)
        Assert.Equal(1, a.DB.getLAnforderungen(ObjektRecht.orBESITZER, Nothing).Count)
    End Sub

    ''' <summary>deleteBenutzer's first statement is DELETE FROM Rechte R1 (alias without AS).</summary>
    <Fact>
    Public Sub GeloeschterBenutzerGibtSeineObjekteDemAdmin()
        Dim a = Laden(TestDaten.Admin)
        Dim z = Laden(TestDaten.Zweiter)
        ' The firm belongs to the second user; the admin receives only read rights on it.
        Dim f = NeueFirma(z)
        Dim rv = z.DB.getRechtverwaltung(z.BID, f.FIID, "")
        rv.setRecht(a.BID, ObjektRecht.orLESEN)
        z.DB.saveRechtverwaltung(rv)
        a.DB.deleteBenutzer(z)
        ' Reading with orBESITZER succeeds after the deletion, so ownership has moved to the
        ' admin.
        Assert.NotNull(a.DB.getFirma(ObjektRecht.orBESITZER, f.FIID))
    End Sub

    ''' <summary>saveOrdner empties the user's tree with DELETE * FROM before it writes the new one.</summary>
    <Fact>
    Public Sub OrdnerSpeichernErsetztDenBaum()
        Dim a = Laden(TestDaten.Admin)
        ' Two trees are saved one after the other; only the second may remain.
        For Each name In {"Root 1", "Root 2"}
            Dim dt As New DataTable
            For Each s In {"OSID", "VaterOSID", "ObjektID", "Status"}
                dt.Columns.Add(s, GetType(Integer))
            Next
            dt.Columns.Add("Bezeichnung") : dt.Columns.Add("Typ")
            ' New nodes carry negative OSIDs, and the child row points to the root through
            ' VaterOSID -1.
            dt.Rows.Add(-1, 0, 0, 1, name, "O")
            dt.Rows.Add(-2, -1, 0, 0, "Ordner", "O")
            a.DB.saveOrdner(dt)
        Next
        Dim o = a.DB.getOrdner()
        ' The root comes back with a positive OSID, so the negative ids are replaced when the tree
        ' is stored.
        Assert.True(o.OSID > 0)
        ' Getting "Root 2" back shows the first tree was deleted rather than merged with the
        ' second.
        Assert.Equal("Root 2", o.Bezeichnung)
    End Sub

    ''' <summary>The search's WhereClause holds the date as #m/d/yyyy#.</summary>
    <Fact>
    Public Sub SucheFindetFirmaNachStand()
        Dim a = Laden(TestDaten.Admin)
        NeueFirma(a)
        Dim s As New clsSucheFirma
        Dim k As New clsSuchKriteriumFirma
        ' leeren resets the criterion, so Stand is the only condition in the clause.
        k.leeren()
        k.Stand = New Date(2024, 1, 2)
        s.addKriterium(k)
        ' The asserted fragment shows the month first, then the day, then the four-digit year,
        ' between # marks, with no leading zeros.
        Assert.Contains("#1/2/2024#", s.WhereClause(a.DB))
        Assert.Equal(1, a.DB.getLFirmen(s.WhereClause(a.DB)).Count)
        ' The criterion object stays inside the search, so changing k.Stand changes the next
        ' WhereClause. One day later, no firm matches.
        k.Stand = New Date(2024, 1, 3)
        Assert.Equal(0, a.DB.getLFirmen(s.WhereClause(a.DB)).Count)
    End Sub

    Private Sub Abgewiesen(ByVal kw As String)
        ' A new adapter opened with the given password must fail on its first query. The test
        ' expects the message "Not a valid password." and accepts any exception type.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() New clsDBAdapterAccess2002(kw, Pfad).getDTBranchen())
        Assert.Equal("Not a valid password.", ex.Message)
    End Sub

    <Fact>
    Public Sub VerschluesselnGibtDerDatenbankEinNeuesKennwort()
        ' verschluesseln returns the new password. From then on the file at Pfad itself demands
        ' it: the password passed in is refused, and the returned one can read the Branchen table.
        Dim kw = TestDaten.Adapter(Ordner).verschluesseln(Pfad, Pfad & ".neu", "")
        Abgewiesen("")
        Assert.True(New clsDBAdapterAccess2002(kw, Pfad).getDTBranchen().Rows.Count > 0)
    End Sub

    <Fact>
    Public Sub KomprimierenBehaeltDatenUndKennwort()
        Dim a = Laden(TestDaten.Admin)
        NeueFirma(a)
        ' The adapter opened with the new password needs a user before its queries, so
        ' AdapterBenutzer attaches the admin to it.
        Dim db As New clsDBAdapterAccess2002(TestDaten.Adapter(Ordner).verschluesseln(Pfad, Pfad & ".neu", ""), Pfad)
        TestDaten.AdapterBenutzer(db, a)
        ' After compacting, the firm is still there and the old password is still refused, so
        ' compacting keeps both the data and the password.
        db.komprimieren()
        Assert.Equal(1, db.getLFirmen(ObjektRecht.orLESEN).Count)
        Abgewiesen("")
    End Sub

    ''' <summary>With an Application, add(profil) waits until the adapter ahead in the queue is done.</summary>
    <Fact>
    Public Sub SchreibenWartetAufDenVorderenInDerWarteschlange()
        Dim a = Laden(TestDaten.Admin)
        Dim f = NeueFirma(a)
        ' HttpApplicationState has no public constructor, so it is created through reflection.
        ' With App set, add goes through the waiting queue.
        a.App = CType(Activator.CreateInstance(GetType(HttpApplicationState), True), HttpApplicationState)
        ' hinten is the admin's own adapter. vorn is a second adapter that AdapterBenutzer binds
        ' to the same user.
        Dim hinten = a.DB, vorn = TestDaten.Adapter(Ordner)
        TestDaten.AdapterBenutzer(vorn, a)
        ' The user's adapter is set back to hinten; the last assertion reads through a.DB.
        a.DB = hinten
        ' The private warten method is invoked on vorn, so vorn holds the place ahead in the queue
        ' before the write starts.
        GetType(clsDBAdapterAccess2002).GetMethod("warten", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vorn, Nothing)
        Dim p As New clsAnforderung(f)
        ' The write runs on another task, so the test can watch it block.
        Dim t = Threading.Tasks.Task.Run(Sub() hinten.add(p, hinten.getLMerkmale(p)))
        ' After one second the write must still be waiting.
        Assert.False(t.Wait(1000))
        ' Disposing vorn releases its place, after which the write must finish within twenty
        ' seconds.
        vorn.Dispose()
        Assert.True(t.Wait(20000))
        ' Exactly one request for the firm shows that the blocked write was carried out once.
        Assert.Equal(1, a.DB.getLAnforderungen(ObjektRecht.orLESEN, f).Count)
    End Sub

    ''' <summary>The old-data import numbers its mapping rows (tmpImport.id counter) and checks its seal on reopening.</summary>
    <Fact>
    Public Sub AltImportNummeriertZuordnungen()
        Dim alt = Path.Combine(Ordner, "alt.mdb")
        ' An empty file is written at the path handed to the importer.
        File.WriteAllBytes(alt, New Byte() {})
        Dim c As New HttpSessionStateContainer("s", New SessionStateItemCollection, New HttpStaticObjectsCollection, 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        ' HttpSessionState is built around the container through its non-public constructor, found
        ' by reflection.
        Dim ss = CType(Activator.CreateInstance(GetType(HttpSessionState), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {c}, Nothing), HttpSessionState)
        ' The session must hold the admin under "Benutzer" before clsSessionMan is built on it.
        ss("Benutzer") = Laden(TestDaten.Admin)
        Dim sm As New clsSessionMan(ss)
        Dim imp As New altImport.clsAltImport("", alt, sm)
        ' Mapping "9" first and "10" second, the expected rows are 1|9 and 2|10. So the id counts
        ' from 1 in call order, not by the text order of the old IDs, in which "10" would sort
        ' before "9".
        imp.objektEinordnen("9", "1", altImport.clsAltImport.Objekte.oFirma)
        imp.objektEinordnen("10", "2", altImport.clsAltImport.Objekte.oFirma)
        Dim dt = imp.getTable("select id, altID from tmpImport order by id")
        Assert.Equal({"1|9", "2|10"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString))
        Dim wieder As New altImport.clsAltImport("", alt, sm) ' rebuilds the seal in id order; throws FMSiegelStimmtNicht if it differs
    End Sub
End Class
