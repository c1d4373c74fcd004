''' <summary>
''' Test-only page (copied into the test copy of the site, never into src/): signs in a user of the
''' test database as login.aspx does after a successful db.login (adapter user set, sm.setBenutzer),
''' skipping only db.login and so its licence check.
''' </summary>
Public Class testAnmeldung
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim b = TestDaten.Laden(Server.MapPath("..\.."), Request("id"))
        Dim sm As New clsSessionMan(Session)
        sm.setBenutzer(Me, b)
        b.App = Application
        sm.BrowserTyp = ""
        Response.Redirect("loginWelcome.aspx")
    End Sub
End Class
