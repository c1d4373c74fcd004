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
    Public Function go(ByVal L As Merkmale.clsLMerkmale, ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal AModus As Merkmale.clsBogenGenerator.AnzeigeModus, ByVal CommandsBearbeiten As Boolean) As Merkmale.clsLMerkmale.BogenId ' PLACEHOLDER
    End Function
End Class
