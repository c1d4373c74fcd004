' Renders an ordered list of clsMerkmal entries as nested Web Forms tables for printing. getBogen
' walks the list once and fills three private table types. Each page column is a clsHauptTable. It
' holds one clsVaterTable per parent group, and each of those holds one clsMerkmaleTable per run
' of entries that share Gruppe and Typ. A clsMerkmaleTable takes its scale header from the first
' entry of its run and adds one marked row per entry. It also sets the owner's SieheAnhang flag
' when an entry has a remark, and getBogen reads that flag only after the walk to build the
' remarks footer.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Imports nornetia.Datenbank


Namespace Merkmale
Public Class clsBogenGeneratorPrint
    ''' <summary>
    ''' getBogen resets this to False, and clsMerkmaleTable.add sets it to True whenever an added
    ''' entry has a non-empty Bemerkung. It is only meaningful after every row has been added.
    ''' </summary>
    Public SieheAnhang As Boolean

    ''' <summary>
    ''' Returns a one-row outer table whose first cell holds a clsHauptTable. Entries are grouped
    ''' strictly in list order, so the caller's ordering decides where the boxes start and end. A
    ''' Nothing or empty list returns just the header table.
    ''' </summary>
    Public Function getBogen(ByVal ProfilTyp As Profile.clsProfil.ProfilTyp, ByVal BG As clsLMerkmale.BogenId, ByVal BogenListe As clsLMerkmale, ByVal AModus As clsBogenGenerator.AnzeigeModus) As System.Web.UI.WebControls.Table
        Dim Tabelle As New System.Web.UI.WebControls.Table
        Tabelle.Attributes.Add("width", "100%")

        ' Counts changes of group or type, not entries. The first entry never counts, because the
        ' trackers are seeded from it. Its only use is to trigger the column split.
        Dim BogenIDAkt As Integer = 0
        Dim TabellenVaterKategorieMerkmalAkt As String = ""
        Dim VaterGruppeAkt As String = ""
        Dim MerkmalTypAkt As clsMerkmal.MerkmalTyp
        Dim Zelle As System.Web.UI.WebControls.TableCell

        ' Cleared on every call, so the remarks footer reflects only the entries of this call.
        SieheAnhang = False

        Dim Headline As System.Web.UI.WebControls.Label


        Tabelle.Rows.Add(New System.Web.UI.WebControls.TableRow)
        Tabelle.Rows(0).VerticalAlign = VerticalAlign.Top
        Tabelle.Rows(0).Cells.Add(New System.Web.UI.WebControls.TableCell)

        Dim HT As New clsHauptTable(ProfilTyp, BG, AModus)
        Tabelle.Rows(0).Cells(0).Controls.Add(HT)


        If IsNothing(BogenListe) OrElse BogenListe.Count = 0 Then Return Tabelle

        ' The trackers, the first TV and the first MT are all seeded from the first entry. The
        ' loop then visits that same entry, sees no change and simply adds it as the first data
        ' row.
        Dim Merkmal As clsMerkmal = BogenListe.GetByIndex(0)
        TabellenVaterKategorieMerkmalAkt = Merkmal.VaterGruppe
        Dim TV As New clsVaterTable(Merkmal)

        ' Every comparison of Gruppe passes the same Melba flag, so group boundaries are computed
        ' the same way throughout.
        VaterGruppeAkt = Merkmal.Gruppe(AModus = clsBogenGenerator.AnzeigeModus.amMelba)
        MerkmalTypAkt = Merkmal.Typ
        Dim MT As New clsMerkmaleTable(ProfilTyp, Merkmal, AModus, Me)

        For Each Merkmal In BogenListe.GetValueList
            ' A new clsMerkmaleTable starts whenever the mode-dependent Gruppe or the Typ changes,
            ' because its header columns are fixed by a single entry's type and range.
            If VaterGruppeAkt <> Merkmal.Gruppe(AModus = clsBogenGenerator.AnzeigeModus.amMelba) Or Not MerkmalTypAkt = Merkmal.Typ Then
                BogenIDAkt += 1
                ' The finished MT goes into the current TV before any TV flush below, so it ends
                ' up under the parent group it was built in.
                If MT.Rows.Count > 0 Then
                    TV.add(MT)
                    MT = New clsMerkmaleTable(ProfilTyp, Merkmal, AModus, Me)
                End If
                VaterGruppeAkt = Merkmal.Gruppe(AModus = clsBogenGenerator.AnzeigeModus.amMelba)
                MerkmalTypAkt = Merkmal.Typ

                ' Main-sheet split into two columns on the sixth change. For groups A to G the
                ' changes fall at B through G, so G starts the right column. The counter reaches 6
                ' only once, so there is at most one split.
                If BG = clsLMerkmale.BogenId.biHaupt And BogenIDAkt = 6 Then   'Halbbogen
                    ' The old TV is closed into the left HT. A TV with no rows is not added and is
                    ' kept for reuse.
                    If TV.Rows.Count > 0 Then
                        HT.add(TV)
                        TV = New clsVaterTable(Merkmal)
                    End If

                    Zelle = New System.Web.UI.WebControls.TableCell
                    Zelle.VerticalAlign = VerticalAlign.Top
                    ' Spans every HT column: 5 for comparison profiles in normal mode, otherwise
                    ' 1.
                    Zelle.ColumnSpan = HT.ColSpan
                    Dim TR As New System.Web.UI.WebControls.TableRow

                    If ProfilTyp = Profile.clsProfil.ProfilTyp.ptVergleich Then

                        Zelle.CssClass = "fussZeileBearb"
                        Headline = New System.Web.UI.WebControls.Label
                        Headline.ID = "Lan__" & "BearbeitetVon_" & BG
                        Headline.Text = "bearbeitet von:"
                        Zelle.Controls.Add(Headline)

                    End If
                    TR.Controls.Add(Zelle)

                    HT.Rows.Add(TR)

                    ' Cell 0 and the new cell 1 each get half the width. Because HT is replaced,
                    ' all later TVs and the footer go into the right column.
                    Tabelle.Rows(0).Cells(0).Attributes.Add("width", "50%")
                    Tabelle.Rows(0).Cells.Add(New System.Web.UI.WebControls.TableCell)
                    Tabelle.Rows(0).Cells(1).Attributes.Add("width", "50%")   'Halbbogen Ergänzung
                    HT = New clsHauptTable(ProfilTyp, BG, AModus)
                    Tabelle.Rows(0).Cells(1).Controls.Add(HT)             'Halbbogen Ergänzung
                    ' Resetting the parent-group tracker here stops the VaterGruppe check below
                    ' from closing the fresh TV again for this same entry.
                    TabellenVaterKategorieMerkmalAkt = Merkmal.VaterGruppe

                End If
            End If

            ' Adds the data row, which may also set SieheAnhang.
            MT.add(Merkmal)

            ' A change of VaterGruppe closes the current TV into HT. The current MT is not moved,
            ' so it, including the entry just added, later goes into the new TV.
            If Not Merkmal.VaterGruppe = TabellenVaterKategorieMerkmalAkt Then
                If TV.Rows.Count > 0 Then
                    HT.add(TV)
                    TV = New clsVaterTable(Merkmal)
                End If
                TabellenVaterKategorieMerkmalAkt = Merkmal.VaterGruppe
            End If
        Next
        ' The last MT and TV are closed after the loop. Unlike the checks inside the loop, this
        ' happens even when they have no rows.
        TV.add(MT)
        HT.add(TV)

        Zelle = New System.Web.UI.WebControls.TableCell
        Zelle.VerticalAlign = VerticalAlign.Top
        Headline = New System.Web.UI.WebControls.Label
        Headline.ID = "Lan__" & "Bemerkungen_" & BG
        Headline.Text = "Bemerkungen:"
        Zelle.Controls.Add(Headline)
        ' Read only here, after every MT.add has run.
        If SieheAnhang Then
            Zelle.Controls.Add(New System.Web.UI.LiteralControl("<br><br>"))
            Headline = New System.Web.UI.WebControls.Label
            Headline.ID = "Lan__" & "SieheAnhang_" & BG
            Headline.Text = "siehe Anhang"
            Zelle.Controls.Add(Headline)
        End If

        ' On the main sheet outside Melba, the remarks become a full-width row at the bottom of
        ' the current HT, which is the right column after a split. Comparison profiles get the
        ' class fussZeileBemV.
        If BG = clsLMerkmale.BogenId.biHaupt Then
            If AModus <> clsBogenGenerator.AnzeigeModus.amMelba Then
                Zelle.CssClass = "fussZeileBem"
                Zelle.ColumnSpan = HT.ColSpan
                Dim TR As New System.Web.UI.WebControls.TableRow
                TR.Cells.Add(Zelle)
                If ProfilTyp = Profile.clsProfil.ProfilTyp.ptVergleich Then
                    Zelle.CssClass = Zelle.CssClass & "V"
                End If
                HT.Rows.Add(TR)
            Else    'for Melba
                ' In Melba mode the remarks cell becomes an extra column of the outer row, and an
                ' empty row with one cell is still appended to HT.
                Zelle.CssClass = "bemerkungen"
                Tabelle.Rows(0).Cells.Add(Zelle)
                HT.Rows.Add(New System.Web.UI.WebControls.TableRow)
                HT.Rows(HT.Rows.Count - 1).Cells.Add(New System.Web.UI.WebControls.TableCell)
            End If
        Else
            ' Sheets other than the main one also put the remarks cell beside the columns, in the
            ' outer row.
            Zelle.CssClass = "bemerkungen"
            Tabelle.Rows(0).Cells.Add(Zelle)
        End If

        Return Tabelle
    End Function


    ''' <summary>
    ''' One page column: an optional header row, then one row per clsVaterTable, whose single cell
    ''' spans ColSpan columns.
    ''' </summary>
    Private Class clsHauptTable
        Inherits System.Web.UI.WebControls.Table

        Private ProfilTyp As Profile.clsProfil.ProfilTyp
        Private Bogen As clsLMerkmale.BogenId
        ''' <summary>
        ''' getBogen reads this to size its footer cells. It becomes 5 only for comparison profiles
        ''' in normal mode.
        ''' </summary>
        Public ColSpan As Integer = 1

        Public Sub New(ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal BG As clsLMerkmale.BogenId, ByVal aAModus As clsBogenGenerator.AnzeigeModus)
            MyBase.New()

            ' The first header cell is added to the row before its class is set. Both refer to the
            ' same object, so the later class assignment still applies.
            Dim Zelle As New System.Web.UI.WebControls.TableHeaderCell
            Zelle.Attributes.Add("scope", "col")
            Dim Row As New System.Web.UI.WebControls.TableRow
            Dim Bild As New System.Web.UI.WebControls.Image
            Bild.ImageUrl = "../../bilder/transp.gif"
            Bild.AlternateText = " "

            MyBase.Attributes.Add("width", "100%")
            ProfilTyp = aProfilTyp
            Bogen = BG
            MyBase.CellSpacing = 0
            MyBase.CellPadding = 0
            MyBase.CssClass = "bogenP"
            Row.CssClass = "bogenCaptionP"
            Row.Cells.Add(Zelle)
            Zelle.CssClass = "bogenNameP"

            ' A header row is added only in normal mode. For comparison profiles it has five
            ' cells: name, left, middle, right and end. Every other case gets a single name cell.
            If aAModus = clsBogenGenerator.AnzeigeModus.amNormal Then
                Select Case ProfilTyp
                    Case Profile.clsProfil.ProfilTyp.ptVergleich
                        'Anpassung der ColSpan
                        ColSpan = 5
                        'Kopf für Vergleichsprofile
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.CssClass = "bLeftVerP"
                        Row.Cells.Add(Zelle)
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.CssClass = "mittelVerP"
                        Row.Cells.Add(Zelle)
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.CssClass = "bRightVerP"
                        Row.Cells.Add(Zelle)
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.CssClass = "endeVerP"
                        Bild.CssClass = Zelle.CssClass
                        Zelle.Controls.Add(Bild)
                        Row.Cells.Add(Zelle)
                End Select
                ' Outside normal mode Rows starts empty and ColSpan stays 1, so the caption logic
                ' in add is skipped.
                MyBase.Rows.Add(Row)
            End If
        End Sub

        ''' <summary>
        ''' Shared by all instances, so each caption pair gets a suffix distinct from every other HT
        ''' built in the process, including the second HT of a split.
        ''' </summary>
        Public Shared myUniqueId As Integer
        ''' <summary>
        ''' Wraps the given clsVaterTable in a new row of one cell spanning ColSpan. The header
        ''' captions are filled in lazily, on the first call.
        ''' </summary>
        Public Shadows Sub add(ByVal T As clsVaterTable)

            'Querstreifen im Profilbogen
            Dim Headline As System.Web.UI.WebControls.Label

            'anzeige der Querstreifen im Profilbogen
            Dim Min As String
            Dim Max As String
            Dim minORG As String
            Dim maxORG As String

            ' Rows.Count = 1 means only the header row exists yet, so the captions are written
            ' once, chosen by the VerTyp of the first TV added.
            If MyBase.Rows.Count = 1 And ColSpan > 1 Then
                myUniqueId += 1
                Select Case ProfilTyp
                    Case Profile.clsProfil.ProfilTyp.ptVergleich
                        Select Case T.VerTyp
                            ' Each pair of comparison types shares one pair of captions: the
                            ' visible Min and Max texts, plus the minORG and maxORG keys that go
                            ' into the label IDs.
                            Case Profile.clsVergleich.pvTyp.pvtA_AAmin, Profile.clsVergleich.pvTyp.pvtA_AAmax
                                Min = "niedrigere Werte"
                                Max = "höhere Werte"
                                minORG = "Senkung"
                                maxORG = "Erhoehung"


                            Case Profile.clsVergleich.pvTyp.pvtA_FFmin, Profile.clsVergleich.pvTyp.pvtAA_Fmin
                                Min = "Unterforderung"
                                Max = "Überforderung"
                                minORG = "Unterford"
                                maxORG = "Ueberford"


                            Case Profile.clsVergleich.pvTyp.pvtF_FFmin, Profile.clsVergleich.pvTyp.pvtF_FFmax
                                Min = "Verschlechterung"
                                Max = "Verbesserung"
                                minORG = "Verschlecht"
                                maxORG = "Verbess"


                        End Select

                        Headline = New System.Web.UI.WebControls.Label
                        Headline.ID = "Lan__" & minORG & "_" & myUniqueId
                        Headline.Text = Min
                        ' Cells 1 and 3 are the bLeftVerP and bRightVerP header cells from the
                        ' constructor, so the lower caption sits left of the middle cell and the
                        ' higher caption right of it.
                        Rows(0).Cells(1).Controls.Add(Headline)

                        Headline = New System.Web.UI.WebControls.Label
                        Headline.ID = "Lan__" & maxORG & "_" & myUniqueId
                        Headline.Text = Max
                        Rows(0).Cells(3).Controls.Add(Headline)

                    Case Else
                        If Bogen = clsLMerkmale.BogenId.biHaupt Then
                            Headline = New System.Web.UI.WebControls.Label
                            Headline.Text = "BM"
                            Rows(0).Cells(2).Controls.Add(Headline)
                        End If
                End Select

            End If

            Dim Zelle As New System.Web.UI.WebControls.TableCell
            Zelle.ColumnSpan = ColSpan
            Dim Row As New System.Web.UI.WebControls.TableRow
            Zelle.Controls.Add(T)
            Row.Cells.Add(Zelle)
            MyBase.Rows.Add(Row)

        End Sub

    End Class

    ''' <summary>
    ''' Box for one parent group: a heading row when VaterGruppe is set, then one row per
    ''' clsMerkmaleTable added.
    ''' </summary>
    Private Class clsVaterTable
        Inherits System.Web.UI.WebControls.Table

        ''' <summary>
        ''' Lets clsHauptTable.add choose the header captions for comparison profiles.
        ''' </summary>
        Public VerTyp As Profile.clsVergleich.pvTyp = Profile.clsVergleich.pvTyp.pvtNone
        Public Shadows Sub add(ByVal T As System.Web.UI.WebControls.Table)

            Dim Zelle As New System.Web.UI.WebControls.TableCell
            Dim Row As New System.Web.UI.WebControls.TableRow
            Zelle.Controls.Add(T)
            Row.Cells.Add(Zelle)
            MyBase.Rows.Add(Row)
        End Sub

        Public Sub New(ByVal Merkmal As clsMerkmal)
            MyBase.New()

            Dim Zelle As New System.Web.UI.WebControls.TableHeaderCell
            Zelle.Attributes.Add("scope", "col")
            Dim Row As New System.Web.UI.WebControls.TableRow
            Dim Lab As New System.Web.UI.WebControls.Label

            MyBase.Attributes.Add("width", "100%")
            MyBase.CellSpacing = 2
            MyBase.CellPadding = 0


            ' The field initialiser has already set VerTyp to pvtNone, so for a comparison profile
            ' VerTyp is always copied from the profile, which must then be a clsVergleich for the
            ' cast.
            If Merkmal.Profil.Typ = Profile.clsProfil.ProfilTyp.ptVergleich And VerTyp = Profile.clsVergleich.pvTyp.pvtNone Then VerTyp = CType(Merkmal.Profil, Profile.clsVergleich).profilVergleichTyp
            MyBase.CssClass = "merkmalGruppeP"
            ' With an empty VaterGruppe no heading row is added, so Rows.Count stays 0 until an MT
            ' is added. getBogen's Rows.Count checks rely on that count.
            If Not Merkmal.VaterGruppe = "" Then
                Zelle.CssClass = "gruppeNameP"
                Lab.Text = Merkmal.VaterGruppe
                Zelle.Controls.Add(Lab)
                'Neue Ziele:
                Zelle.Controls.Add(New System.Web.UI.LiteralControl("<br><hr width=" & Chr(34) & "100%" & Chr(34) & ">"))
                Row.Cells.Add(Zelle)
                MyBase.Rows.Add(Row)
            End If

        End Sub

    End Class

    ''' <summary>
    ''' One scale block: a caption row built from the first entry, then one row per added entry,
    ''' laid out on the columns chosen by the constructor.
    ''' </summary>
    Private Class clsMerkmaleTable
        Inherits System.Web.UI.WebControls.Table

        ''' <summary>
        ''' Min, Max and Mittel are set once by the constructor and reused by add so every row lines
        ''' up with the header. For mtMerkmalNr, Mittel is a 1-based position; for the V types it is
        ''' the value 0.
        ''' </summary>
        Private Mittel As Integer
        Private Min As Integer
        Private Max As Integer
        Private ProfilTyp As Profile.clsProfil.ProfilTyp
        Private AModus As clsBogenGenerator.AnzeigeModus
        ''' <summary>
        ''' Stays True except for text blocks whose ID is not miBMWirkung. It decides whether the
        ''' button and BM columns are drawn, in both the header and each row.
        ''' </summary>
        Private BM As Boolean = True
        ''' <summary>
        ''' Owner whose SieheAnhang flag add raises.
        ''' </summary>
        Private Besitzer As clsBogenGeneratorPrint

        Public Sub New(ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal Merkmal As clsMerkmal, ByVal aAModus As clsBogenGenerator.AnzeigeModus, ByVal aBesitzer As clsBogenGeneratorPrint)
            MyBase.New()

            Dim Lab As New System.Web.UI.WebControls.Label
            Dim Zelle As New System.Web.UI.WebControls.TableHeaderCell
            Zelle.Attributes.Add("scope", "col")
            Dim Row As New System.Web.UI.WebControls.TableRow

            Row.VerticalAlign = VerticalAlign.Top

            Dim anhang As Boolean = False
            'querstreifen im Profilbogen
            Dim STREIFEN As String = ""
            Besitzer = aBesitzer

            MyBase.Attributes.Add("width", "100%")
            ProfilTyp = aProfilTyp
            AModus = aAModus
            MyBase.CellPadding = 0
            MyBase.CssClass = "merkmaleP"
            Zelle.CssClass = "merkmalNameP"
            Row.CssClass = "captionP"
            MyBase.Rows.Add(Row)
            Dim aTxt As String
            ' The caption is the parent entry's name when one exists, otherwise the mode-dependent
            ' group name.
            If Not IsNothing(Merkmal.VaterMerkmal) Then
                aTxt = Merkmal.VaterMerkmal.Merkmalname

            Else
                aTxt = Merkmal.Gruppe(aAModus = clsBogenGenerator.AnzeigeModus.amMelba)
            End If

            Lab.Text = aTxt
            Lab.CssClass = "merkmalNameP"
            Zelle.Controls.Add(Lab)
            ' Entries that do not belong to the main sheet get an italic caption.
            If Not Merkmal.Bogen = clsLMerkmale.BogenId.biHaupt Then Lab.Font.Italic = True
            Row.Cells.Add(Zelle)


            Select Case Merkmal.Typ
                Case clsMerkmal.MerkmalTyp.mtMerkmalNr
                    Dim M As clsMerkmalNr = Merkmal

                    ' Melba mode always uses a fixed 1 to 5 scale with the centre at position 3.
                    If aAModus = clsBogenGenerator.AnzeigeModus.amMelba Then
                        Min = 1
                        Max = 5
                        Mittel = 3
                    Else
                        ' Captions replace step numbers only when there are at least two, that is,
                        ' when the upper bound is above 0.
                        If (M.Beschriftung.GetUpperBound(0) > 0) Then anhang = True
                        Min = M.Min
                        Max = M.Max
                        ' The slash is floating-point division and the result is rounded into an
                        ' Integer. The +0.6 keeps the sum away from .5. Example: Min 1, Max 5
                        ' gives 5/2+0.6 = 3.1, which rounds to 3. Min 1, Max 4 gives 2+0.6 = 2.6,
                        ' which also rounds to 3.
                        Mittel = (Max - Min + 1) / 2 + 0.6
                    End If

                    ' Zelle still refers to the name header cell, which gets a class named after
                    ' the step count, such as n5P for five steps.
                    Zelle.CssClass = "n" & (Max - Min + 1) & "P"

                    Dim J As Integer = 0
                    ' J counts positions from 1 whatever Min is, so it matches Mittel and indexes
                    ' the captions as J-1.
                    For I As Integer = Min To Max
                        J += 1
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        If J = Mittel Then
                            Zelle.CssClass = "mittelWertP"
                        Else
                            Zelle.CssClass = "wertP"
                        End If
                        If anhang Then
                            Lab = New System.Web.UI.WebControls.Label
                            Zelle.Controls.Add(Lab)
                            Lab.Text = M.Beschriftung.GetValue(J - 1).ToString
                        Else
                            ' Without captions, a step number is printed only where it does not
                            ' exceed M.Max(...) for this mode.
                            If M.Max(AModus = clsBogenGenerator.AnzeigeModus.amMelba) >= I Then Zelle.Text = I.ToString

                        End If
                        Zelle.Wrap = False
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
                    Dim M As clsVMerkmalNr = Merkmal
                    ' The scale is mirrored around 0. For M.Min 1 and M.Max 5 it runs from -4 to 4
                    ' in 9 cells (class n9P), labelled 4 3 2 1 0 1 2 3 4.
                    Max = M.Max - M.Min
                    Min = -Max
                    Mittel = 0
                    Zelle.CssClass = "n" & (Max - Min + 1) & "P"
                    ' Narrower scales get an extra filler column. For Max 3 that is 7 cells with
                    ' filler class n7PpHalter, and add emits a matching empty cell through
                    ' QuerStreifen.
                    If Max < 5 Then STREIFEN = Zelle.CssClass & "pHalter"
                    For I As Integer = Min To Max
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.Text = Math.Abs(I).ToString
                        If I = Mittel Then
                            Zelle.CssClass = "mittelWertPV"
                        Else
                            Zelle.CssClass = "wertPV"
                        End If
                        Zelle.Wrap = False
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtMerkmalJN
                    Dim M As clsMerkmalJN = Merkmal
                    ' With two or more captions, the two cells show Beschriftung 0 and 1.
                    ' Otherwise they show N and J, with IDs built from M.ID.
                    If (M.Beschriftung.GetUpperBound(0) > 0) Then anhang = True
                    Min = 0
                    Max = 1
                    Zelle.CssClass = "n2P"
                    For I As Integer = 0 To 1
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Lab = New System.Web.UI.WebControls.Label
                        If anhang Then
                            Lab.Text = M.Beschriftung.GetValue(I).ToString
                            Zelle.Controls.Add(Lab)
                        Else
                            If I = 0 Then
                                Lab.ID = "Lan__" & "N_" & M.ID
                                Lab.Text = "N"
                            ElseIf I = 1 Then
                                Lab.ID = "Lan__" & "J_" & M.ID
                                Lab.Text = "J"
                            End If
                        End If

                        Zelle.Controls.Add(Lab)
                        Zelle.CssClass = "wertP"
                        Zelle.Wrap = False
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
                    Dim M As clsVMerkmalJN = Merkmal

                    ' Fixed three-column mirrored scale, -1 to 1, which always gets the n3PpHalter
                    ' filler column.
                    Min = -1
                    Max = 1
                    Mittel = 0
                    Zelle.CssClass = "n" & (Max - Min + 1) & "P"
                    STREIFEN = Zelle.CssClass & "pHalter"

                    For I As Integer = Min To Max
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.Text = Math.Abs(I).ToString

                        If I = Mittel Then
                            Zelle.CssClass = "mittelWertPV"
                        Else
                            Zelle.CssClass = "wertPV"
                        End If
                        Zelle.Wrap = False
                        Row.Cells.Add(Zelle)
                    Next

                ' Text types get one value header after the name cell. The V variant uses the
                ' vergleichTxt classes.
                Case clsMerkmal.MerkmalTyp.mtMerkmalTxt, clsMerkmal.MerkmalTyp.mtVMerkmalTxt
                    If Merkmal.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalTxt Then
                        Zelle.CssClass = "vergleichTxtP"
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.CssClass = "vergleichTxtWertP"
                    Else
                        Zelle.CssClass = "txtP"
                        Zelle = New System.Web.UI.WebControls.TableHeaderCell
                        Zelle.Attributes.Add("scope", "col")
                        Zelle.CssClass = "txtWertP"
                    End If
                    ' Only the miBMWirkung text block keeps the BM columns. All others lose them,
                    ' and NoBM is appended to the value cell's class.
                    If Not Merkmal.ID = clsMerkmal.MerkmalID.miBMWirkung Then
                        BM = False
                        Zelle.CssClass &= "NoBM"
                    End If
                    Lab = New System.Web.UI.WebControls.Label
                    ' Shows the first caption, or a transparent image when there is none or it is
                    ' empty.
                    If Merkmal.Beschriftung.Length > 0 Then
                        Lab.Text = Merkmal.Beschriftung.GetValue(0).ToString
                    End If
                    If Lab.Text = "" Then
                        Dim nBild As New System.Web.UI.WebControls.Image
                        nBild.ImageUrl = "../../bilder/transp.gif"
                        nBild.AlternateText = " "
                        nBild.CssClass = Zelle.CssClass
                        Zelle.Controls.Add(nBild)
                    Else
                        Zelle.Controls.Add(Lab)
                    End If
                    Zelle.Wrap = False
                    Row.Cells.Add(Zelle)
            End Select


            'Anzeige der Querstreifen im Profilbogen
            If STREIFEN <> "" Then
                ' The filler header cell, matching the QuerStreifen cell that add appends to each
                ' row.
                Dim Bild As New System.Web.UI.WebControls.Image
                Bild.ImageUrl = "../../bilder/transp.gif"
                Bild.AlternateText = " "
                Dim Zelle2 As New System.Web.UI.WebControls.TableCell
                Zelle2.CssClass = STREIFEN
                Zelle2.Controls.Add(Bild)
                Bild.CssClass = Zelle2.CssClass
                Row.Cells.Add(Zelle2)
            End If


            'Knopfsteuerung
            If BM AndAlso aAModus = clsBogenGenerator.AnzeigeModus.amNormal Then
                ' In normal mode the header gets a button column and a final H column (comparison)
                ' or BM column. Only main-sheet entries show the detail image in the button
                ' column.
                Zelle = New System.Web.UI.WebControls.TableHeaderCell
                Zelle.Attributes.Add("scope", "col")
                Zelle.CssClass = "knopfP"
                Row.Cells.Add(Zelle)
                Dim Bild As New System.Web.UI.WebControls.Image

                If Merkmal.Bogen = clsLMerkmale.BogenId.biHaupt Then
                    Bild.ImageUrl = "../../bilder/detailBogenPrint.gif"
                    Bild.AlternateText = "D"
                Else
                    Bild.ImageUrl = "../../bilder/transp.gif"
                    Bild.AlternateText = " "
                End If
                Bild.CssClass = Zelle.CssClass

                Zelle.Controls.Add(Bild)

                Zelle = New System.Web.UI.WebControls.TableHeaderCell
                Zelle.Attributes.Add("scope", "col")
                Lab = New System.Web.UI.WebControls.Label
                Select Case ProfilTyp
                    Case Profile.clsProfil.ProfilTyp.ptVergleich
                        Zelle.CssClass = "hP"
                        Lab.Text = "H"
                    Case Else
                        Lab.Text = "BM"
                        Zelle.CssClass = "bmP"
                End Select
                Zelle.Controls.Add(Lab)
                Row.Cells.Add(Zelle)

            End If

        End Sub

        ''' <summary>
        ''' Appends one row for Merkmal. The row has the name cell, one cell per scale column with
        ''' an X at the value, the optional filler cell, and the button and BM cells.
        ''' </summary>
        Public Shadows Sub add(ByVal Merkmal As clsMerkmal)

            Dim Lab As New System.Web.UI.WebControls.Label
            Dim Zelle As New System.Web.UI.WebControls.TableCell

            Dim QuerStreifen As Integer = 0

            Dim Row As New System.Web.UI.WebControls.TableRow
            Row.VerticalAlign = VerticalAlign.Top
            MyBase.Rows.Add(Row)

            Dim Bild As System.Web.UI.WebControls.Image

            Row.Cells.Add(Zelle)

            Zelle.Controls.Add(Lab)
            Zelle.CssClass = "merkmalNameP"
            Lab.Text = Merkmal.Merkmalname(AModus = clsBogenGenerator.AnzeigeModus.amMelba)

            ' Raises the owner's flag so getBogen adds 'siehe Anhang' to the remarks.
            If Not Merkmal.Bemerkung = "" Then Besitzer.SieheAnhang = True


            Select Case Merkmal.Typ
                Case clsMerkmal.MerkmalTyp.mtMerkmalNr
                    Dim J As Integer = 0
                    Dim M As clsMerkmalNr = Merkmal
                    For I As Integer = Min To Max
                        J += 1
                        Zelle = New System.Web.UI.WebControls.TableCell

                        ' Cells from M.Min(...) up to M.Max(...) are framed. The X marks M.Wert for
                        ' this mode, and every other cell gets a transparent image.
                        If M.Max(AModus = clsBogenGenerator.AnzeigeModus.amMelba) >= I And M.Min(AModus = clsBogenGenerator.AnzeigeModus.amMelba) <= I Then

                            Zelle.BorderStyle = BorderStyle.Solid
                            Zelle.BorderWidth = System.Web.UI.WebControls.Unit.Pixel(1)
                        End If
                        ' Compared against the position J, not the value I, exactly as in the
                        ' header.
                        If J = Mittel Then
                            Zelle.CssClass = "mittelWertP"
                        Else
                            Zelle.CssClass = "wertP"
                        End If

                        If I = M.Wert(AModus = clsBogenGenerator.AnzeigeModus.amMelba) Then
                            Zelle.Text = "X"
                            Zelle.Font.Bold = True
                        Else

                            Bild = New System.Web.UI.WebControls.Image
                            Bild.ImageUrl = "../../bilder/transp.gif"
                            Bild.AlternateText = " "


                            Bild.CssClass = Zelle.CssClass
                            Zelle.Controls.Add(Bild)

                        End If
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
                    Dim M As clsVMerkmalNr = Merkmal
                    ' The value is mirrored. Wert 2 puts the X in column -2, left of centre, whose
                    ' header shows 2.
                    Dim Wert As Integer = M.Wert * -1
                    ' The framed cells run from -Spanne to +Spanne. With M.Min 1 and M.Max 3 in
                    ' this mode, Spanne is 2, so columns -2 to 2 are framed even if the header,
                    ' built from the first entry, is wider.
                    Dim Spanne As Integer = M.Max(AModus = clsBogenGenerator.AnzeigeModus.amMelba) - M.Min(AModus = clsBogenGenerator.AnzeigeModus.amMelba)
                    ' Same condition as the header's filler column, so the cell counts match.
                    If Max < 5 Then QuerStreifen = 1


                    For i As Integer = Min To Max
                        Zelle = New System.Web.UI.WebControls.TableCell

                        If Spanne >= i And -Spanne <= i Then
                            Zelle.BorderStyle = BorderStyle.Solid
                            Zelle.BorderWidth = System.Web.UI.WebControls.Unit.Pixel(1)
                        End If
                        If i = Mittel Then
                            Zelle.CssClass = "mittelWertP"
                        Else
                            Zelle.CssClass = "wertP"
                        End If

                        If i = Wert Then
                            Zelle.Text = "X"
                            Zelle.Font.Bold = True

                        Else
                            Bild = New System.Web.UI.WebControls.Image
                            Bild.ImageUrl = "../../bilder/transp.gif"
                            Bild.AlternateText = " "

                            ' Images in mirrored rows get the class with V appended.
                            Bild.CssClass = Zelle.CssClass & "V"
                            Zelle.Controls.Add(Bild)

                        End If
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtMerkmalJN
                    Dim M As clsMerkmalJN = Merkmal
                    For I As Integer = 0 To 1
                        Zelle = New System.Web.UI.WebControls.TableCell
                        Zelle.BorderStyle = BorderStyle.Solid
                        Zelle.BorderWidth = System.Web.UI.WebControls.Unit.Pixel(1)
                        Zelle.CssClass = "wertP"
                        ' Wert 0 marks the N column and Wert 1 marks the J column, matching the
                        ' header order.
                        If M.Wert = I Then
                            Zelle.Text = "X"
                            Zelle.Font.Bold = True
                        Else
                            Bild = New System.Web.UI.WebControls.Image
                            Bild.ImageUrl = "../../bilder/transp.gif"
                            Bild.AlternateText = " "
                            Bild.CssClass = Zelle.CssClass
                            Zelle.Controls.Add(Bild)
                        End If
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
                    Dim M As clsVMerkmalJN = Merkmal
                    ' Mirrored like mtVMerkmalNr, so Wert 1 marks column -1. Every row gets the
                    ' filler cell.
                    Dim Wert As Integer = M.Wert * -1
                    QuerStreifen = 1
                    For I As Integer = Min To Max
                        Zelle = New System.Web.UI.WebControls.TableCell
                        Zelle.BorderStyle = BorderStyle.Solid
                        Zelle.BorderWidth = System.Web.UI.WebControls.Unit.Pixel(1)

                        If I = Mittel Then
                            Zelle.CssClass = "mittelWertP"
                        Else
                            Zelle.CssClass = "wertP"
                        End If

                        If I = Wert Then
                            Zelle.Text = "X"
                            Zelle.Font.Bold = True
                        Else
                            Bild = New System.Web.UI.WebControls.Image
                            Bild.ImageUrl = "../../bilder/transp.gif"
                            Bild.AlternateText = " "
                            Bild.CssClass = Zelle.CssClass & "V"
                            Zelle.Controls.Add(Bild)
                        End If
                        Row.Cells.Add(Zelle)
                    Next

                Case clsMerkmal.MerkmalTyp.mtMerkmalTxt
                    Dim M As clsMerkmalTxt = Merkmal
                    Zelle = New System.Web.UI.WebControls.TableCell
                    Zelle.CssClass = "txtWertP"
                    ' An empty text is replaced by two non-breaking lines, so the row keeps its
                    ' height.
                    Zelle.Text = nornetia.Hilfsklassen.clsConverter.strToHTMLBR(M.Wert.ToString)
                    If Zelle.Text = "" Then Zelle.Text = "&nbsp;<br>&nbsp;"
                    Row.Cells.Add(Zelle)

                Case clsMerkmal.MerkmalTyp.mtVMerkmalTxt
                    Dim M As clsVMerkmalTxt = Merkmal
                    Zelle = New System.Web.UI.WebControls.TableCell
                    Zelle.CssClass = "vergleichTxtWertP"
                    Zelle.Text = Hilfsklassen.clsConverter.strToHTMLBR(M.Wert.ToString)
                    If Zelle.Text = "" Then Zelle.Text = "&nbsp;<br>&nbsp;"
                    Row.Cells.Add(Zelle)

            End Select

            ' An empty cell that keeps the row aligned with the header's filler column.
            If QuerStreifen = 1 Then
                Zelle = New System.Web.UI.WebControls.TableCell
                Row.Cells.Add(Zelle)
            End If

            'Knopfsteuerung
            If BM AndAlso AModus = clsBogenGenerator.AnzeigeModus.amNormal Then
                ' The knopfP cell is always added so columns line up. It gets an image only for
                ' main-sheet entries.
                Zelle = New System.Web.UI.WebControls.TableCell
                Zelle.CssClass = "knopfP"
                Row.Cells.Add(Zelle)

                If Merkmal.Bogen = clsLMerkmale.BogenId.biHaupt Then
                    Bild = New System.Web.UI.WebControls.Image

                    ' With no details the image is transparent. If any detail is rated, the image
                    ' is x.gif. Otherwise the image is named after the first detail's Bogen enum
                    ' name, and its alt text is that Bogen's numeric value.
                    If Merkmal.DetailListe.Count > 0 Then
                        Dim BildName As String
                        If Merkmal.DetailListe.anzahlBeurteilt > 0 Then
                            BildName = "x.gif"
                            Bild.AlternateText = "x"

                        Else
                            Dim M As clsMerkmal = Merkmal.DetailListe.GetByIndex(0)
                            BildName = M.Bogen.ToString & ".gif"

                            Bild.AlternateText = CInt(M.Bogen).ToString

                        End If
                        Bild.ImageUrl = "../../bilder/" & BildName
                    Else
                        Bild.ImageUrl = "../../bilder/transp.gif"
                        Bild.AlternateText = " "
                    End If
                    Bild.CssClass = Zelle.CssClass
                    Zelle.Controls.Add(Bild)
                End If


                'Bemerkungen im Profilbogen erzeuge 3 Spalten
                Zelle = New System.Web.UI.WebControls.TableCell
                Zelle.CssClass = "bmP"
                ' Comparison profiles show a bold X whenever BModus is non-empty. Other profiles
                ' print BModus itself.
                Select Case ProfilTyp
                    Case Profile.clsProfil.ProfilTyp.ptVergleich
                        If Not Merkmal.BModus = "" Then
                            'hbemerkungshaken
                            Zelle.Text = "X"
                            Zelle.Font.Bold = True
                        End If
                    Case Else
                        Zelle.Text = Merkmal.BModus
                End Select
                Row.Cells.Add(Zelle)

            End If


        End Sub

    End Class

End Class
End Namespace
