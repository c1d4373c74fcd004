''' <summary>
''' Base for print controls. It asks the hosting page whether printing is allowed.
''' </summary>
Public Class clsUcDrucken
    Inherits System.Web.UI.UserControl
    Private _Seite As clsMeltenorPage

    Public Sub setParentSeite(ByVal s As clsMeltenorPage)
        _Seite = s
    End Sub

    Protected ReadOnly Property darfDrucken() As Boolean
        Get
            'im designer modus
            If IsNothing(_Seite) Then
                ' Printing is allowed when no page is attached.
                Return True
            Else
                'im laufmodus pfüfen in klasse
                Return _Seite.druckVorbereiten
            End If
        End Get
    End Property
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If TypeOf Me.Page Is clsMeltenorPage Then
            ' The page is picked up automatically only when it derives from clsMeltenorPage. Otherwise
            ' setParentSeite must be called.
            _Seite = Me.Page
        End If
    End Sub

End Class
