' Models a client as a profile owner: personal data, disability and work status, medical and
' rehabilitation notes, plus the client's ability profiles and their count. Every tracked setter
' compares the old value with the new one and, on a difference, sets State to osModified before
' storing. clsProfilBesitzer then stamps the changing user, time and licence. clsFaehigkeit reads
' the name fields for its display and copies ICD_Diagnose, Hauptdiagnose and Diagnose when it is
' created for a client.
Imports nornetia.Datenbank

Namespace Profile

    Public Class clsKlient
        Inherits clsProfilBesitzer

#Region "Variablen, Konstanten"

        ''' <summary>
        ''' Alias for the inherited ID; clsLKlienten uses it as the list key.
        ''' </summary>
        Public Property KID() As Integer
            Get
                Return ID
            End Get
            Set(ByVal Value As Integer)
                ID = Value
            End Set
        End Property

        ''' <summary>
        ''' The four name fields are declared here and exposed below, each through the same
        ''' change-tracking setter.
        ''' </summary>
        Private _Anrede As String
        Private _Titel As String
        Private _Zuname As String
        Private _Vorname As String

#End Region

#Region "öffentliche Eigenschaften"

        Public Overrides ReadOnly Property Typ() As ProfilBesitzerTyp
            Get
                Return ProfilBesitzerTyp.pbtKlient
            End Get
        End Property

        ''' <summary>
        ''' Example: Zuname "A" and Vorname "B" give "A, B, " plus Stand as a short date.
        ''' clsFaehigkeit.AnzeigeOhneStand produces the same name part without the date.
        ''' </summary>
        Public Overrides ReadOnly Property Anzeige() As String
            Get
                Return Zuname & ", " & Vorname & ", " & _
                    Stand.ToShortDateString
            End Get
        End Property

        Public Property Anrede() As String
            Get
                Return _Anrede
            End Get
            Set(ByVal Value As String)
                ' VB string comparison treats Nothing and "" as equal, so clearing an unset name
                ' to "" does not mark the client modified. Setting State reads Benutzer, which the
                ' constructor stores.
                If _Anrede <> Value Then
                    State = ObjectState.osModified
                End If
                _Anrede = Value
            End Set
        End Property

        Public Property Titel() As String
            Get
                Return _Titel
            End Get
            Set(ByVal Value As String)
                If _Titel <> Value Then
                    State = ObjectState.osModified
                End If
                _Titel = Value
            End Set
        End Property

        Public Property Zuname() As String
            Get
                Return _Zuname
            End Get
            Set(ByVal Value As String)
                If _Zuname <> Value Then
                    State = ObjectState.osModified
                End If
                _Zuname = Value
            End Set
        End Property

        Public Property Vorname() As String
            Get
                Return _Vorname
            End Get
            Set(ByVal Value As String)
                If _Vorname <> Value Then
                    State = ObjectState.osModified
                End If
                _Vorname = Value
            End Set
        End Property

        Private _Geburtsdatum As Date
        Public Property Geburtsdatum() As Date
            Get
                Return _Geburtsdatum
            End Get
            Set(ByVal Value As Date)
                ' An unset Geburtsdatum holds the Date default (year 1), so assigning any real
                ' date counts as a change.
                If _Geburtsdatum <> Value Then
                    State = ObjectState.osModified
                End If
                _Geburtsdatum = Value
            End Set
        End Property

        Private _GDB_Behinderung As String
        Public Property GDB_Behinderung() As String
            Get
                Return _GDB_Behinderung
            End Get
            Set(ByVal Value As String)
                If _GDB_Behinderung <> Value Then
                    State = ObjectState.osModified
                End If
                _GDB_Behinderung = Value
            End Set
        End Property

        ''' <summary>
        ''' Integer fields compare by value, so assigning the current number, including the default
        ''' 0, leaves State unchanged.
        ''' </summary>
        Private _Schwerbehindert As Integer
        Public Property Schwerbehindert() As Integer
            Get
                Return _Schwerbehindert
            End Get
            Set(ByVal Value As Integer)
                If _Schwerbehindert <> Value Then
                    State = ObjectState.osModified
                End If
                _Schwerbehindert = Value
            End Set
        End Property

        Private _Familienstand As String
        Public Property Familienstand() As String
            Get
                Return _Familienstand
            End Get
            Set(ByVal Value As String)
                If _Familienstand <> Value Then
                    State = ObjectState.osModified
                End If
                _Familienstand = Value
            End Set
        End Property

        Private _AnzahlKinder As Integer
        Public Property AnzahlKinder() As Integer
            Get
                Return _AnzahlKinder
            End Get
            Set(ByVal Value As Integer)
                If _AnzahlKinder <> Value Then
                    State = ObjectState.osModified
                End If
                _AnzahlKinder = Value
            End Set
        End Property

        Private _Taetigkeit As String
        Public Property Taetigkeit() As String
            Get
                Return _Taetigkeit
            End Get
            Set(ByVal Value As String)
                If _Taetigkeit <> Value Then
                    State = ObjectState.osModified
                End If
                _Taetigkeit = Value
            End Set
        End Property

        ''' <summary>
        ''' Status starts at 6 from the constructor rather than 0, so setting it to 6 later does not
        ''' mark the client modified.
        ''' </summary>
        Private _Status As Integer
        Public Property Status() As Integer
            Get
                Return _Status
            End Get
            Set(ByVal Value As Integer)
                If _Status <> Value Then
                    State = ObjectState.osModified
                End If
                _Status = Value
            End Set
        End Property

        Private _Arbeitsunfaehig As Integer
        Public Property Arbeitsunfaehig() As Integer
            Get
                Return _Arbeitsunfaehig
            End Get
            Set(ByVal Value As Integer)
                If _Arbeitsunfaehig <> Value Then
                    State = ObjectState.osModified
                End If
                _Arbeitsunfaehig = Value
            End Set
        End Property

        Private _Arzt As String
        Public Property Arzt() As String
            Get
                Return _Arzt
            End Get
            Set(ByVal Value As String)
                If _Arzt <> Value Then
                    State = ObjectState.osModified
                End If
                _Arzt = Value
            End Set
        End Property

        ''' <summary>
        ''' These three diagnosis fields are copied into each clsFaehigkeit created for this client.
        ''' Nothing in these setters updates profiles that were created earlier.
        ''' </summary>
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

        Private _RehaMassnahmen As String
        Public Property RehaMassnahmen() As String
            Get
                Return _RehaMassnahmen
            End Get
            Set(ByVal Value As String)
                If _RehaMassnahmen <> Value Then
                    State = ObjectState.osModified
                End If
                _RehaMassnahmen = Value
            End Set
        End Property

        Private _Berufsanamnese As String
        Public Property Berufsanamnese() As String
            Get
                Return _Berufsanamnese
            End Get
            Set(ByVal Value As String)
                If _Berufsanamnese <> Value Then
                    State = ObjectState.osModified
                End If
                _Berufsanamnese = Value
            End Set
        End Property

        ''' <summary>
        ''' The list and AnzFaehigkeiten are untracked: assigning them never changes State or the
        ''' change stamps. The count is set separately from the list.
        ''' </summary>
        Private _Faehigkeiten As clsLFaehigkeiten
        Public Property Faehigkeiten() As clsLFaehigkeiten
            Get
                Return _Faehigkeiten
            End Get
            Set(ByVal Value As clsLFaehigkeiten)
                _Faehigkeiten = Value
            End Set
        End Property

        Private _AnzFaehigkeiten As Integer = 0
        Public Property AnzFaehigkeiten() As Integer
            Get
                Return _AnzFaehigkeiten
            End Get
            Set(ByVal Value As Integer)
                _AnzFaehigkeiten = Value
            End Set
        End Property

#End Region

#Region "Funktionen und Prozeduren"

#Region "öffentliche Funktionen und Prozeduren"

#End Region

#End Region

#Region "Konstruktor, Destruktor"

        ''' <summary>
        ''' aBenutzer must not be Nothing, since the clsProfilBesitzer constructor reads its licence
        ''' and user name. Status is then written to the field directly, bypassing the setter, so a
        ''' new client starts with Status 6 without being marked modified.
        ''' </summary>
        Public Sub New(ByVal aBenutzer As clsBenutzer)
            MyBase.New(aBenutzer)
            ' Initialisierung von Eigenschaften
            _Status = 6
        End Sub

#End Region

    End Class
End Namespace
