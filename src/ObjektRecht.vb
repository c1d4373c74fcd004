''' <summary>
''' Berechtigungen
''' </summary>
''' <remarks></remarks>
Public Enum ObjektRecht As Integer

    ''' <summary>
    ''' Nicht Festgelegt
    ''' </summary>
    ''' <remarks></remarks>
    orNotSet = -1

    ''' <summary>
    ''' Kein Recht auf das Objekt
    ''' </summary>
    ''' <remarks></remarks>
    orKEIN = 0

    ''' <summary>
    ''' Dafür wird Leserecht gebraucht
    ''' </summary>
    ''' <remarks></remarks>
    orLESEN = 1

    ''' <summary>
    ''' Dafür wird Schreibrecht gebraucht
    ''' </summary>
    ''' <remarks></remarks>
    orSCHREIBEN = 2

    ''' <summary>
    ''' These are levels, not bit flags: 3 equals orLESEN Or orSCHREIBEN. orNotSet (-1) has every
    ''' bit set, so it cannot be tested with And.
    ''' </summary>
    orLOESCHEN = 3

    ''' <summary>
    ''' Dafür wird Besitzer gebraucht
    ''' </summary>
    ''' <remarks></remarks>
    orBESITZER = 4

End Enum
