' Base list for profiles of any kind. Entries are keyed by ID by default, and the list adds typed
' access and a select-all toggle for each side of a comparison.
Namespace Profile
    Public Class clsLProfile
        Inherits clsLBaseDBObject


#Region "Funktionen und Prozeduren"

#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef P As clsProfil)
            MyBase.Add(P.ID, P)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef P As clsProfil)
            MyBase.Add(key, P)
        End Sub

        ''' <summary>
        ''' Select-all of one side of a comparison: toggles flSelectAllLinks or flSelectAllRechts and
        ''' sets F (flSelectLinks or flSelectRechts) of every profile to it.
        ''' </summary>
        Public Sub alleWaehlenVergleich(ByVal F As DbObjectFlags)
            ' Any flag other than flSelectLinks, including flSelectRechts, uses the right-hand
            ' toggle. Example: if flSelectAllLinks is False, a call with flSelectLinks sets it
            ' True and passes True to setAlle; the next such call passes False.
            Dim L As LBaseDBObjectFlags = LBaseDBObjectFlags.flSelectAllRechts
            If F = DbObjectFlags.flSelectLinks Then L = LBaseDBObjectFlags.flSelectAllLinks
            Flag(L) = Not Flag(L)
            setAlle(Flag(L), F)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsProfil
            Get
                Return CType(MyBase.Item(key), clsProfil)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsProfil
            Return CType(MyBase.GetByIndex(index), clsProfil)
        End Function

#End Region

#End Region

    End Class
End Namespace
