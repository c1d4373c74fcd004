' Client-based owner for comparison searches, with the same data and tracking as clsKlient. Typ
' returns pbtSuche, and the constructor sets NeueSuche to True after the client base has set
' Status to 6.
Imports nornetia.Suche

Namespace Profile
    Public Class clsSuchProfilBesitzerVergleich
        Inherits clsKlient

#Region "Variablen, Konstanten"
        Public NeueSuche As Boolean
#End Region

#Region "öffentliche Eigenschaften und Funktionen"

        Public Overrides ReadOnly Property Typ() As ProfilBesitzerTyp
            Get
                Return ProfilBesitzerTyp.pbtSuche
            End Get
        End Property

#End Region

#Region "Konstruktor, Destruktor"

        Public Sub New(ByVal aBenutzer As Datenbank.clsBenutzer)
            MyBase.New(aBenutzer)
            NeueSuche = True
        End Sub
#End Region

    End Class
End Namespace
