''' <summary>
''' Abmelden (Menü Service): beendet die Sitzung und führt zur Anmeldung zurück.
''' </summary>
Public Class abmelden
    Inherits clsMeltenorPage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Session.Abandon()
        Response.Redirect("login.aspx")
    End Sub
End Class
