''' <summary>
''' Holds clsBaseDbObject instances in a SortedList keyed by integer, so enumeration and GetByIndex
''' run in ascending key order. The list carries its own flag set, whose select-all bit drives
''' alleWaehlen, and its helpers count, set and join the per-object flags.
''' </summary>
Public Class clsLBaseDBObject
    Inherits SortedList
    Public Ueberfuellt As Boolean = False
#Region "fields"
    Private _Flags As LBaseDBObjectFlags = 0

    Default Public Property Flag(ByVal F As LBaseDBObjectFlags) As Boolean
        Get
            Return (_Flags And F) <> 0
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _Flags = _Flags Or F
            Else
                _Flags = _Flags And Not F
            End If
        End Set
    End Property
    Public ReadOnly Property Flags() As LBaseDBObjectFlags
        Get
            Return _Flags
        End Get
    End Property
#End Region

#Region "Methoden"

    Sub add(ByVal P As clsBaseDbObject)
        ' SortedList rejects a duplicate key with an exception, so two unsaved objects that both
        ' have ID -1 cannot be added this way; the keyed overload lets the caller choose the key.
        MyBase.Add(P.ID, P)
    End Sub

    Sub add(ByVal key As Integer, ByVal P As clsBaseDbObject)
        MyBase.Add(key, P)
    End Sub

    Public ReadOnly Property item(ByVal key As Integer) As clsBaseDbObject
        Get

            ' A missing key yields Nothing rather than an exception.
            Return CType(MyBase.Item(key), clsBaseDbObject)
        End Get
    End Property

    Public Shadows Function GetByIndex(ByVal index As Integer) As clsBaseDbObject
        Return _
            CType(MyBase.GetByIndex(index), clsBaseDbObject)
    End Function

    ''' <summary>
    ''' liefert die anzahl der mit flag markierten objekten
    ''' </summary>
    Function anzAusgewaehlt(ByVal f As DbObjectFlags) As Integer
        anzAusgewaehlt = 0
        Dim P As clsBaseDbObject
        For Each P In Values
            If P.Flag(f) Then anzAusgewaehlt = anzAusgewaehlt + 1
        Next
    End Function

    ''' <summary>
    ''' Select-all button of the lists: toggles flSelectAll and sets flSelect of every object to it.
    ''' </summary>
    Public Sub alleWaehlen()
        ' The first call selects every object and the next one clears them all.
        Flag(LBaseDBObjectFlags.flSelectAll) = Not Flag(LBaseDBObjectFlags.flSelectAll)
        setAlle(Flag(LBaseDBObjectFlags.flSelectAll), DbObjectFlags.flSelect)
    End Sub

    Public Sub setAlle(ByVal Wert As Boolean, ByVal flag As DbObjectFlags)
        Dim P As clsBaseDbObject
        For Each P In GetValueList()
            P.Flag(flag) = Wert
        Next
    End Sub
    ''' <summary>
    ''' liefert eine string liste aller selektierten objekte getrennt mit ;
    ''' </summary>
    Public Function getListeSelected() As String
        Dim P As clsBaseDbObject
        Dim s As String = ""
        'gehen die verwendete liste durch
        For Each P In GetValueList()
            ' Items come in key order, and the ID is written rather than the key: selected IDs 3
            ' and 12 give "3;12", and no selection gives "".
            If P.Flag(DbObjectFlags.flSelect) Then
                If s <> "" Then
                    s &= ";"
                End If
                s &= P.ID
            End If
        Next
        Return s
    End Function

#End Region

End Class
