Option Strict On
Imports nornetia.Hilfsklassen

Public Class clsExSoftwareLizenzNichtGueltig
	Inherits clsMeltenorException

	' Klassengeruest fuer die Definition von spezifischen ENtwicklerdefinierten
	' Exceptions.
	'
	' Fehlermeldungen in solchen speziellen Exceptions muessen grundsaetzlich in
	' den Resourcen abgelegt werden. Dieser Exception-Typ hier ist nur vorhanden,
	' weil es die Fehlermeldung "FMIhreSoftwareLizenzIstNichtGueltig" dort gibt.
	Public Sub New()
		MyBase.New("FMIhreSoftwareLizenzIstNichtGueltig")
	End Sub
End Class
