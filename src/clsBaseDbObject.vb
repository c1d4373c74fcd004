''' <summary>
''' Base for objects stored in the database: it keeps the ID, a Stand date, an access right, a bit
''' set of flags, a lifecycle state, and creator and editor details. The ID, Stand and Rechte
''' setters report real changes through the State setter, and the State getter derives the
''' new-object states from a negative ID. Shared predicates turn a right into see, write, delete and
''' owner checks, and Bearbeiter and BearbeitungsDatum pick the latest editor and date.
''' </summary>
Public MustInherit Class clsBaseDbObject
    Public Enum ObjectState As Integer
        osLoad
        osNew
        osModified
        osNewModified
        osNotModified
        osNewDupliziert
    End Enum

#Region "Attribute"
    Private _Flags As DbObjectFlags = 0
    Private _State As ObjectState = ObjectState.osNew
    ''' <summary>
    ''' -1 marks an object that is not yet stored; the State getter treats every negative ID as new.
    ''' </summary>
    Private _ID As Integer = -1
    Private _Stand As Date = Today
    Private _Rechte As ObjektRecht = ObjektRecht.orBESITZER
    'hier werden zustäzliche informationen eingetragen wann erstellt geaendert worden jeweils und den benutzer
    Private _ErstelltVon As String
    Private _ErstelltAm As DateTime
    Private _GeaendertVon As String
    Private _GeaendertAm As DateTime

#End Region

#Region "Methodes"
    ''' <summary>
    ''' Rights are compared as ordered numbers: above 0 may see, above 1 may write, above 2 may
    ''' delete, so a right of 2 can see and write but not delete.
    ''' </summary>
    Public Shared Function darfSehen(ByVal recht As ObjektRecht) As Boolean
        Return recht > 0
    End Function
    Public Shared Function darfSchreiben(ByVal recht As ObjektRecht) As Boolean
        Return recht > 1
    End Function
    Public Shared Function darfLoeschen(ByVal recht As ObjektRecht) As Boolean
        Return recht > 2
    End Function
    Public Shared Function isBesitzer(ByVal recht As ObjektRecht) As Boolean
        Return recht = ObjektRecht.orBESITZER
    End Function
#End Region

#Region "properties"

    Default Public Property Flag(ByVal F As DbObjectFlags) As Boolean
        Get
            ' True if any bit of F is set; with _Flags = 5 (bits 1 and 4) and F = 4 the result is
            ' True.
            Return (_Flags And F) <> 0
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _Flags = _Flags Or F
            Else
                _Flags = _Flags And Not F
            End If
        End Set
    End Property
    Public ReadOnly Property Flags() As DbObjectFlags
        Get
            Return _Flags
        End Get
    End Property

    Public Overridable Property State() As ObjectState
        Get
            ' For a negative ID, only a stored osModified reads as osNewModified and
            ' osNewDupliziert passes through; every other stored value, osNewModified included,
            ' reads as osNew.
            If ID < 0 Then
                If _State = ObjectState.osModified Then
                    Return ObjectState.osNewModified
                ElseIf _State = ObjectState.osNewDupliziert Then
                    Return ObjectState.osNewDupliziert
                Else
                    Return ObjectState.osNew
                End If
            Else
                Return _State
            End If
        End Get
        Set(ByVal Value As ObjectState)
            ' A write is taken when the new value is osLoad, osNotModified or osNewDupliziert, or
            ' when the current state is not osLoad. While an object reads osLoad, the osModified
            ' marks sent by the property setters are therefore dropped; with a negative ID the
            ' getter never yields osLoad, so every write is taken.
            If Value = ObjectState.osLoad Or Value = ObjectState.osNotModified Or Not (State = ObjectState.osLoad) Or Value = ObjectState.osNewDupliziert Then
                If ID < 0 And Value = ObjectState.osModified Then
                    _State = ObjectState.osNewModified
                Else
                    _State = Value
                End If
            End If
        End Set
    End Property
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            ' The state change runs with the old ID. A loader that sets osLoad and then assigns ID
            ' 42 to a fresh object ends up with osNewModified, because at that moment the ID is
            ' still -1 and the state reads osNew; the final state has to be set after the fields.
            If _ID <> Value Then State = ObjectState.osModified
            _ID = Value
        End Set
    End Property
    Public Property Stand() As Date
        Get
            Return _Stand
        End Get
        Set(ByVal Value As Date)
            If _Stand <> Value Then State = ObjectState.osModified
            _Stand = Value
        End Set
    End Property
    Public Property Rechte() As ObjektRecht
        Get
            Return _Rechte
        End Get
        Set(ByVal Value As ObjektRecht)
            If _Rechte <> Value Then State = ObjectState.osModified
            _Rechte = Value
        End Set
    End Property
    Public ReadOnly Property RechtSehen() As Boolean
        Get
            Return darfSehen(Rechte)
        End Get
    End Property
    Public ReadOnly Property RechtSchreiben() As Boolean
        Get
            Return darfSchreiben(Rechte)
        End Get
    End Property
    Public ReadOnly Property RechtLoeschen() As Boolean
        Get
            Return darfLoeschen(Rechte)
        End Get
    End Property
    Public ReadOnly Property RechtBesitzer() As Boolean
        Get
            Return isBesitzer(Rechte)
        End Get
    End Property
    Public Property ErstelltVon() As String
        Get
            Return _ErstelltVon
        End Get
        Set(ByVal Value As String)
            _ErstelltVon = Value
        End Set
    End Property
    Public Property ErstelltAm() As DateTime
        Get
            Return _ErstelltAm
        End Get
        Set(ByVal Value As DateTime)
            _ErstelltAm = Value
        End Set
    End Property
    Public Property GeaendertVon() As String
        Get
            Return _GeaendertVon
        End Get
        Set(ByVal Value As String)
            _GeaendertVon = Value
        End Set
    End Property
    Public Property GeaendertAm() As DateTime
        Get
            Return _GeaendertAm
        End Get
        Set(ByVal Value As DateTime)
            _GeaendertAm = Value
        End Set
    End Property
    Public ReadOnly Property Bearbeiter() As String
        Get
            ' In Visual Basic a Nothing string compares equal to "", so an unset GeaendertVon
            ' falls back to ErstelltVon.
            If GeaendertVon <> "" Then
                Return GeaendertVon
            Else
                Return ErstelltVon
            End If
        End Get
    End Property
    ''' <summary>
    ''' liefert das letzte bearbeitungsdatum
    ''' </summary>
    Public ReadOnly Property BearbeitungsDatum() As DateTime
        Get
            ' The choice rests on GeaendertVon, not on the date. A change author with an unset
            ' GeaendertAm (year 1) yields 1 Jan 1900, while ErstelltAm is returned unchecked.
            If GeaendertVon <> "" Then
                ' wenn datum unter 0002 dann 1.1.1900 liefern
                If GeaendertAm.Year < 2 Then
                    Return New DateTime(1900, 1, 1)

                Else
                    Return GeaendertAm
                End If

            Else
                Return ErstelltAm
            End If
        End Get
    End Property

#End Region
End Class
