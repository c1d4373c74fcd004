Imports nornetia.Datenbank
Imports nornetia.Hilfsklassen.clsConverter
Imports nornetia.Merkmale

Namespace Profile
  ''' <summary>
  ''' Comparison of two profiles that is itself a profile. It keeps a snapshot of the identifying
  ''' data of the left (L) and right (R) source profiles. It fills its MerkmalListe with one
  ''' comparison feature per feature present in both profiles. Every setter of the snapshot and
  ''' counter properties sets State to osModified.
  ''' </summary>
  Public Class clsVergleich
    Inherits clsProfil

    ' Konstanten
    Public Enum linkState
      ''' <summary>
      ''' Status of the link to a source profile; both sides start at lsOk and change only through
      ''' LLinkState and RLinkState.
      ''' </summary>
      lsOk = 1
      lsChanged = 2
      lsUnavailable = 3
      lsError = 4
    End Enum

    ' Properties
    Public lPref, rPref As String
    ''' <summary>
    ''' Alias for the inherited ID, so the comparison's key is read and written through the base
    ''' member.
    ''' </summary>
    Public Property VID() As Integer
      Get
        Return ID
      End Get
      Set(ByVal Value As Integer)
        ID = Value
      End Set
    End Property
    ''' <summary>
    ''' Set by the constructors, either from the owner's Benutzer or from the given user, and
    ''' returned by the overriding Benutzer property.
    ''' </summary>
    Private _Benutzer As clsBenutzer
    Protected Overrides ReadOnly Property Benutzer() As clsBenutzer
      Get
        Return _Benutzer
      End Get
    End Property
    ' Der Typ des Vergleiches (A-A oder F-A)
    Private _profilVergleichTyp As pvTyp
    ''' <summary>
    ''' Kind of comparison; both Modus and the side prefixes chosen in the constructor derive from
    ''' it.
    ''' </summary>
    Public Property profilVergleichTyp() As pvTyp
      Get
        Return _profilVergleichTyp
      End Get
      Set(ByVal Value As pvTyp)
        _profilVergleichTyp = Value
      End Set
    End Property
    ''' <summary>
    ''' Always ptVergleich; the types of the source profiles are kept in LProfilTyp and RProfilTyp.
    ''' </summary>
    Public Overrides ReadOnly Property Typ() As ProfilTyp
      Get
        Return ProfilTyp.ptVergleich
      End Get
    End Property

    Public Overrides ReadOnly Property Anzeige() As String
      Get
        ' Example: "LText (LStand), RText (RStand), Stand", with each date in the current
        ' culture's short date format.
        Return AnzeigeOhneStand & ", " & Stand.ToShortDateString
      End Get
    End Property
    ''' <summary>
    ''' Built from the stored display texts rather than the live profiles, so it shows the sources
    ''' as they were when the comparison was built.
    ''' </summary>
    Public Overrides ReadOnly Property AnzeigeOhneStand() As String
      Get
        Return LAnzeigeOhneStand & " (" & LStand.ToShortDateString & "), " & RAnzeigeOhneStand & " (" & RStand.ToShortDateString & ")"
      End Get
    End Property

    ' GleicherProfilBesitzer zeigt an, ob die beiden zu vergleichenden Profile vom gleichen Besitzer sind. Konstant für einen Vergleich.
    Private _GleicherProfilBesitzer As Boolean = False
    ''' <summary>
    ''' Set once in the comparing constructor by comparing the BesitzerId of the two source
    ''' profiles.
    ''' </summary>
    Public Property GleicherProfilBesitzer() As Boolean
      Get
        Return _GleicherProfilBesitzer
      End Get
      Set(ByVal Value As Boolean)
        _GleicherProfilBesitzer = Value
      End Set
    End Property

    ' IDs der Ursprungsprofile
    Private _LProfil As Integer
    ''' <summary>
    ''' The setter marks the comparison modified before storing; every snapshot property below
    ''' follows the same pattern.
    ''' </summary>
    Public Property LProfil() As Integer
      Get
        Return _LProfil
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _LProfil = Value
      End Set
    End Property
    Private _RProfil As Integer
    Public Property RProfil() As Integer
      Get
        Return _RProfil
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _RProfil = Value
      End Set
    End Property

    ' Gespeicherte Anzeigen der Profile
    Private _LAnzeige As String
    ''' <summary>
    ''' Writable side of the L display text; LAnzeigeOhneStand returns the same value, and LAnzeige
    ''' appends LStand.
    ''' </summary>
    Public Property LAnzeigeW() As String
      Get
        Return _LAnzeige
      End Get
      Set(ByVal Value As String)
        State = ObjectState.osModified
        _LAnzeige = Value
      End Set
    End Property
    ''' <summary>
    ''' Example: a stored text "X" gives "X, " followed by LStand as a short date.
    ''' </summary>
    Public ReadOnly Property LAnzeige() As String
      Get
        Return LAnzeigeOhneStand & ", " & LStand.ToShortDateString
      End Get
    End Property
    Public ReadOnly Property LAnzeigeOhneStand() As String
      Get
        Return _LAnzeige
      End Get
    End Property
    Private _RAnzeige As String
    Public Property RAnzeigeW() As String
      Get
        Return _RAnzeige
      End Get
      Set(ByVal Value As String)
        State = ObjectState.osModified
        _RAnzeige = Value
      End Set
    End Property
    Public ReadOnly Property RAnzeige() As String
      Get
        Return RAnzeigeOhneStand & ", " & RStand.ToShortDateString
      End Get
    End Property
    Public ReadOnly Property RAnzeigeOhneStand() As String
      Get
        Return _RAnzeige
      End Get
    End Property

    ' Gespeicherte Stände der Profile
    Private _LStand As Date
    Public Property LStand() As Date
      Get
        Return _LStand
      End Get
      Set(ByVal Value As Date)
        State = ObjectState.osModified
        _LStand = Value
      End Set
    End Property
    Private _RStand As Date
    Public Property RStand() As Date
      Get
        Return _RStand
      End Get
      Set(ByVal Value As Date)
        State = ObjectState.osModified
        _RStand = Value
      End Set
    End Property

    ' Gespeicherte ProfilTypen der Profile
    Private _LProfilTyp As ProfilTyp
    Public Property LProfilTyp() As ProfilTyp
      Get
        Return _LProfilTyp
      End Get
      Set(ByVal Value As ProfilTyp)
        State = ObjectState.osModified
        _LProfilTyp = Value
      End Set
    End Property
    Private _RProfilTyp As ProfilTyp
    Public Property RProfilTyp() As ProfilTyp
      Get
        Return _RProfilTyp
      End Get
      Set(ByVal Value As ProfilTyp)
        State = ObjectState.osModified
        _RProfilTyp = Value
      End Set
    End Property

    ' Gespeicherte Lizenzen der Kunden
    Private _LLizenz As String
    Public Property LLizenz() As String
      Get
        Return _LLizenz
      End Get
      Set(ByVal Value As String)
        State = ObjectState.osModified
        _LLizenz = Value
      End Set
    End Property
    Private _RLizenz As String
    Public Property RLizenz() As String
      Get
        Return _RLizenz
      End Get
      Set(ByVal Value As String)
        State = ObjectState.osModified
        _RLizenz = Value
      End Set
    End Property

    ' Gespeicherte Bearbeiter der Profile
    Private _LBearbeiter As String
    Public Property LBearbeiter() As String
      Get
        Return _LBearbeiter
      End Get
      Set(ByVal Value As String)
        State = ObjectState.osModified
        _LBearbeiter = Value
      End Set
    End Property
    Private _RBearbeiter As String
    Public Property RBearbeiter() As String
      Get
        Return _RBearbeiter
      End Get
      Set(ByVal Value As String)
        State = ObjectState.osModified
        _RBearbeiter = Value
      End Set
    End Property

    ' Gespeicherte Bearbeitungsdaten der Profile
    Private _LGeaendertAm As Date
    Public Property LGeaendertAm() As Date
      Get
        Return _LGeaendertAm
      End Get
      Set(ByVal Value As Date)
        State = ObjectState.osModified
        _LGeaendertAm = Value
      End Set
    End Property
    Private _RGeaendertAm As Date
    Public Property RGeaendertAm() As Date
      Get
        Return _RGeaendertAm
      End Get
      Set(ByVal Value As Date)
        State = ObjectState.osModified
        _RGeaendertAm = Value
      End Set
    End Property

    ' Gibt an, ob die Profile desselben Profilbesitzers mit den anderen eines anderen Profilbesitzers
    ' verglichen wurden (hat zur Folge, dass ein schreibender Zugriff für beide möglich sein sollte), oder ob das 
    ' Profil von beiden eingesehen aber nur von der Datenbasis her aktualisiert werden können soll (unabh. des Profil-
    ' besitzers).

    Private _LState As linkState = linkState.lsOk
    ''' <summary>
    ''' The setter marks the comparison modified; the starting value is lsOk.
    ''' </summary>
    Public Property LLinkState() As linkState
      Get
        Return _LState
      End Get
      Set(ByVal Value As linkState)
        State = ObjectState.osModified
        _LState = Value
      End Set
    End Property
    Private _RState As linkState = linkState.lsOk
    Public Property RLinkState() As linkState
      Get
        Return _RState
      End Get
      Set(ByVal Value As linkState)
        State = ObjectState.osModified
        _RState = Value
      End Set
    End Property

    ' Konstanten
    Public Enum pvTyp
      ''' <summary>
      ''' pvtNone makes Modus return pvNoModus and leaves lPref and rPref unset in the constructor.
      ''' </summary>
      pvtNone = -1
      pvtA_FFmin = 1
      pvtAA_Fmin = 2
      pvtA_AAmin = 3
      pvtF_FFmin = 4
      pvtA_AAmax = 5
      pvtF_FFmax = 6
    End Enum
    Public Enum pvModus
      pvNoModus = -1
      pvModusMin = 1
      pvModusMax = 2
    End Enum

    ''' <summary>
    ''' The four ...min kinds give pvModusMin and the two ...max kinds give pvModusMax; anything
    ''' else, including pvtNone, gives pvNoModus. The result is passed to each comparison feature
    ''' built in the constructor.
    ''' </summary>
    Public ReadOnly Property Modus() As pvModus
      Get
        Select Case profilVergleichTyp
          Case pvTyp.pvtA_FFmin, pvTyp.pvtAA_Fmin, pvTyp.pvtA_AAmin, pvTyp.pvtF_FFmin
            Return pvModus.pvModusMin
          Case pvTyp.pvtA_AAmax, pvTyp.pvtF_FFmax
            Return pvModus.pvModusMax
          Case Else
            Return pvModus.pvNoModus
        End Select
      End Get
    End Property

    ' Counter für die Unter- bzw. Überforderungen
    Private _anzHM As Integer
    ''' <summary>
    ''' Counters are copied from MerkmalListe at the end of the comparing constructor; they are
    ''' plain stored values and do not follow later changes to the list.
    ''' </summary>
    Public Property anzHM() As Integer
      Get
        Return _anzHM
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _anzHM = Value
      End Set
    End Property
    Private _anzHMUeber As Integer
    Public Property anzHMUeber() As Integer
      Get
        Return _anzHMUeber
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _anzHMUeber = Value
      End Set
    End Property
    Private _anzHMUnter As Integer
    Public Property anzHMUnter() As Integer
      Get
        Return _anzHMUnter
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _anzHMUnter = Value
      End Set
    End Property
    Private _anzDM As Integer
    Public Property anzDM() As Integer
      Get
        Return _anzDM
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _anzDM = Value
      End Set
    End Property
    Private _anzDMUeber As Integer
    Public Property anzDMUeber() As Integer
      Get
        Return _anzDMUeber
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _anzDMUeber = Value
      End Set
    End Property
    Private _anzDMUnter As Integer
    Public Property anzDMUnter() As Integer
      Get
        Return _anzDMUnter
      End Get
      Set(ByVal Value As Integer)
        State = ObjectState.osModified
        _anzDMUnter = Value
      End Set
    End Property

    ' Methoden
    Private Sub stammdatenUebernehmen(ByVal p1 As clsProfil, ByVal p2 As clsProfil)
      ' Copies p1 to the L side and p2 to the R side; since each setter marks the object modified,
      ' a newly built comparison ends in state osModified.
      LProfil = p1.ID
      RProfil = p2.ID
      LAnzeigeW = p1.AnzeigeOhneStand
      RAnzeigeW = p2.AnzeigeOhneStand
      LLizenz = p1.LizenzMELTENOR
      RLizenz = p2.LizenzMELTENOR
      LStand = p1.Stand
      RStand = p2.Stand
      LProfilTyp = p1.Typ
      RProfilTyp = p2.Typ
      LBearbeiter = p1.Bearbeiter
      RBearbeiter = p2.Bearbeiter
      LGeaendertAm = p1.BearbeitungsDatum
      RGeaendertAm = p2.BearbeitungsDatum
    End Sub

    ' Konstruktoren
    Public Sub New(ByVal aBesitzer As clsProfilBesitzer)
      ' The comparison uses the owner's Benutzer.
      MyBase.New(aBesitzer)
      _Benutzer = aBesitzer.Benutzer
    End Sub
    ''' <summary>
    ''' Creates a comparison without an owner: passes Nothing to the base, starts an empty
    ''' clsLMerkmale list, and takes the license and creator name from aBenutzer, which therefore
    ''' must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal aBenutzer As clsBenutzer)
      MyBase.New(Nothing)
      MerkmalListe = New clsLMerkmale
      _Benutzer = aBenutzer
      LizenzMELTENOR = aBenutzer.LizenzMELTENOR
      ErstelltVon = aBenutzer.MELTENORBenutzername
    End Sub

    ''' <summary>
    ''' Chains to the user constructor, so MerkmalListe starts empty. It then sets the key, kind,
    ''' owner flag, prefixes, snapshot and features in that order. profilVergleichTyp must be set
    ''' before the feature loop because Modus reads it.
    ''' </summary>
    Public Sub New(ByVal aVID As Integer, ByVal P1 As clsProfil, ByVal P2 As clsProfil, ByVal aprofilVergleichTyp As pvTyp, ByVal aBenutzer As clsBenutzer)
      Me.New(aBenutzer)
      VID = aVID
      profilVergleichTyp = aprofilVergleichTyp

      ' Gleichen Profilbesitzer prüfen
      GleicherProfilBesitzer = P1.BesitzerId = P2.BesitzerId

      ' Die Kennzahlen der beiden verwendeten Profile (Erweiterung für Namensgebung eines Profils wie A1, A2, F1, F2, A, F)
      Select Case profilVergleichTyp
        ' Prefixes name the sides: A1/A2 for the A-A kinds, A/F for the two A-F kinds, F1/F2 for
        ' the F-F kinds.
        Case pvTyp.pvtA_AAmin, pvTyp.pvtA_AAmax
          lPref = "A1" : rPref = "A2"
        Case pvTyp.pvtA_FFmin, pvTyp.pvtAA_Fmin
          lPref = "A" : rPref = "F"
        Case pvTyp.pvtF_FFmin, pvTyp.pvtF_FFmax
          lPref = "F1" : rPref = "F2"
      End Select

      ' Stammdaten übernehmen
      stammdatenUebernehmen(P1, P2)

      ' Für Alle Merkmale des Profils:
      Dim P1M, P2M, M As clsMerkmal
      ' The loop runs over P1's list, so only features that P2 also holds under the same MID are
      ' compared; features present only in P2 are never visited.
      For Each P1M In P1.MerkmalListe.GetValueList
        P2M = P2.MerkmalListe.Item(P1M.MID)
        If Not P2M Is Nothing Then
          ' The left feature's type picks the comparison class; each one gets this comparison,
          ' both source features and the current Modus.
          Select Case P1M.Typ
            Case clsMerkmal.MerkmalTyp.mtMerkmalNr
              Dim vMnr As New clsVMerkmalNr(Me, Nothing, P1M, P2M, Modus)
              M = vMnr
            Case clsMerkmal.MerkmalTyp.mtMerkmalTxt
              Dim vMtxt As New clsVMerkmalTxt(Me, Nothing, P1M, P2M, Modus)
              M = vMtxt
            Case clsMerkmal.MerkmalTyp.mtMerkmalJN
              Dim vMjn As New clsVMerkmalJN(Me, Nothing, P1M, P2M, Modus)
              M = vMjn
          End Select
          ' Added under the source MID, so the comparison list uses the same keys as the source
          ' profiles.
          MerkmalListe.add(M.MID, M)
        End If
      Next

      ' Die Count-Variablen in die Datenbank für eine schnellere Auswertung übernehmen
      ' (Merkzettelanzeige in Browse etc.)
      anzHM = MerkmalListe.anzahlWerteHauptebene
      ' Read after the loop, so the Hauptebene and Detailebene counts cover exactly the features
      ' compared above.
      anzHMUeber = MerkmalListe.anzahlUeberforderungenHauptebene
      anzHMUnter = MerkmalListe.anzahlUnterforderungenHauptebene
      anzDM = MerkmalListe.anzahlWerteDetailebene
      anzDMUeber = MerkmalListe.anzahlUeberforderungenDetailebene
      anzDMUnter = MerkmalListe.anzahlUnterforderungenDetailebene
    End Sub

  End Class
End Namespace
