' Common base for companies, clients and search owners. It holds the user an owner belongs to, the
' address and contact fields and the licence, and it stamps changes. Each tracked setter compares
' the old and new value and calls the State setter on a difference, which fills the change data
' from Benutzer. The constructor fills the creation data from the same user, so both paths need a
' non-null user.
Imports nornetia.Datenbank

Namespace Profile
    Public MustInherit Class clsProfilBesitzer
        Inherits clsBaseDbObject

#Region "Variablen, Konstanten"
        ''' <summary>
        ''' The three search owner classes return pbtSuche in place of their base type's value.
        ''' </summary>
        Public Enum ProfilBesitzerTyp
            pbtUnknown
            pbtFirma
            pbtKlient
            pbtSuche
        End Enum

#End Region

#Region "öffentliche Eigenschaften"

        Public MustOverride ReadOnly Property Typ() As ProfilBesitzerTyp
        Public MustOverride ReadOnly Property Anzeige() As String

        Private _Benutzer As clsBenutzer
        ''' <summary>
        ''' Plain setter: replacing the user is not tracked, but later changes are stamped with the
        ''' new user's name and licence.
        ''' </summary>
        Public Property Benutzer() As clsBenutzer
            Get
                Return _Benutzer
            End Get
            Set(ByVal Value As clsBenutzer)
                _Benutzer = Value
            End Set
        End Property

        ''' <summary>
        ''' Only osModified is stamped here; owners have no counterpart to the duplicate handling in
        ''' clsProfil. Each tracked change re-stamps GeaendertVon, GeaendertAm and LizenzMELTENOR, even
        ''' when the owner is already modified.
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
                End Select
            End Set
        End Property

        Private _Strasse As String
        Public Property Strasse() As String
            Get
                Return _Strasse
            End Get
            Set(ByVal Value As String)
                ' Nothing and "" are equal under VB string comparison, so only a real difference
                ' sets State and its stamps.
                If _Strasse <> Value Then
                    State = ObjectState.osModified
                End If
                _Strasse = Value
            End Set
        End Property

        ''' <summary>
        ''' The field initializer sets "D-" before the constructor body runs, so the new owner is
        ''' not marked modified for it. Assigning "D-" again is not a change.
        ''' </summary>
        Private _NPlz As String = "D-"
        Public Property NPlz() As String
            Get
                Return _NPlz
            End Get
            Set(ByVal Value As String)
                If _NPlz <> Value Then
                    State = ObjectState.osModified
                End If
                _NPlz = Value
            End Set
        End Property

        Private _PLZ As String
        Public Property PLZ() As String
            Get
                Return _PLZ
            End Get
            Set(ByVal Value As String)
                If _PLZ <> Value Then
                    State = ObjectState.osModified
                End If
                _PLZ = Value
            End Set
        End Property

        Private _Ort As String
        Public Property Ort() As String
            Get
                Return _Ort
            End Get
            Set(ByVal Value As String)
                If _Ort <> Value Then
                    State = ObjectState.osModified
                End If
                _Ort = Value
            End Set
        End Property

        Private _Telefon As String
        Public Property Telefon() As String
            Get
                Return _Telefon
            End Get
            Set(ByVal Value As String)
                If _Telefon <> Value Then
                    State = ObjectState.osModified
                End If
                _Telefon = Value
            End Set
        End Property

        ''' <summary>
        ''' Untracked, and rewritten from Benutzer on every osModified, so a value set directly
        ''' lasts only until the next tracked change.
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
                If _Bemerkung <> Value Then
                    State = ObjectState.osModified
                End If
                _Bemerkung = Value
            End Set
        End Property

#End Region

#Region "Konstruktor, Destruktor"

        ''' <summary>
        ''' aBenutzer must not be Nothing, since its licence and name are read immediately.
        ''' GeaendertVon and GeaendertAm start equal to the creation values.
        ''' </summary>
        Public Sub New(ByVal aBenutzer As clsBenutzer)
            Benutzer = aBenutzer
            LizenzMELTENOR = aBenutzer.LizenzMELTENOR
            ErstelltVon = aBenutzer.MELTENORBenutzername
            ErstelltAm = Now
            GeaendertVon = ErstelltVon
            GeaendertAm = ErstelltAm
        End Sub

#End Region
    End Class
End Namespace
