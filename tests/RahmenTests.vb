''' <summary>The frame behind the login: start page with the menu, and the guard of validateMe.</summary>
Public Class RahmenTests

    <Fact>
    Public Sub NachDerAnmeldungStartseiteMitMenue()
        Dim b = Site.Standard.Angemeldet()
        Assert.EndsWith("service/loginWelcome.aspx", b.Adresse.AbsolutePath)
        ' The admin sees his ID, the user list and logoff in the menu.
        Assert.Contains(">admin<", b.Html)
        Assert.Contains("benutzerliste.aspx", b.Html)
        Assert.Contains("abmelden.aspx", b.Html)
        Dim z = Site.Standard.Angemeldet(TestDaten.Zweiter)
        ' The second user gets neither admin link.
        Assert.DoesNotContain("benutzerliste.aspx", z.Html)
        Assert.DoesNotContain("benutzer_session.aspx", z.Html)
    End Sub

    <Fact>
    Public Sub DokumentationImMenueNurWennDieDateiDaIst()
        Dim pdf = Path.Combine(Site.Standard.Root, "seiten", "dokumentation", "dokumentation.pdf")
        Assert.DoesNotContain("dokumentation.pdf", Site.Standard.Angemeldet().Html)
        ' Only the file's presence matters: the menu is rendered anew after it is written.
        File.WriteAllText(pdf, "%PDF-1.4")
        Try
            Assert.Contains("href=""../dokumentation/dokumentation.pdf""", Site.Standard.Angemeldet().Html)
        Finally
            File.Delete(pdf)
        End Try
    End Sub

    <Fact>
    Public Sub OhneAnmeldungZurueckZumLogin()
        Dim b = Site.Standard.Browser()
        b.Gehe("seiten/service/loginWelcome.aspx")
        Assert.EndsWith("service/login.aspx", b.Adresse.AbsolutePath)
    End Sub

    <Fact>
    Public Sub VeraltetesFormularGehtNachNichtGueltig()
        Dim b = Site.Standard.Angemeldet()
        ' The welcome page is saved, the page is loaded again, and then the saved form is posted.
        ' This stale form is expected to lead to nichtGueltig.aspx.
        Dim alt = b.Html
        b.Gehe("loginWelcome.aspx")
        b.Html = alt
        b.Sende(Nothing)
        Assert.EndsWith("service/nichtGueltig.aspx", b.Adresse.AbsolutePath)
    End Sub
End Class
