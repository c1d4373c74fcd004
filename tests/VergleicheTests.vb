Imports nornetia.Merkmale
Imports nornetia.Profile

''' <summary>
''' Comparisons through the running site, then the comparison rules in process:
''' differences per feature, the counts over and under, details, the min and max variants and the
''' link state of a compared profile. The profiles are stored through the adapter.
''' </summary>
Public Class VergleicheTests

#Region "Data"

    Private Shared Function Benutzer() As clsBenutzer
        Return TestDaten.Laden(Site.Standard.Root, TestDaten.Admin)
    End Function

    Private Shared Function Neu(ByVal art As String) As String
        Return art & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>Gives p its feature list from the catalogue with the values of the MID, value pairs.</summary>
    Private Shared Function Werte(ByVal b As clsBenutzer, ByVal p As clsProfil, ByVal ParamArray mw() As Integer) As clsLMerkmale
        p.MerkmalListe = b.DB.getLMerkmale(p)
        Dim alle = p.MerkmalListe.getAlleMerkmale()
        For i = 0 To mw.Length - 1 Step 2
            alle(mw(i)).Wert = mw(i + 1)
        Next
        Return p.MerkmalListe
    End Function

    Private Shared Function Anforderung(ByVal b As clsBenutzer, ByVal f As clsFirma, ByVal stand As Date, ByVal ParamArray mw() As Integer) As clsAnforderung
        Dim a As New clsAnforderung(f)
        a.Taetigkeit = Neu("Taetigkeit")
        a.Stand = stand
        If f.ID > 0 Then b.DB.add(a, Werte(b, a, mw)) Else Werte(b, a, mw)
        Return a
    End Function

    Private Shared Function Faehigkeit(ByVal b As clsBenutzer, ByVal k As clsKlient, ByVal ParamArray mw() As Integer) As clsFaehigkeit
        Dim f As New clsFaehigkeit(k)
        f.Stand = #2/1/2024#
        If k.ID > 0 Then b.DB.add(f, Werte(b, f, mw)) Else Werte(b, f, mw)
        Return f
    End Function

    Private Shared Function Firma(ByVal b As clsBenutzer) As clsFirma
        Dim f As New clsFirma(b)
        f.FirmaAbteilung = Neu("Firma")
        b.DB.add(f)
        Return f
    End Function

    Private Shared Function Klient(ByVal b As clsBenutzer) As clsKlient
        Dim k As New clsKlient(b)
        k.Zuname = Neu("Klient")
        k.Vorname = "Eva"
        b.DB.add(k)
        Return k
    End Function

    Private Shared Function Gespeichert(ByVal b As clsBenutzer, ByVal vid As Integer) As clsVergleich
        Return b.DB.getLVergleiche(ObjektRecht.orLESEN, New String() {vid.ToString}, "", clsVergleich.pvTyp.pvtNone)(vid)
    End Function

    ''' <summary>The table row of the page that shows the text.</summary>
    Private Shared Function Zeile(ByVal html As String, ByVal text As String) As String
        Return Regex.Match(html, "<tr[^>]*>((?!</tr>).)*" & Regex.Escape(text) & ".*?</tr>", RegexOptions.Singleline).Value
    End Function

    ''' <summary>The comparison key (vid) of the list row whose right profile shows the text.</summary>
    Private Shared Function Vid(ByVal html As String, ByVal rechts As String) As Integer
        Return CInt(Regex.Match(html, "cmd=3:(-?\d+)'>" & Regex.Escape(rechts)).Groups(1).Value)
    End Function

    ''' <summary>
    ''' A requirement profile (17: 3, 22: 2, 100: yes) and two clients' ability profiles, F1 (17: 2,
    ''' 22: 4, 100: no) and F2 (17: 3, 22: 3, 100: yes), compared through the pages (type A-FF min).
    ''' </summary>
    Private Shared Function Durchfuehren(ByRef k1 As clsKlient, ByRef k2 As clsKlient) As Browser
        Dim b = Benutzer()
        Dim a = Anforderung(b, Firma(b), #1/1/2024#, 17, 3, 22, 2, 100, 1)
        k1 = Klient(b)
        k2 = Klient(b)
        Dim f1 = Faehigkeit(b, k1, 17, 2, 22, 4, 100, 0)
        Dim f2 = Faehigkeit(b, k2, 17, 3, 22, 3, 100, 1)
        Dim br = Site.Standard.Angemeldet()
        br.Gehe("../vergleiche/vergleichAuswahl.aspx")
        br.Gehe(Browser.Attribut(Regex.Match(br.Html, "<a [^>]*v=AFFmin[^>]*>").Value, "href"))
        Assert.EndsWith("vergleichProfilwaehlen.aspx", br.Adresse.AbsolutePath)
        br.Sende("btnProfileRechts", New Dictionary(Of String, String) From {{"ID", a.ID.ToString}})
        Assert.Contains("name=""cbID" & f1.ID & """", br.Html)
        Assert.DoesNotContain("name=""cbID" & a.ID & """", br.Html)
        br.Sende("btnVergleichDurchfuehren", New Dictionary(Of String, String) From {{"cbID" & f1.ID, f1.ID.ToString}, {"cbID" & f2.ID, f2.ID.ToString}})
        Assert.EndsWith("vergleicheListe.aspx", br.Adresse.AbsolutePath)
        Assert.Contains("Tempor&#228;re Vergleichsergebnisse", br.Html)
        Return br
    End Function

    Private Shared Function Vergleiche(ByVal k As clsKlient) As List(Of clsVergleich)
        Return Benutzer().DB.getLVergleiche(ObjektRecht.orLESEN, clsVergleich.pvTyp.pvtA_FFmin).GetValueList.Cast(Of clsVergleich).Where(Function(v) v.RAnzeigeOhneStand.StartsWith(k.Zuname)).ToList
    End Function

#End Region

#Region "Jobs through the site"

    <Fact>
    Public Sub VergleichDurchfuehrenOeffnenDruckenSpeichern()
        Dim k1 As clsKlient = Nothing, k2 As clsKlient = Nothing
        Dim b = Durchfuehren(k1, k2)
        ' Over and under: F1 is below at 17 and 100, above at 22; F2 only above at 22.
        Assert.Contains("<td>3(0)</td>", Zeile(b.Html, k1.Zuname))
        Assert.Contains("+2/-1", Zeile(b.Html, k1.Zuname))
        Assert.Contains("+0/-1", Zeile(b.Html, k2.Zuname))
        b.Gehe("vergleicheListe.aspx?UcListecmd=1:" & Vid(b.Html, k1.Zuname))
        Assert.EndsWith("vergleichMerkmale.aspx", b.Adresse.AbsolutePath)
        Assert.Contains(k1.Zuname, b.Html)
        Assert.Contains("Title=""A:3 F:2""", b.Html)

        ' The remark typed here goes round the print pages and comes back as typed.
        b.Sende("btnDruckenVer", New Dictionary(Of String, String) From {{"txtBemerkung", "Notiz"}})
        Assert.EndsWith("vergleichDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains(k1.Zuname & ", Eva", b.Html)
        b.Sende("btnAbbrechen")
        b.Sende("btnDruckenVerErg")
        Assert.EndsWith("vergleichErgebnisseDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains("Von den 10 MELTENOR-Hauptmerkmalen wurden 3 verglichen.", b.Html)
        Assert.Contains("Bei 2 Hauptmerkmalen liegen die F&#228;higkeiten", b.Html)
        b.Sende("btnAbbrechen")

        b.Sende("btnSpeichern")
        Assert.EndsWith("vergleichSpeichern.aspx", b.Adresse.AbsolutePath)
        Assert.Contains("Vergleich wurde gespeichert.", b.Html)
        Dim v = Vergleiche(k1).Single
        Assert.Equal("Notiz", v.Bemerkung)
        Assert.Equal({3, 2, 1}, {v.anzHM, v.anzHMUeber, v.anzHMUnter})
        Assert.Empty(Vergleiche(k2))
        ' The saved one has left the temporary results.
        b.Sende("btnListeVergleiche")
        Assert.DoesNotContain(k1.Zuname, b.Html)
        Assert.Contains(k2.Zuname, b.Html)
    End Sub

    <Fact>
    Public Sub GespeicherteVergleicheAktualisierenListeLoeschen()
        Dim k1 As clsKlient = Nothing, k2 As clsKlient = Nothing
        Dim b = Durchfuehren(k1, k2)
        b.Sende("btnVergleicheSpeichern", New Dictionary(Of String, String) From {
            {"UcListeCommand:5:" & Vid(b.Html, k1.Zuname), "on"}, {"UcListeCommand:5:" & Vid(b.Html, k2.Zuname), "on"}})
        Assert.Contains("Daten wurden gespeichert.", b.Html)
        Assert.Equal(1, Vergleiche(k1).Count)
        Assert.Equal(1, Vergleiche(k2).Count)
        ' Only the refresh button is left; it shows the stored comparisons of the type.
        b.Sende("btnAktualisieren")
        Assert.Contains("Verf&#252;gbare Profilvergleiche", b.Html)
        Assert.Equal(Vergleiche(k1)(0).VID, Vid(b.Html, k1.Zuname))

        b.Gehe("vergleicheListeAuswahl.aspx")
        Assert.Contains("A-FF - Fokus auf Überforderungen</span>", b.Text)
        b.Gehe(Browser.Attribut(Regex.Match(b.Html, "<a [^>]*v=AFFmin[^>]*>").Value, "href"))
        Assert.Contains(k2.Zuname, b.Html)
        b.Gehe("vergleicheListe.aspx?UcListecmd=1:" & Vid(b.Html, k1.Zuname))
        b.Sende("btnLoeschen")
        Assert.EndsWith("vergleichLoeschen.aspx", b.Adresse.AbsolutePath)
        b.Sende("btnJa")
        Assert.Contains("Vergleich wurde gel&#246;scht.", b.Html)
        Assert.Empty(Vergleiche(k1))

        b.Gehe("vergleicheListe.aspx?v=AFFmin")
        Assert.DoesNotContain(k1.Zuname, b.Html)
        b.Sende("btnVergleicheLoeschen", New Dictionary(Of String, String) From {{"UcListeCommand:5:" & Vid(b.Html, k2.Zuname), "on"}})
        Assert.Contains(k2.Zuname, b.Html)
        b.Sende("btnJa")
        Assert.Contains("Vergleiche wurden gel&#246;scht.", b.Html)
        Assert.Empty(Vergleiche(k2))
    End Sub

    <Fact>
    Public Sub AnforderungenImVerlaufDrucken()
        Dim u = Benutzer()
        Dim f = Firma(u)
        Dim a1 = Anforderung(u, f, #1/1/2024#, 17, 3)
        Dim a2 = Anforderung(u, f, #6/1/2024#, 17, 4)
        Dim b = Site.Standard.Angemeldet()
        b.Gehe("../vergleiche/vergleichAuswahl.aspx?v=AAAmax")
        ' The context help of the left side is the variant of the type.
        b.Sende("btnKontextHilfe")
        Assert.Contains("id=""kontextHilfeA_AAmax""", b.Html)
        b.Sende("btnProfileRechts", New Dictionary(Of String, String) From {{"ID", a1.ID.ToString}})
        Assert.Contains("id=""kontextHilfe""", b.Html)
        b.Sende("btnVergleichDurchfuehren", New Dictionary(Of String, String) From {{"cbID" & a2.ID, a2.ID.ToString}})
        b.Gehe("vergleicheListe.aspx?UcListecmd=1:" & Vid(b.Html, a2.Taetigkeit))
        ' Both profiles of one company: the history print is offered.
        b.Sende("btnDruckenVerVer")
        Assert.EndsWith("vergleichErgebnisseDrucken.aspx", b.Adresse.AbsolutePath)
        Assert.Contains("verlauf=1", b.Adresse.Query)
        Assert.Contains("Profilvergleich A im Verlauf - Fokus auf h&#246;here Werte", b.Html)
        Assert.Contains("zum Zeitpunkt t2", b.Html)
        b.Sende("btnAbbrechen")
        b.Sende("btnDruckenVerErg")
        Assert.Contains("Profilvergleich AA - Fokus auf h&#246;here Werte", b.Html)
        Assert.Contains("B &gt; A", b.Html)
    End Sub

#End Region

#Region "Rules in process"

    <Fact>
    Public Sub UnterschiedeUndZaehlungenJeMerkmal()
        Dim b = Benutzer()
        Dim a = Anforderung(b, New clsFirma(b), #1/1/2024#, 17, 3, 22, 2, 100, 1, 23, 4)
        Dim f = Faehigkeit(b, New clsKlient(b), 17, 2, 22, 4, 100, 0, 30, 1)
        Dim v As New clsVergleich(-1, a, f, clsVergleich.pvTyp.pvtA_FFmin, b)
        Dim l = v.MerkmalListe
        ' Requirement minus ability, turned round: below the requirement is negative (over).
        Assert.Equal(-1, l(17).Wert)
        Assert.Equal(2, l(22).Wert)
        Assert.Equal(-1, l(100).Wert)
        Assert.Equal("A:3", CType(l(17), clsVMerkmalNr).LWert)
        Assert.Equal("F:2", CType(l(17), clsVMerkmalNr).RWert)
        Assert.Equal("F:N", CType(l(100), clsVMerkmalJN).RWert)
        ' A value on one side only gives no difference and is not counted.
        Assert.False(l(23).Gesetzt)
        Assert.False(l(30).Gesetzt)
        Assert.Equal({3, 2, 1, 0}, {v.anzHM, v.anzHMUeber, v.anzHMUnter, v.anzDM})
        ' Two requirement profiles keep the sign: the first minus the second.
        Dim a2 = Anforderung(b, New clsFirma(b), #1/1/2024#, 17, 2, 100, 0)
        Dim w As New clsVergleich(-1, a, a2, clsVergleich.pvTyp.pvtA_AAmax, b)
        Assert.Equal(1, w.MerkmalListe(17).Wert)
        Assert.Equal(1, w.MerkmalListe(100).Wert)
        Assert.Equal({2, 0, 2}, {w.anzHM, w.anzHMUeber, w.anzHMUnter})
    End Sub

    <Fact>
    Public Sub DetailsEntscheidenNachMinOderMax()
        Dim b = Benutzer()
        ' Main feature 17 is 3 on both sides, taken from its details 1 and 2.
        Dim a1 = Anforderung(b, New clsFirma(b), #1/1/2024#, 1, 3, 2, 1)
        Dim a2 = Anforderung(b, New clsFirma(b), #1/1/2024#, 1, 1, 2, 3)
        Assert.Equal(3, a1.MerkmalListe(17).Wert)
        Dim vMax As New clsVergleich(-1, a1, a2, clsVergleich.pvTyp.pvtA_AAmax, b)
        Dim vMin As New clsVergleich(-1, a1, a2, clsVergleich.pvTyp.pvtA_AAmin, b)
        ' The details differ by 2 and -2: the max type takes the highest, the min type the lowest.
        Assert.Equal(2, vMax.MerkmalListe(17).Wert)
        Assert.Equal(-2, vMin.MerkmalListe(17).Wert)
        Assert.Equal({0, 2, 1, 1}, {vMax.anzHMUeber, vMax.anzDM, vMax.anzDMUeber, vMax.anzDMUnter})
        ' A main value set by hand keeps the plain difference.
        a1.MerkmalListe(17).Wert = 5
        Assert.Equal(2, New clsVergleich(-1, a1, a2, clsVergleich.pvTyp.pvtA_AAmax, b).MerkmalListe(17).Wert)
    End Sub

    <Fact>
    Public Sub GespeicherterVergleichZeigtGeaenderteUndFehlendeProfile()
        Dim b = Benutzer()
        Dim a = Anforderung(b, Firma(b), #1/1/2024#, 17, 3)
        Dim f = Faehigkeit(b, Klient(b), 17, 2)
        Dim v As New clsVergleich(-1, a, f, clsVergleich.pvTyp.pvtA_FFmin, b)
        b.DB.add(v, v.MerkmalListe)
        Dim g = Gespeichert(b, v.VID)
        Assert.Equal(clsVergleich.linkState.lsOk, g.LLinkState)
        Assert.Equal(clsVergleich.linkState.lsOk, g.RLinkState)
        Dim l = b.DB.getLMerkmale(g)
        Assert.Equal(-1, l(17).Wert)
        Assert.Equal("F:2", CType(l(17), clsVMerkmalNr).RWert)
        ' The requirement is changed and the ability profile deleted after the comparison.
        Threading.Thread.Sleep(20)
        a.Taetigkeit &= " neu"
        b.DB.save(a, a.MerkmalListe)
        b.DB.delete(f)
        g = Gespeichert(b, v.VID)
        Assert.Equal(clsVergleich.linkState.lsChanged, g.LLinkState)
        Assert.Equal(clsVergleich.linkState.lsUnavailable, g.RLinkState)
        Assert.Equal(-1, b.DB.getLMerkmale(g)(17).Wert)
    End Sub

#End Region

End Class
