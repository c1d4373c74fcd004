' Typed list of comparisons built on clsLProfile. Unlike the other profile lists, its one-argument
' add keys entries by VID instead of ID, so lookups through item must use VID.
Imports nornetia.Vergleich

Namespace Profile
    Public Class clsLVergleiche
        Inherits clsLProfile


#Region "Funktionen und Prozeduren"

#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef V As clsVergleich)
            Me.add(V.VID, V)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef V As clsVergleich)
            MyBase.Add(key, V)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsVergleich
            Get
                Return CType(MyBase.Item(key), clsVergleich)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsVergleich
            Return CType(MyBase.GetByIndex(index), clsVergleich)
        End Function

#End Region

#End Region

    End Class
End Namespace
