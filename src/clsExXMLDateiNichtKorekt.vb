Option Strict On

Imports nornetia.Hilfsklassen
Public Class clsExXMLDateiNichtKorekt
	Inherits clsMeltenorException

	' Exception wird als Sonderfall wenn eine XML-Datei nicht korrekt aufgebaut ist.
	Public Sub New()
		MyBase.New("FMXMLDateiNichtKorrekt")
	End Sub
End Class
