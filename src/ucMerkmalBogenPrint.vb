''' <summary>
''' Builds the print version of a feature sheet. go takes a feature list (or the session's list), a
''' profile type and a display mode, has clsBogenGeneratorPrint draw the current sheet as a table,
''' and adds that table to pnlBogen. When the sheet list's anzahlBeurteilt is zero, go draws nothing
''' and returns False. For the main sheet it also shows legend panels, and outside comparisons it
''' moves the matching legend panel into the last row of the drawn table. BogenList keeps the sheet
''' list in _Bgl between calls until the sheet or the display mode changes.
''' </summary>
Public MustInherit Class ucMerkmalBogenPrint
    Inherits System.Web.UI.UserControl
    Protected WithEvents pnlLegendeProfilWerte As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlLegendeMelba As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlLegendeVergleich As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlBogen As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlLegendeProfil As System.Web.UI.WebControls.Panel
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
    ''' Created on first access around the current Session and reused for the rest of this control's
    ''' life.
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

    Private ProfilTyp As Profile.clsProfil.ProfilTyp
    Private DatenQuelle As Merkmale.clsLMerkmale
    Protected ucLegendeDADurchgefuehrt As LegendeDADurchgefuehrt
    Protected ucLegendeDAVorhanden As LegendeDAVorhanden
    Protected ucLegendePWerteA As LegendePWerteA
    Protected ucLegendePWerteF As LegendePWerteF
    Protected ucLegendePWerteMelbaA As LegendePWerteMelbaA
    Protected ucLegendePWerteMelbaF As LegendePWerteMelbaF
    Protected ucLegendeUebereinstimmung As LegendeUebereinstimmung
    Protected ucLegendeBM As LegendeBM
    Protected ucLegendeHBedarf As LegendeHBedarf
    Protected ucLegendeJN As LegendeJN
    ''' <summary>
    ''' List of the sheet drawn last; go sets it to Nothing when the display mode changes.
    ''' </summary>
    Private _Bgl As Merkmale.clsLMerkmale
    Private AModus As Merkmale.clsBogenGenerator.AnzeigeModus

    Private ReadOnly Property BogenList(ByVal BG As Merkmale.clsLMerkmale.BogenId, ByVal aAModus As Merkmale.clsBogenGenerator.AnzeigeModus) As Merkmale.clsLMerkmale
        Get
            ' Only the first entry's sheet is compared, so an empty list is fetched again on every
            ' access, and the mode is not checked here, which is why go resets _Bgl itself.
            If IsNothing(_Bgl) OrElse _Bgl.Count = 0 OrElse _Bgl.GetByIndex(0).Bogen <> BG Then
                _Bgl = DatenQuelle.getBogen(BG, aAModus)
            End If
            ' Translation runs over the whole source list, not just the cached sheet.
            If Not DatenQuelle.Translated Then
                sm.Resourcemanager.translateMerkmalliste(DatenQuelle)
            End If
            Return _Bgl
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Function go(ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal AModus As Merkmale.clsBogenGenerator.AnzeigeModus) As Boolean
        Return go(sm.MerkmalListe.Liste, aProfilTyp, AModus)
    End Function
    Public Function go(ByVal aDatenQuelle As Merkmale.clsLMerkmale, ByVal aProfilTyp As Profile.clsProfil.ProfilTyp, ByVal aAModus As Merkmale.clsBogenGenerator.AnzeigeModus) As Boolean
        Dim Bgg As New Merkmale.clsBogenGeneratorPrint
        ' AModus starts at the enum's default value, so a first call with that same mode keeps
        ' whatever _Bgl holds.
        If AModus <> aAModus Then
            Me.AModus = aAModus
            _Bgl = Nothing
        End If
        Me.ProfilTyp = aProfilTyp
        Me.DatenQuelle = aDatenQuelle
        ' A sheet with anzahlBeurteilt of 0 is neither drawn nor given a legend, and the caller
        ' gets False to skip it.
        If Me.BogenList(Me.DatenQuelle.Bogen, Me.AModus).anzahlBeurteilt = 0 Then
            Return False
        End If
        Dim tbl As System.Web.UI.WebControls.Table = Bgg.getBogen(Me.ProfilTyp, Me.DatenQuelle.Bogen, Me.BogenList(Me.DatenQuelle.Bogen, Me.AModus), Me.AModus)
        If Me.DatenQuelle.Bogen = Merkmale.clsLMerkmale.BogenId.biHaupt Then
            Me.pnlLegende.Visible = True
            Select Case Me.ProfilTyp
                Case Profile.clsProfil.ProfilTyp.ptVergleich
                    Me.pnlLegendeVergleich.Visible = True
                Case Else
                    Dim C As System.Web.UI.WebControls.TableCell 'letzte Zelle in Tabelle ermitteln (Position der Legende)
                    Dim T As System.Web.UI.WebControls.Table
                    ' Expects the generator's table to hold a nested table in its first cell; with
                    ' 12 nested rows, the legend cell is row index 11.
                    T = CType(tbl.Rows(0).Cells(0).Controls(0), System.Web.UI.WebControls.Table)
                    C = T.Rows(T.Rows.Count - 1).Cells(0)
                    ' Display modes other than Melba and normal make no legend visible, although
                    ' the cell has already been looked up.
                    Select Case Me.AModus
                        Case Merkmale.clsBogenGenerator.AnzeigeModus.amMelba
                            Me.pnlLegendeMelba.Visible = True
                            Select Case Me.ProfilTyp
                                Case Profile.clsProfil.ProfilTyp.ptAnforderung
                                    Me.ucLegendePWerteMelbaA.Visible = True
                                Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                                    Me.ucLegendePWerteMelbaF.Visible = True
                            End Select
                            ' Moving the panel into the table cell prints the legend at the end of
                            ' the sheet instead of in its place on the control.
                            C.Controls.Add(Me.pnlLegendeMelba)
                        Case Merkmale.clsBogenGenerator.AnzeigeModus.amNormal
                            Me.pnlLegendeProfil.Visible = True
                            Select Case Me.ProfilTyp
                                Case Profile.clsProfil.ProfilTyp.ptAnforderung
                                    Me.ucLegendePWerteA.Visible = True
                                Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                                    Me.ucLegendePWerteF.Visible = True
                            End Select
                            C.Controls.Add(Me.pnlLegendeProfilWerte)
                    End Select
            End Select
        End If
        ' pnlBogen is not cleared first, so each call appends another table.
        Me.pnlBogen.Controls.Add(tbl)
        Return True

    End Function

End Class
