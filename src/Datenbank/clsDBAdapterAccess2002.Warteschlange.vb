Option Strict Off
Option Explicit On

Namespace Datenbank
Partial Public Class clsDBAdapterAccess2002

	' Pfad und Kennwort der Access-Datenbank, gesetzt im Konstruktor
	Private AccessPfad As String
	Private AccessPWD As String

	' Grenze für die Anzahl der IDs in einer IN-Liste (wie in den anderen Adaptern)
	Private Const maxIN As Integer = 50

	' Warteschlange der schreibenden Zugriffe, in Benutzer.App("DBWarteSchlange") geteilt
	Private _DBWarteSchlange As ArrayList
	Private DBWarteItem As DBWarteSchlangeItem

	Partial Private Class DBWarteSchlangeItem
		Public Start As Date
	End Class

End Class
End Namespace
