' Represents an ability profile that belongs to a client held in Besitzer. It takes its name-based
' display text from that clsKlient and keeps its own diagnosis and commissioning fields. Each
' string setter compares the old and new value, and on a difference sets State to osModified. In
' clsProfil that stamps the changing user, time and licence from Benutzer, which here is the
' owner's user. The constructor lets clsProfil record owner and creation data first, then copies
' the client's diagnosis fields.
Imports nornetia.Datenbank

Namespace Profile
    Public Class clsFaehigkeit
        Inherits clsProfil

#Region "Eigenschaften"

#Region "Überschriebene Eigenschaften"

#Region "Überschriebene Eigenschaften: Geerbt von Profil"

#End Region

#Region "Überschriebene Eigenschaften: Geerbt von Proband"

        Public Overrides ReadOnly Property Typ() As ProfilTyp
            Get
                Return ProfilTyp.ptFaehigkeit
            End Get
        End Property

        ''' <summary>
        ''' The user is resolved through the owner. Every change-tracking setter in this class
        ''' therefore needs a non-null Besitzer with a non-null Benutzer, or the stamping in
        ''' clsProfil.State fails.
        ''' </summary>
        Protected Overrides ReadOnly Property Benutzer() As Datenbank.clsBenutzer
            Get
                Return Besitzer.Benutzer
            End Get
        End Property

        ''' <summary>
        ''' Example: a client with Zuname "A" and Vorname "B" gives "A, B, " followed by Stand in
        ''' the current culture's short date format.
        ''' </summary>
        Public Overrides ReadOnly Property Anzeige() As String
            Get
                Return AnzeigeOhneStand & ", " & _
                    Stand.ToShortDateString
            End Get
        End Property

        ''' <summary>
        ''' Without a client both name parts are empty, so the result is just ", ".
        ''' </summary>
        Public Overrides ReadOnly Property AnzeigeOhneStand() As String
            Get
                Return KlientZuname & ", " & KlientVorname
            End Get
        End Property
#End Region

#End Region

        Public Property FID() As Integer
            Get
                Return ID
            End Get
            Set(ByVal Value As Integer)
                ID = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter casts the owner. Nothing stays Nothing, but an owner that is not a clsKlient
        ''' or a subclass of it raises an InvalidCastException. The setter only replaces Besitzer
        ''' and does not change State.
        ''' </summary>
        Public Property Klient() As clsKlient
            Get
                Return CType(Besitzer, clsKlient)
            End Get
            Set(ByVal Value As clsKlient)
                Besitzer = Value
            End Set
        End Property

        ''' <summary>
        ''' Each Klient* getter returns "" instead of failing when no client is attached, so the
        ''' display properties still work on an ownerless profile.
        ''' </summary>
        Public ReadOnly Property KlientTitel() As String
            Get
                If Not IsNothing(Klient) Then
                    Return Klient.Titel
                Else
                    Return ""
                End If
            End Get
        End Property

        Public ReadOnly Property KlientZuname() As String
            Get
                If Not IsNothing(Klient) Then
                    Return Klient.Zuname
                Else
                    Return ""
                End If
            End Get
        End Property

        Public ReadOnly Property KlientVorname() As String
            Get
                If Not IsNothing(Klient) Then
                    Return Klient.Vorname
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gives the same text as AnzeigeOhneStand; both are built from the null-safe name getters.
        ''' </summary>
        Public ReadOnly Property KlientVollname() As String
            Get
                Return KlientZuname & ", " & KlientVorname
            End Get
        End Property

        Private _Auftraggeber As String
        Public Property Auftraggeber() As String
            Get
                Return _Auftraggeber
            End Get
            Set(ByVal Value As String)
                ' VB string comparison treats Nothing and "" as equal, so assigning "" to an unset
                ' field does not mark the profile modified. The stamping does not read this field,
                ' so setting State before storing the value does not affect what is stored.
                If _Auftraggeber <> Value Then
                    State = ObjectState.osModified
                End If
                _Auftraggeber = Value
            End Set
        End Property

        Private _Kostentraeger As String
        Public Property Kostentraeger() As String
            Get
                Return _Kostentraeger
            End Get
            Set(ByVal Value As String)
                If _Kostentraeger <> Value Then
                    State = ObjectState.osModified
                End If
                _Kostentraeger = Value
            End Set
        End Property

        Private _ICD_Diagnose As String
        Public Property ICD_Diagnose() As String
            Get
                Return _ICD_Diagnose
            End Get
            Set(ByVal Value As String)
                If _ICD_Diagnose <> Value Then
                    State = ObjectState.osModified
                End If
                _ICD_Diagnose = Value
            End Set
        End Property

        Private _Hauptdiagnose As String
        Public Property Hauptdiagnose() As String
            Get
                Return _Hauptdiagnose
            End Get
            Set(ByVal Value As String)
                If _Hauptdiagnose <> Value Then
                    State = ObjectState.osModified
                End If
                _Hauptdiagnose = Value
            End Set
        End Property

        Private _Diagnose As String
        Public Property Diagnose() As String
            Get
                Return _Diagnose
            End Get
            Set(ByVal Value As String)
                If _Diagnose <> Value Then
                    State = ObjectState.osModified
                End If
                _Diagnose = Value
            End Set
        End Property

        Private _Untersuchungsgrund As String
        Public Property Untersuchungsgrund() As String
            Get
                Return _Untersuchungsgrund
            End Get
            Set(ByVal Value As String)
                If _Untersuchungsgrund <> Value Then
                    State = ObjectState.osModified
                End If
                _Untersuchungsgrund = Value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        ''' <summary>
        ''' aKlient must not be Nothing here. clsProfil accepts a missing owner, but the next lines
        ''' read from aKlient directly.
        ''' </summary>
        Public Sub New(ByVal aKlient As clsKlient)
            MyBase.New(aKlient)
            ' The copies go through the tracking setters. Any non-empty client value therefore
            ' sets State to osModified and stamps GeaendertVon and GeaendertAm at construction
            ' time.
            ICD_Diagnose = aKlient.ICD_Diagnose
            Hauptdiagnose = aKlient.Hauptdiagnose
            Diagnose = aKlient.Diagnose
        End Sub

#End Region
    End Class
End Namespace
