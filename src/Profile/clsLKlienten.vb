' Typed list of clients keyed by KID, with a lookup of clients by first and last name.
Namespace Profile
    Public Class clsLKlienten
        Inherits clsLProfileBesitzer


#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef K As clsKlient)
            MyBase.Add(K.KID, K)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef K As clsKlient)
            MyBase.Add(key, K)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsKlient
            Get
                Return CType(MyBase.Item(key), clsKlient)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsKlient
            Return CType(MyBase.GetByIndex(index), clsKlient)
        End Function

        ''' <summary>
        ''' Both names must match exactly under VB string comparison, and And evaluates both tests
        ''' for each client. The result is a new list, empty when no client matches.
        ''' </summary>
        Public Function suchen( _
            ByVal vorname As String, _
            ByVal zuname As String) As clsLKlienten
            Dim K As clsKlient
            Dim K_neu As New clsLKlienten
            For Each K In Me.Values
                If K.Vorname = vorname And K.Zuname = zuname Then
                    K_neu.add(K)
                End If
            Next
            Return K_neu
        End Function

#End Region

    End Class
End Namespace
