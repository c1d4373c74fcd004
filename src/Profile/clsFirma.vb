' Models a company as a profile owner. It adds department, sector and size fields to the address,
' contact and change tracking in clsProfilBesitzer. It also holds its requirement profiles
' together with a count that is set on its own.
Imports nornetia.Suche
Imports nornetia.Datenbank
Imports nornetia.Merkmale

Namespace Profile

    Public Class clsFirma
        Inherits clsProfilBesitzer

#Region "Eigenschaften"

#Region "Überschriebene Eigenschaften"

        Public Overrides ReadOnly Property Typ() As ProfilBesitzerTyp
            Get
                Return ProfilBesitzerTyp.pbtFirma
            End Get
        End Property

        ''' <summary>
        ''' True only while ID is 0; clsLFirmen.removeBeispielfirma uses the same test to drop such
        ''' an entry.
        ''' </summary>
        Public ReadOnly Property BeispielFirma() As Boolean
            Get
                Return (ID = 0)
            End Get
        End Property

        Public Overrides ReadOnly Property Anzeige() As String
            Get
                ' Example: FirmaAbteilung "Lager" gives "Lager, " plus Stand as a short date. An
                ' unset FirmaAbteilung yields just the leading ", " before the date.
                Return FirmaAbteilung & ", " & Stand.ToShortDateString
            End Get
        End Property
#End Region

        Public Property FIID() As Integer
            Get
                Return ID
            End Get
            Set(ByVal Value As Integer)
                ID = Value
            End Set
        End Property

        Private _FirmaAbteilung As String
        Public Property FirmaAbteilung() As String
            Get
                Return _FirmaAbteilung
            End Get
            Set(ByVal Value As String)
                ' Changes are tracked as in the base class: a differing value sets State to
                ' osModified, which needs Benutzer to be set. Nothing and "" compare equal.
                If _FirmaAbteilung <> Value Then
                    State = ObjectState.osModified
                End If
                _FirmaAbteilung = Value
            End Set
        End Property

        Private _Branche As String
        Public Property Branche() As String
            Get
                Return _Branche
            End Get
            Set(ByVal Value As String)
                If _Branche <> Value Then
                    State = ObjectState.osModified
                End If
                _Branche = Value
            End Set
        End Property

        Private _BrancheDetail As String
        Public Property BrancheDetail() As String
            Get
                Return _BrancheDetail
            End Get
            Set(ByVal Value As String)
                If _BrancheDetail <> Value Then
                    State = ObjectState.osModified
                End If
                _BrancheDetail = Value
            End Set
        End Property

        Private _Betriebsgroesse As String
        Public Property Betriebsgroesse() As String
            Get
                Return _Betriebsgroesse
            End Get
            Set(ByVal Value As String)
                If _Betriebsgroesse <> Value Then
                    State = ObjectState.osModified
                End If
                _Betriebsgroesse = Value
            End Set
        End Property

        ''' <summary>
        ''' Neither this list nor AnzAnforderungen changes State. The count is set independently of
        ''' the list, and it is the count that clsLFirmen.getDT shows.
        ''' </summary>
        Private _Anforderungen As clsLAnforderungen
        Public Property Anforderungen() As clsLAnforderungen
            Get
                Return _Anforderungen
            End Get
            Set(ByVal Value As clsLAnforderungen)
                _Anforderungen = Value
            End Set
        End Property

        Private _AnzAnforderungen As Integer = 0
        Public Property AnzAnforderungen() As Integer
            Get
                Return _AnzAnforderungen
            End Get
            Set(ByVal Value As Integer)
                _AnzAnforderungen = Value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        ''' <summary>
        ''' aBenutzer must not be Nothing, because the base constructor reads its licence and user
        ''' name.
        ''' </summary>
        Public Sub New(ByVal aBenutzer As clsBenutzer)
            MyBase.New(aBenutzer)
        End Sub

#End Region
    End Class
End Namespace
