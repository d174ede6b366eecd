' Signing in, the home page and the shell around it (issues 2 and 3).
Public Class ShellTests
    <Fact>
    Public Sub AdminSignsInAndSeesTheHomePage()
        Dim b As New Browser
        b.Login("isecadmin", "admin123")
        Assert.EndsWith("default.aspx?pid=1", b.Url.ToString(), StringComparison.OrdinalIgnoreCase)
        Assert.Contains("default.aspx?pid=61", b.Html)                ' the admin menu
        Assert.Contains("1.1.2.0", b.Html)                            ' version
        Assert.Contains(CStr(Db.Exec("SELECT webcontact FROM syssetting")), b.Html)
        Assert.Contains(Resources.Resource.LoggingModeLabel, b.Html)
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsError04()
        Dim b As New Browser
        b.Login("isecadmin", "wrong")
        Assert.Contains("login.aspx", b.Url.ToString())
        Assert.Contains("ERROR04", b.Html)
    End Sub

    <Fact>
    Public Sub LimitationWithoutTrialFileSendsDefaultToTheErrorPage()
        SiteConfig.Configure("LOP=ON")
        Try
            Dim b As New Browser
            b.Login("isecadmin", "admin123")
            Assert.Contains("UI/Pages/ErrorPage.aspx", b.Url.ToString())
        Finally
            SiteConfig.Configure("LOP=OFF")
        End Try
    End Sub
End Class
