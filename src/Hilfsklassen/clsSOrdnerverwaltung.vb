' Wraps a single public clsOrdnerstruktur field with no logic of its own.
Namespace Hilfsklassen
Public Class clsSOrdnerverwaltung
    Public Ordnerverwaltung As clsOrdnerstruktur
End Class
End Namespace
