''' <summary>
''' Start page after the login and the fallback of the detail pages: the welcome text and the menu,
''' behind validateMe.
''' </summary>
Public Class loginWelcome
    Inherits clsMeltenorPage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
    End Sub
End Class
