' Builds the comparison of two yes/no features taken from the left and right profiles of a
' clsVergleich. The main constructor sets the value to left minus right, with the sign flipped for
' two comparison types, copies identity and layout data from the left feature, merges both remarks
' and records each side as a prefixed "J" or "N" text. When both sides have details, it builds
' paired comparison details and may replace the value with the detail list's aggregate. getLWert
' and getRWert parse the side texts back to 0 or 1, and manuellgeaendert uses them to tell whether
' the value still equals the plain difference.
Imports nornetia.Profile
Namespace Merkmale
Public Class clsVMerkmalJN
    Inherits clsMerkmalJN


    Public Overrides ReadOnly Property Typ() As clsMerkmal.MerkmalTyp

        Get
            Return MerkmalTyp.mtVMerkmalJN

        End Get

    End Property
    ''' <summary>
    ''' Side texts of the form lPref + ":" + "J" or "N" (and rPref for the right side), written only
    ''' when the comparison has a value.
    ''' </summary>
    Private _LWert As String
    Private _RWert As String

    Private _BemerkungPV As String

    Public Property LWert() As String
        Get
            Return _LWert
        End Get
        Set(ByVal Value As String)
            _LWert = Value
        End Set
    End Property
    Public Property RWert() As String
        Get
            Return _RWert
        End Get
        Set(ByVal Value As String)
            _RWert = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the letter after the first colon: "N" gives 0 and anything else gives 1, so "X: J"
    ''' gives 1. An empty text, or one without a colon, gives NullWert.
    ''' </summary>
    Public Function getLWert() As Integer
        Dim aInteger As Integer
        Dim aZahl As Object

        If Me.LWert = "" Then
            Return Me.NullWert
        End If

        aInteger = Me.LWert.IndexOf(":")
        If aInteger > -1 Then
            aZahl = IIf(Me.LWert.Substring(aInteger + 1).Trim = "N", 0, 1)
        Else : aZahl = Me.NullWert
        End If
        Return CInt(aZahl)
    End Function
    ''' <summary>
    ''' Same parsing as getLWert, applied to the right side text.
    ''' </summary>
    Public Function getRWert() As Integer

        Dim aInteger As Integer
        Dim aZahl As Object

        If Me.RWert = "" Then Return Me.NullWert

        aInteger = Me.RWert.IndexOf(":")
        If aInteger > -1 Then
            aZahl = IIf(Me.RWert.Substring(aInteger + 1).Trim = "N", 0, 1)
        Else : aZahl = Me.NullWert
        End If
        Return CInt(aZahl)
    End Function

    Public Property BemerkungPV() As String
        Get
            Return _BemerkungPV
        End Get
        Set(ByVal Value As String)
            'Prüfen, ob der Benutzer das Recht hatte, den Wert zu verändern
            If Not (Me.Besitzer.RechtSchreiben Or Me.State = ObjectState.osLoad) Then Exit Property
            If _BemerkungPV <> Value Then
                Me.State = ObjectState.osModified
            End If
            _BemerkungPV = Value
        End Set
    End Property
    ''' <summary>
    ''' Every assignment here goes through setters guarded by RechtSchreiben or osLoad, so the
    ''' comparison profile must allow writing for these values to stick.
    ''' </summary>
    Public Sub New(ByVal Vergleich As clsVergleich, ByVal aVaterMerkmal As clsMerkmal, _
                    ByVal M1 As clsMerkmalJN, _
                    ByVal M2 As clsMerkmalJN, _
                    ByVal modus As clsVergleich.pvModus)

        Me.New(Vergleich, aVaterMerkmal)
        ' Both sides need a value. Left J (1) and right N (0) gives 1, or -1 for pvtA_FFmin and
        ' pvtAA_Fmin; if either side is unset, the feature stays unset.
        If M1.Gesetzt And M2.Gesetzt Then
            Me.Wert = M1.Wert - M2.Wert
            Select Case Vergleich.profilVergleichTyp
                Case clsVergleich.pvTyp.pvtA_FFmin, clsVergleich.pvTyp.pvtAA_Fmin
                    Me.Wert *= -1
            End Select
        Else
            'DETAILS PASSEN NICHT IN VERGLEICH (zT Werte mit (g) in AnforderungsProfil, aber ohne garantie in Vergleichsprofil 
            Me.Wert = Me.NullWert
        End If
        Me.MID = M1.MID
        Me.Beschriftung = M1.Beschriftung
        Me.Bogen = M1.Bogen
        Me.BogenLfdnr = M1.BogenLfdnr
        Me.Gruppe = M1.Gruppe
        Me.Merkmalname = M1.Merkmalname
        Me.BModus = ""
        ' Each side's remark is prefixed with that side's lPref or rPref and a colon; the two are
        ' separated by a line break.
        If M1.Bemerkung <> "" Or M2.Bemerkung <> "" Then
            Me.Bemerkung = Vergleich.lPref & ":"
            Me.Bemerkung &= M1.Bemerkung
            Me.Bemerkung &= "  " & vbNewLine
            Me.Bemerkung &= Vergleich.rPref & ":"
            Me.Bemerkung &= M2.Bemerkung
        Else : Me.Bemerkung = ""
        End If


        'Nur im Falle gesetzter Hauptwerte LWert und RWert einsetzen
        'Sonst gibt es Ärger mit dem Screen.
        Me.BemerkungPV = ""

        ' Written only when the difference exists, which means both sides are set and each gets
        ' its "J" or "N".
        If Me.Gesetzt Then
            Me.LWert = Vergleich.lPref & ":"
            If M1.Gesetzt Then Me.LWert &= IIf(M1.Wert = 0, "N", "J")
            Me.RWert = Vergleich.rPref & ":"
            If M2.Gesetzt Then Me.RWert &= IIf(M2.Wert = 0, "N", "J")
        End If


        'weitergehen, wenn L- und R-Profil Details besitzen

        '11.01.2007
        If M1.DetailListe.Count <> 0 And M2.DetailListe.Count <> 0 Then
            ' Details are paired by MID: each left detail is looked up in the right list and
            ' turned into a comparison feature of the matching kind, with this feature as parent.
            Me.DetailListe = New clsLMerkmale

            For Each T1 As clsMerkmal In M1.DetailListe.GetValueList
                Dim T2 As clsMerkmal = M2.DetailListe(T1.MID)

                Dim MNr As clsMerkmalNr
                Dim MTxt As clsMerkmalTxt
                Dim MJN As clsMerkmalJN
                Select Case T1.Typ
                    Case MerkmalTyp.mtMerkmalNr
                        MNr = New clsVMerkmalNr(Vergleich, Me, CType(T1, clsMerkmalNr), CType(T2, clsMerkmalNr), modus)
                        Me.DetailListe.Add(MNr.MID, MNr)
                    Case MerkmalTyp.mtMerkmalTxt
                        MTxt = New clsVMerkmalTxt(Vergleich, Me, CType(T1, clsMerkmalTxt), CType(T2, clsMerkmalTxt), modus)
                        Me.DetailListe.Add(MTxt.MID, MTxt)

                    Case MerkmalTyp.mtMerkmalJN
                        MJN = New clsVMerkmalJN(Vergleich, Me, CType(T1, clsMerkmalJN), CType(T2, clsMerkmalJN), modus)
                        Me.DetailListe.Add(MJN.MID, MJN)
                End Select

            Next
            '11.01.2007


            'Ist ein Merkmal bei einem der beiden Profile von Hand eingesetzt worden, kann nicht automatisch eine Beurteilung
            'eigefügt werden, weil die Kriterien für UV nicht gegeben sind.
            If Not (M1.DetailListe.keineWerte Or M2.DetailListe.keineWerte) Then
                If Not (M1.manuellgeaendert Or M2.manuellgeaendert) Then
                    If Not Me.DetailListe.keineWerte Then
                        ' The aggregate for this modus overwrites the plain difference;
                        ' manuellgeaendert later sees this as a mismatch with getLWert minus
                        ' getRWert.
                        Me.Wert = Me.DetailListe.Wert(modus, Me.Typ)
                    End If
                End If
            End If

        End If

    End Sub
    Public Sub New(ByVal aBesitzer As clsVergleich, ByVal aVaterMerkmal As clsMerkmal)
        MyBase.New(aBesitzer, aVaterMerkmal)
    End Sub

    ''' <summary>
    ''' Reports a change only when a detail list exists and LWert is filled. For example, left J and
    ''' right N under pvtA_FFmin gives -1, so any other value counts as changed. The owner must be a
    ''' clsVergleich because of the cast.
    ''' </summary>
    Public Overrides Function manuellgeaendert() As Boolean
        Dim aChanged As Boolean = False
        If Not Me.DetailListe Is Nothing Then
            If Trim(Me.LWert).Length <> 0 Then
                With CType(Me.Profil, clsVergleich)
                    Select Case .profilVergleichTyp
                        Case clsVergleich.pvTyp.pvtA_FFmin, clsVergleich.pvTyp.pvtAA_Fmin
                            aChanged = (Me.getLWert - Me.getRWert) * -1 <> Me.Wert
                        Case Else
                            aChanged = Me.getLWert - Me.getRWert <> Me.Wert
                    End Select
                End With
            End If
        End If
        Return aChanged
    End Function
End Class
End Namespace
