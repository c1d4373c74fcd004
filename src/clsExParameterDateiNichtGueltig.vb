Option Strict On

Imports nornetia.Hilfsklassen
Public Class clsExParameterDateiNichtGueltig
	Inherits clsMeltenorException

	' Exception wird als Sonderfall fuer den Umgang mit der Erkennung von Manpulationen der
	' Konfigurationsparameter-Datei benoetigt 
	Public Sub New()
		MyBase.New("FMParameterDateiNichtMehrGueltig")
	End Sub
End Class
