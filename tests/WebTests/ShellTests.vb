' Signing in, the home page and the shell around it.
Public Class ShellTests
    <Fact>
    Public Sub AdminSignsInAndSeesTheHomePage()
        Dim b As New Browser
        b.Login("isecadmin", "admin123")
        ' The comparison ignores case, since the redirect URL's case may differ.
        Assert.EndsWith("default.aspx?pid=1", b.Url.ToString(), StringComparison.OrdinalIgnoreCase)
        Assert.Contains("default.aspx?pid=61", b.Html)                ' the admin menu
        Assert.Contains("1.1.2.0", b.Html)                            ' version
        ' The home page must show the contact text stored in syssetting.
        Assert.Contains(CStr(Db.Exec("SELECT webcontact FROM syssetting")), b.Html)
        Assert.Contains(Resources.Resource.LoggingModeLabel, b.Html)
        ' Splitting on the link text gives one piece more than its number of occurrences, which is
        ' enough to compare before and after.
        Dim printerLinks = Function() b.Html.Split({Resources.Resource.LinkManagePrinter}, StringSplitOptions.None).Length
        Dim before = printerLinks()
        ' "postback" matches no input, so Submit posts it as __EVENTTARGET.
        b.Submit("postback")                                          ' a postback adds no second menu link
        Assert.Equal(before, printerLinks())
    End Sub

    <Fact>
    Public Sub AdminPagesSendOtherRolesOnlyTheRedirect()
        Dim serial = "sh" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Db.Exec("INSERT INTO users (serialno, username, password, role) VALUES (@p0, @p0, 'pw1', '4')", serial)
        Dim b As New Browser
        b.Login(serial, "pw1")
        ' With follow off, Html is the redirect response itself, which must not carry the admin
        ' page's success message.
        b.Open("default.aspx?pid=612", follow:=False)
        Assert.DoesNotContain("環境設定を変更しました", b.Html)
        b.Open("default.aspx?pid=662&Connection=NG", follow:=False)
        Assert.DoesNotContain("LDAP 設定を変更しました", b.Html)
        b.Open("default.aspx?pid=662")                                ' followed, the redirect leads home
        Assert.EndsWith("pid=1", b.Url.ToString())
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
        ' LOP=ON without any run mode set; Finally restores LOP=OFF for the other tests.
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
