Option Strict On
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Xml


Namespace Hilfsklassen
Public Class clsDateiParameter
	' Klassengeruest fuer den Zugriff auf eine allgemeine Parameterdatei 
	' Datei wird verschluesselt gehalten und somit auch die Werte 
	'
	' Dazu wird diese Klasse als Singleton realisiert, 
	'       - Zum Laden und Speichern dient der Name "Parameters"

	Private Const CryptoKennwort As String = "CRYPTO_PASSWORD_PLACEHOLDER"
	Private Const TableName As String = "tblParameter"
	Private Const ParameterName As String = "colParameterName"
	Private Const ParameterWert As String = "colParameterWert"

	Private objCrypto As New clsCrypto
	Private blnChanged As Boolean = False
	Private _DatensetParameter As DataSet
	Private Property DatensetParameter() As DataSet
		Get
			Return _DatensetParameter
		End Get
		Set(ByVal Value As DataSet)
			_DatensetParameter = Value
		End Set
	End Property

	Private _PfadParameterdatei As String
	Private Property PfadParameterdatei() As String
		Get
			Return _PfadParameterdatei
		End Get
		Set(ByVal Value As String)
			_PfadParameterdatei = Value
		End Set
	End Property


	'#########################################################################
	' Constructor / Destructor / Dispose
	'#########################################################################

	Public Sub New(ByVal absoluterPfad As String)

		_PfadParameterdatei = absoluterPfad
		objCrypto.Pwd = CryptoKennwort
		loadParameter()

	End Sub

	'#########################################################################
	' Öffentliche Methoden
	'#########################################################################

	Private Property Parameter(ByVal ParameterName As String) As String
		' Beschreibung		:Holt den Parameterwert zum Parameternamen ParameterWert
		' Letzte Änderung	: April 04 2005 
		Get
			Parameter = ""
			If parameterExists(ParameterName) Then
				Parameter = getParameter(ParameterName)
			End If
			
		End Get
		Set(ByVal value As String)
			If parameterExists(ParameterName) Then
				setParameter(ParameterName, value)
			Else
				addParameter(ParameterName, value)
			End If
		End Set
	End Property


	Public Property ParamAdminID() As String
		Get
			Return Parameter("AdminID")
		End Get
		Set(ByVal value As String)
			Parameter("AdminID") = value
		End Set
	End Property

	Public Property ParamDbParameters() As String
		Get
			Return Parameter("DBParameter1")
		End Get
		Set(ByVal value As String)
			Parameter("DBParameter1") = value
		End Set
	End Property

	Public Property ParamDBAccessKennwort() As String
		Get
			Return Parameter("DBAccessKennwort")
		End Get
		Set(ByVal value As String)
			Parameter("DBAccessKennwort") = value
		End Set
	End Property


	Public Property ParamDbAdapter() As String
		Get
			Return Parameter("DbAdapter")
		End Get
		Set(ByVal value As String)
			Parameter("DbAdapter") = value
		End Set
	End Property

	Public Property ParamSprachen() As String
		Get
			Return Parameter("Sprachen")
		End Get
		Set(ByVal value As String)
			Parameter("Sprachen") = value
		End Set
	End Property

	Public Property ParamGueltigBis() As DateTime
		Get
			Dim Ret As String

			Ret = Parameter("GueltigBis")
			If Ret = "" Then
				ParamGueltigBis = Nothing
			Else
				Dim bAr() As String

				bAr = Ret.Split(CType("."c, Char))

				ParamGueltigBis = clsConverter.toDate(bAr(0), bAr(1), bAr(2))
			End If
			
		End Get
		Set(ByVal value As DateTime)
			If value.Year > 1 Then
				Parameter("GueltigBis") = value.Day.ToString & "." & value.Month.ToString & "." & value.Year.ToString
			Else
				Parameter("GueltigBis") = ""
			End If
		End Set
	End Property

	Private Function getParameter(ByVal Parameter As String) As String

		' Beschreibung		: Liefert eine Parameterwert zu einem bestimmten Parameter
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:	(String) Parametername 
		' Output-Parameter	: Wertigen Wert
		'Konstanten 		:
		'Memberfunktionen: parametersExists
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		Return _DatensetParameter.Tables(TableName).Rows.Find(Parameter)(ParameterWert).ToString()

	End Function
	Private Function parameterExists(ByVal Parameter As String) As Boolean
		' Beschreibung		: Liefert true, wenn der Parameter existiert
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:	(String) Parametername 
		' Output-Parameter	: parameter Existiert (true/false)
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		If _DatensetParameter.Tables(TableName).Rows.Count < 1 Then
			Return False
		End If
		If IsNothing(_DatensetParameter.Tables(TableName).Rows.Find(Parameter)) Then
			Return False
		Else
			Return True
		End If

	End Function

	Private Sub setParameter(ByVal NameParameter As String, ByVal WertParameter As String)


		' Beschreibung		: Setzt einen neuen Wert für den Parameter WertParameter
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:	(String) Parametername ,
		'000								: Parameterwert
		' Output-Parameter	: - parameter Existiert (true/false)
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		_DatensetParameter.Tables(TableName).Rows.Find(NameParameter)(ParameterWert) = WertParameter
		blnChanged = True
	End Sub

	Public Sub removeParameter(ByVal NameParameter As String)
		' Beschreibung		: Löscht einen Parameter
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:	(String) Parametername ,
		'000								: Parameterwert
		' Output-Parameter	: - parameter Existiert (true/false)
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		If parameterExists(NameParameter) Then
			_DatensetParameter.Tables(TableName).Rows.Find(NameParameter).Delete()
			blnChanged = True
		End If
	End Sub

	Private Function loadParameter() As Boolean
		' Beschreibung		: Liest eine Parameterdatei aus, entschluesselt sie und traegt die Daten in die
		'							Datenstruktur ein.
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:
		' Output-Parameter	: - parameter Existiert (true/false)
		'									In this Fall True
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: streanLaden
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		Dim mStream As MemoryStream
		Dim oStream As MemoryStream


		mStream = New MemoryStream
		oStream = New MemoryStream
		Try

			loadParameter = openStream(mStream)
			' In OLoStream steht nun die Konfigurationsdatei - verschlüsselt
			If loadParameter Then
				objCrypto.entschluesseln(mStream, oStream)
			Else
				oStream = getDefaultXML()
			End If

		Catch
			oStream = getDefaultXML()
			Throw
		Finally
			_DatensetParameter = New DataSet()
			Dim aSettings As New XmlReaderSettings
			aSettings.DtdProcessing = DtdProcessing.Prohibit
			aSettings.XmlResolver = Nothing
			_DatensetParameter.ReadXml(XmlReader.Create(oStream, aSettings), XmlReadMode.ReadSchema)
			oStream.Close()
			mStream.Close()
		End Try

	End Function

	Public Sub saveParameters()
		Dim mStream As MemoryStream
		Dim oStream As MemoryStream

		mStream = New MemoryStream
		oStream = New MemoryStream
		parametersSchutzen()
		_DatensetParameter.WriteXml(oStream, XmlWriteMode.WriteSchema)
		objCrypto.verschluesseln(oStream, mStream)
		mStream.Seek(0, SeekOrigin.Begin)
		saveStream(mStream)

	End Sub
	
	Private Sub addParameter(ByVal NameParameter As String, ByVal WertParameter As String)


		' Beschreibung		: Neuer Parameter wird angelegt
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter:	(String) Parametername ,
		'000								: Parameterwert
		' Output-Parameter	: - parameter Existiert (true/false)
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		Dim aRow As DataRow

		aRow = _DatensetParameter.Tables(TableName).NewRow()
		aRow(ParameterName) = NameParameter
		aRow(ParameterWert) = WertParameter
		_DatensetParameter.Tables(TableName).Rows.Add(aRow)
		blnChanged = True
	End Sub
	Private Function openStream(ByRef OutStream As MemoryStream) As Boolean
		' Beschreibung		: Liest eine xml-file aus und legt es in blockoutStream ab.
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter: OutStream
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		:keine
		Dim bStream As FileStream
		Dim bBlock(100) As Byte
		Dim bLaenge As Long
		' bytes fassen Text zum crypten
		' bLaenge ist die Laenge der Bytes von Text
		' bCounter der Zähler aud jedem Text-Byte

		Dim bCounter As Integer
		Dim bAnzahl As Integer


		If Not File.Exists(_PfadParameterdatei) Then
			Return False

		End If

		bStream = New FileStream(_PfadParameterdatei, FileMode.Open)

			bLaenge = bStream.Length
			Do While bCounter < bLaenge
				bAnzahl = bStream.Read(bBlock, 0, 100)
				OutStream.Write(bBlock, 0, bAnzahl)
				bCounter += bAnzahl
			Loop

			OutStream.Flush()
			OutStream.Seek(0, SeekOrigin.Begin)
			bStream.Close()
			Return True
	End Function

	Private Sub saveStream(ByVal cryptedStream As MemoryStream)
		' Beschreibung		: Schreibt eine xml - Datei auf Platte neu
		'							zustandsdaten des Datasets werden neu gesetzt
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter: dateispezifikation (absolut), cryptedstream
		'Konstanten 		:
		'Memberfunktionen: ---
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: 
		Dim FStream As FileStream

		FStream = New FileStream(_PfadParameterdatei, FileMode.OpenOrCreate, FileAccess.Write)


		Dim bBlock(100) As Byte
		Dim bCounter As Integer
		Dim bLaenge As Long
		' bytes fassen Text zum crypten
		' bLaenge ist die Laenge der Bytes von Text
		' bCounter der Zähler aud jedem Text-Byte
		Dim bAnzahl As Integer
		File.SetAttributes(_PfadParameterdatei, FileAttributes.Hidden)
		Try
			bLaenge = cryptedStream.Length
			FStream.SetLength(bLaenge)
			Do While bCounter < bLaenge
				bAnzahl = cryptedStream.Read(bBlock, 0, 100)
				FStream.Write(bBlock, 0, bAnzahl)
				bCounter += bAnzahl
			Loop

			FStream.Flush()
			FStream.Seek(0, SeekOrigin.Begin)
			cryptedStream.Seek(0, SeekOrigin.Begin)
			' Statechanger beim Dataset aufheben
			blnChanged = False
		Finally
			FStream.Close()
		End Try
	End Sub
	Private Function getDefaultXML() As MemoryStream
		Dim aStream As MemoryStream
		Dim aWriter As StreamWriter
		Dim aText As String

		aStream = New MemoryStream
		aWriter = New StreamWriter(aStream, System.Text.Encoding.Unicode)
		aText = "<?xml version=""1.0"" standalone=""yes""?>"
		aText = aText & "<NewDataSet>"
		aText = aText & "<xs:schema id=""NewDataSet"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">"
		aText = aText & "<xs:element name=""NewDataSet"" msdata:IsDataSet=""true"" msdata:Locale=""de-DE"">"
		aText = aText & "<xs:complexType>"
		aText = aText & "<xs:choice maxOccurs=""unbounded"">"
		aText = aText & "<xs:element name=""tblParameter"">"
		aText = aText & "<xs:complexType>"
		aText = aText & "<xs:sequence>"
		aText = aText & "<xs:element name=""colParameterName"" type=""xs:string"" minOccurs=""0"" />"
		aText = aText & "<xs:element name=""colParameterWert"" type=""xs:string"" minOccurs=""0"" />"
		aText = aText & "</xs:sequence>"
		aText = aText & "</xs:complexType>"
		aText = aText & "</xs:element>"
		aText = aText & "</xs:choice>"
		aText = aText & "</xs:complexType>"
		aText = aText & "<xs:key name=""PKeyParameter"" msdata:PrimaryKey=""true"">"
		aText = aText & "<xs:selector xpath="".//tblParameter"" />"
		aText = aText & "<xs:field xpath=""colParameterName"" />"
		aText = aText & "</xs:key>"
		aText = aText & "</xs:element>"
		aText = aText & "</xs:schema>"
		aText = aText & "</NewDataSet>"
		aWriter.Write(aText)
		aWriter.Flush()
		aStream.Seek(0, SeekOrigin.Begin)
		getDefaultXML = aStream

	End Function

	Private Sub parametersSchutzen()
		Parameter("Hash") = getHash()
	End Sub

	Public Sub parameterSchutzPruefen()
		If Not Parameter("Hash") = getHash() Then
			Throw New clsExParameterDateiNichtGueltig
		End If
	End Sub

	Private Function getHash() As String
		' Diese Funktion liefert den Hashcode der im Parameterdatensatz aktuell
		' vorhandenen Parameter, welche manipulationssicher sein sollen
		Dim blnCryptString As New clsVerschluesselteString

		blnCryptString.Wert = Parameter("Admin").ToLower & Parameter("DBAdapter").ToLower & Parameter("GueltigBis") & Parameter("Sprachen") & Parameter("DBAccessKennwort")

		Return blnCryptString.Hash
	End Function

End Class
End Namespace
