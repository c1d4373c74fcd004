Option Strict Off
Imports System.Reflection
Imports System.Web
Imports System.Globalization
Imports System.Threading

Namespace Hilfsklassen
Public Class clsConverter


	Public Shared Function getEigenschaftValue(ByVal Obj As Object, ByVal MemberName As String) As Object
		' Beschreibung		: Diese Funktion liefert den Wert der Eigenschaft "MemberName" der Klasse
		'						  "Obj". Mit dieser Funktion soll es möglich sein, beliebige Werte von
		'							Objekten auszulesen - Also bspw. als Name-Wert-Paare zu visualisieren.
		'Letzte Änderung: Oct 11 2006
		'Input-Parameter: obj								- Das Objekt aud dessen Eigenschaft Zugegriffen werden soll
		'								 MemberName							- Die Eigenschaft die gelesen werden soll
		'
		'Ouput-Parameter:
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Returnwerte		:	FMObjektIstNothing											-Wenn Obj mit Nothing belegt ist
		'									FMEigenschaftKannNichtGeschlesenWerden	- wenn 
		'									FMEigenschaftIstNichtGefunden
		'
		' Fehlercodes		: FMObjektIstNothing		
		'									FMEigenschaftKannNichtGeschlesenWerden
		'									FMEigenschaftIstNichtGefunden	
		Dim prop As PropertyInfo
		Dim fld As FieldInfo


		If IsNothing(Obj) Then
			getEigenschaftValue = "FMObjektIstNothing"
			Exit Function
		End If
		prop = Obj.GetType.GetProperty(MemberName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public)
		If Not IsNothing(prop) Then
			If prop.CanRead Then
				getEigenschaftValue = prop.GetValue(Obj, Nothing)
				Exit Function
			Else
				Throw New clsMeltenorException("FMEigenschaftKannNichtGelesenWerden", MemberName)
			End If
		Else
			fld = Obj.GetType.GetField(MemberName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public)
			If Not IsNothing(fld) Then
				getEigenschaftValue = fld.GetValue(Obj)

				Exit Function
			End If

		End If
		getEigenschaftValue = "FMEigenschaftIstNichtGefunden"
	End Function

	Public Shared Sub setEigenschaftValue(ByVal Obj As Object, ByVal MemberName As String, ByVal Value As Object)
		' Beschreibung		: Diese Funktion schreibt den Wert "value" in die
		'							Eigenschaft "MemberName” der Klasse  "Obj"
		'							Diese Funktion soll es möglich sein, beliebige Werte von
		'							Objekte zu schreiben - Also bspw. um als Name-Wert-Paare zu setzen und benötigt die
		'							Namespace Reflection
		'Letzte Änderung:Oct 11 2006
		'Input-Parameter: obj								- Das Objekt aud dessen Eigenschaft Zugegriffen werden soll
		'								 MemberName							- Die Eigenschaft die gelesen werden soll
		'
		'
		'Ouput-Parameter:
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public oNLY
		' Returnwerte		:	FMObjektIstNothing											-Wenn Obj mit Nothing belegt ist
		'									FMEigenschaftKannNichtGeschrieebenWerden	- wenn 
		'									FMEigenschaftIstNichtGefunden
		'
		' Fehlercodes		: FMObjektIstNothing		
		'									FMEigenschaftKannNichtGeschrieebenWerden
		'									FMEigenschaftIstNichtGefunden	
		Dim prop As PropertyInfo
		Dim fld As FieldInfo

		If IsNothing(Obj) Then
			Exit Sub
		End If
		prop = Obj.GetType.GetProperty(MemberName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public)
		' Bei GetProperty werden nur öffentliche Properties geliefert, wenn "NothingAussser Flag gesetzt
		If Not IsNothing(prop) Then
			If prop.CanWrite Then
				' Kurze Exkursion fuer Datum
				If prop.PropertyType.FullName = "System.DateTime" And TypeOf Value Is String Then
					prop.SetValue(Obj, stringToDate(CType(Value, String)), Nothing)
				ElseIf prop.PropertyType.FullName = "System.Int32" And TypeOf Value Is String Then
					'Wenn Int-Felder aus HTML zurueckgesetzt werden, so muessen sie im Gegensatz zu 
					' String-Felder in den entprechenden Typ gecastet werden.
					prop.SetValue(Obj, CType(Value, Integer), Nothing)
				Else
					prop.SetValue(Obj, Value, Nothing)
				End If

			Else
				Throw New clsMeltenorException("FMEigenschaftKannNichtGeschriebenWerden")

			End If
		End If

		fld = Obj.GetType.GetField(MemberName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public)
		If Not IsNothing(fld) Then
			If Not fld.IsInitOnly Then
				' Kurze Exkursion fuer Datum
				If fld.FieldType.FullName = "System.DateTime" And TypeOf Value Is String Then
					fld.SetValue(Obj, stringToDate(CType(Value, String)))
				Else
					fld.SetValue(Obj, Value)
				End If
				Exit Sub
			Else
				Throw New clsMeltenorException("FMEigenschaftKannNichtGeschriebenWerden")
			End If


		End If


	End Sub

	Public Shared Function getDataTableFromList(ByVal aList As SortedList, ByVal Spalten As Array) As DataTable
		'
		' Spalten enthält die auszugebendne Spalteneigenschaft sowie die Tabellenübersshrift
		Dim I As Integer
		Dim aVal As Object
		Dim Fld As FieldInfo
		Dim prop As PropertyInfo
		Dim aDt As DataTable
		Dim aColumn As DataColumn
		Dim aRow As DataRow
		Dim aString As String
		Dim aObject As Object
		Dim aValueList As IList

		' Zunächst einmal die Werteliste aus der Liste herausbekommen
		aValueList = CType(aList.GetValueList, IList)
		aDt = New DataTable
		aDt.TableName = "Liste"

		' Dann die Datentabelle Mounten
		For I = 0 To Spalten.GetUpperBound(0)
			If Not Spalten.GetValue(I, 0) Is Nothing Then
				aString = Spalten.GetValue(I, 0).ToString
				If aString = "" Then
					' Dann wurde keine Spaltenüberschrift angegeben und wegen Ungueltigkeit
					' uebergehen
				Else
					aColumn = New DataColumn(aString)
					aColumn.Caption = Spalten.GetValue(I, 1).ToString
					aDt.Columns.Add(aColumn)
				End If
			End If
		Next
		' Dann noch die Daten einsetzen, wenn denn necchschon Daten vorliegen.
		' Allerdings muss noch der Datentyp aus den Lsitendaten herausgezogen werden
		If aValueList.Count <> 0 Then
			aVal = aValueList(0)
			For Each aColumn In aDt.Columns
				prop = aVal.GetType.GetProperty(aColumn.ColumnName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public)
				If Not IsNothing(prop) Then
					aColumn.DataType = prop.PropertyType
				Else
					Fld = aVal.GetType.GetField(aColumn.ColumnName, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public)
					If Not IsNothing(Fld) Then
						aColumn.DataType = Fld.FieldType
					Else
						aColumn.DataType = GetType(String)
					End If
				End If
			Next
			aVal = Nothing
			For Each aObject In aValueList
				aRow = aDt.NewRow
				For Each aColumn In aDt.Columns
					aVal = getEigenschaftValue(aObject, aColumn.ColumnName)
					If TypeOf aVal Is String Then
						aVal = strToHTML(aVal.ToString)
					End If
					aRow(aColumn.ColumnName) = dataToDB(aVal)
				Next
				aDt.Rows.Add(aRow)
			Next
		End If

		Return aDt
	End Function


	
	Public Overloads Shared Function nz(ByVal aObjekt As Object) As Object
		'Name			: nz 
		'Beschreibung		: Analog zu Acces nz, wird hier zunächst auf DBNull geprüft, um
		'          anschließend null zurück gegeben.
		'Letzte Änderung: ..jan..2002
		'Input-Parameter:aObjekt - Object  
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		If IsDBNull(aObjekt) Then
			nz = Nothing
		Else
			nz = aObjekt
		End If

	End Function

	Public Overloads Shared Function nz(ByVal aObjekt As Object, ByVal nullErsatz As Object) As Object
		'Name			: nz 
		'Beschreibung		: Analog zu Acces nz, wird hier zunächst auf DBNull geprüft, um
		'          anschließend null zurück gegeben.
		'Letzte Änderung: ..jan..2002   Kopfdaten eingefügt
		'Input-Parameter:aObjekt - Object  
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		If IsDBNull(aObjekt) Then
			nz = nullErsatz
		Else
			nz = aObjekt
		End If

	End Function

	Public Shared Function dataToDB(ByVal aObjekt As Object) As Object
		'Name			: dataToDB
		'Beschreibung		: Die Funktion wandelt einen Wert */so wie er von einem Datenfeld in 
		'                der MDi-Oberfläche vorkommt in Null"*Daten um
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:aObjekt - Object  
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---

		If IsNothing(aObjekt) Then
			dataToDB = System.DBNull.Value
			Exit Function
		Else
				' Bei Strings, die leer sind, wird DBNull.Value uebergeben
			If TypeOf aObjekt Is String Then
				If CType(aObjekt, String) = "" Then
					dataToDB = System.DBNull.Value
					Exit Function
				End If
			End If
		End If
		dataToDB = aObjekt
	End Function

	Public Shared Function dataToString(ByVal aObjekt As Object) As String
		'Name			: dataToString
		'Beschreibung		: Wandelt ein Datenobjekt in eine Zeichenkette um
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:aObjekt - Object  
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---

		If IsNothing(aObjekt) Then
			dataToString = ""
			Exit Function
		End If
		If TypeOf aObjekt Is DateTime Then

			dataToString = dateToString(CType(aObjekt, DateTime))
		Else

			dataToString = aObjekt.ToString
		End If

	End Function

	Public Shared Function stringToData(ByVal aObjekt As String) As Object
		'Name			: stringToData
		'Beschreibung		: Wandelt eine Zeichenkette /so wie sie vom Formular kommt zu
		'                 den entsprechenden Datenobjekt  um 
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter :aObjekt - String
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		
		If aObjekt = "" Then
			stringToData = Nothing
			Exit Function
		End If
		stringToData = aObjekt
	End Function
	Public Shared Function dateToDB(ByVal aObjekt As DateTime) As Object
		'Name			: dateToDB
		'Beschreibung		: Wandelt eine Zeichenkette in einen Datumsstring um
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter :aObjekt - String
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		
		If IsNothing(aObjekt) Or aObjekt < #1/1/0002# Then
			dateToDB = System.DBNull.Value
			Exit Function
		End If
		dateToDB = aObjekt

	End Function

	Public Shared Function dateToString(ByVal aObjekt As DateTime) As String
		'Name			: dateToString
		'Beschreibung		: Wandelt eine Zeichenkette in einen Datumsstring um
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter :aObjekt - String
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		
		If IsNothing(aObjekt) Or aObjekt < #1/1/0002# Then
			dateToString = ""
			Exit Function
		End If
		dateToString = aObjekt.ToString
	End Function

	Public Shared Function stringToDate(ByVal aObjekt As String) As DateTime
		'Name			: stringToDate
		'Beschreibung		: Wandelt eine Zeichenkette in einen Datumsstring um
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter :aObjekt - String
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		
		If IsNothing(aObjekt) Then
			stringToDate = Nothing
			Exit Function
		End If
		If IsDate(aObjekt) Then
			stringToDate = CType(aObjekt, Date)
		Else
			stringToDate = Date.Parse(aObjekt, Thread.CurrentThread.CurrentCulture.DateTimeFormat)
		End If

	End Function

	Public Shared Function toDeDateString(ByVal D As DateTime) As String
		toDeDateString = D.Day & "." & D.Month & "." & D.Year
	End Function
	
	Public Shared Function fromDeDateStringToDate(ByVal DeDateString As String) As DateTime
		' Mit dieser Funktion kann ein Datum vom deutschen Datumsstring
		' DD.MM.YYYY nach DateTime konvertiert werden
		Dim Ok As DateTime
		Dim aDtAr() As String
		Dim aEx As Exception
		Try
			aDtAr = DeDateString.Split(CType("."c, Char))
			If aDtAr(2).Trim().Length < 2 Then
				' Mindestens zweistelliges jahr wird gefordert, andernfalls gibt es einen leeren String zurueck
				' was einem leeren Datum entspricht.
				fromDeDateStringToDate = Ok
			Else
				fromDeDateStringToDate = toDate(aDtAr(0), aDtAr(1), aDtAr(2))
			End If
		Catch aEx
			fromDeDateStringToDate = Ok

		End Try

	End Function

	Public Shared Function toDate(ByVal tag As String, ByVal monat As String, ByVal jahr As String) As DateTime


		Dim aConverter As CultureInfo = New CultureInfo("de-DE", False)


		Return DateTime.Parse(tag & "/" & monat & "/" & jahr, aConverter)

	End Function


	Public Shared Function objektToDate(ByVal aObjekt As Object) As DateTime
		'Name			: ObjektToDate
		'Beschreibung		: Wandelt eine Zeichenkette in einen Datumsstring um
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter :aObjekt - String
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: ---
		
		If IsNothing(aObjekt) Then
			objektToDate = Nothing
			Exit Function
		End If
		If IsDate(aObjekt) Then
			objektToDate = CType(aObjekt, Date)
		Else
			objektToDate = Date.Parse(aObjekt.ToString, Thread.CurrentThread.CurrentCulture.DateTimeFormat)
		End If

	End Function

	Public Shared Function JaNein(ByVal value As Integer) As String
		' Diese Funktion setzt einen 0/1-WErt in einen Text Ja/Nein um
		If value = 1 Then
			JaNein = "Ja"
		Else
			JaNein = "Nein"
		End If
	End Function
	Public Shared Function getShortDateFormatString() As String
		getShortDateFormatString = "{0:" & Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern & "}"
	End Function

	Public Shared Function getRechtText(ByVal RechteZahl As Integer) As String
		' Rechte sind bitcodiert- Zunächst einmal nur die einzelnen Rechtestufen
		' 0 = keine Rechte,  1= Lesen, 2 = Lesen + Schreiben + Loeschen
		Select Case RechteZahl
			Case 0
				getRechtText = "MRECHTKEIN"
			Case 1
				getRechtText = "MRECHTLESEN"
			Case 2
				getRechtText = "MRECHTSCHREIBEN"
			Case 3
				getRechtText = "MRECHTLOESCHEN"
			Case 4
				getRechtText = "MRECHTBESITZER"
			Case Else
				getRechtText = "MRECHTKEIN"
		End Select


	End Function


	Public Shared Function getCheckBoxZustandFromBoolean(ByVal Checked As Boolean) As String
		If Checked Then
			Return "checked"
		Else
			Return ""
		End If
	End Function
	
	Public Shared Function getBooleanFromCheckBoxZustand(ByVal Checked As String) As Boolean

		If Checked = "on" Then
			Return True
		Else
			Return False
		End If
	End Function
	
	Public Shared Function replaceWhiteSpace(ByVal s As String) As String

		s = Replace(s, Chr(9), " ")
		s = Replace(s, Chr(13), " ")
		s = Replace(s, Chr(10), " ")

		' Doppelte Leerzeichen loeschen
		Dim I As Integer = 0
		Dim ra As String
		Do While I < Len(s) - 2
			If s.Substring(I, 1) = " " Then
				' Nur ausgeben, wenn das nachfolgende Zeichen nicht auch ein Leerzeichen ist
				If s.Substring(I + 1, 1) <> " " Then
					ra &= s.Substring(I, 1)
				End If
			Else
				ra &= s.Substring(I, 1)
			End If

			I = I + 1
		Loop

		' Die letzten zweui Zeichen trotzdem uebernehmen
		If Len(s) >= 2 Then
			ra &= Right(s, 2)
		Else
			ra &= s
		End If

		s = ra
		ra = ""

		' Br -> newline
		I = 0
		Do While I <= Len(s) - 1
			' Falls das Restzeichen Kleiner 4 ist, dass nachfolgende <br> prüfen
			If I <= Len(s) - 4 Then
				If UCase(s.Substring(I, 4)) = "<BR>" Then
					ra &= Microsoft.VisualBasic.ControlChars.CrLf
					I = I + 4
				Else
					ra &= s.Substring(I, 1)
					I = I + 1
				End If

				' Nur noch das eniz´ge Zeichen anehngen
			Else
				ra &= s.Substring(I, 1)
				I = I + 1

			End If

		Loop

		replaceWhiteSpace = ra
	End Function

	Public Shared Function attributWert(ByVal wert As String) As String
		If wert Is Nothing Then
			Return ""
		End If
		' The values are written inside single quotes, so the apostrophe is encoded along with
		' the HtmlEncode output.
		Return HttpUtility.HtmlEncode(wert).Replace("'", "&#39;")
	End Function

	Public Shared Function strToHTML(ByVal str As String) As String
		' String, der u.a. spitze Klammern enthält so wie er für HTML passend
		' gemacht wird. Damit ist er für HTML ausgebbar.
		If str = "" Then
			Return ""
		End If
		If Not IsNothing([Global].SharedServer) Then
			Return [Global].SharedServer.HtmlEncode(str)
		End If
		Return str.Replace("<", "&lt;")
	End Function

	Public Shared Function strToHTMLBR(ByVal str As String) As String
		' Neben der Methode "strToHTML" werden noch Zeilenumbrchei (newline) gegen das HTML-spezifische CR (<br>) 
		' und die Tabulatoren gegen vier geshcutze Leerzeichen ersetzt
		If str = "" Then
			Return ""
		End If
		Return strToHTML(str).Replace(ControlChars.CrLf, "<br>").Replace(ControlChars.Tab, "&nbsp;&nbsp;&nbsp;&nbsp;")
	End Function


End Class
End Namespace
