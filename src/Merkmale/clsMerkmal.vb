' Models the features of a profile. clsMerkmal holds a value, a rating mode (BModus), a remark and
' layout data, plus a link to a parent feature and a list of detail features. The yes/no, numeric
' and text subclasses supply the type, the unset sentinel and the manual-change test. Setting a
' value, mode or remark first checks the owner's write right or the osLoad state, then marks the
' feature and its profile modified. Outside comparison profiles it also keeps parents and details
' consistent. Numeric and yes/no values flow upward: a parent keeps the highest detail value in a
' ptAnforderung profile and the lowest in a ptFaehigkeit profile. A "K" rating flows downward and
' clears the value of the feature and of every detail below it.
Option Strict On
Option Explicit On 

Imports System.Data.OracleClient
Imports nornetia.Profile
Namespace Merkmale
Public MustInherit Class clsMerkmal
    Inherits clsBaseDbObject

#Region "Konstante Beurteilungen"
    ''' <summary>
    ''' "K" marks a feature as not rated. The BModus setter clears the value whenever this mode is
    ''' taken, and while a feature has no value only this mode and the undecided one are kept.
    ''' </summary>
    Public Const keineBeurteilung As String = "K"
    ''' <summary>
    ''' Undecided rating. A feature that holds a value is moved here from "K", both when "K" is
    ''' reassigned to it (end of the BModus setter) and when one of its details gets a value
    ''' (pruefenVaterWert).
    ''' </summary>
    Public Const unentschiedeneBeurteilung As String = ""
#End Region

    Public SuchWerte As ArrayList

    Private _VaterMerkmal As clsMerkmal
    Private _Besitzer As clsProfil
    ''' <summary>
    ''' Starts as the subclass's NullWert, so a new feature is not Gesetzt; Wert and Gesetzt both
    ''' compare against that sentinel by string form.
    ''' </summary>
    Private _Wert As Object = Me.NullWert


    Private _Bogen As clsLMerkmale.BogenId
    Private _BogenLfdnr As Integer
    ''' <summary>
    ''' Separate sort number read and written only by the Melba overload of BogenLfdnr; it stays 0
    ''' unless set there.
    ''' </summary>
    Private _MelbaLfdNr As Integer = 0

    Private _Gruppe As String
    Private _MelbaGruppe As String
    Private _MerkmalnameMelba As String

    Private _GruppeHelpId As String
    Private _Merkmalname As String
    Private _Beschriftung As Array
    Private _MerkmalHelpId As String
    Private _BModus As String
    Private _DefaultBModus As String


    Private _Bemerkung As String

    ''' <summary>IDs of features that the code treats specially.</summary>
    Enum MerkmalID
        miBMWirkung = 157
    End Enum
    ''' <summary>
    ''' clsVMerkmalJN reports mtVMerkmalJN. Value propagation between a parent and its details only
    ''' happens when both report the same member.
    ''' </summary>
    Enum MerkmalTyp
        mtMerkmalNr
        mtMerkmalJN
        mtMerkmalTxt
        mtVMerkmalNr
        mtVMerkmalJN
        mtVMerkmalTxt
    End Enum

    ''' <summary>
    ''' Detail features of this one. pruefenKinderWert folds their values into this one, and
    ''' pruefenKinderWertBeiBM pushes a "K" rating down to them.
    ''' </summary>
    Private _DetailListe As clsLMerkmale

    Public MustOverride ReadOnly Property Typ() As MerkmalTyp
    Public MustOverride ReadOnly Property NullWert() As Object
    Public MustOverride Function manuellgeaendert() As Boolean

    ''' <summary>
    ''' Setting osModified or osNewModified copies that state to the owning profile, so Besitzer
    ''' must be assigned before any change is recorded. Other states stay on the feature alone.
    ''' </summary>
    Public Overrides Property State() As clsBaseDbObject.ObjectState
        Get
            Return MyBase.State
        End Get
        Set(ByVal Value As clsBaseDbObject.ObjectState)
            MyBase.State = Value
            Select Case State
                Case clsBaseDbObject.ObjectState.osModified, clsBaseDbObject.ObjectState.osNewModified
                    Me.Besitzer.State = State
            End Select
        End Set
    End Property

    Public Property VaterMerkmal() As clsMerkmal
        Get
            Return _VaterMerkmal
        End Get
        Set(ByVal Value As clsMerkmal)
            _VaterMerkmal = Value
        End Set
    End Property
    Protected Property Besitzer() As clsProfil
        Get
            Return _Besitzer
        End Get
        Set(ByVal Value As clsProfil)
            _Besitzer = Value
        End Set
    End Property
    Public Property MID() As Integer
        Get
            Return ID
        End Get
        Set(ByVal Value As Integer)
            ID = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the stored object to String for the two text types and to Integer for
    ''' all others. Numeric and yes/no features therefore always hand back an Integer.
    ''' </summary>
    Public Overridable Property Wert() As Object
        Get
            Select Case Typ
                Case MerkmalTyp.mtMerkmalTxt, MerkmalTyp.mtVMerkmalTxt
                    Return CStr(_Wert)
                Case Else
                    Return CInt(_Wert)
            End Select
        End Get
        Set(ByVal Value As Object)
            'Prüfen, ob der Benutzer das Recht hatte, den Wert zu verändern
            If Not (Me.Besitzer.RechtSchreiben Or Me.State = ObjectState.osLoad) Then
                Exit Property
            End If
            ' Change is detected on the string forms, so assigning 3 where 3 is stored marks
            ' nothing modified. Value must not be Nothing, because ToString is called on it.
            If _Wert.ToString <> Value.ToString Then
                Me.State = ObjectState.osModified
                Select Case Typ
                    Case MerkmalTyp.mtMerkmalTxt, MerkmalTyp.mtVMerkmalTxt
                        _Wert = CStr(Value)
                    Case Else
                        _Wert = CInt(Value)
                End Select
            End If
            ' Outside comparison profiles and when not loading, details are folded into this value
            ' first, then the result is passed to the parent. The parent's own Wert setter repeats
            ' both steps one level higher, so a change climbs the whole chain of parents. This
            ' runs even when the value itself did not change.
            If Me.Profil.Typ <> clsProfil.ProfilTyp.ptVergleich Then
                If Me.State <> ObjectState.osLoad Then Me.pruefenKinderWert()
                'Dies wird über den Vergleich getriggert
                If Not IsNothing(Me.VaterMerkmal) And Me.State <> ObjectState.osLoad Then Me.pruefenVaterWert()
            End If
        End Set
    End Property

    Public Property Bogen() As clsLMerkmale.BogenId
        Get
            Return _Bogen
        End Get
        Set(ByVal Value As clsLMerkmale.BogenId)
            _Bogen = Value
        End Set
    End Property

    Public Property BogenLfdnr() As Integer
        Get
            Return _BogenLfdnr
        End Get
        Set(ByVal Value As Integer)
            _BogenLfdnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes _MelbaLfdNr when Melba is True; otherwise it forwards to the plain
    ''' BogenLfdnr.
    ''' </summary>
    Public Property BogenLfdnr(ByVal Melba As Boolean) As Integer
        Get
            If Melba Then
                Return _MelbaLfdNr
            Else
                Return Me.BogenLfdnr
            End If
        End Get
        Set(ByVal Value As Integer)
            If Melba Then
                _MelbaLfdNr = Value
            Else
                Me.BogenLfdnr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without an own group the parent's Merkmalname is used, so details are grouped under their
    ''' parent's name. A top-level feature with no group gives an empty string.
    ''' </summary>
    Public Property Gruppe() As String
        Get
            If _Gruppe <> "" Then
                Return _Gruppe
            Else
                If Not IsNothing(Me.VaterMerkmal) Then
                    Return Me.VaterMerkmal.Merkmalname
                Else
                    Return ""
                End If
            End If
        End Get
        Set(ByVal Value As String)
            _Gruppe = Value
        End Set
    End Property
    ''' <summary>
    ''' Own help id, else the parent's ID as text. Unlike GruppeHelpId it looks only one level up.
    ''' </summary>
    Public ReadOnly Property GruppeID() As String
        Get
            If _GruppeHelpId <> "" Then
                Return _GruppeHelpId
            Else
                If Not IsNothing(Me.VaterMerkmal) Then
                    Return Me.VaterMerkmal.ID.ToString
                Else
                    Return ""
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' The Melba group wins only when it is non-empty; otherwise the ordinary Gruppe, including its
    ''' parent fallback, is returned.
    ''' </summary>
    Public Property Gruppe(ByVal Melba As Boolean) As String
        Get
            If Melba Then
                If _MelbaGruppe = "" Then
                    Return Me.Gruppe
                Else
                    Return _MelbaGruppe
                End If
            Else
                Return Me.Gruppe
            End If
        End Get
        Set(ByVal Value As String)
            If Melba Then
                _MelbaGruppe = Value
            Else
                Me.Gruppe = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Melba name wins only when it is non-empty; otherwise the ordinary Merkmalname, with its
    ''' ID 40 trimming, is returned.
    ''' </summary>
    Public Property Merkmalname(ByVal Melba As Boolean) As String
        Get
            If Melba Then
                If _MerkmalnameMelba = "" Then
                    Return Me.Merkmalname
                Else
                    Return _MerkmalnameMelba
                End If
            Else
                Return Me.Merkmalname
            End If
        End Get
        Set(ByVal Value As String)
            If Melba Then
                _MerkmalnameMelba = Value
            Else
                Me.Merkmalname = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Recurses through the parents until one has a help id set, and returns an empty string if
    ''' none in the chain does.
    ''' </summary>
    Public Property GruppeHelpId() As String
        Get
            If _GruppeHelpId <> "" Then
                Return _GruppeHelpId
            Else
                If Not IsNothing(Me.VaterMerkmal) Then
                    Return Me.VaterMerkmal.GruppeHelpId
                Else
                    Return ""
                End If
            End If
        End Get
        Set(ByVal Value As String)
            _GruppeHelpId = Value
        End Set
    End Property
    Public ReadOnly Property VaterGruppe() As String
        Get
            If Not IsNothing(Me.VaterMerkmal) Then
                Return VaterMerkmal.Gruppe
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property VaterGruppeHelpId() As String
        Get
            If Not IsNothing(Me.VaterMerkmal) Then
                Return Me.VaterMerkmal.GruppeHelpId
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Merkmalname() As String
        Get
            ' For ID 40 in an mtVMerkmalNr feature, only the text before the first "(" is
            ' returned. For example, "Abc (xyz)" gives "Abc " and keeps the trailing space.
            If Me.ID = 40 And Me.Typ = MerkmalTyp.mtVMerkmalNr Then
                Return _Merkmalname.Split("(".ToCharArray)(0)
            Else
                Return _Merkmalname
            End If
        End Get
        Set(ByVal Value As String)
            _Merkmalname = Value
        End Set
    End Property

    Public Property Beschriftung() As Array
        Get
            Return _Beschriftung
        End Get
        Set(ByVal Value As Array)
            _Beschriftung = Value
        End Set

    End Property

    ''' <summary>
    ''' Built from the ID alone; for example, ID 12 gives "M12".
    ''' </summary>
    Public ReadOnly Property MerkmalHelpId() As String
        Get
            Return "M" & Me.ID
        End Get
    End Property

    Public Overridable Property BModus() As String
        Get
            Return _BModus
        End Get
        Set(ByVal Value As String)
            'Prüfen, ob der Benutzer das Recht hatte, den Wert zu verändern
            If Not (Me.Besitzer.RechtSchreiben Or Me.State = ObjectState.osLoad) Then Exit Property
            ' While the feature has no value, "K" and "" are the only modes accepted. Any other
            ' mode, such as one passed on by DefaultBModus, is turned into "" here.
            If Not Me.Gesetzt Then
                Select Case Value
                    Case clsMerkmal.keineBeurteilung
                    Case Else
                        Value = ""
                End Select
            End If


            If _BModus <> Value Then
                Me.State = ObjectState.osModified
                _BModus = Value

                ' The parent is checked before the details: under a "K" parent this one is forced
                ' back to "K". "K" then clears the value, after the details, so that the value
                ' setter finds no rated detail to take it from.
                If Me.Profil.Typ <> clsProfil.ProfilTyp.ptVergleich Then
                    Me.pruefenVaterWertBeiBM()
                    Me.pruefenKinderWertBeiBM()
                End If
                If _BModus = clsMerkmal.keineBeurteilung Then Me.Wert = Me.NullWert
            ElseIf Me.BModus = clsMerkmal.keineBeurteilung And Me.Gesetzt Then
                Me.BModus = clsMerkmal.unentschiedeneBeurteilung
            End If
        End Set
    End Property

    Public Property DefaultBModus() As String
        Get
            Return _DefaultBModus
        End Get
        Set(ByVal Value As String)
            _DefaultBModus = Value
            ' The default is applied only when no mode is chosen and the feature has a value. An
            ' unset feature keeps its empty mode, which the BModus setter would force anyway.
            If Me.BModus = "" And Me.Gesetzt Then Me.BModus = Value
        End Set
    End Property

    Public Property Bemerkung() As String
        Get
            Return _Bemerkung
        End Get
        Set(ByVal Value As String)
            If Not (Me.Besitzer.RechtSchreiben Or Me.State = ObjectState.osLoad) Then Exit Property
            ' State is raised only when the text really changes, but the new text is stored in
            ' either case.
            If _Bemerkung <> Value Then
                Me.State = ObjectState.osModified
            End If
            _Bemerkung = Value
        End Set
    End Property
    Public ReadOnly Property Gesetzt() As Boolean
        Get

            ' Compares string forms: -100 means unset for numeric and yes/no features, and "" for
            ' text. A text feature holding "" is therefore never Gesetzt.
            Return Me.Wert.ToString <> Me.NullWert.ToString
        End Get
    End Property

    Public ReadOnly Property ProfilTyp() As clsProfil.ProfilTyp
        Get
            If Me.Profil IsNot Nothing Then
                Return Me.Profil.Typ
            Else
                ' Without a profile the feature is treated as ptAnforderung, which makes
                ' manuellgeaendert compare against MaxWert.
                Return clsProfil.ProfilTyp.ptAnforderung
            End If

        End Get
    End Property

    ''' <summary>
    ''' Gives "A", "F" or "V" for the three profile types.
    ''' </summary>
    Public ReadOnly Property ProfilTypChar() As Char
        Get
            If Me.Profil IsNot Nothing Then
                Select Case Me.Profil.Typ
                    Case clsProfil.ProfilTyp.ptAnforderung
                        Return CChar("A")
                    Case clsProfil.ProfilTyp.ptFaehigkeit
                        Return CChar("F")
                    Case clsProfil.ProfilTyp.ptVergleich
                        Return CChar("V")
                End Select
            Else
                Return CChar(String.Empty)
            End If
        End Get
    End Property

    Public Property DetailListe() As clsLMerkmale
        Get
            Return _DetailListe
        End Get
        Set(ByVal Value As clsLMerkmale)
            _DetailListe = Value
        End Set
    End Property

    Public Property Profil() As clsProfil
        Get
            Return Me.Besitzer
        End Get
        Set(ByVal Value As clsProfil)
            Me.Besitzer = Value
        End Set
    End Property

    Public Sub New(ByVal aBesitzer As clsProfil, ByVal aVaterMerkmal As clsMerkmal)
        MyBase.New()
        ' _Wert is set to NullWert again after the base constructor. Beschriftung starts as an
        ' empty String array, which clsMerkmalJN replaces with its two labels.
        Me._Wert = Me.NullWert
        Me.DetailListe = New clsLMerkmale
        Me.Besitzer = aBesitzer
        Me.DetailListe = New clsLMerkmale
        Me.VaterMerkmal = aVaterMerkmal

        'Misc
        Me.Beschriftung = Array.CreateInstance(GetType(String), 0)

    End Sub

    ''' <summary>
    ''' Pushes this detail's value into its parent when both have the same numeric or yes/no type.
    ''' An unset parent takes the value directly; a set parent only moves toward the extreme that
    ''' its profile type keeps.
    ''' </summary>
    Private Sub pruefenVaterWert()
        'VaterMerkmale aktualisieren
        ' wenn übergeordneter Wert noch nicht belegt war, dann wird der Detailwert übernommen
        Dim zWert As Integer

        ' Nur durchführen, wenn das Merkmal einen Wert hat
        If Not Me.Gesetzt Then Exit Sub
        ' A detail with a value contradicts a "K" parent, so the parent becomes undecided. This
        ' runs before the type check, so parents of another type are switched too.
        If Me.VaterMerkmal.BModus = clsMerkmal.keineBeurteilung Then Me.VaterMerkmal.BModus = clsMerkmal.unentschiedeneBeurteilung


        If Me.VaterMerkmal.Typ <> Me.Typ Then Exit Sub

        Select Case Me.Typ
            Case MerkmalTyp.mtMerkmalNr, MerkmalTyp.mtMerkmalJN
                zWert = CType(Me.Wert, Integer)
                If Not Me.VaterMerkmal.Gesetzt Then
                    Me.VaterMerkmal.Wert = zWert
                Else

                    ' Example in ptAnforderung: parent 3 with detail 4 gives 4, while detail 2
                    ' leaves 3. In ptFaehigkeit, parent 3 with detail 2 gives 2. Other profile
                    ' types never overwrite a parent that already has a value.
                    Select Case Profil.Typ
                        Case clsProfil.ProfilTyp.ptAnforderung
                            If (CType(Me.VaterMerkmal.Wert, Integer) >= zWert) Then Exit Sub
                        Case clsProfil.ProfilTyp.ptFaehigkeit
                            If (CType(Me.VaterMerkmal.Wert, Integer) <= zWert) Then Exit Sub
                        Case Else
                            Exit Sub
                    End Select
                    ' Goes through the parent's Wert setter, so the parent's write check and its
                    ' own upward propagation both run.
                    Me.VaterMerkmal.Wert = zWert
                End If

                Exit Sub
        End Select

    End Sub
    ''' <summary>
    ''' Folds every set detail of the same type into this value. If this one is unset, it takes the
    ''' first such detail, then keeps the largest in ptAnforderung or the smallest in ptFaehigkeit.
    ''' For example, ptAnforderung with 2 and details 4 and 1 ends at 4. Writing _Wert directly
    ''' avoids setter recursion, and text details are skipped.
    ''' </summary>
    Private Sub pruefenKinderWert()
        Dim aMerkmal As clsMerkmal
        Dim zWert As Integer

        'Kinder prüfen
        For Each aMerkmal In Me.DetailListe.GetValueList
            If (Me.Typ = aMerkmal.Typ) And aMerkmal.Gesetzt Then
                Select Case Me.Typ
                    Case MerkmalTyp.mtMerkmalNr, MerkmalTyp.mtMerkmalJN
                        zWert = CType(aMerkmal.Wert, Integer)
                        If Not Me.Gesetzt Then
                            Me._Wert = zWert
                            Me.State = ObjectState.osModified
                        Else
                            Select Case Profil.Typ
                                Case clsProfil.ProfilTyp.ptAnforderung
                                    'Wenn Wert nicht hochgesetzt werden muss, dann einfach weiter
                                    If CType(Me._Wert, Integer) >= zWert Then Continue For
                                Case clsProfil.ProfilTyp.ptFaehigkeit
                                    If CType(Me.Wert, Integer) <= zWert Then Continue For
                                Case Else
                                    Continue For
                            End Select
                            Me._Wert = zWert
                            Me.State = ObjectState.osModified
                        End If
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Acts only when this feature is "K". Each detail is set to "K" through its own setter, which
    ''' cascades to its details and clears their values all the way down.
    ''' </summary>
    Private Sub pruefenKinderWertBeiBM()
        Dim aMerkmal As clsMerkmal

        If Me.BModus = clsMerkmal.keineBeurteilung Then
            For Each aMerkmal In Me.DetailListe.GetValueList
                aMerkmal.BModus = clsMerkmal.keineBeurteilung
                aMerkmal.Wert = aMerkmal.NullWert
            Next
        End If
    End Sub

    ''' <summary>
    ''' A detail may not keep a rating while its parent is "K". In that case its value is cleared
    ''' and its mode forced back to "K", and the nested BModus call passes that on to its own
    ''' details.
    ''' </summary>
    Private Sub pruefenVaterWertBeiBM()
        If IsNothing(Me.VaterMerkmal) Then Exit Sub
        If Not Me.BModus = clsMerkmal.keineBeurteilung And Me.VaterMerkmal.BModus = clsMerkmal.keineBeurteilung Then
            Me.Wert = Me.NullWert
            Me.BModus = clsMerkmal.keineBeurteilung
        End If
    End Sub

End Class
''' <summary>
''' Yes/no feature: 0 and 1 match the labels "N" and "J" at those indices of Beschriftung, and -100
''' marks it unset.
''' </summary>
Public Class clsMerkmalJN
    Inherits clsMerkmal


    Public Overrides ReadOnly Property Typ() As clsMerkmal.MerkmalTyp
        Get

            Return MerkmalTyp.mtMerkmalJN

        End Get
    End Property
    Public Overrides ReadOnly Property NullWert() As Object
        Get
            Return -100
        End Get
    End Property

    ''' <summary>
    ''' Typed view over the base Wert. Calls made through a clsMerkmal reference still reach the
    ''' Object version.
    ''' </summary>
    Public Shadows Property Wert() As Integer
        Get
            Return CType(MyBase.Wert, Integer)
        End Get
        Set(ByVal Value As Integer)
            MyBase.Wert = Value
        End Set
    End Property
    ''' <summary>
    ''' True when the value differs from the detail list's MaxWert for this type (ptAnforderung) or
    ''' its MinWert (other profile types). With no detail list the feature always counts as changed
    ''' by hand.
    ''' </summary>
    Public Overrides Function manuellgeaendert() As Boolean
        If Not (Me.DetailListe Is Nothing) Then
            If Me.ProfilTyp = clsProfil.ProfilTyp.ptAnforderung Then
                Return (Me.Wert <> Me.DetailListe.MaxWert(Me.Typ))
            Else
                Return (Me.Wert <> Me.DetailListe.MinWert(Me.Typ))
            End If
        Else
            Return True
        End If
    End Function
    Public Sub New(ByVal aBesitzer As clsProfil, ByVal aVaterMerkmal As clsMerkmal)
        MyBase.New(aBesitzer, aVaterMerkmal)
        Me.Beschriftung = "N:J".Split(":".ToCharArray)
    End Sub

End Class
''' <summary>
''' Numeric feature whose Min and Max bound its scale; the Melba overloads report a fixed scale
''' instead.
''' </summary>
Public Class clsMerkmalNr
    Inherits clsMerkmal

    Private _Min As Integer ' Untere Bereichsgrenze des Merkmals
    Private _Max As Integer ' Obere Bereichsgrenze des Merkmals

    Public Overrides ReadOnly Property Typ() As clsMerkmal.MerkmalTyp
        Get
            Return MerkmalTyp.mtMerkmalNr
        End Get
    End Property
    Public Overrides ReadOnly Property NullWert() As Object
        Get
            Return -100
        End Get
    End Property
    Public Property Min() As Integer
        Get
            Return _Min
        End Get
        Set(ByVal Value As Integer)
            _Min = Value
        End Set
    End Property
    Public Property Max() As Integer
        Get
            Return _Max
        End Get
        Set(ByVal Value As Integer)
            _Max = Value
        End Set
    End Property


    ''' <summary>
    ''' Melba scale maximum: 3 for IDs 17, 22, 23, 24 and 63, and 5 for every other ID. The Melba
    ''' minimum is always 1.
    ''' </summary>
    Public ReadOnly Property Max(ByVal Melba As Boolean) As Integer
        Get
            If Melba Then
                Select Case Me.ID
                    Case 17, 22, 23, 24, 63
                        Return 3
                    Case Else
                        Return 5
                End Select
            Else
                Return Me.Max
            End If
        End Get
    End Property

    Public ReadOnly Property Min(ByVal Melba As Boolean) As Integer
        Get
            If Melba Then
                Return 1
            Else
                Return Me.Min
            End If
        End Get
    End Property

    Public Shadows Property Wert() As Integer
        Get
            Return CInt(MyBase.Wert)
        End Get
        Set(ByVal Value As Integer)
            MyBase.Wert = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps stored values onto the Melba scale. For the five short-scale IDs, 0 and 1 become 1, 2
    ''' stays, and 3 to 5 become 3 (4 gives 3). For ID 30 only 0 becomes 1. Other values, and every
    ''' value when Melba is False, are returned unchanged.
    ''' </summary>
    Public Shadows ReadOnly Property Wert(ByVal Melba As Boolean) As Integer
        Get
            'Für Melba gilt folgendes:
            'Bei den Professionen kommt die 0 vor, bei n.b. gibt es keine 6 (ist in dem Bereich so geregelt)
            Dim aWert As Integer = CInt(MyBase.Wert)
            If Melba Then
                Select Case Me.ID
                    Case 17, 22, 23, 24, 63
                        Select Case CInt(aWert)
                            Case 0, 1
                                aWert = 1
                            Case 2
                            Case 3, 4, 5
                                aWert = 3
                        End Select
                    Case 30 '30= Rückschluss
                        Select Case aWert
                            Case 0, 1
                                aWert = 1
                        End Select
                End Select
            End If

            Return aWert
        End Get
    End Property

    ''' <summary>
    ''' Same test as in clsMerkmalJN: the value is compared with the detail list's MaxWert or
    ''' MinWert, depending on the profile type.
    ''' </summary>
    Public Overrides Function manuellgeaendert() As Boolean
        If Not (Me.DetailListe Is Nothing) Then
            If Me.ProfilTyp = clsProfil.ProfilTyp.ptAnforderung Then
                Return (Me.Wert <> Me.DetailListe.MaxWert(Me.Typ))
            Else
                Return (Me.Wert <> Me.DetailListe.MinWert(Me.Typ))
            End If
        Else
            Return True
        End If
    End Function
    Public Sub New(ByVal aBesitzer As clsProfil, ByVal aVaterMerkmal As clsMerkmal)
        MyBase.New(aBesitzer, aVaterMerkmal)
    End Sub

End Class
''' <summary>
''' Text feature whose unset value is the empty string. Parent and detail propagation skip it,
''' because those only handle numeric and yes/no types.
''' </summary>
Public Class clsMerkmalTxt
    Inherits clsMerkmal
    Public Overrides ReadOnly Property Typ() As clsMerkmal.MerkmalTyp

        Get
            Return MerkmalTyp.mtMerkmalTxt

        End Get

    End Property
    Public Overrides ReadOnly Property NullWert() As Object
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Always True, so a text feature always counts as changed by hand.
    ''' </summary>
    Public Overrides Function manuellgeaendert() As Boolean
        Return True
    End Function
    Public Sub New(ByVal aBesitzer As clsProfil, ByVal aVaterMerkmal As clsMerkmal)
        MyBase.New(aBesitzer, aVaterMerkmal)

    End Sub
End Class
End Namespace
