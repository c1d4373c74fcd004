' Builds comparison characteristics from a pair of existing characteristics inside one comparison,
' one class for numbers and one for text. The pair constructor chains to the plain constructor
' first. It copies the descriptive fields from the first characteristic and merges both remarks
' under the comparison's left and right prefixes. It also stores the two raw values as prefixed
' strings in LWert and RWert. It then recurses into detail entries matched by MID, so the result
' mirrors the whole characteristic tree. For numbers, Wert starts as the difference of the two
' values and can be replaced by an aggregate of the compared details; manuellgeaendert reparses
' LWert and RWert to spot a Wert that no longer matches that difference.
Imports nornetia.Profile


Namespace Merkmale

    ''' <summary>
    ''' Numeric comparison characteristic. Its Wert holds the difference between left and right,
    ''' while LWert and RWert keep the original numbers for display and for manuellgeaendert.
    ''' </summary>
    Public Class clsVMerkmalNr

        Inherits clsMerkmalNr


        Public Overrides ReadOnly Property Typ() As clsMerkmal.MerkmalTyp
            Get
                Return clsMerkmal.MerkmalTyp.mtVMerkmalNr
            End Get

        End Property

        Private _LWert As String
        ''' <summary>
        ''' Holds the left prefix, a colon and the left number, e.g. lPref "L" and value 7 give
        ''' "L:7". Only the pair constructor fills it, and only when this characteristic is set.
        ''' </summary>
        Public Property LWert() As String
            Get
                Return _LWert
            End Get
            Set(ByVal Value As String)
                _LWert = Value
            End Set
        End Property

        Private _RWert As String
        Public Property RWert() As String
            Get
                Return _RWert
            End Get
            Set(ByVal Value As String)
                _RWert = Value
            End Set
        End Property


        ''' <summary>
        ''' Takes the text after the first colon of LWert, trims it and converts it with CType, so
        ''' "L: 7" gives 7. An empty LWert, or one without a colon, yields NullWert instead.
        ''' </summary>
        Public Function getLWert() As Integer
            Dim locDPPos As Integer
            Dim locWert As Object
            If LWert = "" Then
                locWert = NullWert
            Else
                locDPPos = LWert.IndexOf(":")
                If locDPPos > -1 Then
                    locWert = LWert.Substring(locDPPos + 1).Trim()
                Else
                    locWert = NullWert
                End If
            End If
            Return CType(locWert, Integer)
        End Function
        ''' <summary>
        ''' Same parsing as getLWert, applied to RWert.
        ''' </summary>
        Public Function getRWert() As Integer
            Dim locDPPos As Integer
            Dim locWert As Object
            If RWert = "" Then
                locWert = NullWert
            Else
                locDPPos = RWert.IndexOf(":")
                If locDPPos > -1 Then
                    locWert = RWert.Substring(locDPPos + 1).Trim()
                Else
                    locWert = NullWert
                End If
            End If
            Return CType(locWert, Integer)
        End Function


        Private _BemerkungPV As String
        ''' <summary>
        ''' Remark on the comparison itself, kept apart from the merged Bemerkung of the two
        ''' sources.
        ''' </summary>
        Public Property BemerkungPV() As String
            Get
                Return _BemerkungPV
            End Get
            Set(ByVal Value As String)
                ' Writes are dropped silently unless the owner has write rights or the object is
                ' still in osLoad state. An allowed write that changes the value marks the object
                ' osModified.
                If Not (Besitzer.RechtSchreiben Or Me.State = clsBaseDbObject.ObjectState.osLoad) Then Exit Property

                If _BemerkungPV <> Value Then
                    State = clsBaseDbObject.ObjectState.osModified
                End If
                _BemerkungPV = Value
            End Set
        End Property

        ''' <summary>
        ''' Compares M1 (left) with M2 (right) inside Vergleich. Here modus is only passed on to
        ''' nested details and to the detail aggregation.
        ''' </summary>
        Sub New(ByVal Vergleich As nornetia.Profile.clsVergleich, ByVal aVaterMerkmal As clsMerkmal, ByVal M1 As clsMerkmalNr, ByVal M2 As clsMerkmalNr, ByVal modus As clsVergleich.pvModus)
            Me.New(Vergleich, aVaterMerkmal)
            Dim locM As clsMerkmal
            Dim locM2 As clsMerkmal
            If M1.Gesetzt And M2.Gesetzt Then
                ' Example: M1.Wert 10 and M2.Wert 4 give 6, and for pvtAA_Fmin and pvtA_FFmin the
                ' sign flips to -6. If either side is unset, Wert becomes NullWert.
                Wert = M1.Wert - M2.Wert
                Select Case Vergleich.profilVergleichTyp
                    Case clsVergleich.pvTyp.pvtAA_Fmin, clsVergleich.pvTyp.pvtA_FFmin
                        Wert = Wert * -1
                End Select
            Else
                Wert = NullWert
            End If

            ' Identity, sheet position, group, name, limits and label all come from the left
            ' characteristic; M2 only contributes its value, remark and details.
            MID = M1.MID
            Bogen = M1.Bogen
            BogenLfdnr = M1.BogenLfdnr
            Gruppe = M1.Gruppe
            Merkmalname = M1.Merkmalname
            BModus = ""

            Dim locBemerkung As String
            ' The merged remark always shows both sides on two lines, each under its prefix, even
            ' when only one side has a remark. With no remark on either side it stays empty.
            If M1.Bemerkung <> "" Or M2.Bemerkung <> "" Then
                locBemerkung = Vergleich.lPref & ":"
                locBemerkung &= M1.Bemerkung
                locBemerkung &= " " & vbNewLine
                locBemerkung &= Vergleich.rPref & ":"
                locBemerkung &= M2.Bemerkung
            Else
                locBemerkung = ""
            End If
            Bemerkung = locBemerkung

            Min = M1.Min
            Max = M1.Max
            Beschriftung = M1.Beschriftung
            BemerkungPV = ""

            ' The prefixed raw values are recorded only while this characteristic counts as set.
            ' An unset side still gets its prefix and colon but no number.
            If Gesetzt Then
                LWert = Vergleich.lPref & ":"
                If M1.Gesetzt Then LWert &= M1.Wert.ToString
                RWert = Vergleich.rPref & ":"
                If M2.Gesetzt Then RWert &= M2.Wert.ToString
            End If

            ' Details are compared only when both sides have some. Each left detail is paired with
            ' the right detail of the same MID and becomes a nested comparison of the matching
            ' class, with this object as parent. Detail types other than mtMerkmalNr, mtMerkmalTxt
            ' and mtMerkmalJN are skipped.
            If M1.DetailListe.Count <> 0 And M2.DetailListe.Count <> 0 Then
                DetailListe = New clsLMerkmale
                For Each locM In M1.DetailListe.GetValueList
                    locM2 = M2.DetailListe(locM.MID)

                    Select Case locM.Typ
                        Case MerkmalTyp.mtMerkmalNr
                            Dim locMNr As New nornetia.Merkmale.clsVMerkmalNr(Vergleich, Me, locM, locM2, modus)
                            DetailListe.Add(locMNr.MID, locMNr)
                        Case MerkmalTyp.mtMerkmalTxt
                            Dim locTxt As New nornetia.Merkmale.clsVMerkmalTxt(Vergleich, Me, locM, locM2, modus)
                            DetailListe.Add(locTxt.MID, locTxt)
                        Case MerkmalTyp.mtMerkmalJN
                            Dim locJN As New nornetia.Merkmale.clsVMerkmalJN(Vergleich, Me, locM, locM2, modus)
                            DetailListe.Add(locJN.MID, locJN)
                    End Select
                Next


                ' The difference from above is replaced by the details' aggregate only when three
                ' things hold: both source detail lists hold values, neither source was edited by
                ' hand, and the new list holds values too. This step has to follow the loop,
                ' because it reads the list the loop builds.
                If Not (M1.DetailListe.keineWerte Or M2.DetailListe.keineWerte) Then
                    If Not (M1.manuellgeaendert Or M2.manuellgeaendert) Then
                        If Not DetailListe.keineWerte Then
                            Wert = DetailListe.Wert(modus, Typ)
                        End If
                    End If
                End If
            End If

        End Sub

        Sub New(ByVal aBesitzer As nornetia.Profile.clsVergleich, ByVal aVaterMerkmal As clsMerkmal)
            MyBase.New(aBesitzer, aVaterMerkmal)

        End Sub


        ''' <summary>
        ''' Returns True for a hand-edited value: a detail list exists, LWert is not blank, and Wert
        ''' differs from the difference recomputed from LWert and RWert, with the same sign flip as
        ''' the constructor. Example: "L:7" and "R:3" give 4, so a Wert of 4 returns False and an
        ''' aggregated Wert of 5 returns True. Without details it returns False.
        ''' </summary>
        Public Overrides Function manuellgeaendert() As Boolean
            Dim locRueckgabe As Boolean = False
            If DetailListe IsNot Nothing Then
                If Trim(LWert).Length <> 0 Then
                    Select Case CType(Profil, clsVergleich).profilVergleichTyp
                        Case clsVergleich.pvTyp.pvtAA_Fmin, clsVergleich.pvTyp.pvtA_FFmin
                            locRueckgabe = (((getLWert() - getRWert()) * -1) = Wert) = False
                        Case Else
                            locRueckgabe = (getLWert() - getRWert()) = Wert = False
                    End Select
                End If
            End If
            Return locRueckgabe
        End Function

    End Class

    ''' <summary>
    ''' Text comparison characteristic. Its Wert shows both texts stacked under their prefixes, and
    ''' unlike the numeric class it never takes an aggregate from its details.
    ''' </summary>
    Public Class clsVMerkmalTxt


        Inherits clsMerkmalTxt


        Public Overrides ReadOnly Property Typ() As clsMerkmal.MerkmalTyp
            Get
                Return clsMerkmal.MerkmalTyp.mtVMerkmalTxt
            End Get

        End Property

        Private _LWert As String
        Public Property LWert() As String
            Get
                Return _LWert
            End Get
            Set(ByVal Value As String)
                _LWert = Value
            End Set
        End Property

        Private _RWert As String
        Public Property RWert() As String
            Get
                Return _RWert
            End Get
            Set(ByVal Value As String)
                _RWert = Value
            End Set
        End Property

        Private _BemerkungPV As String
        Public Property BemerkungPV() As String
            Get
                Return _BemerkungPV
            End Get
            Set(ByVal Value As String)
                If Not (Besitzer.RechtSchreiben Or Me.State = clsBaseDbObject.ObjectState.osLoad) Then Exit Property

                If _BemerkungPV <> Value Then
                    State = clsBaseDbObject.ObjectState.osModified
                End If
                _BemerkungPV = Value
            End Set
        End Property

        ''' <summary>
        ''' Mirrors the numeric pair constructor, but Wert is text. With both sides set it is the
        ''' left prefix, a colon and the left text, a line break, then the same for the right side;
        ''' otherwise Wert is empty.
        ''' </summary>
        Sub New(ByVal Vergleich As nornetia.Profile.clsVergleich, ByVal aVaterMerkmal As clsMerkmal, ByVal m1 As clsMerkmalTxt, ByVal m2 As clsMerkmalTxt, ByVal modus As clsVergleich.pvModus)
            Me.New(Vergleich, aVaterMerkmal)
            Dim locM As clsMerkmal
            Dim locM2 As clsMerkmal
            Dim locText As String
            If m1.Gesetzt And m2.Gesetzt Then
                locText = Vergleich.lPref & ":" & m1.Wert.ToString
                locText &= vbNewLine
                locText &= Vergleich.rPref & ":" & m2.Wert.ToString
            Else
                locText = ""
            End If
            Wert = locText
            MID = m1.MID
            Beschriftung = m1.Beschriftung
            Bogen = m1.Bogen
            BogenLfdnr = m1.BogenLfdnr
            Gruppe = m1.Gruppe
            Merkmalname = m1.Merkmalname
            ' Uses two spaces before the line break, where the numeric class uses one.
            If m1.Bemerkung <> "" Or m2.Bemerkung <> "" Then
                locText = Vergleich.lPref & ":"
                locText &= m1.Bemerkung
                locText &= "  " & vbNewLine
                locText &= Vergleich.rPref & ":"
                locText &= m2.Bemerkung
            Else
                locText = ""
            End If
            Bemerkung = locText
            BemerkungPV = ""

            If Gesetzt Then
                LWert = Vergleich.lPref & ":"
                If m1.Gesetzt Then lWert &= m1.Wert.ToString()
                RWert = Vergleich.rPref & ":"
                If m2.Gesetzt Then rWert &= m2.Wert.ToString()
            End If

            ' Nested details are built as in the numeric class, and the stacked text in Wert is
            ' left unchanged.
            If m1.DetailListe.Count <> 0 And m2.DetailListe.Count <> 0 Then
                DetailListe = New clsLMerkmale
                For Each locM In m1.DetailListe.GetValueList
                    locM2 = m2.DetailListe(locM.MID)

                    Select Case locM.Typ
                        Case MerkmalTyp.mtMerkmalNr
                            Dim locMNr As New nornetia.Merkmale.clsVMerkmalNr(Vergleich, Me, locM, locM2, modus)
                            DetailListe.Add(locMNr.MID, locMNr)
                        Case MerkmalTyp.mtMerkmalTxt
                            Dim locTxt As New nornetia.Merkmale.clsVMerkmalTxt(Vergleich, Me, locM, locM2, modus)
                            DetailListe.Add(locTxt.MID, locTxt)
                        Case MerkmalTyp.mtMerkmalJN
                            Dim locJN As New nornetia.Merkmale.clsVMerkmalJN(Vergleich, Me, locM, locM2, modus)
                            DetailListe.Add(locJN.MID, locJN)
                    End Select
                Next
            End If

        End Sub

        Sub New(ByVal aBesitzer As nornetia.Profile.clsVergleich, ByVal aVaterMerkmal As clsMerkmal)
            MyBase.New(aBesitzer, aVaterMerkmal)

        End Sub

    End Class

End Namespace
