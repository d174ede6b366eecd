' Sign-out and session time-out. Run mode 3 is in ShellTests.
Imports System.Text.RegularExpressions

Public Class ShellJobTests
    <Fact>
    Public Sub UserSignsOutAndTheNextPageAsksToSignInAgain()
        ' A random name, also used as the serial, so the user row is unique and easy to delete.
        Dim name = "so" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Db.Exec("INSERT INTO users (serialno, username, password, role) VALUES (@p0, @p0, 'pw', '4')", name)
        Try
            Dim b As New Browser
            b.Login(name, "pw")
            ' Takes the logout URL from the header link's own tag; Attr decodes its entities.
            b.Open(Browser.Attr(Regex.Match(b.Html, "<a[^>]*id=""ucHeader_hlLogout""[^>]*>").Value, "href"))
            Assert.EndsWith("pid=3", b.Url.ToString())
            ' No on the confirm page 3 leaves the user signed in and goes home.
            b.Submit("btnNo")
            Assert.EndsWith("default.aspx?pid=1", b.Url.ToString())

            b.Open("default.aspx?pid=3")
            ' Yes signs out and shows LogoutComp.aspx with a link back to login.
            b.Submit("btnYes")
            Assert.EndsWith("UI/Pages/LogoutComp.aspx", b.Url.ToString())
            Assert.Matches("<a id=""hlM2"" href=""login.aspx""", b.Html)
            ' Signing out writes event 5204 naming the user.
            Assert.Contains(SiteConfig.EventLogEntries(),
                            Function(t) t.Contains("InstanceID: 5204") AndAlso t.Contains("Username: " & name))

            ' After sign-out a member page redirects to login with Error=logout.
            b.Open("default.aspx?pid=1")
            Assert.Contains("login.aspx?Error=logout", b.Url.ToString())
            Assert.Contains(Resources.Resource.ERROR05, b.Html)
        Finally
            Db.Exec("DELETE FROM users WHERE serialno = @p0", name)
        End Try
    End Sub

    ''' <summary>Sign-in sets Session.Timeout to WebTimeout (kept under Mono by SessionTimeoutModule); a minute's wait.</summary>
    <Fact>
    Public Sub IdleSessionGoesToTheLoginPageAfterWebTimeoutMinutes()
        ' The current value is saved as returned by the query and written back unchanged in
        ' Finally.
        Dim before = Db.Exec("SELECT webtimeout FROM syssetting")
        Try
            Db.Exec("UPDATE syssetting SET webtimeout = 1")
            Dim b As New Browser
            b.Login("isecadmin", "admin123")
            ' 62 seconds outlasts the one-minute time-out with a two-second margin.
            Threading.Thread.Sleep(62000)
            b.Open("default.aspx?pid=6")
            Assert.Contains("UI/Pages/login.aspx?Error=timeout", b.Url.ToString())
            Assert.Contains(Resources.Resource.ERROR03, b.Html)
            ' The login page shows the time-out in minutes from syssetting.
            Assert.Matches("id=""lblTimeOutValue"">1<", b.Html)

            ' 0 = no time-out: no minutes shown; below 0 = no database: ERROR10.
            Db.Exec("UPDATE syssetting SET webtimeout = 0")
            ' Open returns the page HTML, so it can be asserted on directly.
            Assert.DoesNotContain("lblTimeOutValue", b.Open("UI/Pages/login.aspx"))
            Db.Exec("UPDATE syssetting SET webtimeout = -1")
            Assert.Contains(Resources.Resource.ERROR10, b.Open("UI/Pages/login.aspx"))
        Finally
            Db.Exec("UPDATE syssetting SET webtimeout = @p0", before)
        End Try
    End Sub
End Class
