' Holds a keyed list of clsMerkmal traits, and each trait can carry its own nested clsLMerkmale in
' DetailListe, so the list forms a tree. getBogen walks that tree to pick out the traits of one
' sheet, keyed by sheet position. getAlleMerkmale flattens two levels, keyed by MID, and getDT
' flattens the whole tree into DataTable rows through the recursive getM. The Min/Max, anzahl and
' Bemerkung helpers look only at this level unless they step into DetailListe themselves, while
' setState and flagsSetzen push one value down through every level. The Min and Max aggregates
' start from 1000 or -1000 and return that start value when no trait matches.
Option Strict On
Option Explicit On 
Imports nornetia.Hilfsklassen
Imports nornetia.Profile

Namespace Merkmale
	Public Class clsLMerkmale
        Inherits clsLBaseDBObject

        Public Translated As Boolean = False
		
		''' <summary>
		''' Sheet identifiers; bogenIdToString and stringToBogenId map them to and from the codes AP
		''' and DA1 to DA4.
		''' </summary>
		Public Enum BogenId
			biHaupt
			biDetail1
			biDetail2
			biDetail3
			biDetail4
		End Enum

		''' <summary>
		''' Any value other than the four detail sheets, including biHaupt, yields "AP".
		''' </summary>
		Public Shared Function bogenIdToString(ByVal BG As BogenId) As String
			Select Case BG
				Case BogenId.biDetail1
					Return "DA1"
				Case BogenId.biDetail2
					Return "DA2"
				Case BogenId.biDetail3
					Return "DA3"
				Case BogenId.biDetail4
					Return "DA4"
				Case Else
					Return "AP"
			End Select
		End Function

		''' <summary>
		''' Inverse of bogenIdToString. Matching is by exact code, so an unknown code such as "XY"
		''' falls back to biHaupt, the same result as "AP".
		''' </summary>
		Public Shared Function stringToBogenId(ByVal BG As String) As BogenId
			Select Case BG
				Case "DA1"
					Return BogenId.biDetail1
				Case "DA2"
					Return BogenId.biDetail2
				Case "DA3"
					Return BogenId.biDetail3
				Case "DA4"
					Return BogenId.biDetail4
				Case Else
					Return BogenId.biHaupt
			End Select
		End Function

		''' <summary>
		''' Builds a new list from the whole tree below this list, starting at Me. The result is
		''' keyed by sheet position rather than by MID.
		''' </summary>
		Public Function getBogen(ByVal BG As BogenId, ByVal AModus As clsBogenGenerator.AnzeigeModus) As clsLMerkmale
			Dim LM As New clsLMerkmale
			getBogen(BG, AModus, Me, LM)
			Return LM
		End Function

		'selektiert alle Merkmale(nur qualifizierte Datensätze), die zu der angegebenen Bogen id gehören
		Private Sub getBogen(ByVal BG As BogenId, ByVal AModus As clsBogenGenerator.AnzeigeModus, ByVal SrcML As clsLMerkmale, ByVal DstML As clsLMerkmale)
			Dim key As Integer
			For Each Merkmal As clsMerkmal In SrcML.GetValueList
				' The key is the trait's position on the sheet (BogenLfdnr), in Melba mode its Melba
				' position. Only traits whose key is above zero are copied, but recursion
				' into the details happens for every trait.
				key = Merkmal.BogenLfdnr(AModus = clsBogenGenerator.AnzeigeModus.amMelba)
				If Merkmal.Bogen = BG And key > 0 Then
					DstML.add(key, Merkmal)
				End If
				' Recursion runs even for traits on other sheets. A detail trait therefore lands
				' in DstML when its own Bogen matches, whatever sheet its parent belongs to.
				getBogen(BG, AModus, Merkmal.DetailListe, DstML)
			Next
		End Sub

        Private _Bogen As BogenId = BogenId.biHaupt
		Public Property Bogen() As BogenId
			Get
				Return _Bogen
			End Get
			Set(ByVal Value As BogenId)
				_Bogen = Value
			End Set
		End Property

        Private _SelectedID As Integer = 0
		Public Property SelectedID() As Integer
			Get
				Return _SelectedID
			End Get
			Set(ByVal Value As Integer)
				_SelectedID = Value
			End Set
		End Property

		''' <summary>
		''' The key is whatever the list was filled with: sheet position in getBogen and getAsBogen,
		''' MID in getAlleMerkmale. To find a trait by MID in other lists, use getByMID.
		''' </summary>
		Default Public Overloads ReadOnly Property item(ByVal key As Integer) As clsMerkmal
			Get
				Return CType(MyBase.Item(key), clsMerkmal)
			End Get
		End Property

		Public Overloads Sub add(ByVal key As Integer, ByVal Merkmal As clsMerkmal)
			MyBase.add(key, Merkmal)
		End Sub

		Public Overloads Function GetByIndex(ByVal index As Integer) As clsMerkmal
			Return CType(MyBase.GetByIndex(index), clsMerkmal)
		End Function

		''' <summary>
		''' Scans this level only, in list order, and returns the first match. Detail traits are not
		''' searched, and Nothing comes back when no trait matches.
		''' </summary>
		Public Function getByMID(ByVal MID As Integer) As clsMerkmal
			For Each M As clsMerkmal In GetValueList()
				If M.MID = MID Then
					Return M
				End If
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Dispatches to MinWert or MaxWert according to modus.
		''' </summary>
		Public Function Wert(ByVal modus As clsVergleich.pvModus, ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Select Case modus
				Case clsVergleich.pvModus.pvModusMin
					Return MinWert(typ)
				Case clsVergleich.pvModus.pvModusMax
					Return MaxWert(typ)
			End Select
		End Function

        'Minimalwert aller Merkmale einer Merkmalsgruppe(typ)
		Public Function MinWert(ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Dim mk As clsMerkmal
			' Only set traits of the requested type take part, and with none the result stays
			' 1000. A text type matches no Case, so it also yields 1000. Example: set values 3 and
			' -2 give -2.
			Dim WertMK As Integer = 1000
			For Each mk In GetValueList()
				If mk.Typ = typ AndAlso mk.Gesetzt Then
					Select Case mk.Typ
						Case clsMerkmal.MerkmalTyp.mtMerkmalNr
							WertMK = System.Math.Min(WertMK, CInt(mk.Wert))
						Case clsMerkmal.MerkmalTyp.mtMerkmalJN
							WertMK = System.Math.Min(WertMK, CInt(mk.Wert))
						Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
							WertMK = System.Math.Min(WertMK, CInt(mk.Wert))
						Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
							WertMK = System.Math.Min(WertMK, CInt(mk.Wert))
					End Select
				End If
			Next
			Return WertMK
		End Function

        'Maximalwert aller Merkmale einer Merkmalsgruppe(typ)	
		Public Function MaxWert(ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Dim mk As clsMerkmal
			' Every trait of the type counts here, whether it is set or not, and with none the
			' result stays -1000. Example: values 3 and -2 give 3.
			Dim WertMK As Integer = -1000
			For Each mk In GetValueList()
				If mk.Typ = typ Then
					Select Case mk.Typ
						Case clsMerkmal.MerkmalTyp.mtMerkmalNr
							WertMK = System.Math.Max(WertMK, CInt(mk.Wert))
						Case clsMerkmal.MerkmalTyp.mtMerkmalJN
							WertMK = System.Math.Max(WertMK, CInt(mk.Wert))
						Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
							WertMK = System.Math.Max(WertMK, CInt(mk.Wert))
						Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
							WertMK = System.Math.Max(WertMK, CInt(mk.Wert))
					End Select
				End If
			Next
			Return WertMK
		End Function

        'Maximalwert von linker Grenze aller Merkmale einer Merkmalsgruppe(typ)
		Public Function MaxLWert(ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Dim mk As clsMerkmal
			' Only the two V types contribute, through getLWert, and unset traits count too.
			' Asking for any other typ leaves -1000.
			Dim WertMK As Integer = -1000
			For Each mk In GetValueList()
				If mk.Typ = typ Then
					Select Case mk.Typ
						Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
							WertMK = System.Math.Max(WertMK, CType(mk, clsVMerkmalNr).getLWert)
						Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
							WertMK = System.Math.Max(WertMK, CType(mk, clsVMerkmalJN).getLWert)
					End Select
				End If
			Next
			Return WertMK
		End Function

        'Maximalwert von rechter Grenze aller Merkmale einer Merkmalsgruppe(typ)	
		Public Function MaxRWert(ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Dim mk As clsMerkmal
			' Same rule as MaxLWert, applied to the right bound read through getRWert.
			Dim WertMK As Integer = -1000
			For Each mk In GetValueList()
				If mk.Typ = typ Then
					Select Case mk.Typ
						Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
							WertMK = System.Math.Max(WertMK, CType(mk, clsVMerkmalNr).getRWert)
						Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
							WertMK = System.Math.Max(WertMK, CType(mk, clsVMerkmalJN).getRWert)
					End Select
				End If
			Next
			Return WertMK
		End Function

        'Minimum der linken Grenze
		Public Function MinLWert(ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Dim mk As clsMerkmal
			' Only set V traits of the type count, read through getLWert. The result is 1000 when
			' none match.
			Dim WertMK As Integer = 1000
			For Each mk In GetValueList()
				If mk.Typ = typ AndAlso mk.Gesetzt Then
					Select Case mk.Typ
						Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
							WertMK = System.Math.Min(WertMK, CType(mk, clsVMerkmalNr).getLWert)
						Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
							WertMK = System.Math.Min(WertMK, CType(mk, clsVMerkmalJN).getLWert)
					End Select
				End If
			Next
			Return WertMK
		End Function
		'Minimum der rechten Grenze
		Public Function MinRWert(ByVal typ As clsMerkmal.MerkmalTyp) As Integer
			Dim mk As clsMerkmal
			' Same rule as MinLWert, applied to the right bound from getRWert.
			Dim WertMK As Integer = 1000
			For Each mk In GetValueList()
				If mk.Typ = typ AndAlso mk.Gesetzt Then
					Select Case mk.Typ
						Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
							WertMK = System.Math.Min(WertMK, CType(mk, clsVMerkmalNr).getRWert)
						Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
							WertMK = System.Math.Min(WertMK, CType(mk, clsVMerkmalJN).getRWert)
					End Select
				End If
			Next
			Return WertMK
		End Function

		Public Function keineWerte() As Boolean
			' True when no Nr, JN, VNr or VJN trait at this level is set. Set text traits and
			' detail traits do not prevent a True result.
			Return (anzahlWerteHauptebene() = 0)
		End Function

		Public Function anzahlMerkmale() As Integer
			Dim count As Integer = 0
			For Each mk As clsMerkmal In GetValueList()
				Select Case mk.Typ
					' Text traits (Txt and VTxt) are left out of the count.
					Case clsMerkmal.MerkmalTyp.mtMerkmalNr, clsMerkmal.MerkmalTyp.mtMerkmalJN, clsMerkmal.MerkmalTyp.mtVMerkmalNr, clsMerkmal.MerkmalTyp.mtVMerkmalJN
						count += 1
				End Select
			Next
			Return count
		End Function

		Public Function anzahlUnterMerkmale() As Integer
			Dim count As Integer = 0
			For Each mk As clsMerkmal In GetValueList()
        ' Goes one level down only, so details of details are not counted.
        If Not mk.DetailListe Is Nothing Then
          count += mk.DetailListe.anzahlMerkmale
        End If
			Next
			Return count
		End Function

		Public Function anzahlWerteHauptebene() As Integer
			Dim count As Integer = 0
			For Each mk As clsMerkmal In GetValueList()
				Select Case mk.Typ
					Case clsMerkmal.MerkmalTyp.mtMerkmalNr, clsMerkmal.MerkmalTyp.mtMerkmalJN, clsMerkmal.MerkmalTyp.mtVMerkmalNr, clsMerkmal.MerkmalTyp.mtVMerkmalJN
						If mk.Gesetzt Then
							count += 1
						End If
				End Select
			Next
			Return count
		End Function

		Public Function anzahlWerteDetailebene() As Integer
			Dim count As Integer = 0
			For Each mk As clsMerkmal In GetValueList()
        ' Counts set value traits one level down through anzahlWerteHauptebene; deeper levels are
        ' not counted.
        If Not mk.DetailListe Is Nothing Then
          count += mk.DetailListe.anzahlWerteHauptebene
        End If
			Next
			Return count
		End Function

		Private Function anzahlArtHaupt(ByVal art As String) As Integer
			Dim count As Integer = 0
			Dim wert As Integer = 0
			For Each mk1 As clsMerkmal In GetValueList
        ' Only set V traits are scored. A negative Wert counts as ueberforderung, a positive one
        ' as unterforderung, and zero as neither. Example: set values -1, 0 and 2 give one of each
        ' kind. Any other art string counts nothing.
        If (mk1.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalNr Or mk1.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalJN) And mk1.Gesetzt Then
          If mk1.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalNr Then wert = CInt(mk1.Wert)
          If mk1.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalJN Then wert = CInt(mk1.Wert)
          Select Case art
            Case "ueberforderung"
              If wert < 0 Then count += 1
            Case "unterforderung"
              If wert > 0 Then count += 1
          End Select
        End If
			Next
			Return count
		End Function

		Private Function anzahlArtDetail(ByVal typ As String) As Integer
			Dim count As Integer = 0
			Dim wert As Integer = 0
			For Each mk1 As clsMerkmal In GetValueList
				If Not mk1.DetailListe Is Nothing Then
					For Each mk2 As clsMerkmal In mk1.DetailListe.GetValueList
						' Uses the same scoring as anzahlArtHaupt, applied to the direct details
						' of each trait. Neither this level itself nor deeper levels are scored.
						If (mk2.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalNr Or mk2.Typ = clsMerkmal.MerkmalTyp.mtVMerkmalJN) And mk2.Gesetzt Then
							Select Case mk2.Typ
								Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
									wert = CInt(mk2.Wert)
								Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
									wert = CInt(mk2.Wert)
							End Select
							Select Case typ
								Case "ueberforderung"
									If wert < 0 Then count += 1
								Case "unterforderung"
									If wert > 0 Then count += 1
							End Select
						End If
					Next
				End If
			Next
			Return count
		End Function

		Public Function anzahlUnterforderungenHauptebene() As Integer
			Return anzahlArtHaupt("unterforderung")
		End Function

		Public Function anzahlUeberforderungenHauptebene() As Integer
			Return anzahlArtHaupt("ueberforderung")
		End Function

		Public Function anzahlUnterforderungenDetailebene() As Integer
			Return anzahlArtDetail("unterforderung")
		End Function

		Public Function anzahlUeberforderungenDetailebene() As Integer
			Return anzahlArtDetail("ueberforderung")
		End Function

		''' <summary>
		''' Appends one row per trait, depth first, so a trait's row always comes before the rows of
		''' its details. Column names here differ in case from getDT ("MID", "wert", "lwert").
		''' DataTable still resolves them, because its column lookup falls back to a
		''' case-insensitive match.
		''' </summary>
		Private Function getM(ByVal LM As clsLMerkmale, ByVal dt As DataTable) As Integer
			For Each MK As clsMerkmal In LM.GetValueList
				Dim dr As DataRow = dt.NewRow
				dr("MID") = MK.MID
				'Muss Suchkriterium unterscheiden können, um bei Bedarf KO zu setzen.
				dr("BModus") = clsConverter.dataToDB(MK.BModus)
				dr("Bemerkung") = clsConverter.dataToDB(MK.Bemerkung)
				' Text types write textWert and the others write wert. Only the V types fill
				' lwert, rwert and BemerkungPV, so those columns stay DBNull for plain traits.
				Select Case MK.Typ
					Case clsMerkmal.MerkmalTyp.mtMerkmalJN
						dr("wert") = clsConverter.dataToDB(MK.Wert)
					Case clsMerkmal.MerkmalTyp.mtMerkmalNr
						dr("wert") = clsConverter.dataToDB(MK.Wert)
					Case clsMerkmal.MerkmalTyp.mtMerkmalTxt
						dr("textWert") = clsConverter.dataToDB(MK.Wert)
					Case clsMerkmal.MerkmalTyp.mtVMerkmalJN
						dr("wert") = clsConverter.dataToDB(MK.Wert)
						dr("lwert") = clsConverter.dataToDB(CType(MK, clsVMerkmalJN).LWert)
						dr("rwert") = clsConverter.dataToDB(CType(MK, clsVMerkmalJN).RWert)
						dr("BemerkungPV") = clsConverter.dataToDB(CType(MK, clsVMerkmalJN).BemerkungPV)
					Case clsMerkmal.MerkmalTyp.mtVMerkmalNr
						dr("wert") = clsConverter.dataToDB(MK.Wert)
						dr("lwert") = clsConverter.dataToDB(CType(MK, clsVMerkmalNr).LWert)
						dr("rwert") = clsConverter.dataToDB(CType(MK, clsVMerkmalNr).RWert)
						dr("BemerkungPV") = clsConverter.dataToDB(CType(MK, clsVMerkmalNr).BemerkungPV)
					Case clsMerkmal.MerkmalTyp.mtVMerkmalTxt
						dr("textWert") = clsConverter.dataToDB(MK.Wert)
						dr("lwert") = clsConverter.dataToDB(CType(MK, clsVMerkmalTxt).LWert)
						dr("rwert") = clsConverter.dataToDB(CType(MK, clsVMerkmalTxt).RWert)
						dr("BemerkungPV") = clsConverter.dataToDB(CType(MK, clsVMerkmalTxt).BemerkungPV)
				End Select

				' In a search profile, the numeric types get their SuchWerte joined by commas into
				' textWert; for example "1" and "3" become "1,3". Text types are excluded, so
				' their textWert set above is kept.
				If Not IsNothing(MK.Profil.Besitzer) AndAlso MK.Profil.Besitzer.Typ = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
					Select Case MK.Typ
						Case clsMerkmal.MerkmalTyp.mtMerkmalNr, clsMerkmal.MerkmalTyp.mtMerkmalJN, clsMerkmal.MerkmalTyp.mtVMerkmalNr, clsMerkmal.MerkmalTyp.mtVMerkmalJN
							Dim Werte(MK.SuchWerte.Count - 1) As String
							MK.SuchWerte.CopyTo(Werte, 0)
							dr("textWert") = clsConverter.dataToDB(String.Join(",", Werte))
					End Select
				End If

				dt.Rows.Add(dr)
				If Not MK.DetailListe Is Nothing Then
					getM(MK.DetailListe, dt)
				End If
			Next
		End Function

		''' <summary>
		''' Mid and Wert are Int64 columns, while the bounds LWert and RWert are stored as strings.
		''' </summary>
		Public Function getDT() As DataTable
			Dim dt As New DataTable
			Dim clMid As New DataColumn("Mid", Type.GetType("System.Int64"))
			Dim clBmodus As New DataColumn("Bmodus", Type.GetType("System.String"))
			Dim clWert As New DataColumn("Wert", Type.GetType("System.Int64"))
			Dim clTextWert As New DataColumn("TextWert", Type.GetType("System.String"))
			Dim clLWert As New DataColumn("LWert", Type.GetType("System.String"))
			Dim clRWert As New DataColumn("RWert", Type.GetType("System.String"))
			Dim clBemerkung As New DataColumn("Bemerkung", Type.GetType("System.String"))
			Dim clBemerkungPV As New DataColumn("BemerkungPV", Type.GetType("System.String"))
			dt.Columns.Add(clMid)
			dt.Columns.Add(clBmodus)
			dt.Columns.Add(clWert)
			dt.Columns.Add(clTextWert)
			dt.Columns.Add(clLWert)
			dt.Columns.Add(clRWert)
			dt.Columns.Add(clBemerkung)
			dt.Columns.Add(clBemerkungPV)
			' Fills rows for the whole tree below this list, not just this level.
			getM(Me, dt)
			Return dt
		End Function

		''' <summary>
		''' Counts traits at this level that are neither set nor given a BModus. These are exactly
		''' the traits that BmModusSetzen fills.
		''' </summary>
		Public Function anzahlNichtBeurteilt() As Integer
			Dim count As Integer = 0
			For Each mk As clsMerkmal In GetValueList
				If mk.BModus = "" AndAlso Not mk.Gesetzt Then
					count += 1
				End If
			Next
			Return count
		End Function

		Public Function anzahlBeurteilt() As Integer
			Dim count As Integer = 0
			For Each mk As clsMerkmal In GetValueList
				' Counts every set trait at this level, text types included, unlike
				' anzahlWerteHauptebene.
				If mk.Gesetzt Then
					count += 1
				End If
			Next
			Return count
		End Function

		''' <summary>
		''' Touches this level only. Set traits, and traits that already have a BModus, keep their
		''' current value.
		''' </summary>
		Public Sub BmModusSetzen(ByVal Modus As String)
			For Each M As clsMerkmal In GetValueList
				If Not M.Gesetzt And M.BModus = "" Then
					M.BModus = Modus
				End If
			Next
		End Sub

		''' <summary>
		''' Sets flag F through each trait's default indexer and then repeats the call on its
		''' DetailListe, so the whole tree ends up with the same flag value.
		''' </summary>
		Public Sub flagsSetzen(ByVal F As DbObjectFlags, ByVal Modus As Boolean)
			For Each mk As clsMerkmal In GetValueList
				mk(F) = Modus
				mk.DetailListe.flagsSetzen(F, Modus)
			Next
		End Sub

		''' <summary>
		''' Applies State to every trait in the tree by recursing through each DetailListe.
		''' </summary>
		Public Sub setState(ByVal State As clsBaseDbObject.ObjectState)
			setState(Me, State)
		End Sub

		Public Sub setState(ByVal Liste As clsLMerkmale, ByVal State As clsBaseDbObject.ObjectState)
			For Each mk As clsMerkmal In Liste.GetValueList
				mk.State = State
				setState(mk.DetailListe, State)
			Next
		End Sub

		Public Function bemerkungen() As Boolean
			For Each mk As clsMerkmal In GetValueList
				' Returns True at the first trait at this level with a Bemerkung; details are not
				' checked.
				If mk.Bemerkung <> "" Then
					Return True
				End If
			Next
			Return False
		End Function

		Public Function pvBemerkungen() As Boolean
			For Each mk As clsMerkmal In GetValueList
				' BemerkungPV is read by property name, so one loop handles every trait type at
				' this level.
				If clsConverter.getEigenschaftValue(mk, "BemerkungPV").ToString <> "" Then
					Return True
				End If
			Next
			Return False
		End Function

		'sortiert Liste nach Bogen und Reihenfolge auf dem Bogen
		Public Function getAsBogen() As clsLMerkmale
			' Makes a flat copy of this level keyed by BogenLfdnr, called without an argument.
			' Unlike getBogen, it neither filters by sheet nor descends into details.
			Dim LM As New clsLMerkmale
			For Each mk As clsMerkmal In GetValueList
				LM.add(mk.BogenLfdnr, mk)
			Next
			Return LM
		End Function

		Public Function getAlleMerkmale() As clsLMerkmale
			Dim LM As New clsLMerkmale
			' Collects this level and the direct details of each trait, keyed by MID; deeper
			' details are not included.
			For Each mk As clsMerkmal In Values
				LM.add(mk.MID, mk)
				For Each mkd As clsMerkmal In mk.DetailListe.Values
					LM.add(mkd.MID, mkd)
				Next
			Next
			Return LM
		End Function

    End Class
End Namespace
