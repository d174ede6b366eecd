' The four pages print agents post XML to: job reports with print limitation, user counters,
' and the settings (UUS) and software (ASU) update checks.
Imports System.Xml

Public Class AgentTests
    Private Shared Function Post(page As String, xml As String) As XmlDocument
        Dim reply As New XmlDocument
        ' A fresh Browser sends no cookie, like an agent. LoadXml throws if the reply is not XML.
        reply.LoadXml(New Browser().Open("UI/Pages/Connectivity/ReceiveSend" & page & ".aspx", xml, "text/xml"))
        Return reply
    End Function

    ''' <summary>The text at path under Reply, Nothing when the reply has no such element.</summary>
    Private Shared Function V(reply As XmlDocument, path As String) As String
        Dim node = reply.SelectSingleNode("/Reply/" & path)
        ' Returning Nothing for a missing element lets the tests assert with Assert.Null that a
        ' reply leaves a part out.
        Return If(node Is Nothing, Nothing, node.InnerText)
    End Function

    Private Shared Function Job(client As String, user As String, pages As Integer, Optional doc As String = "a.doc", Optional printer As String = "PRN") As String
        ' The values are joined into the XML without escaping, so callers pass only text that is
        ' valid as element content. StartTime is the current local time in the format yyyy/MM/dd
        ' HH:mm:ss.
        Return "<?xml version=""1.0"" encoding=""UTF-8""?><Request><RunMode><Client>" & client & "</Client></RunMode><UpdateJob><JobList><JobInfo>" &
            "<LCJobID>0</LCJobID><UserName>" & user & "</UserName><IPAddress>10.0.0.9</IPAddress><StartTime>" & Now.ToString("yyyy/MM/dd HH:mm:ss") &
            "</StartTime><DocumentName>" & doc & "</DocumentName><Pages>" & pages & "</Pages><PrinterName>" & printer &
            "</PrinterName><EventID>102</EventID></JobInfo></JobList></UpdateJob></Request>"
    End Function

    ''' <summary>A user (serial no. = name) with password "pw", 5 pages so far, printed/max pages of the limitation.</summary>
    Private Shared Function NewUser(Optional printed As Integer = 0, Optional max As Integer = 0, Optional name As String = Nothing) As String
        name = If(name, "ag" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' @p0 fills both serialno and username, so the agent's user name is the serial number.
        ' With pagescurrent at 5, a three-page job makes it 8.
        Db.Exec("INSERT INTO users (serialno, username, password, role, pagescurrent, pageslimitdefault, pageslimitprinted) VALUES (@p0, @p0, 'pw', '4', 5, @p1, @p2)", name, max, printed)
        Return name
    End Function

    Private Shared Function Query(kind As String, current As String) As String
        ' The request has line breaks, indentation and an XML comment, so the pages must read
        ' formatted XML. kind chooses QuerySetting or QuerySoftware.
        Return "<?xml version=""1.0""?>" & vbLf & "<Request>" & vbLf & "  <!-- agent -->" & vbLf & "  <RunMode>" & vbLf & "    <Client>Logging mode</Client>" & vbLf &
            "  </RunMode>" & vbLf & "  <Query" & kind & "><Version><Current>" & current & "</Current></Version></Query" & kind & ">" & vbLf & "</Request>"
    End Function

    ''' <summary>Publishes version under folder (UUS/ or ASU/) at the site root, as an admin does.</summary>
    Private Shared Sub Publish(folder As String, versionFile As String, version As String, ParamArray files() As String)
        ' The version folder is created, then the version file naming the new version, and then
        ' each file with the content "x". Callers delete the folder in a Finally block.
        Dim dir = IO.Path.Combine(SiteConfig.Root, folder)
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, version))
        IO.File.WriteAllText(IO.Path.Combine(dir, versionFile), "<?xml version=""1.0"" encoding=""UTF-8""?><Version><New>" & version & "</New></Version>")
        For Each f In files
            IO.File.WriteAllText(IO.Path.Combine(dir, version, f), "x")
        Next
    End Sub

    <Fact>
    Public Sub LoggingModeJobIsStoredAndShownInTheUsersPrintStatusList()
        Dim user = NewUser(), doc = user & ".doc"
        Dim r = Post("JobInfo", Job("Logging mode", user, 3, doc))
        Assert.Equal("0", V(r, "PrintableCode"))
        Assert.Equal(user, V(r, "UserInfo/SerialNo"))
        ' The user started with 5 pages, and 5 + 3 = 8.
        Assert.Equal("8", V(r, "UserInfo/PagesCurrent"))
        ' The JobID in the reply is the jobid of the row the page stored.
        Assert.Equal(CStr(Db.Exec("SELECT jobid FROM jobinfo WHERE userserialno = @p0 AND documentname = @p1 AND pages = 3", user, doc)), V(r, "UpdateJob/JobList/JobInfo/JobID"))
        Dim b As New Browser
        b.Login(user, "pw")
        b.Open("default.aspx?pid=41")
        ' Viewing the print status on pid=41 leads to pid=411, which must list the document just
        ' posted.
        b.Submit("btnView")
        Assert.Contains("pid=411", b.Url.ToString())
        Assert.Contains(doc, b.Html)
        ' Fields in another order, and one the page does not know, are read all the same (the request hung).
        r = Post("JobInfo", Job("Logging mode", user, 2, "b" & doc).Replace("<LCJobID>0</LCJobID>", "").Replace("</EventID>", "</EventID><LCJobID>0</LCJobID><Agent>x</Agent>"))
        ' 8 + 2 = 10, so the reordered job was counted.
        Assert.Equal("10", V(r, "UserInfo/PagesCurrent"))
        Assert.Equal(1L, Db.Exec("SELECT count(*) FROM jobinfo WHERE documentname = @p0 AND pages = 2", "b" & doc))
        ' A page count that is no number: the job is not stored, but the agent still gets a reply.
        r = Post("JobInfo", Job("Logging mode", user, 1, "c" & doc).Replace("<Pages>1</Pages>", "<Pages>one</Pages>"))
        ' The reply still carries the server's run mode, 1 here.
        Assert.Equal("1", V(r, "RunMode/Server"))
        Assert.Equal(0L, Db.Exec("SELECT count(*) FROM jobinfo WHERE documentname = @p0", "c" & doc))
    End Sub

    <Fact>
    Public Sub JobOfAnUnknownNameIsStoredUnderTheUnknownUser()
        Dim name = "nobody" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim r = Post("JobInfo", Job("Logging mode", name, 2))
        Assert.Equal("0", V(r, "PrintableCode"))
        ' A name with no account is stored under the shared Unknown account. The sent name is kept
        ' in the job's description column.
        Assert.Equal("Unknown", V(r, "UserInfo/SerialNo"))
        Assert.Equal(CStr(Db.Exec("SELECT pagescurrent FROM users WHERE serialno = 'Unknown'")), V(r, "UserInfo/PagesCurrent"))
        Assert.Equal("Unknown", Db.Exec("SELECT username FROM jobinfo WHERE description = @p0", name))
        ' Login returns the page HTML, which must carry WARNING01 for the Unknown account.
        Assert.Contains("WARNING01", New Browser().Login("Unknown", ""))       ' the shared account has no rights
    End Sub

    <Fact>
    Public Sub NamesWithQuotesAreMatchedAndStoredAsSent()
        ' The apostrophes in the serial number and the document name check that quotes survive the
        ' matching and the storing unchanged.
        Dim user = NewUser(name:="O'B" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim r = Post("JobInfo", Job("Logging mode", user, 1, "it's.doc"))
        Assert.Equal(user, V(r, "UserInfo/SerialNo"))
        Assert.Equal("it's.doc", Db.Exec("SELECT documentname FROM jobinfo WHERE userserialno = @p0", user))
    End Sub

    <Fact>
    Public Sub LimitationModeRefusesAJobOverTheLimitAndSpecialModeAnUnknownPrinter()
        ' With 4 of 5 pages printed, the first one-page job is allowed and brings the count to 5.
        ' The second job would make 6 and is refused.
        Dim user = NewUser(printed:=4, max:=5)
        Try
            ' Limitation mode needs LOP=ON, a run mode of 2 and limitationenabled = 1, set up in
            ' that order.
            SiteConfig.Configure("LOP=ON", "LUP=OFF")
            SiteConfig.SetRunMode(2)
            Db.Exec("UPDATE syssetting SET limitationenabled = 1")
            Dim r = Post("JobInfo", Job("Limitation mode", user, 1))
            Assert.Equal("0", V(r, "PrintableCode"))
            Assert.Equal("5", V(r, "UserInfo/PagesPrinted"))
            r = Post("JobInfo", Job("Limitation mode", user, 1))
            Assert.Equal("5", V(r, "PrintableCode"))
            Assert.Equal("true", V(r, "LimitationEnabled"))
            Assert.Equal("5", V(r, "UserInfo/PagesMax"))
            ' The refused job gets no UpdateJob in the reply, and no second row is stored.
            Assert.Null(V(r, "UpdateJob"))
            Assert.Equal(1L, Db.Exec("SELECT count(*) FROM jobinfo WHERE userserialno = @p0", user))
            r = Post("QueryUserInfo", "<Request><RunMode><Client>Limitation mode</Client></RunMode><UserName>" & user & "</UserName></Request>")
            Assert.Equal("5", V(r, "UserInfo/PagesPrinted"))
            Assert.NotEmpty(V(r, "UserInfo/LimitationPeriod"))

            ' The limitation is switched off while LUP is turned on and the run mode is set again,
            ' then switched back on.
            Db.Exec("UPDATE syssetting SET limitationenabled = 0")
            SiteConfig.Configure("LUP=ON")
            SiteConfig.SetRunMode(2)
            Db.Exec("UPDATE syssetting SET limitationenabled = 1")
            ' A zero-page job for a printer that does not exist gets PrintableCode 2 and Existence
            ' false, and no job row is stored.
            r = Post("JobInfo", Job("Limitation mode", user, 0, printer:="NoSuchPrinter" & user))
            Assert.Equal("2", V(r, "PrintableCode"))
            Assert.Equal("false", V(r, "PrinterSettings/Existence"))
            Assert.Equal(1L, Db.Exec("SELECT count(*) FROM jobinfo WHERE userserialno = @p0", user))
        Finally
            ' The Finally block restores the limitation setting and the LOP and LUP options for
            ' the other tests.
            Db.Exec("UPDATE syssetting SET limitationenabled = 0")
            SiteConfig.Configure("LOP=OFF", "LUP=ON")
        End Try
    End Sub

    <Fact>
    Public Sub QueryUserInfoGivesTheCountersOfAKnownOrTheUnknownUser()
        Dim user = NewUser()
        Dim r = Post("QueryUserInfo", "<Request><RunMode><Client>Logging mode</Client></RunMode><UserName>" & user & "</UserName></Request>")
        Assert.Equal(user, V(r, "UserInfo/SerialNo"))
        Assert.Equal("5", V(r, "UserInfo/PagesCurrent"))
        ' The same query in indented, multi-line form for a user name with no account returns the
        ' Unknown serial and echoes the name that was sent.
        r = Post("QueryUserInfo", "<Request>" & vbLf & "  <RunMode>" & vbLf & "    <Client>Logging mode</Client>" & vbLf & "  </RunMode>" & vbLf & "  <UserName>nobody</UserName>" & vbLf & "</Request>")
        Assert.Equal("Unknown", V(r, "UserInfo/SerialNo"))
        Assert.Equal("nobody", V(r, "UserInfo/UserName"))
    End Sub

    <Fact>
    Public Sub QuerySettingOffersOnlyANewerPublishedVersion()
        ' Before anything is published, no update is offered.
        Assert.Equal("0", V(Post("QuerySetting", Query("Setting", "20070702.1")), "QuerySetting/NeedsToUpdate"))
        Try
            ' "20070702.10" must rank above "20070702.9", so the parts are compared as numbers: a
            ' text comparison would put ".9" first. Only setting.xml is listed, in upper case, and
            ' readme.txt is left out.
            Publish("UUS", "MaxSettingVersion.xml", "20070702.10", "setting.xml", "readme.txt")
            Dim r = Post("QuerySetting", Query("Setting", "20070702.9"))
            Assert.Equal("1", V(r, "QuerySetting/NeedsToUpdate"))
            Assert.Equal("20070702.10", V(r, "QuerySetting/Version/New"))
            Assert.Equal("UUS/20070702.10/", V(r, "QuerySetting/URL"))
            Assert.Equal("SETTING.XML", V(r, "QuerySetting/FileList"))
            ' An empty version, or a shorter one such as "2007", still counts as older.
            For Each current In {"", "2007"}        ' an agent with no version yet, or a shorter one
                Assert.Equal("1", V(Post("QuerySetting", Query("Setting", current)), "QuerySetting/NeedsToUpdate"))
            Next
            ' An agent already on the published version is not offered it again.
            Assert.Equal("0", V(Post("QuerySetting", Query("Setting", "20070702.10")), "QuerySetting/NeedsToUpdate"))
        Finally
            ' The UUS folder is removed, so the other tests see no published setting version.
            IO.Directory.Delete(IO.Path.Combine(SiteConfig.Root, "UUS"), True)
        End Try
    End Sub

    <Fact>
    Public Sub QuerySoftwareOffersOnlyANewerPublishedVersion()
        Assert.Equal("0", V(Post("QuerySoftware", Query("Software", "1.0.2.0")), "QuerySoftware/NeedsToUpdate"))
        Try
            Publish("ASU", "MaxSoftwareVersion.xml", "1.0.10.0", "Agent.msi")
            Dim r = Post("QuerySoftware", Query("Software", "1.0.2.0"))
            Assert.Equal("1", V(r, "QuerySoftware/NeedsToUpdate"))
            Assert.Equal("ASU/1.0.10.0/", V(r, "QuerySoftware/URL"))
            ' Unlike the setting reply, the software FileList holds File elements.
            Assert.Equal("Agent.msi", V(r, "QuerySoftware/FileList/File"))
            Assert.Equal("0", V(Post("QuerySoftware", Query("Software", "1.0.10.0")), "QuerySoftware/NeedsToUpdate"))
        Finally
            IO.Directory.Delete(IO.Path.Combine(SiteConfig.Root, "ASU"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ManyAgentSessionsLeaveTheDatabaseConnectionsBounded()
        ' Agents send no cookie: every request is a new session. More of them than PostgreSQL's max_connections.
        For i = 1 To 1000
            ' Each post opens a new session, 1,000 in all.
            Assert.Equal("0", V(Post("QuerySetting", Query("Setting", "20070702.1")), "QuerySetting/NeedsToUpdate"))
        Next
        ' The sessions open on the tordalor database must number between 1 and 100.
        Assert.InRange(CLng(Db.Exec("SELECT count(*) FROM pg_stat_activity WHERE datname = 'tordalor'")), 1L, 100L)   ' Npgsql's pool size
        Dim user = NewUser()
        ' After the flood of posts, a job is still accepted and a user can still log in and reach
        ' pid=1.
        Assert.Equal("0", V(Post("JobInfo", Job("Logging mode", user, 1)), "PrintableCode"))
        Dim b As New Browser
        b.Login(user, "pw")
        Assert.EndsWith("default.aspx?pid=1", b.Url.ToString(), StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub ClientsOfAnotherModeAndRunMode3GetTheRunModeOnly()
        Dim user = NewUser()
        ' In the default run mode a Limitation mode client gets PrintableCode 1, no UserInfo, and
        ' no stored job.
        Dim r = Post("JobInfo", Job("Limitation mode", user, 1))
        Assert.Equal("1", V(r, "PrintableCode"))
        Assert.Null(V(r, "UserInfo"))
        Assert.Equal(0L, Db.Exec("SELECT count(*) FROM jobinfo WHERE userserialno = @p0", user))
        For Each page In {"QueryUserInfo", "QuerySetting", "QuerySoftware"}
            ' The other pages answer a client of the wrong mode with a single child element.
            Assert.Equal(1, Post(page, Job("Limitation mode", user, 1)).DocumentElement.ChildNodes.Count)
        Next
        ' In run mode 3, every page answers with nothing but the run mode. The Finally block sets
        ' the run mode back to 1.
        SiteConfig.SetRunMode(3)
        Try
            For Each page In {"JobInfo", "QueryUserInfo", "QuerySetting", "QuerySoftware"}
                r = Post(page, Job("Logging mode", user, 1))
                Assert.Equal("3", V(r, "RunMode/Server"))
                Assert.Equal(1, r.DocumentElement.ChildNodes.Count)
            Next
            Assert.Equal(0L, Db.Exec("SELECT count(*) FROM jobinfo WHERE userserialno = @p0", user))
        Finally
            SiteConfig.SetRunMode(1)
        End Try
    End Sub
End Class
