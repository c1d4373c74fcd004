' Typed list of requirement profiles built on clsLProfile. Adds are keyed by the profile's ID
' unless a key is given, and lookups cast the stored entry back to clsAnforderung.
Namespace Profile
    Public Class clsLAnforderungen
        Inherits clsLProfile


#Region "Funktionen und Prozeduren"

#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef A As clsAnforderung)
            ' Resolves to the keyed overload below, so both add paths end in the same base call.
            Me.add(A.ID, A)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef A As clsAnforderung)
            MyBase.Add(key, A)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsAnforderung
            Get
                Return CType(MyBase.Item(key), clsAnforderung)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsAnforderung
            Return CType(MyBase.GetByIndex(index), clsAnforderung)
        End Function

#End Region

#End Region

    End Class
End Namespace
