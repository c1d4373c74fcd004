Option Strict Off
Option Explicit On

Namespace Hilfsklassen
''' <summary>
''' Exception whose dbmeldung flag is True only when a database error number of at least 20001 was
''' read from the message.
''' </summary>
Public Class clsMeltenorException
    Inherits System.Exception

    Public param1 As String = "" 'Parameter für Meldung
    Public param2 As String = "" 'Parameter für Meldung

    'zeigt, ob durch den MELTENOR-Fehler eine Oracle-Exception erzeugt wurde
    Public dbmeldung As Boolean = False
    Public NummerDBMeldung As Integer = 0

    'constructor that makes a new object and sets its description message
    Public Sub New(ByVal Message As String)

        MyBase.New(Message)
        Try
            ' "ORA-" may stand anywhere in the message, but the number is always read from
            ' positions 5 to 9. For example, "ORA-20002: ..." gives 20002.
            If InStr(Message, "ORA-", vbBinaryCompare) > 0 Then
                dbmeldung = True
                NummerDBMeldung = CInt(Mid(Message, 5, 5)) ' nimm fünf Zeichen von Meldung ab Stelle 5
            ElseIf InStr(Message, "SQL-", vbBinaryCompare) > 0 Then
                dbmeldung = True
                NummerDBMeldung = CInt(Mid(Message, 5, 5)) ' nimm fünf Zeichen von Meldung ab Stelle 5
            End If
            ' Oracle's own error numbers lie below 20000, so only numbers from 20001 up keep the
            ' flag. With neither prefix the number stays 0 and the flag stays False.
            If NummerDBMeldung < 20001 Then
                dbmeldung = False
            End If
        Catch
            ' This is reached when CInt cannot convert the five characters. NummerDBMeldung is
            ' then still 0.
            dbmeldung = False
        End Try

    End Sub

    'constructor that makes a new object, sets its description message
    'and the database flag
    Public Sub New(ByVal Message As String, ByVal pdbmeldung As Boolean)

        MyBase.New(Message)
        ' With this constructor NummerDBMeldung stays 0, even when the flag is True.
        dbmeldung = pdbmeldung
    End Sub

    'constructor that makes a new object, sets its description message
    'and the first parameter
    Public Sub New(ByVal Message As String, ByVal parameter As String)

        MyBase.New(Message)
        param1 = parameter
    End Sub

    'constructor that makes a new object, sets its description message
    'and both parameters
    Public Sub New(ByVal Message As String, ByVal parameter1 As String, ByVal Parameter2 As String)

        MyBase.New(Message)
        param1 = parameter1
        param2 = Parameter2
    End Sub

End Class
End Namespace
