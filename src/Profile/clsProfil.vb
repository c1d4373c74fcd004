' Common base for requirement, ability and comparison profiles. It links a profile to its owner,
' keeps its characteristics, remarks and licence, and stamps creation and change data. Subclasses
' supply the type, the display text and the user. The State setter reads that user whenever a
' profile becomes modified or duplicated, and tracked setters here and in subclasses call the
' State setter on every real change.
Imports nornetia.Datenbank
Imports nornetia.Merkmale

Namespace Profile
    Public MustInherit Class clsProfil
        Inherits clsBaseDbObject

#Region "Eigenschaften"

        Public Enum ProfilTyp
            ptAnforderung
            ptFaehigkeit
            ptVergleich
        End Enum

#Region "Private Eigenschaften"

#End Region

#Region "Eigenschaften, die auch als Public Property nach Benutzung von ""Overrides"""
        ' für die Kindklassen verfügbar bleiben sollen (aber nicht ausdrücklich
        ' hier angegeben werden sollen
#End Region

#Region "Public Eigenschaften"
        Public MustOverride ReadOnly Property Typ() As ProfilTyp
        Public MustOverride ReadOnly Property Anzeige() As String
        Public MustOverride ReadOnly Property AnzeigeOhneStand() As String
        Protected MustOverride ReadOnly Property Benutzer() As clsBenutzer
        Private _Besitzer As clsProfilBesitzer
        Public Property Besitzer() As clsProfilBesitzer
            Get
                Return _Besitzer
            End Get
            Set(ByVal Value As clsProfilBesitzer)
                _Besitzer = Value
            End Set
        End Property

        ''' <summary>
        ''' Throws if the profile has no owner, even though the constructor accepts a missing one.
        ''' </summary>
        Public ReadOnly Property BesitzerId() As Integer
            Get
                Return Besitzer.ID
            End Get
        End Property

        ''' <summary>
        ''' The Select Case runs on the state read back after the base setter, not on Value
        ''' directly. osModified only refreshes the change stamps. osNewDupliziert treats the
        ''' profile as newly created: Stand becomes today, and the creation and change data take the
        ''' current user and time. Other states stamp nothing.
        ''' </summary>
        Public Overrides Property State() As ObjectState
            Get
                Return MyBase.State
            End Get
            Set(ByVal Value As ObjectState)
                MyBase.State = Value
                Select Case State
                    Case ObjectState.osModified
                        GeaendertVon = Benutzer.MELTENORBenutzername
                        GeaendertAm = Now
                        LizenzMELTENOR = Benutzer.LizenzMELTENOR
                    Case ObjectState.osNewDupliziert
                        Stand = Today
                        LizenzMELTENOR = Benutzer.LizenzMELTENOR
                        ErstelltVon = Benutzer.MELTENORBenutzername
                        ErstelltAm = Now
                        GeaendertVon = ErstelltVon
                        GeaendertAm = ErstelltAm
                End Select
            End Set
        End Property

        Private _MerkmalListe As clsLMerkmale
        Public Property MerkmalListe() As clsLMerkmale
            Get
                Return _MerkmalListe
            End Get
            Set(ByVal Value As clsLMerkmale)
                _MerkmalListe = Value
            End Set
        End Property

        ''' <summary>
        ''' Set without change tracking; it is refreshed from the user whenever the state becomes
        ''' modified or duplicated.
        ''' </summary>
        Private _LizenzMELTENOR As String
        Public Property LizenzMELTENOR() As String
            Get
                Return _LizenzMELTENOR
            End Get
            Set(ByVal Value As String)
                _LizenzMELTENOR = Value
            End Set
        End Property


        Private _Bemerkung As String
        Public Property Bemerkung() As String
            Get
                Return _Bemerkung
            End Get
            Set(ByVal Value As String)
                ' Nothing and "" compare equal in VB, so only a real difference marks a change.
                ' The stamping needs Benutzer, which in clsFaehigkeit means an owner.
                If _Bemerkung <> Value Then
                    State = ObjectState.osModified
                End If
                _Bemerkung = Value
            End Set
        End Property

        Private _BemerkungDatenerhebung As String
        Public Property BemerkungDatenerhebung() As String
            Get
                Return _BemerkungDatenerhebung
            End Get
            Set(ByVal Value As String)
                If _BemerkungDatenerhebung <> Value Then
                    State = ObjectState.osModified
                End If
                _BemerkungDatenerhebung = Value
            End Set
        End Property

#End Region

#Region "Friend Eigenschaften"

#End Region

#End Region

#Region "Konstruktor, Destruktor"

        ''' <summary>
        ''' A missing owner is accepted. ErstelltVon and LizenzMELTENOR then stay unset, and any later
        ''' state change still needs an owner for Benutzer.
        ''' </summary>
        Public Sub New(ByVal aBesitzer As clsProfilBesitzer)
            If Not IsNothing(aBesitzer) Then
                Besitzer = aBesitzer
                LizenzMELTENOR = aBesitzer.Benutzer.LizenzMELTENOR
                ErstelltVon = aBesitzer.Benutzer.MELTENORBenutzername
            End If
            ' GeaendertAm is set equal to ErstelltAm, so a profile that is never changed shows
            ' identical creation and change times.
            ErstelltAm = Now
            GeaendertVon = ErstelltVon
            GeaendertAm = ErstelltAm
        End Sub

#End Region

    End Class
End Namespace
