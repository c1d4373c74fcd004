''' <summary>Start page and login page, as far as they need no database.</summary>
Public Class LoginTests

    <Fact>
    Public Sub StartseiteFuehrtZumAnmeldeformularMitVersion()
        ' Site(True) starts a site that has its parameter file, so login shows the normal form.
        Using s As New Site(True)
            Dim b = s.Browser()
            b.Gehe("")
            ' The start page's first link is followed to reach the login page.
            Dim ziel = Browser.Attribut(Regex.Match(b.Html, "<a [^>]*>").Value, "href")
            b.Gehe(ziel)
            Assert.EndsWith("seiten/service/login.aspx", b.Adresse.AbsolutePath)
            Assert.Contains("name=""txtBenutzerID""", b.Html)
            Assert.Contains("name=""txtKennwort""", b.Html)
            Assert.Contains("name=""btnAnmelden""", b.Html)
            Assert.Contains("1.04.1", b.Html)
        End Using
    End Sub

    <Fact>
    Public Sub OhneParameterDateiGehtEsZurInstallation()
        ' Without a parameter file, login redirects to benutzer.aspx to create the administrator.
        Using s As New Site(False)
            Dim b = s.Browser()
            b.Gehe("seiten/service/login.aspx")
            Assert.EndsWith("seiten/service/benutzer.aspx", b.Adresse.AbsolutePath)
        End Using
    End Sub
End Class
