Imports nornetia.Hilfsklassen
Imports nornetia.Profile

''' <summary>
''' User control that lists clients in a waiGrid, built like ucFirmenListe.
''' </summary>
Public MustInherit Class ucKlientenListe
    Inherits System.Web.UI.UserControl

    Protected WithEvents Liste As waiGrid

    Public Sub go(ByVal DS As clsLBaseDBObject)
    End Sub
End Class
