Partial Public MustInherit Class ucMerkmalBogen
    Inherits System.Web.UI.UserControl
    Protected WithEvents pnlBogen As System.Web.UI.WebControls.Panel
    Protected WithEvents lblUnten As System.Web.UI.WebControls.Label
    Protected WithEvents lblOben As System.Web.UI.WebControls.Label
    Protected WithEvents pnlLegende As System.Web.UI.WebControls.Panel

#Region " Web Form-Designer generierter Code "

    '''<summary>
    '''     Dies ist der Methodenaufruf, der vom Designer für Webforms benötigt wird.
    '''     Der Inhalt der Methode darf nicht geändert werden. Der Code kann
    '''     mit dem Codeeditor geändert werden.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich
        'Nicht mit dem Code-Editor bearbeiten
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Created on first access and then reused for the lifetime of this control instance.
    ''' </summary>
    Public ReadOnly Property sm() As Hilfsklassen.clsSessionMan
        Get
            If IsNothing(_sm) Then
                _sm = New Hilfsklassen.clsSessionMan(Me.Session)
            End If
            Return _sm
        End Get
    End Property

    Private _sm As Hilfsklassen.clsSessionMan
    Private myName As String

    Private ProfilTyp As Profile.clsProfil.ProfilTyp
    Private myPostBack As Boolean
    Private DatenQuelle As Merkmale.clsLMerkmale
    Private Suche As Boolean = False
    Protected ucLegendeZumDBogen As LegendeZumDBogen
    Protected ucLegendeHMVonDMGeaendert As LegendeHMVonDMGeaendert
    Protected ucLegendeZumHBogen As LegendeZumHBogen
    Protected ucLegendePWerteA As LegendePWerteA
    Protected ucLegendePWerteF As LegendePWerteF
    Protected ucLegendePWerteMelbaA As LegendePWerteMelbaA
    Protected ucLegendePWerteMelbaF As LegendePWerteMelbaF
    Protected ucLegendeUebereinstimmung As LegendeUebereinstimmung
    Protected ucLegendeBM As LegendeBM
    Protected ucLegendeJN As LegendeJN
    Protected ucLegendeHBedarf As LegendeHBedarf
    Private _Bgl As Merkmale.clsLMerkmale
    ''' <summary>
    ''' Fetches the sheet again only when there is no cache, the cache is empty, or its first entry
    ''' belongs to a different sheet. The display mode is not compared, so a mode change alone
    ''' leaves the old list in place.
    ''' </summary>
    Private ReadOnly Property BogenList(ByVal BG As Merkmale.clsLMerkmale.BogenId, ByVal aAModus As Merkmale.clsBogenGenerator.AnzeigeModus) As Merkmale.clsLMerkmale
        Get
            If IsNothing(_Bgl) OrElse _Bgl.Count = 0 OrElse _Bgl.GetByIndex(0).Bogen <> BG Then
                _Bgl = DatenQuelle.getBogen(BG, aAModus)
            End If
            ' This translation check runs on every access, not only when the list is fetched
            ' again, and it tests and translates the whole source list.
            If Not DatenQuelle.Translated Then
                sm.Resourcemanager.translateMerkmalliste(DatenQuelle)
            End If
            Return _Bgl
        End Get
    End Property
    Private AModus As Merkmale.clsBogenGenerator.AnzeigeModus


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Both overloads use the session's characteristic list. This overload lets the caller turn
    ''' command handling on or off.
    ''' </summary>
    Public Function go(ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal AModus As Merkmale.clsBogenGenerator.AnzeigeModus, ByVal CommandsBearbeiten As Boolean) As Merkmale.clsLMerkmale.BogenId
        Return go(sm.MerkmalListe.Liste, aProfilTyp, AModus, CommandsBearbeiten)
    End Function
    ''' <summary>
    ''' Same as the overload above, with command handling always on.
    ''' </summary>
    Public Function go(ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal AModus As Merkmale.clsBogenGenerator.AnzeigeModus) As Merkmale.clsLMerkmale.BogenId
        Return go(sm.MerkmalListe.Liste, aProfilTyp, AModus, True)
    End Function

    ''' <summary>
    ''' Parameter layout: index 2 holds the command code. For codes 0 to 4, indexes 3, 4 and 5 hold
    ''' the flag value, sheet and characteristic ID. Code 5 takes a target address from index 3. Any
    ''' other code reads the sheet from 3 and the ID from 4. A non-numeric command code makes CInt
    ''' throw.
    ''' </summary>
    Private Sub doCommand(ByVal CommandParams() As String)
        Dim s As String
        Dim MID As Integer
        Dim M As Merkmale.clsMerkmal
        Dim fl As Integer
        Select Case CInt(CommandParams(2))

            Case 0
                fl = CommandParams(3)
                DatenQuelle.Bogen = CommandParams(4)
                MID = CommandParams(5)
                DatenQuelle.SelectedID = MID
            Case 1
                fl = CommandParams(3)
                DatenQuelle.Bogen = CommandParams(4)
                MID = CommandParams(5)
                M = BogenList(DatenQuelle.Bogen, AModus).getByMID(MID)
                M.Flag(DbObjectFlags.flBemerkungAnzeigen) = Not M.Flag(DbObjectFlags.flBemerkungAnzeigen)
                DatenQuelle.SelectedID = MID
            Case 3
                fl = CommandParams(3)
                DatenQuelle.Bogen = CommandParams(4)
                MID = CommandParams(5)
                M = BogenList(DatenQuelle.Bogen, AModus).getByMID(MID)
                M.Flag(DbObjectFlags.flGroupBemerkungAnzeigen) = Not M.Flag(DbObjectFlags.flGroupBemerkungAnzeigen)
                DatenQuelle.SelectedID = MID
            Case 2
                fl = CommandParams(3)
                DatenQuelle.Bogen = CommandParams(4)
                MID = CommandParams(5)
                M = BogenList(DatenQuelle.Bogen, AModus).getByMID(MID)
                M.Flag(DbObjectFlags.flBemerkungPVAnzeigen) = Not M.Flag(DbObjectFlags.flBemerkungPVAnzeigen)
                DatenQuelle.SelectedID = MID
            Case 4
                fl = CommandParams(3)
                DatenQuelle.Bogen = CommandParams(4)
                MID = CommandParams(5)
                M = BogenList(DatenQuelle.Bogen, AModus).getByMID(MID)
                M.Flag(DbObjectFlags.flGroupBemerkungPVAnzeigen) = Not M.Flag(DbObjectFlags.flGroupBemerkungPVAnzeigen)
                DatenQuelle.SelectedID = MID
            ' Leaves the ID at 0 and the characteristic unset, so the later lookup uses item 0.
            Case 5 'Runterklicken
                s = CommandParams(3)
            Case Else
                DatenQuelle.Bogen = CommandParams(3)
                MID = CommandParams(4)
                DatenQuelle.SelectedID = MID
        End Select
        ' Codes 0, 5 and the default branch do not look up the characteristic, so it is looked up
        ' here in the full list.
        If IsNothing(M) Then
            M = DatenQuelle.getAlleMerkmale.Item(MID)
        End If
        ' The anchor points three IDs earlier so the selected row is not pinned to the top of the
        ' window. For example, ID 42 with BogenLfdnr 7 jumps to #M39. If the characteristic is on
        ' another sheet, its ID is kept unchanged.
        If Not IsNothing(M) Then
            If M.Bogen = DatenQuelle.Bogen Then
                If M.BogenLfdnr > 3 Then
                    MID = MID - 3
                Else
                    MID = 0
                End If
            End If
        Else
            MID = 0
        End If
        ' Only code 5 sets a target address.
        If s <> "" Then
            Response.Redirect(s)
        Else
            ' The flag is set before the redirect, because Response.Redirect ends the response.
            sm.flag(Hilfsklassen.SessionFlags.flBogenReload) = True
            ' The hash of the current time changes the query on each request. The #M fragment
            ' makes the browser scroll to that anchor.
            Response.Redirect(myName & "?go=" & Now.GetHashCode & "&#M" & MID.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Draws the sheet L.Bogen of L into pnlBogen and returns that sheet. On a postback with
    ''' CommandsBearbeiten the inputs of the sheet drawn last are first written into L (werteLesen)
    ''' and a posted sheet button "…Command:<n>:…" is carried out by doCommand, which redirects.
    ''' Called twice in one request (display mode toggle), it draws the sheet anew.
    ''' </summary>
    Public Function go(ByVal L As Merkmale.clsLMerkmale, ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal AModus As Merkmale.clsBogenGenerator.AnzeigeModus, ByVal CommandsBearbeiten As Boolean) As Merkmale.clsLMerkmale.BogenId
        myName = Hilfsklassen.clsUtilites.getSeiteName(Me)
        ' BogenList compares only the sheet, so another list or display mode clears its cache.
        If Not L Is DatenQuelle Or AModus <> Me.AModus Then _Bgl = Nothing
        DatenQuelle = L
        ProfilTyp = aProfilTyp
        Me.AModus = AModus
        Suche = (AModus = Merkmale.clsBogenGenerator.AnzeigeModus.amSuche)
        myPostBack = IsPostBack
        If CommandsBearbeiten And myPostBack Then
            werteLesen()
            ' Under Mono the buttons post as "<UniqueID>$Command:…"; doCommand reads the layout
            ' "<ID>:Command:<n>:…" (index 2 = command), so the prefix is rebuilt with ":".
            Dim Prefix As String = UniqueID & IdSeparator
            For Each key As String In Request.Form.AllKeys
                If Not IsNothing(key) AndAlso key.StartsWith(Prefix & "Command:") Then
                    doCommand((ID & ":" & key.Substring(Prefix.Length)).Split(":"c))
                End If
            Next
        End If
        pnlBogen.Controls.Clear()
        pnlBogen.Controls.Add(New Merkmale.clsBogenGenerator().getBogen(ProfilTyp, DatenQuelle.Bogen, BogenList(DatenQuelle.Bogen, AModus), DatenQuelle.SelectedID, AModus))
        legendenZeigen()
        Return DatenQuelle.Bogen
    End Function

    ''' <summary>
    ''' Reads the inputs under the names clsBogenGenerator gives them inside this control, per row
    ''' T = "Wert:<sheet>:<position>": radio group T with the value "<MID>:<value>", text box T,
    ''' mode list "BM" &amp; T (comparison: box "VergleichBM" &amp; T = "H"), remark boxes
    ''' "Bemerkung" / "BemerkungPV" &amp; T (only while open), search boxes "Such" &amp; T &amp;
    ''' ":<value>" and the group default list "DefaultBMSetzen:<group>:<MID>". Values come before
    ''' modes, because the mode setter keeps only "K" or "" on a feature without a value.
    ''' </summary>
    Private Sub werteLesen()
        Dim P As String = UniqueID & IdSeparator
        Dim F As Collections.Specialized.NameValueCollection = Request.Form
        Dim Melba As Boolean = (AModus = Merkmale.clsBogenGenerator.AnzeigeModus.amMelba)
        Dim Normal As Boolean = (AModus = Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)
        Dim Liste As Merkmale.clsLMerkmale = BogenList(DatenQuelle.Bogen, AModus)
        Dim v As String, von, bis As Integer
        For Each M As Merkmale.clsMerkmal In Liste.GetValueList
            Dim T As String = "Wert:" & CInt(M.Bogen) & ":" & M.BogenLfdnr(Melba)
            Dim Text As Boolean = (M.Typ = Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalTxt Or M.Typ = Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalTxt)
            ' Mono writes the radio group name as set (T), text boxes get the prefix (P & T).
            v = If(F(P & T), F(T))
            skala(M, Melba, von, bis)
            If Text Then
                If Not IsNothing(v) Then M.Wert = v
            ElseIf Normal And Not IsNothing(v) Then
                ' Only the value of one of the row's own radios counts: this MID and a value on
                ' the feature's scale.
                Dim w() As String = v.Split(":"c)
                If w.Length = 2 AndAlso w(0) = M.MID.ToString AndAlso IsNumeric(w(1)) AndAlso CInt(w(1)) >= von AndAlso CInt(w(1)) <= bis Then
                    M.Wert = CInt(w(1))
                End If
            ElseIf Suche And Not IsNothing(M.SuchWerte) Then
                M.SuchWerte.Clear()
                For i As Integer = von To bis
                    If F(P & "Such" & T & ":" & i) <> "" Then M.SuchWerte.Add(i.ToString)
                Next
            End If
            If Normal Then
                If ProfilTyp = Profile.clsProfil.ProfilTyp.ptVergleich Then
                    ' The box exists where the table keeps its BM column: not on text rows but 157.
                    If Not Text Or M.ID = Merkmale.clsMerkmal.MerkmalID.miBMWirkung Then M.BModus = IIf(F(P & "VergleichBM" & T) <> "", "H", "")
                    v = F(P & "BemerkungPV" & T)
                    If Not IsNothing(v) Then Hilfsklassen.clsConverter.setEigenschaftValue(M, "BemerkungPV", v)
                Else
                    v = F(P & "BM" & T)
                    If Not IsNothing(v) Then M.BModus = v
                    v = F(P & "Bemerkung" & T)
                    If Not IsNothing(v) Then M.Bemerkung = v
                End If
            End If
        Next
        ' A changed group default goes to every feature of that group on this sheet; the setter
        ' passes it on to those with a value and no mode yet.
        If Normal Then
            For Each M As Merkmale.clsMerkmal In Liste.GetValueList
                v = F(P & "DefaultBMSetzen:" & M.GruppeID & ":" & M.MID)
                If Not IsNothing(v) AndAlso v <> M.DefaultBModus Then
                    For Each M2 As Merkmale.clsMerkmal In Liste.GetValueList
                        If M2.GruppeID = M.GruppeID Then M2.DefaultBModus = v
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The values the sheet offers for a feature: its Min..Max (Melba 1..3 or 1..5), yes/no 0..1,
    ''' and for comparisons -(Max-Min)..Max-Min or -1..1. Text features get none (von > bis).
    ''' </summary>
    Private Shared Sub skala(ByVal M As Merkmale.clsMerkmal, ByVal Melba As Boolean, ByRef von As Integer, ByRef bis As Integer)
        von = 0
        bis = -1
        Select Case M.Typ
            Case Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalNr
                von = CType(M, Merkmale.clsMerkmalNr).Min(Melba)
                bis = CType(M, Merkmale.clsMerkmalNr).Max(Melba)
            Case Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalNr
                bis = CType(M, Merkmale.clsMerkmalNr).Max - CType(M, Merkmale.clsMerkmalNr).Min
                von = -bis
            Case Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalJN
                bis = 1
            Case Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalJN
                von = -1
                bis = 1
        End Select
    End Sub

    ''' <summary>
    ''' Shows the legends that fit what the generator drew for this profile type and mode.
    ''' </summary>
    Private Sub legendenZeigen()
        Dim Normal As Boolean = (AModus = Merkmale.clsBogenGenerator.AnzeigeModus.amNormal)
        Dim Melba As Boolean = (AModus = Merkmale.clsBogenGenerator.AnzeigeModus.amMelba)
        Dim V As Boolean = (ProfilTyp = Profile.clsProfil.ProfilTyp.ptVergleich)
        Dim A As Boolean = (ProfilTyp = Profile.clsProfil.ProfilTyp.ptAnforderung)
        Dim Fae As Boolean = (ProfilTyp = Profile.clsProfil.ProfilTyp.ptFaehigkeit)
        ucLegendeZumDBogen.Visible = Normal And DatenQuelle.Bogen = Merkmale.clsLMerkmale.BogenId.biHaupt
        ucLegendeZumHBogen.Visible = Normal And DatenQuelle.Bogen <> Merkmale.clsLMerkmale.BogenId.biHaupt
        ucLegendeHMVonDMGeaendert.Visible = Normal And V
        ucLegendePWerteA.Visible = A And Not Melba
        ucLegendePWerteF.Visible = Fae And Not Melba
        ucLegendePWerteMelbaA.Visible = A And Melba
        ucLegendePWerteMelbaF.Visible = Fae And Melba
        ucLegendeUebereinstimmung.Visible = V
        ucLegendeBM.Visible = Normal And Not V
        ucLegendeHBedarf.Visible = Normal And V
        ' The value legends of the profiles already explain N / J.
        ucLegendeJN.Visible = V
    End Sub
End Class
