' Base list for profile owners and common parent of the company and client lists. Entries are
' keyed by ID unless a key is passed, and item and GetByIndex cast back to clsProfilBesitzer.
Namespace Profile
    Public Class clsLProfileBesitzer
        Inherits clsLBaseDBObject


#Region "Funktionen und Prozeduren"

#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef P As clsProfilBesitzer)
            MyBase.Add(P.ID, P)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef P As clsProfilBesitzer)
            MyBase.Add(key, P)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsProfilBesitzer
            Get
                Return CType(MyBase.Item(key), clsProfilBesitzer)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsProfilBesitzer
            Return CType(MyBase.GetByIndex(index), clsProfilBesitzer)
        End Function

#End Region

#End Region

    End Class
End Namespace
