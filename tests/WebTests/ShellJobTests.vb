' Sign-out and session time-out (issue 3). Run mode 3 is in ShellTests.
Imports System.Net
Imports System.Text.RegularExpressions

Public Class ShellJobTests
    <Fact>
    Public Sub UserSignsOutAndTheNextPageAsksToSignInAgain()
        Dim name = "so" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Db.Exec("INSERT INTO users (serialno, username, password, role) VALUES (@p0, @p0, 'pw', '4')", name)
        Try
            Dim b As New Browser
            b.Login(name, "pw")
            b.Open(Browser.Attr(Regex.Match(b.Html, "<a[^>]*id=""ucHeader_hlLogout""[^>]*>").Value, "href"))
            Assert.EndsWith("pid=3", b.Url.ToString())
            b.Submit("btnNo")
            Assert.EndsWith("default.aspx?pid=1", b.Url.ToString())

            b.Open("default.aspx?pid=3")
            b.Submit("btnYes")
            Assert.EndsWith("UI/Pages/LogoutComp.aspx", b.Url.ToString())
            Assert.Matches("<a id=""hlM2"" href=""login.aspx""", b.Html)
            Dim log = IO.Path.Combine(Environment.GetEnvironmentVariable("RUN_DIR"), "eventlog", "Application")
            Assert.Contains(IO.Directory.GetFiles(log).Select(AddressOf IO.File.ReadAllText),
                            Function(t) t.Contains("InstanceID: 5204") AndAlso t.Contains("Username: " & name))

            b.Open("default.aspx?pid=1")
            Assert.Contains("login.aspx?Error=logout", b.Url.ToString())
            Assert.Contains(Resources.Resource.ERROR05, b.Html)
        Finally
            Db.Exec("DELETE FROM users WHERE serialno = @p0", name)
        End Try
    End Sub

    ''' <summary>A session the server has forgotten (as after Session.Timeout) comes back with a cookie it does not know.</summary>
    <Fact>
    Public Sub ExpiredSessionGoesToTheLoginPageWithTheTimeOutMinutes()
        Dim before = Db.Exec("SELECT webtimeout FROM syssetting")
        Try
            Db.Exec("UPDATE syssetting SET webtimeout = 7")
            Dim req = CType(WebRequest.Create(New Uri(New Uri(Browser.BaseUrl), "default.aspx?pid=41")), HttpWebRequest)
            req.CookieContainer = New CookieContainer
            req.CookieContainer.Add(New Uri(Browser.BaseUrl), New Cookie("ASP.NET_SessionId", Guid.NewGuid().ToString("N").Substring(0, 24)))
            Using resp = req.GetResponse(), r As New IO.StreamReader(resp.GetResponseStream())
                Assert.Contains("UI/Pages/login.aspx?Error=timeout", resp.ResponseUri.ToString())
                Dim html = r.ReadToEnd()
                Assert.Contains(Resources.Resource.ERROR03, html)
                Assert.Matches("id=""lblTimeOutValue"">7<", html)
            End Using

            ' 0 = no time-out: no minutes shown; below 0 = no database: ERROR10.
            Dim b As New Browser
            Db.Exec("UPDATE syssetting SET webtimeout = 0")
            Assert.DoesNotContain("lblTimeOutValue", b.Open("UI/Pages/login.aspx"))
            Db.Exec("UPDATE syssetting SET webtimeout = -1")
            Assert.Contains(Resources.Resource.ERROR10, b.Open("UI/Pages/login.aspx"))
        Finally
            Db.Exec("UPDATE syssetting SET webtimeout = @p0", before)
        End Try
    End Sub
End Class
