Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports nornetia.Merkmale
Imports nornetia.Profile

''' <summary>
''' Ability profiles and the feature sheet (jobs 11, 12, 13): through the running site, then the
''' rules of the features in process.
''' </summary>
Public Class SheetTests

#Region "Rules in process"

    Private Shared Function Faehigkeit() As clsFaehigkeit
        Dim f As New clsFaehigkeit(New clsKlient(TestDaten.NeuerBenutzer("bogen", False)))
        f.Rechte = ObjektRecht.orLOESCHEN
        Return f
    End Function

    ''' <summary>A numeric feature; with a parent it is a detail on sheet DA1.</summary>
    Private Shared Function Nr(ByVal p As clsProfil, ByVal vater As clsMerkmal, ByVal mid As Integer, ByVal min As Integer, ByVal max As Integer) As clsMerkmalNr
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

    Private Shared Function Steuerelemente(ByVal c As Control) As IEnumerable(Of Control)
        Dim l As New List(Of Control) From {c}
        For Each k As Control In c.Controls
            l.AddRange(Steuerelemente(k))
        Next
        Return l
    End Function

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
        Dim m = Nr(Faehigkeit(), Nothing, 4, 1, 5)
        m.State = clsBaseDbObject.ObjectState.osLoad
        m.Wert = 7
        Dim radios = Steuerelemente(Bogen(m, clsBogenGenerator.AnzeigeModus.amNormal)).OfType(Of HtmlInputRadioButton).ToList
        Assert.Equal({"4:1", "4:2", "4:3", "4:4", "4:5"}, radios.Select(Function(r) r.ID).ToArray)
        Assert.DoesNotContain(radios, Function(r) r.Checked)
    End Sub

    <Fact>
    Public Sub MelbaModusZeigtDieMelbaSkala()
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
