' Renders one Bogen of a profile as nested ASP.NET Table controls. getBogen walks the ordered
' Merkmal list once and splits it into a clsHauptTable holding one clsVaterTable per run of equal
' VaterGruppe, each holding one clsMerkmaleTable per run of equal Gruppe and Typ. Each
' clsMerkmaleTable writes a caption row from its first Merkmal in the constructor and then one
' row, plus optional remark rows, per add call. Min, Max, BM and the group-remark flags fixed in
' that constructor decide the columns of every later row, so header and rows stay aligned only if
' both sides change together. Interactive controls carry IDs that pack a command number, or the
' Bogen and running number, separated by colons.
Option Strict On
Option Explicit On 
Imports System.Data.OracleClient
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen
Imports nornetia.Profile

Namespace Merkmale
''' <summary>
''' Apart from HilfeSeite, which each getBogen call resets, the class keeps no state, so one
''' instance can build several sheets in turn.
''' </summary>
Public Class clsBogenGenerator
    ''' <summary>
    ''' Help page targets. getBogen picks one of them per profile type and passes it down, and the
    ''' table classes append an anchor such as "#M" plus a Merkmal ID to build the button IDs.
    ''' </summary>
    Public Const HilfeSeiteAnf As String = "../dokumentation/Definitionen-Anforderungen.aspx"
    Public Const HilfeSeiteFae As String = "../dokumentation/Definitionen-Faehigkeiten.aspx"
    ''' <summary>
    ''' Set by getBogen before any table is built. It stays empty in amMelba mode and for profile
    ''' types other than ptAnforderung and ptFaehigkeit, and an empty value replaces every help
    ''' button with a plain label.
    ''' </summary>
    Public HilfeSeite As String
    ''' <summary>
    ''' The members take the default values 0 to 5 in declaration order. Button IDs concatenate a
    ''' member with &amp;, which writes that number, so reordering the members changes every command
    ''' ID produced here.
    ''' </summary>
    Public Enum Commands
        cmZumBogen
        cmBemerkungAnzeigen
        cmBemerkungPVAnzeigen
        cmGroupBemerkungAnzeigen
        cmGroupBemerkungPVAnzeigen
        cmDefinitionAnzeigen
    End Enum
    ''' <summary>
    ''' amNormal renders editable radios, dropdowns and remark controls. amSuche renders a checkbox
    ''' per value. amMelba renders read-only X marks with fixed 1 to 5 columns for numeric Merkmale,
    ''' and uses the name, group and value variants the Merkmal returns when passed True.
    ''' </summary>
    Public Enum AnzeigeModus
        amNormal
        amSuche
        amMelba
    End Enum

    ''' <summary>
    ''' Returns the outer table. BogenListe must be ordered so that Merkmale sharing group, type and
    ''' VaterGruppe are adjacent, because a new sub-table starts whenever one of these changes, and
    ''' a group that reappears later gets a second table. SelectedMerkmal is an ID compared with
    ''' each Merkmal and with a detail table's parent, to highlight rows.
    ''' </summary>
    Public Function getBogen(ByVal ProfilTyp As clsProfil.ProfilTyp, ByVal BG As clsLMerkmale.BogenId, _
                             ByVal BogenListe As clsLMerkmale, ByVal SelectedMerkmal As Integer, _
                             ByVal AModus As AnzeigeModus) As Control
        Dim MTable As clsMerkmaleTable
        Dim HTable As clsHauptTable
        Dim Gruppe As String
        Dim VaterGruppe As String = ""
        Gruppe = ""
        HilfeSeite = ""
        ' Only amNormal and amSuche get a help page. amMelba leaves HilfeSeite empty, so no
        ' definition buttons appear in that mode.
        Select Case AModus
            Case AnzeigeModus.amNormal, AnzeigeModus.amSuche
                Select Case ProfilTyp
                    Case clsProfil.ProfilTyp.ptAnforderung
                        HilfeSeite = HilfeSeiteAnf
                    Case clsProfil.ProfilTyp.ptFaehigkeit
                        HilfeSeite = HilfeSeiteFae
                End Select
        End Select
        ' The outer table is built first, so an empty or missing list still returns its caption
        ' row (in amNormal) instead of Nothing.
        HTable = New clsHauptTable(ProfilTyp, BG, AModus)
        If IsNothing(BogenListe) OrElse BogenListe.Count = 0 Then
            Return HTable
        End If
        ' The first Merkmal seeds the current group, type and VaterGruppe and supplies the
        ' captions of the first inner tables. The loop then visits it again; because it matches
        ' the seeded values, it is simply added to that first table as a row.
        Dim Merkmal As clsMerkmal = BogenListe.GetByIndex(0)
        VaterGruppe = Merkmal.VaterGruppe
        Dim Typ As clsMerkmal.MerkmalTyp
        Dim VTable As New clsVaterTable(Merkmal, HilfeSeite)
        Gruppe = Merkmal.Gruppe(AModus = AnzeigeModus.amMelba)
        Typ = Merkmal.Typ
        MTable = New clsMerkmaleTable(ProfilTyp, Merkmal, SelectedMerkmal, HilfeSeite, AModus)
        ' Single pass. A change of Gruppe or Typ closes the current Merkmal table into the current
        ' VaterGruppe table, and a change of VaterGruppe closes that table into the outer one.
        ' Example: groups A, A, B under parent P, then C under Q. The A table closes into P at the
        ' first B. At C, the B table closes into P, a C table starts, and P closes into the outer
        ' table, leaving the C table to join Q later.
        For Each Merkmal In BogenListe.GetValueList
            ' Or evaluates both sides. In amMelba the comparison uses the mode-specific group
            ' name, so the grouping can differ between modes for the same list.
            If Merkmal.Gruppe(AModus = AnzeigeModus.amMelba) <> Gruppe Or Typ <> Merkmal.Typ Then
                If MTable.Rows.Count > 0 Then
                    VTable.add(MTable)
                    ' The Merkmal that triggered the change supplies the caption of the new table
                    ' and is then added to it as its first data row.
                    MTable = New clsMerkmaleTable(ProfilTyp, Merkmal, SelectedMerkmal, HilfeSeite, AModus)
                End If
                Gruppe = Merkmal.Gruppe(AModus = AnzeigeModus.amMelba)
                Typ = Merkmal.Typ
            End If
            MTable.add(Merkmal)
            ' This check runs after the Merkmal has been added. A Merkmal that starts a new
            ' VaterGruppe therefore sits in a Merkmal table not yet attached anywhere; that table
            ' joins the new VaterGruppe table when it is closed.
            If Merkmal.VaterGruppe <> VaterGruppe Then
                ' A VaterGruppe table with no heading (empty VaterGruppe) and no child tables has
                ' no rows. It is kept and continues under the new name instead of being replaced.
                If VTable.Rows.Count > 0 Then
                    HTable.add(VTable)
                    VTable = New clsVaterTable(Merkmal, HilfeSeite)
                End If
                VaterGruppe = Merkmal.VaterGruppe
            End If
        Next
        ' Closes the last open tables. The list is non-empty here, so the current Merkmal table
        ' holds at least the last Merkmal.
        VTable.add(MTable)
        HTable.add(VTable)
        Return HTable
    End Function

    ''' <summary>
    ''' Outer table: an optional caption row with the sheet name and column heads, then one
    ''' full-width row per VaterGruppe table.
    ''' </summary>
    Private Class clsHauptTable
        Inherits Table
        ''' <summary>
        ''' Number of caption-row columns, used as the span of every child row. It stays 1 outside
        ''' amNormal, because no caption row is created then.
        ''' </summary>
        Private ColSpan As Integer = 1
        Private ProfilTyp As clsProfil.ProfilTyp
        Private Bogen As clsLMerkmale.BogenId
        Public Sub add(ByVal T As clsVaterTable)
            Dim AVPBt, AVPB, AVPEt, AVPE As String
            ' Rows.Count = 1 together with ColSpan > 1 means the caption row exists and this is
            ' the first child, so the column labels are written exactly once. They come from the
            ' VerTyp of that first VaterGruppe table. Outside amNormal ColSpan is 1, so the second
            ' add, which also sees one row, writes nothing.
            If Rows.Count = 1 And ColSpan > 1 Then
                ' For ptVergleich the two labels go into cells 1 and 3, the heads on either side
                ' of the centre cell. Other types put a single label into cell 2, the head created
                ' with class "bm".
                Select Case ProfilTyp
                    Case clsProfil.ProfilTyp.ptVergleich
                        Select Case T.VerTyp
                            Case clsVergleich.pvTyp.pvtA_AAmin, clsVergleich.pvTyp.pvtA_AAmax
                                AVPB = "niedrigere Werte"
                                AVPE = "höhere Werte"
                                AVPBt = "Senkung"
                                AVPEt = "Erhoehung"
                            Case clsVergleich.pvTyp.pvtA_FFmin, clsVergleich.pvTyp.pvtAA_Fmin
                                AVPB = "Unterforderung"
                                AVPE = "Überforderung"
                                AVPBt = "Unterford"
                                AVPEt = "Ueberford"
                            Case clsVergleich.pvTyp.pvtF_FFmin, clsVergleich.pvTyp.pvtF_FFmax
                                AVPB = "Verschlechterung"
                                AVPE = "Verbesserung"
                                AVPBt = "Verschlecht"
                                AVPEt = "Verbess"
                        End Select
                        Dim Lan As New Label
                        ' The label ID joins "Lan__" with the short key, e.g. "Lan__Senkung" or
                        ' "Lan__Ueberford".
                        Lan.ID = "Lan__" & AVPBt
                        Lan.Text = AVPB
                        Me.Rows(0).Cells(1).Controls.Add(Lan)
                        Lan = New Label
                        Lan.ID = "Lan__" & AVPEt
                        Lan.Text = AVPE
                        Me.Rows(0).Cells(3).Controls.Add(Lan)
                    Case Else
                        Dim Lan As New Label
                        Lan.Text = "BM"
                        Me.Rows(0).Cells(2).Controls.Add(Lan)
                End Select
            End If
            ' Each VaterGruppe table sits in a single cell spanning all caption columns, so the
            ' inner tables lay out their own columns independently of the caption.
            Dim C As New TableCell
            C.ColumnSpan = ColSpan
            Dim R As New TableRow
            C.Controls.Add(T)
            R.Cells.Add(C)
            Me.Rows.Add(R)
        End Sub

        ''' <summary>
        ''' Builds the caption row. It holds a name cell combining the profile prefix with the
        ''' sheet, and in amNormal the column heads. Outside amNormal the row is never added, so the
        ''' table starts with no rows.
        ''' </summary>
        Public Sub New(ByVal aProfilTyp As clsProfil.ProfilTyp, ByVal BG As clsLMerkmale.BogenId, _
                                        ByVal aAModus As AnzeigeModus)
            Dim C As TableCell
            Dim prefix As String
            Dim Kennung As String
            prefix = ""
            Dim R As New TableRow
            Me.CellSpacing = 0
            Me.CellPadding = 0
            CssClass = "bogen"
            R.CssClass = "bogenCaption"
            ProfilTyp = aProfilTyp
            Bogen = BG
            ' The profile type sets a prefix and key first. The sheet switch then appends to them,
            ' except biHaupt, which replaces both, so a main sheet gets the same caption for every
            ' profile type.
            Select Case ProfilTyp
                Case clsProfil.ProfilTyp.ptAnforderung
                    prefix = "Anforderung-"
                    Kennung = "Anf"
                Case clsProfil.ProfilTyp.ptFaehigkeit
                    prefix = "Fähigkeit-"
                    Kennung = "Fae"
                Case clsProfil.ProfilTyp.ptVergleich
                    prefix = "Profilvergleich-"
                    Kennung = "Ver"
            End Select
            ' Example: ptFaehigkeit with biDetail2 gives the text "Fähigkeit-Detailanalyse (2)",
            ' key "FaeDA2" and label ID "Lan__FaeDA2"; with biHaupt the key is just "HM".
            Select Case Bogen
                Case clsLMerkmale.BogenId.biHaupt
                    prefix = "Hauptmerkmale"
                    Kennung = "HM"
                Case clsLMerkmale.BogenId.biDetail1
                    prefix &= "Detailanalyse (1)"
                    Kennung &= "DA1"
                Case clsLMerkmale.BogenId.biDetail2
                    prefix &= "Detailanalyse (2)"
                    Kennung &= "DA2"
                Case clsLMerkmale.BogenId.biDetail3
                    prefix &= "Detailanalyse (3)"
                    Kennung &= "DA3"
                Case clsLMerkmale.BogenId.biDetail4
                    prefix &= "Detailanalyse (4)"
                    Kennung &= "DA4"
            End Select

            Dim lan As New Label
            lan.ID = "Lan__" & Kennung
            lan.Text = prefix

            C = New TableHeaderCell
            C.Attributes.Add("scope", "col")
            C.CssClass = "bogenName"
            C.Controls.Add(lan)
            R.Cells.Add(C)


            ' ColSpan must equal the number of heads added here: 5 including the name cell for
            ' ptVergleich, 4 otherwise. add uses it as the child cell span and indexes these cells
            ' for its labels.
            If aAModus = AnzeigeModus.amNormal Then
                Select Case ProfilTyp
                    Case clsProfil.ProfilTyp.ptVergleich
                        ColSpan = 5

                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "bLeftVer"
                        R.Cells.Add(C)

                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "mittelVer"
                        R.Cells.Add(C)

                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "bRightVer"
                        R.Cells.Add(C)

                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "endeVer"
                        R.Cells.Add(C)
                    Case Else
                        ColSpan = 4
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "bLeft"
                        R.Cells.Add(C)

                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "bm"
                        R.Cells.Add(C)

                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "ende"
                        R.Cells.Add(C)
                End Select
                Me.Rows.Add(R)
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Middle table: an optional heading row with the VaterGruppe name, then one row per Merkmal
    ''' table added.
    ''' </summary>
    Private Class clsVaterTable
        Inherits Table
        ''' <summary>
        ''' Comparison type read from the profile of the first Merkmal. clsHauptTable reads it to
        ''' choose its column labels; it stays pvtNone for other profile types.
        ''' </summary>
        Public VerTyp As clsVergleich.pvTyp = clsVergleich.pvTyp.pvtNone

        ''' <summary>
        ''' Each child table gets its own row with a single cell, so the group tables stack
        ''' vertically.
        ''' </summary>
        Public Sub add(ByVal T As Table)
            Dim C As New TableCell
            Dim R As New TableRow
            C.Controls.Add(T)
            R.Cells.Add(C)
            Me.Rows.Add(R)
        End Sub

        Public Sub New(ByVal Merkmal As clsMerkmal, ByVal aHilfeSeite As String)
            Dim Definitiontxt As Button
            Dim C As New TableHeaderCell
            C.Attributes.Add("scope", "col")
            Dim T As Label
            Dim R As New TableRow
            Me.CellSpacing = 0
            Me.CellPadding = 0
            ' And evaluates both sides. In a fresh instance VerTyp is still pvtNone, so the cast
            ' to clsVergleich runs whenever the profile type is ptVergleich.
            If Merkmal.Profil.Typ = clsProfil.ProfilTyp.ptVergleich And VerTyp = clsVergleich.pvTyp.pvtNone Then _
            VerTyp = CType(Merkmal.Profil, clsVergleich).profilVergleichTyp
            Me.CssClass = "merkmalGruppe"
            ' An empty VaterGruppe produces no heading row, leaving the table with no rows until a
            ' child is added. getBogen depends on that row count when deciding whether to replace
            ' the table.
            If Merkmal.VaterGruppe <> "" Then
                C.CssClass = "gruppeName"

                Dim GruppeName As String = Merkmal.VaterGruppe
                If aHilfeSeite <> "" Then
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "definitionTabelleName"
                    Definitiontxt.Text = GruppeName
                    ' The ID is "Command:", the cmDefinitionAnzeigen number, the help page with
                    ' the VaterGruppe anchor, and the Merkmal ID, separated by colons.
                    Definitiontxt.ID = "Command:" & Commands.cmDefinitionAnzeigen & ":" & _
                        aHilfeSeite & "#" & Merkmal.VaterGruppeHelpId & ":" & Merkmal.ID
                    C.Controls.Add(Definitiontxt)
                Else
                    T = New Label
                    T.Text = GruppeName
                    C.Controls.Add(T)
                End If
                R.Cells.Add(C)
                Me.Rows.Add(R)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Inner table for one run of Merkmale sharing group and type. The constructor writes the
    ''' caption row and fixes the column layout; add writes each Merkmal's row and optional remark
    ''' rows in that same layout.
    ''' </summary>
    Private Class clsMerkmaleTable
        Inherits Table
        ''' <summary>
        ''' Mittel, Min and Max are set from the table's first Merkmal and reused for every later
        ''' row, so all Merkmale in one table share its value columns. Mittel is a 1-based column
        ''' position for numeric types and the value 0 for comparison types.
        ''' </summary>
        Private Mittel As Integer
        Private Min As Integer
        Private Max As Integer
        ''' <summary>
        ''' Toggled after every data row, so rows alternate between "high" and "low" by position,
        ''' even when a row shows another class instead.
        ''' </summary>
        Private HighRow As Boolean = True
        Private HilfeSeite As String
        Private SelectedMerkmal As Integer = 0
        ''' <summary>
        ''' True when the Merkmal whose detail Merkmale this table lists is the selected one; every
        ''' row is then styled as selected.
        ''' </summary>
        Private SelectedTable As Boolean = False
        ''' <summary>
        ''' Group toggles read in the constructor. While one is open, add hides the matching per-row
        ''' toggle buttons and shows the remark row for each Merkmal.
        ''' </summary>
        Private GroupBemerkungAnzeigen As Boolean
        Private GroupBemerkungPVAnzeigen As Boolean
        Private ProfilTyp As clsProfil.ProfilTyp
        Private AModus As AnzeigeModus
        ''' <summary>
        ''' Whether the table has the extra column beside the navigation column. It is switched off
        ''' for text types except ID 157, and counted in the remark row spans through BMAdd.
        ''' </summary>
        Private BM As Boolean = True
        ''' <summary>
        ''' Each call returns a new dropdown bound to an empty entry followed by "K", "A", "B" and
        ''' "T", with text equal to value, so index 0 means nothing chosen.
        ''' </summary>
        Private Function getBMListe() As DropDownList
            Dim BM As New DropDownList
            Dim tBMs As New DataTable
            tBMs.Columns.Add(New DataColumn("Text", GetType(String)))
            tBMs.Columns.Add(New DataColumn("Value", GetType(String)))
            tBMs.Rows.Add(tBMs.NewRow)
            tBMs.Rows(0).Item("Text") = ""
            tBMs.Rows(0).Item("Value") = ""
            tBMs.Rows.Add(tBMs.NewRow)
            tBMs.Rows(1).Item("Text") = "K"
            tBMs.Rows(1).Item("Value") = "K"
            tBMs.Rows.Add(tBMs.NewRow)
            tBMs.Rows(2).Item("Text") = "A"
            tBMs.Rows(2).Item("Value") = "A"
            tBMs.Rows.Add(tBMs.NewRow)
            tBMs.Rows(3).Item("Text") = "B"
            tBMs.Rows(3).Item("Value") = "B"
            tBMs.Rows.Add(tBMs.NewRow)
            tBMs.Rows(4).Item("Text") = "T"
            tBMs.Rows(4).Item("Value") = "T"
            BM.DataSource = tBMs
            BM.DataTextField = "Text"
            BM.DataValueField = "Value"
            BM.DataBind()
            Return BM
        End Function
        Public Sub New(ByVal aProfilTyp As clsProfil.ProfilTyp, ByVal Merkmal As clsMerkmal, ByVal aSelectedMerkmal As Integer, _
                                                ByVal aHilfeSeite As String, ByVal aAModus As AnzeigeModus)
            Dim Definitiontxt As Button
            Dim T As New Label
            Dim C As New TableHeaderCell
            C.Attributes.Add("scope", "col")
            Dim R As New TableRow
            Dim addCol As Boolean = False
            Dim addcolClass As String = ""
            Dim GroupNeu As Boolean = True
            ' Stored for add, which builds the data rows after this caption.
            SelectedMerkmal = aSelectedMerkmal
            HilfeSeite = aHilfeSeite
            ProfilTyp = aProfilTyp
            AModus = aAModus
            Me.CellPadding = 0
            CssClass = "merkmale"
            C.CssClass = "merkmalName"
            R.CssClass = "caption"
            ' The caption row is added before it is filled, so the table always has at least one
            ' row.
            Me.Rows.Add(R)
            Dim lGruppe As String
            ' The caption text has three sources: the parent Merkmal's name for a detail Merkmal,
            ' the amMelba group name, or the normal group name. When a help page exists, the text
            ' moves onto a definition button and the label is emptied.
            If Not IsNothing(Merkmal.VaterMerkmal) Then
                If aSelectedMerkmal = Merkmal.VaterMerkmal.ID Then
                    SelectedTable = True
                End If
                'Optionen Titel falls vorhanden anzeigen
                lGruppe = Merkmal.VaterMerkmal.Merkmalname
                If HilfeSeite <> "" Then
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "definitionGruppenName"
                    Definitiontxt.Text = lGruppe
                    ' For a detail table the help anchor is "#M" plus the parent ID, with no
                    ' trailing Merkmal ID, unlike the group variant below.
                    Definitiontxt.ID = "Command:" & Commands.cmDefinitionAnzeigen & ":" & _
                         aHilfeSeite & "#M" & Merkmal.VaterMerkmal.ID
                    C.Controls.Add(Definitiontxt)
                    lGruppe = ""
                End If
                ' The anchor is written even when the name went to the button, leaving an empty
                ' anchor that still marks the spot by the parent's help ID.
                lGruppe = "<a name=""" & Merkmal.VaterMerkmal.MerkmalHelpId & """>" & lGruppe & "</a>"
                
            ElseIf aAModus = AnzeigeModus.amMelba Then
                lGruppe = Merkmal.Gruppe(True)
            Else
                'Optionen Titel falls vorhanden anzeigen
                lGruppe = Merkmal.Gruppe
                If HilfeSeite <> "" Then
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "definitionGruppenName"
                    Definitiontxt.Text = lGruppe
                    Definitiontxt.ID = "Command:" & Commands.cmDefinitionAnzeigen & ":" & _
                         aHilfeSeite & "#" & Merkmal.GruppeHelpId & ":" & Merkmal.ID
                    C.Controls.Add(Definitiontxt)
                    lGruppe = ""
                End If
            End If
            T.Text = lGruppe
            T.CssClass = "merkmalName"
            C.Controls.Add(T)
            R.Cells.Add(C)
            'Generierung der Kopfzeile der Tabelle
            Select Case Merkmal.Typ
                Case clsMerkmal.MerkmalTyp.mtMerkmalNr
                    Dim Merkmal1 As clsMerkmalNr
                    Merkmal1 = CType(Merkmal, clsMerkmalNr)
                    ' amMelba fixes the columns at 1 to 5 with the centre on the third, whatever
                    ' the Merkmal's own range.
                    If aAModus = AnzeigeModus.amMelba Then
                        Min = 1
                        Max = 5
                        Mittel = 3
                    Else
                        ' Own labels are used only when Beschriftung has more than one element
                        ' (upper bound above 0); a single entry falls back to numbers.
                        If Merkmal1.Beschriftung.GetUpperBound(0) > 0 Then
                            addCol = True
                        End If
                        Min = Merkmal1.Min
                        Max = Merkmal1.Max
                        ' Position of the centre column, counted from 1: count / 2 + 0.6,
                        ' converted to Integer. Min 1, Max 5 gives 3.1, so 3. Min 1, Max 4 gives
                        ' 2.6, so 3, meaning an even count takes the upper of the two middle
                        ' columns. Min 0, Max 9 gives 5.6, so 6.
                        Mittel = CType((Max - Min + 1) / 2 + 0.6, Integer)
                    End If
                    ' The name cell's class carries the column count, e.g. "n5" for Min 1 and Max
                    ' 5.
                    C.CssClass = "n" & CType(Max - Min + 1, String)

                    Dim i As Integer
                    Dim N As Integer
                    N = 0
                    For i = Min To Max
                        N = N + 1
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        If N = Mittel Then
                            C.CssClass = "mittelWert"
                        Else
                            C.CssClass = "wert"
                        End If
                        If addCol Then
                            T = New Label
                            C.Controls.Add(T)
                            ' Labels are read by position N - 1, so Beschriftung needs at least as
                            ' many entries as there are columns.
                            T.Text = Merkmal1.Beschriftung.GetValue(N - 1).ToString
                        ElseIf Merkmal1.Max(aAModus = AnzeigeModus.amMelba) >= i Then
                            C.Text = i.ToString
                        End If
                        C.Wrap = False
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
                    Dim MerkmalV As clsVMerkmalNr
                    Dim i As Integer
                    MerkmalV = CType(Merkmal, clsVMerkmalNr)
                    ' Comparison columns are symmetric: Max becomes the width of the underlying
                    ' range and Min its negative. Min 1, Max 5 gives Max 4 and Min -4: nine
                    ' columns headed 4 3 2 1 0 1 2 3 4, with class "n9".
                    Max = (MerkmalV.Max - MerkmalV.Min)
                    Min = 0 - Max
                    Mittel = 0
                    C.CssClass = "n" & CType((Max - Min + 1), String)
                    ' Narrow scales (Max below 5) get an extra empty head with the "pHalter"
                    ' suffix. add writes a matching empty cell through Platzhalter.
                    If Max < 5 Then
                        addColClass = C.CssClass & "pHalter"
                    End If
                    For i = Min To Max
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.Text = Math.Abs(i).ToString
                        If i = Mittel Then
                            C.CssClass = "mittelWert"
                        Else
                            C.CssClass = "wert"
                        End If
                        C.Wrap = False
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtMerkmalJN
                    Dim Merkmal1 As clsMerkmalJN
                    Dim i As Integer
                    Merkmal1 = CType(Merkmal, clsMerkmalJN)
                    ' JN has two fixed columns, index 0 then 1. Mittel is not set here, and both
                    ' heads get "wert", so no column is styled as centre.
                    If Merkmal1.Beschriftung.GetUpperBound(0) > 0 Then
                        addCol = True
                    End If
                    Min = 0
                    Max = 1
                    C.CssClass = "n2"
                    For i = 0 To 1
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        T = New Label
                        If addCol Then
                            T.Text = Merkmal1.Beschriftung.GetValue(i).ToString
                            C.Controls.Add(T)
                        ElseIf i = 0 Then
                            ' Without own labels the heads read N and J, with IDs built from
                            ' "Lan__", the letter and the Merkmal ID.
                            T.ID = "Lan__N_" & Merkmal1.ID
                            T.Text = "N"
                        ElseIf i = 1 Then
                            T.ID = "Lan__J_" & Merkmal1.ID
                            T.Text = "J"
                        End If
                        C.Controls.Add(T)
                        C.CssClass = "wert"
                        C.Wrap = False
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
                    Dim MerkmalV As clsVMerkmalJN
                    Dim i As Integer
                    MerkmalV = CType(Merkmal, clsVMerkmalJN)
                    ' Three columns, -1, 0 and 1, headed 1 0 1 and always followed by the
                    ' placeholder head.
                    Min = -1
                    Max = 1
                    Mittel = 0
                    C.CssClass = "n" & CType((Max - Min + 1), String)
                    addColClass = C.CssClass & "pHalter"
                    For i = Min To Max
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.Text = Math.Abs(i).ToString
                        If i = Mittel Then
                            C.CssClass = "mittelWert"
                        Else
                            C.CssClass = "wert"
                        End If
                        C.Wrap = False
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtVMerkmalTxt, clsMerkmal.MerkmalTyp.mtMerkmalTxt
                    ' Text types show one value column. The class of the name cell is set before C
                    ' is replaced by the value head.
                    If Merkmal.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalTxt Then
                        C.CssClass = "vergleichTxt"
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "vergleichTxtWert"
                    Else
                        C.CssClass = "txt"
                        C = New TableHeaderCell
                        C.Attributes.Add("scope", "col")
                        C.CssClass = "txtWert"
                    End If
                    ' Only the Merkmal with ID 157 keeps the extra column; for it GroupNeu becomes
                    ' False, so the head of that column stays empty below. Every other text
                    ' Merkmal drops the column and gets the "NoBM" suffix on its value head.
                    If Merkmal.ID <> 157 Then
                        BM = False
                        C.CssClass &= "NoBM"
                    Else
                        GroupNeu = False
                    End If
                    T = New Label
                    If Merkmal.Beschriftung.Length > 0 Then _
                        T.Text = Merkmal.Beschriftung.GetValue(0).ToString
                    ' A blank head gets a non-breaking space instead of empty text.
                    If T.Text = "" Then T.Text = "&nbsp;"
                    C.Wrap = False
                    C.Controls.Add(T)
                    R.Cells.Add(C)
            End Select
            ' Set only by the comparison number and comparison JN cases, so other types add no
            ' placeholder head.
            If addColClass <> "" Then
                C = New TableHeaderCell
                C.Attributes.Add("scope", "col")
                C.CssClass = addColClass
                R.Cells.Add(C)
            End If
            ' The remaining heads exist only in amNormal. The other modes end after the value
            ' columns, as add does.
            If AModus = AnzeigeModus.amNormal Then
                T = New Label
                ' The image points to the other kind of sheet: main sheets show the detail icon,
                ' detail sheets the main icon.
                If Merkmal.Bogen = clsLMerkmale.BogenId.biHaupt Then
                    T.Text = "<img src=""../../bilder/zumDetailBogen.gif"" alt=""D"">"
                Else
                    T.Text = "<img src=""../../bilder/zumHauptBogen.gif"" alt=""H"">"
                End If
                C = New TableHeaderCell
                C.Attributes.Add("scope", "col")
                C.Controls.Add(T)
                C.CssClass = "knopf"
                R.Cells.Add(C)

                ' For ptVergleich the head is a plain "H" label. Otherwise a dropdown for the
                ' group default is added unless GroupNeu was cleared, preselected by matching
                ' DefaultBModus against the entry texts.
                If BM Then
                    C = New TableHeaderCell
                    C.Attributes.Add("scope", "col")
                    Select Case ProfilTyp
                        Case clsProfil.ProfilTyp.ptVergleich
                            C.CssClass = "h"
                            T = New Label
                            T.Text = "H"
                            C.Controls.Add(T)
                        Case Else
                            Dim BM As DropDownList
                            C.CssClass = "bm"
                            If GroupNeu Then
                                BM = getBMListe()
                                BM.CssClass = "bm"
                                BM.ID = "DefaultBMSetzen:" & Merkmal.GruppeID & ":" & Merkmal.MID
                                BM.SelectedIndex = BM.Items.IndexOf(BM.Items.FindByText(Merkmal.DefaultBModus))
                                C.Controls.Add(BM)
                            End If
                    End Select
                    R.Cells.Add(C)
                End If

                T = New Label
                T.ID = "Lan__Bem_" & Merkmal.ID

                T.Text = "Bemerkungen"
                C = New TableHeaderCell
                C.Attributes.Add("scope", "col")
                ' Comparison Merkmal types get their own class for the remark head.
                Select Case Merkmal.Typ
                    Case clsMerkmal.MerkmalTyp.mtVMerkmalNr, clsMerkmal.MerkmalTyp.mtVMerkmalJN, clsMerkmal.MerkmalTyp.mtVMerkmalTxt
                        C.CssClass = "vergleichBemerkung"
                    Case Else
                        C.CssClass = "bemerkung"
                End Select
                C.Controls.Add(T)
                R.Cells.Add(C)

                C = New TableHeaderCell
                C.Attributes.Add("scope", "col")

                C.CssClass = "knopf"
                Definitiontxt = New Button
                Definitiontxt.CssClass = "knopf"
                ' The toggle ID is "Command:", the command number, profile ID, sheet and Merkmal
                ' ID. The flag read next also sets GroupBemerkungAnzeigen, which decides how add
                ' renders remark rows for the whole table.
                Definitiontxt.ID = "Command:" & Commands.cmGroupBemerkungAnzeigen & ":" & _
                    Merkmal.Profil.ID & ":" & Merkmal.Bogen & ":" & _
                    Merkmal.ID
                ' The flag is read by indexing the Merkmal with a DbObjectFlags value. "-" marks
                ' an open toggle and "+" a closed one.
                If Merkmal(DbObjectFlags.flGroupBemerkungAnzeigen) Then
                    GroupBemerkungAnzeigen = True
                    Definitiontxt.Text = "-"
                Else
                    GroupBemerkungAnzeigen = False
                    Definitiontxt.Text = "+"
                End If
                C.Controls.Add(Definitiontxt)
                R.Cells.Add(C)
                ' Comparison profiles get a second group toggle for the comparison remark, adding
                ' one column that the remark spans in add account for.
                If ProfilTyp = clsProfil.ProfilTyp.ptVergleich Then
                    C = New TableHeaderCell
                    C.Attributes.Add("scope", "col")
                    C.CssClass = "knopf"
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "knopf"
                    Definitiontxt.ID = "Command:" & Commands.cmGroupBemerkungPVAnzeigen & ":" & _
                        Merkmal.Profil.ID & ":" & Merkmal.Bogen & ":" & _
                        Merkmal.ID
                    If Merkmal(DbObjectFlags.flGroupBemerkungPVAnzeigen) Then
                        GroupBemerkungPVAnzeigen = True
                        Definitiontxt.Text = "-"
                    Else
                        GroupBemerkungPVAnzeigen = False
                        Definitiontxt.Text = "+"
                    End If
                    C.Controls.Add(Definitiontxt)
                    R.Cells.Add(C)
                End If
            End If
        End Sub
        Public Sub add(ByVal Merkmal As clsMerkmal)
            Dim C As TableCell
            Dim T As Label
            T = New Label
            C = New TableCell
            Dim Platzhalter As Integer = 0
            Dim R As New TableRow
            Dim RB As HtmlControls.HtmlInputRadioButton
            ' Key shared by all controls of the row: "Wert:", the sheet and the mode-specific
            ' running number. It names the radio group, so the radios of one row exclude each
            ' other, and it ends the IDs of the search boxes, dropdowns, text boxes and remark
            ' boxes.
            Dim Treatment As String = "Wert:" & Merkmal.Bogen & ":" & Merkmal.BogenLfdnr(AModus = AnzeigeModus.amMelba)
            Dim fehler As Boolean = False
            Dim BMAdd As Integer = 0
            Dim MerkText As String = Merkmal.Merkmalname(AModus = AnzeigeModus.amMelba)
            Dim BMCheck As Boolean
            ' BMAdd counts the extra column in the remark row spans.
            If BM Then _
            BMAdd = 1
            ' True when at least one detail Merkmal has been rated. It drives both the error check
            ' and the detail marker below.
            BMCheck = Merkmal.DetailListe.anzahlBeurteilt > 0
            ' In amSuche, a row is an error when more than two search values are ticked. In other
            ' modes, it is an error when Gesetzt is False, BModus is not "K" and some detail is
            ' rated. Example: unset, BModus "" and two rated details gives an error row.
            If AModus = AnzeigeModus.amSuche Then
                If Not IsNothing(Merkmal.SuchWerte) Then
                    If Merkmal.SuchWerte.Count > 2 Then
                        fehler = True
                    End If
                End If
            ElseIf Not Merkmal.Gesetzt And Not Merkmal.BModus = "K" And BMCheck Then
                fehler = True
            End If
            Dim RowCSS As String
            ' Priority: error, then selected (this Merkmal, or a selected parent of the table),
            ' then the alternating shade. The remark rows below reuse this class.
            If fehler Then
                RowCSS = "fehler"
            ElseIf SelectedMerkmal = Merkmal.ID Or SelectedTable Then
                RowCSS = "selected"
            ElseIf HighRow Then
                RowCSS = "high"
            Else
                RowCSS = "low"
            End If
            HighRow = Not HighRow
            R.CssClass = RowCSS
            Me.Rows.Add(R)
            Dim Definitiontxt As Button
            ' A definition button for a single Merkmal appears only on the main sheet and only
            ' with a help page; the name then moves onto the button.
            If Not HilfeSeite = "" And Merkmal.Bogen = clsLMerkmale.BogenId.biHaupt Then
                Definitiontxt = New Button
                Definitiontxt.CssClass = "definition"
                Definitiontxt.Text = MerkText
                Definitiontxt.ID = "Command:" & Commands.cmDefinitionAnzeigen & ":" & _
                     HilfeSeite & "#M" & Merkmal.ID
                C.Controls.Add(Definitiontxt)
                MerkText = ""
            End If
            ' The anchor named by MerkmalHelpId is always written, empty when the name went to the
            ' button.
            MerkText = "<a name=""" & Merkmal.MerkmalHelpId & """>" & MerkText & "</a>"
            T.Text = MerkText
            C.CssClass = "merkmalName"
            C.Controls.Add(T)

            R.Cells.Add(C)
            'Markierung detailliert bewerteter Merkmale
            If AModus <> AnzeigeModus.amMelba _
                    AndAlso BMCheck _
                    Then
                If Not IsNothing(Definitiontxt) Then _
                Definitiontxt.CssClass &= "MitDetail"
                T.CssClass = "mitDetail"
                C.Controls.Add(New LiteralControl( _
                                        "&nbsp;<img src='../../bilder/detailBewertet.gif' border=0 alt='Details'>"))
                If Merkmal.ProfilTyp = clsProfil.ProfilTyp.ptVergleich AndAlso _
                    Merkmal.manuellgeaendert Then _
                    C.Controls.Add(New LiteralControl( _
                                           "&nbsp;<img src='../../bilder/HMVonDMGeaendert.gif' border=0 alt='!'>"))
            End If
            'Generierung der Tabellenzeile
            Select Case Merkmal.Typ
                Case clsMerkmal.MerkmalTyp.mtMerkmalNr
                    Dim Merkmal1 As clsMerkmalNr
                    Dim i, N As Integer
                    Merkmal1 = CType(Merkmal, clsMerkmalNr)
                    N = 0
                    ' Loops over the table's columns, not the Merkmal's own range. A cell gets
                    ' content only if i lies within this Merkmal's range for the mode, so a
                    ' Merkmal narrower than the table's first one leaves styled but blank cells.
                    For i = Min To Max
                        N = N + 1
                        C = New TableCell
                        If Merkmal1.Max(AModus = AnzeigeModus.amMelba) >= i And Merkmal1.Min(AModus = AnzeigeModus.amMelba) <= i Then
                            Select Case AModus
                                Case AnzeigeModus.amSuche
                                    Dim Check As CheckBox
                                    Check = New CheckBox
                                    Check.ID = "Such" & Treatment & ":" & i.ToString
                                    Check.Checked = Not IsNothing(Merkmal1.SuchWerte) AndAlso Merkmal1.SuchWerte.Contains(i.ToString)
                                    C.Controls.Add(Check)
                                Case AnzeigeModus.amNormal
                                    RB = New HtmlControls.HtmlInputRadioButton
                                    ' The ID joins MID and the value with a colon, and the radio
                                    ' whose value equals Wert starts checked.
                                    RB.ID = Merkmal1.MID & ":" & i.ToString
                                    RB.Name = Treatment
                                    RB.Checked = (i = Merkmal1.Wert)
                                    C.Controls.Add(RB)
                                Case AnzeigeModus.amMelba
                                    ' amMelba marks the value with a bold X instead of a control,
                                    ' using the mode-specific Wert(True).
                                    If i = Merkmal1.Wert(True) Then
                                        C.Font.Bold = True
                                        C.Text = "X"
                                    End If
                            End Select
                        End If
                        ' Same 1-based centre position as the caption, so the centre column lines
                        ' up with its head.
                        If N = Mittel Then
                            C.CssClass = "mittelWert"
                        Else
                            C.CssClass = "wert"
                        End If
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
                    Dim MerkmalV As clsVMerkmalNr
                    Dim i, PMerkmal, NMerkmal As Integer
                    MerkmalV = CType(Merkmal, clsVMerkmalNr)
                    ' The X is placed at the negated value. Wert 2 lands in column -2, left of
                    ' centre, whose head reads 2; Wert -3 lands in column 3, on the right.
                    PMerkmal = MerkmalV.Wert * -1
                    ' Width of this Merkmal's own range. Columns beyond plus or minus NMerkmal get
                    ' "noWert" and no content, which happens when the table's first Merkmal had a
                    ' wider range.
                    NMerkmal = MerkmalV.Max(AModus = AnzeigeModus.amMelba) - MerkmalV.Min(AModus = AnzeigeModus.amMelba)
                    ' Matches the placeholder head the caption adds for the same Max.
                    If Max < 5 Then Platzhalter = 1
                    For i = Min To Max
                        C = New TableCell
                        If NMerkmal >= i And (0 - NMerkmal) <= i Then
                            Select Case AModus
                                ' amNormal only shows the X, with a tooltip of LWert and RWert,
                                ' and offers no input. amMelba leaves these cells empty.
                                Case AnzeigeModus.amNormal
                                    If i = PMerkmal Then
                                        C.Font.Bold = True
                                        C.Attributes.Add("Title", MerkmalV.LWert & " " & MerkmalV.RWert)
                                        C.Text = "X"
                                    End If
                                Case AnzeigeModus.amSuche
                                    Dim Check As CheckBox
                                    Check = New CheckBox
                                    Check.ID = "Such" & Treatment & ":" & i.ToString
                                    Check.Checked = Not IsNothing(MerkmalV.SuchWerte) AndAlso MerkmalV.SuchWerte.Contains(i.ToString)
                                    C.Controls.Add(Check)
                            End Select
                            If i = Mittel Then
                                C.CssClass = "mittelWert"
                            Else
                                C.CssClass = "wert"
                            End If
                        Else
                            C.CssClass = "noWert"
                        End If
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtMerkmalJN
                    Dim Merkmal1 As clsMerkmalJN
                    Dim i As Integer
                    Merkmal1 = CType(Merkmal, clsMerkmalJN)
                    For i = 0 To 1
                        C = New TableCell
                        C.CssClass = "wert"
                        Select Case AModus
                            Case AnzeigeModus.amSuche
                                Dim Check As CheckBox
                                Check = New CheckBox
                                Check.ID = "Such" & Treatment & ":" & i.ToString
                                Check.Checked = Not IsNothing(Merkmal1.SuchWerte) AndAlso Merkmal1.SuchWerte.Contains(i.ToString)
                                C.Controls.Add(Check)
                            Case AnzeigeModus.amNormal
                                RB = New HtmlControls.HtmlInputRadioButton
                                RB.ID = Merkmal1.MID & ":" & i.ToString
                                RB.Name = Treatment
                                RB.Checked = (Merkmal1.Wert = i)
                                C.Controls.Add(RB)
                            Case AnzeigeModus.amMelba
                                If i = Merkmal1.Wert Then
                                    C.Font.Bold = True
                                    C.Text = "X"
                                End If
                        End Select
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
                    Dim MerkmalV As clsVMerkmalJN
                    Dim i, PMerkmal As Integer
                    MerkmalV = CType(Merkmal, clsVMerkmalJN)
                    ' Same negation as the numeric comparison case, over -1 to 1. The placeholder
                    ' cell is always added, matching the caption.
                    PMerkmal = MerkmalV.Wert * -1
                    Platzhalter = 1
                    For i = Min To Max
                        C = New TableCell
                        Select Case AModus
                            Case AnzeigeModus.amNormal
                                If i = PMerkmal Then
                                    C.Font.Bold = True
                                    C.Attributes.Add("Title", MerkmalV.LWert & " " & MerkmalV.RWert)
                                    C.Text = "X"
                                End If
                            Case AnzeigeModus.amSuche
                                Dim Check As CheckBox
                                Check = New CheckBox
                                Check.ID = "Such" & Treatment & ":" & i.ToString
                                Check.Checked = Not IsNothing(MerkmalV.SuchWerte) AndAlso MerkmalV.SuchWerte.Contains(i.ToString)
                                C.Controls.Add(Check)
                        End Select
                        If i = Mittel Then
                            C.CssClass = "mittelWert"
                        Else
                            C.CssClass = "wert"
                        End If
                        R.Cells.Add(C)
                    Next
                Case clsMerkmal.MerkmalTyp.mtMerkmalTxt
                    Dim MerkmalV As clsMerkmalTxt, TB As TextBox
                    MerkmalV = CType(Merkmal, clsMerkmalTxt)
                    TB = New TextBox
                    TB.CssClass = "ctext"
                    ' Input is limited to 100 characters, and the ID is Treatment with no prefix.
                    TB.MaxLength = 100
                    TB.ID = Treatment
                    TB.Text = MerkmalV.Wert.ToString
                    C = New TableCell
                    C.CssClass = "txtWert"
                    C.Controls.Add(TB)
                    R.Cells.Add(C)
                    ' The "NoBm" suffix marks tables without the extra column.
                    If Not BM Then _
                    TB.CssClass &= "NoBm"
                Case clsMerkmal.MerkmalTyp.mtVMerkmalTxt
                    Dim MerkmalV As clsVMerkmalTxt, TB As TextBox
                    MerkmalV = CType(Merkmal, clsVMerkmalTxt)
                    ' Top alignment keeps the other cells level with the two-line box.
                    R.VerticalAlign = VerticalAlign.Top
                    TB = New TextBox
                    TB.ID = Treatment
                    TB.Text = MerkmalV.Wert.ToString
                    TB.TextMode = TextBoxMode.MultiLine
                    TB.Rows = 2
                    TB.MaxLength = 250
                    TB.CssClass = "cvergleichText"
                    C = New TableCell
                    If Not BM Then _
                    TB.CssClass &= "NoBm"
                    C.CssClass = "vergleichTxtWert"
                    C.Controls.Add(TB)

                    C.Attributes.Add("Title", MerkmalV.LWert & " " & MerkmalV.RWert)
                    R.Cells.Add(C)
            End Select
            ' Keeps the row aligned with the placeholder head of narrow comparison scales.
            If Platzhalter = 1 Then
                C = New TableCell
                R.Cells.Add(C)
            End If
            ' The trailing cells mirror the amNormal caption heads: navigation, optional extra
            ' column, remarks, then the toggle or toggles.
            If AModus = AnzeigeModus.amNormal Then
                C = New TableCell
                C.CssClass = "knopf"
                ' When details exist, a button leads to the first detail's sheet and shows that
                ' sheet's number via CInt. For a detail Merkmal, another button leads back to the
                ' parent's sheet, its ID carrying the parent ID before the own ID. Both buttons
                ' can share the cell.
                If Merkmal.DetailListe.Count > 0 Then
                    Dim DetailMerkmal As clsMerkmal
                    DetailMerkmal = Merkmal.DetailListe.GetByIndex(0)
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "knopf"
                    Definitiontxt.ID = "Command:" & Commands.cmZumBogen & ":" & _
                        Merkmal.Profil.ID & ":" & DetailMerkmal.Bogen & ":" & _
                        Merkmal.ID
                    Definitiontxt.Text = CInt(DetailMerkmal.Bogen).ToString
                    C.Controls.Add(Definitiontxt)

                End If
                'Zurück zu Hauptmerkmal, falls Detailmerkmal
                If Not IsNothing(Merkmal.VaterMerkmal) Then
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "knopf"
                    Definitiontxt.ID = "Command:" & Commands.cmZumBogen & ":" & _
                        Merkmal.Profil.ID & ":" & Merkmal.VaterMerkmal.Bogen & ":" & _
                        Merkmal.VaterMerkmal.ID & ":" & _
                        Merkmal.ID
                    Definitiontxt.Text = CInt(Merkmal.VaterMerkmal.Bogen).ToString
                    C.Controls.Add(Definitiontxt)
                End If
                R.Cells.Add(C)
                ' ptVergleich shows a checkbox ticked when BModus is non-empty. Otherwise a
                ' dropdown is preselected by matching BModus against the entry texts; no match
                ' yields index -1.
                If BM Then
                    C = New TableCell
                    C.CssClass = "bm"
                    Select Case ProfilTyp
                        Case clsProfil.ProfilTyp.ptVergleich
                            Dim VBM As CheckBox
                            VBM = New CheckBox
                            VBM.ID = "VergleichBM" & Treatment
                            VBM.CssClass = "bm"
                            VBM.Checked = (Merkmal.BModus <> "")
                            C.Controls.Add(VBM)
                        Case Else
                            Dim BM As DropDownList
                            BM = getBMListe()
                            BM.CssClass = "bm"
                            BM.SelectedIndex = BM.Items.IndexOf(BM.Items.FindByText(Merkmal.BModus))
                            BM.ID = "BM" & Treatment
                            C.Controls.Add(BM)
                    End Select
                    R.Cells.Add(C)
                End If
                C = New TableCell
                Dim Bem As TextBox
                ' An existing remark appears as a read-only preview box. Comparison profiles
                ' without a remark get a transparent image with the same class in its place.
                If Merkmal.Bemerkung <> "" Then
                    Bem = New TextBox
                    Bem.Text = Merkmal.Bemerkung
                    Bem.ReadOnly = True
                    If ProfilTyp = clsProfil.ProfilTyp.ptVergleich Then
                        Bem.CssClass = "cvergleichBemerkung"
                    Else
                        Bem.CssClass = "cbemerkung"
                    End If
                    C.Controls.Add(Bem)
                ElseIf ProfilTyp = clsProfil.ProfilTyp.ptVergleich Then
                    Dim Bild As New Image
                    Bild.ImageUrl = "../../bilder/transp.gif"
                    Bild.AlternateText = " "
                    Bild.CssClass = "cvergleichBemerkung"
                    C.Controls.Add(Bild)
                End If
                Select Case Merkmal.Typ
                    ' Comparison types also preview the "BemerkungPV" property, read through
                    ' clsConverter, when it is non-empty.
                    Case clsMerkmal.MerkmalTyp.mtVMerkmalNr, clsMerkmal.MerkmalTyp.mtVMerkmalJN, clsMerkmal.MerkmalTyp.mtVMerkmalTxt

                        Dim tmp As String = _
                                clsConverter.getEigenschaftValue(Merkmal, "BemerkungPV").ToString
                        If tmp <> "" Then
                            Bem = New TextBox
                            Bem.Text = tmp
                            Bem.ReadOnly = True
                            Bem.CssClass = "cvergleichBemerkungPV"
                            C.Controls.Add(Bem)
                        End If
                End Select
                C.CssClass = "bemerkung"
                R.Cells.Add(C)

                C = New TableCell
                C.CssClass = "knopf"
                ' The row toggle is hidden while the group toggle is open, and for comparison
                ' profiles without a remark. The cell is still added, so the columns stay aligned.
                If Not GroupBemerkungAnzeigen AndAlso _
                    Not (ProfilTyp = clsProfil.ProfilTyp.ptVergleich And Merkmal.Bemerkung = "") Then
                    Definitiontxt = New Button
                    Definitiontxt.CssClass = "knopf"
                    Definitiontxt.ID = "Command:" & Commands.cmBemerkungAnzeigen & ":" & _
                        Merkmal.Profil.ID & ":" & Merkmal.Bogen & ":" & _
                        Merkmal.ID
                    If Merkmal(DbObjectFlags.flBemerkungAnzeigen) Then
                        Definitiontxt.Text = "-"
                    Else
                        Definitiontxt.Text = "+"
                    End If
                    C.Controls.Add(Definitiontxt)
                End If
                R.Cells.Add(C)
                If ProfilTyp = clsProfil.ProfilTyp.ptVergleich Then
                    C = New TableCell
                    C.CssClass = "knopf"
                    ' Per-row toggle for the comparison remark, hidden while the matching group
                    ' toggle is open; its cell is always added.
                    If Not GroupBemerkungPVAnzeigen Then
                        Definitiontxt = New Button
                        Definitiontxt.CssClass = "knopf"
                        Definitiontxt.ID = "Command:" & Commands.cmBemerkungPVAnzeigen & ":" & _
                            Merkmal.Profil.ID & ":" & Merkmal.Bogen & ":" & _
                            Merkmal.ID
                        If Merkmal(DbObjectFlags.flBemerkungPVAnzeigen) Then
                            Definitiontxt.Text = "-"
                        Else
                            Definitiontxt.Text = "+"
                        End If
                        C.Controls.Add(Definitiontxt)
                    End If
                    R.Cells.Add(C)
                End If
                ' And binds tighter than Or. The row appears when this Merkmal's own flag is set,
                ' or when the group toggle is open and the Merkmal is not a comparison without a
                ' remark.
                If Merkmal(DbObjectFlags.flBemerkungAnzeigen) _
                            Or GroupBemerkungAnzeigen And _
                            Not (ProfilTyp = clsProfil.ProfilTyp.ptVergleich And Merkmal.Bemerkung = "") Then 'anzeigen oder Platzhalter
                    C = New TableCell
                    ' The span covers the whole row: value columns, then name, navigation, remark
                    ' and toggle (4), then placeholder and extra column. Numeric 1 to 5 with the
                    ' extra column gives 5+4+0+1 = 10. Comparison 1 to 5 gives 9+4+1+1 = 15, plus
                    ' one below for the second toggle, 16. Text types leave Min and Max at 0, so
                    ' they count one value column.
                    C.ColumnSpan = Max - Min + 1 + 4 + Platzhalter + BMAdd
                    Dim TB As TextBox
                    TB = New TextBox
                    TB.TextMode = TextBoxMode.MultiLine
                    TB.Rows = 5
                    TB.Text = Merkmal.Bemerkung
                    ' Comparison remarks are read-only and get no ID; other profiles get an
                    ' editable box whose ID is "Bemerkung" plus Treatment.
                    If ProfilTyp = clsProfil.ProfilTyp.ptVergleich Then
                        C.ColumnSpan += 1
                        TB.ReadOnly = True
                        TB.CssClass = "vergleichBemerkungVoll"
                    Else
                        TB.CssClass = "bemerkungVoll"
                        TB.ID = "Bemerkung" & Treatment
                    End If

                    C.CssClass = "bemerkungVoll"
                    C.Controls.Add(TB)
                    R = New TableRow
                    R.Controls.Add(C)
                    R.CssClass = RowCSS
                    Me.Rows.Add(R)
                End If

                ' Editable comparison remark row, filled from the same "BemerkungPV" property. Its
                ' span adds 5, matching a comparison row with its second toggle column.
                If Merkmal(DbObjectFlags.flBemerkungPVAnzeigen) Or GroupBemerkungPVAnzeigen Then
                    Dim TB As TextBox
                    TB = New TextBox
                    TB.CssClass = "bemerkungPVVoll"
                    TB.ID = "BemerkungPV" & Treatment
                    TB.TextMode = TextBoxMode.MultiLine
                    TB.Rows = 5
                    TB.Text = clsConverter.getEigenschaftValue(Merkmal, "BemerkungPV").ToString
                    C = New TableCell
                    C.ColumnSpan = Max - Min + 1 + 5 + Platzhalter + BMAdd
                    C.CssClass = "bemerkungPVVoll"
                    C.Controls.Add(TB)
                    R = New TableRow
                    R.Controls.Add(C)
                    R.CssClass = RowCSS
                    Me.Rows.Add(R)
                End If
            End If
        End Sub
    End Class
End Class
End Namespace
