Option Strict On
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace Hilfsklassen
Public Class clsCrypto
	' Klasse zur Entschlüsselung von Daten beliebigen Typs.
	' Der Kennzeichen der Klassenstrukturmit "b" am Namensanfang symbolisieren
	' angegebenelokale Variablen die als Blöcke bearbeitet werden

	Private _CryEngine As New DESCryptoServiceProvider
	Private _Pwd As String

	Public Property Pwd() As String
		Get
			Return _Pwd
		End Get
		Set(ByVal Value As String)
			_Pwd = Value
		End Set
	End Property


	Public Sub verschluesseln(ByVal StreamIn As MemoryStream, ByRef StreamOut As MemoryStream)
		' Beschreibung		: Liest einen Datenstrom aus, verschluesselt ihn und legt ihn in StreamOut ab.
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter: streamIn -			ein 'MemoryStream'-Objekt, zum Einpacken
		'								 streamOut -			ein 'MemoryStream'-Objekt, wird als Rueckgabe benoetigt (IN/OUT Porameter)
		'Konstanten 		:
		'Memberfunktionen: Verschlüsseln
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: FMKennwortIstZuKurz

		' bytes fassen Text zum crypten
		' bLaenge ist die Laenge der Bytes von Text
		' bCounter der Zähler aud jedem Text-Byte
		Dim bStream As CryptoStream
		Dim bKey() As Byte
		Dim bBlock(100) As Byte
		Dim bLaenge As Long
		Dim bCounter As Integer
		Dim bAnzahl As Integer

		bLaenge = StreamIn.Length
		If _Pwd.Length < 8 Then
			Throw New clsMeltenorException("FMKennwortIstZuKurz")
		End If
			bKey = parsePwd()
			StreamIn.Seek(0, SeekOrigin.Begin)


			_CryEngine.Key = bKey
			_CryEngine.IV = _CryEngine.Key
			bStream = New CryptoStream(StreamOut, _CryEngine.CreateEncryptor(), CryptoStreamMode.Write)
			Do While bCounter < bLaenge
				bAnzahl = StreamIn.Read(bBlock, 0, 100)
				bStream.Write(bBlock, 0, bAnzahl)
				bCounter += bAnzahl
			Loop

			bStream.FlushFinalBlock()
			StreamOut.Seek(0, SeekOrigin.Begin)

	End Sub
	Public Sub entschluesseln(ByVal StreamIn As MemoryStream, ByRef StreamOut As MemoryStream)
		' Beschreibung		: Liest ein xml-file aus, entschluesselt es und legt es in blockStreamOut ab.
		'Letzte Änderung: Dec 01 2005
		'Input-Parameter: streamIn -			ein 'MemoryStream'-Objekt, zum Einpacken
		'								 streamOut -			ein 'MemoryStream'-Objekt, wird als Rueckgabe benoetigt (IN/OUT Porameter)
		'Konstanten 		:
		'Memberfunktionen: Verschlüsseln
		'Module					: ---
		'Funktionsmodifizierer: Public Only
		' Rückgabewert		: ---
		'
		' Fehlercodes		: FMKennwortIstZuKurz, FMUngueltigesPasswort

		' bytes fassen Text zum crypten
		' bLaenge ist die Laenge der Bytes von Text
		' bCounter der Zähler aud jedem Text-Byte
		Dim bStream As CryptoStream
		Dim bKey() As Byte
		Dim bBlock(100) As Byte
		Dim bLaenge As Long
		Dim bCounter As Integer
		Dim bAnzahl As Integer

		bLaenge = StreamIn.Length
		If _Pwd.Length < 8 Then
			Throw New clsMeltenorException("FMKennwortIstZuKurz")
		End If
			bKey = parsePwd()
			StreamIn.Seek(0, SeekOrigin.Begin)

		Try
			_CryEngine.Key = bKey
			_CryEngine.IV = _CryEngine.Key
			bStream = New CryptoStream(StreamOut, _CryEngine.CreateDecryptor(), CryptoStreamMode.Write)
			Do While bCounter < bLaenge
				bAnzahl = StreamIn.Read(bBlock, 0, 100)
				bStream.Write(bBlock, 0, bAnzahl)
				bCounter += bAnzahl
			Loop

			bStream.FlushFinalBlock()
			StreamOut.Seek(0, SeekOrigin.Begin)
		Catch ex As Exception
			' Wahrscheinlich geht die Entschlüsselung schief
			' weil ein falsches Passwort mitgegeben wird
			Throw New clsMeltenorException("FMUngueltigesPasswort")
		End Try

	End Sub

	Private Function parsePwd() As Byte()
		' Wir brauchen einen Key der Groesse 8. Daher //zwei nehmen


		Dim bKey(7) As Byte
		Dim I As Integer
		Dim byteFulValue() As Byte
		byteFulValue = System.Text.Encoding.Unicode.GetBytes(Me._Pwd)
		For I = 0 To UBound(bKey)
			bKey(I) = byteFulValue(I * 2)
		Next

		parsePwd = bKey

	End Function
End Class
End Namespace
