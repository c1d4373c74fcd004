' Typed list of ability profiles, the type held by clsKlient.Faehigkeiten. The one-argument add
' keys entries by ID. item and GetByIndex cast back to clsFaehigkeit, so an entry of another
' profile type stored through the base list raises an InvalidCastException.
Namespace Profile
    Public Class clsLFaehigkeiten
        Inherits clsLProfile


#Region "Funktionen und Prozeduren"

#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef F As clsFaehigkeit)
            Me.add(F.ID, F)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef F As clsFaehigkeit)
            MyBase.Add(key, F)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsFaehigkeit
            Get
                Return CType(MyBase.Item(key), clsFaehigkeit)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsFaehigkeit
            Return CType(MyBase.GetByIndex(index), clsFaehigkeit)
        End Function

#End Region

#End Region

    End Class
End Namespace
