' Admin area: environment settings and the limitation reset schedule, print logs, deleting print logs.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports TORDALOR.Web.Components.BU.LimitationOfPrintingManagement

Public Class AdminSettingsTests
    ''' <summary>
    ''' Only these columns are written back by RestoreSettings, so the tests can change them freely
    ''' and leave the others alone.
    ''' </summary>
    Private Const Cols As String = "webtimeout, webcontact, limitationenabled, resettype, resetdate1, resettime, resetinterval, resetdatetime"
    Private Const ThreadKey As String = "SessionThread"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private Shared Function SaveSettings() As String
        ' The single syssetting row as JSON, saved before a test changes it.
        Return CStr(Db.Exec("SELECT row_to_json(s)::text FROM syssetting s"))
    End Function

    Private Shared Sub RestoreSettings(json As String)
        ' json_populate_record turns the saved JSON back into a syssetting record, whose listed
        ' columns overwrite the current row.
        Db.Exec("UPDATE syssetting SET (" & Cols & ") = (SELECT " & Cols & " FROM json_populate_record(NULL::syssetting, @p0::json))", json)
    End Sub

    Private Shared Function NewUser(name As String, group As String) As String
        ' "A" plus 12 hex digits gives each user a unique serial number. Every new user starts
        ' with 5 pages printed, so a reset is seen as the value dropping to 0.
        Dim serial = "A" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Db.Exec("INSERT INTO users (serialno, username, password, role, groupcode, pageslimitprinted) VALUES (@p0, @p1, 'pw1', '4', @p2, 5)", serial, name, group)
        Return serial
    End Function

    Private Shared Function NewJob(serial As String, time As String, eventId As Integer, doc As String) As Integer
        ' Returns the new jobid. The serial number doubles as the user name.
        Return CInt(Db.Exec("INSERT INTO jobinfo (userserialno, username, starttime, eventid, documentname, pages) VALUES (@p0, @p0, @p1, @p2, @p3, 1) RETURNING jobid", serial, time, eventId, doc))
    End Function

    ''' <summary>How many entries of the site's event log contain text.</summary>
    Private Shared Function Logged(text As String) As Integer
        ' Callers count before and after an action and expect the count to grow by exactly one.
        Return SiteConfig.EventLogEntries().Where(Function(t) t.Contains(text)).Count()
    End Function

    ''' <summary>
    ''' The expected reset moment for a month-end schedule at 23:45. For example, any day in
    ''' February 2027 gives 2027/02/28 23:45.
    ''' </summary>
    Private Shared Function MonthEnd(d As Date) As Date
        Return New Date(d.Year, d.Month, Date.DaysInMonth(d.Year, d.Month), 23, 45, 0)
    End Function

    <Fact>
    Public Sub AdminSavesTimeoutAndContact()
        Dim saved = SaveSettings()
        ' The upper bound is exclusive, giving 30 to 998. The contact has an apostrophe and angle
        ' brackets. "O'Hara <" is 8 characters, so Substring(8, 6) is the random part.
        Dim timeout = New Random().Next(30, 999).ToString(), contact = "O'Hara <" & Guid.NewGuid().ToString("N").Substring(0, 6) & ">"
        Dim events = Logged("New TimeOut: " & timeout & ". Changer: isecadmin")
        Try
            Dim b As New Browser
            b.Login("isecadmin", "admin123")
            b.Open("default.aspx?pid=61")
            ' A non-numeric time-out must keep the form on pid 61, not reach the confirmation page
            ' 611.
            b.Submit("btnSend", "txtWebTimeout", "abc")                   ' not a number: nothing happens
            Assert.Contains("pid=61", b.Url.ToString())
            Assert.DoesNotContain("pid=611", b.Url.ToString())
            ' The save flow is 61 (form), then 611 (confirm), then btnHai, then 612 (done).
            b.Submit("btnSend", "txtWebTimeout", timeout, "txtWebContact", contact)
            Assert.EndsWith("pid=611", b.Url.ToString())
            Assert.Contains("&lt;" & contact.Substring(8, 6) & "&gt;", b.Html)      ' posted with "<", shown encoded
            b.Submit("btnHai")
            Assert.EndsWith("pid=612", b.Url.ToString())
            Assert.Equal(timeout & "|" & contact, Db.Exec("SELECT webtimeout || '|' || webcontact FROM syssetting"))
            Assert.Equal(events + 1, Logged("New TimeOut: " & timeout & ". Changer: isecadmin"))
            ' The login page shows the stored time-out to the next visitor, which proves it was
            ' saved, not only displayed.
            Assert.Contains("lblTimeOutValue"">" & timeout & "<", New Browser().Open("UI/Pages/login.aspx"))   ' the next sign-in's time-out
        Finally
            RestoreSettings(saved)
        End Try
    End Sub

    <Fact>
    Public Sub AdminSavesResetScheduleAndYesRestartsTheResetThread()
        Dim saved = SaveSettings()
        Dim serial = NewUser("r" & Guid.NewGuid().ToString("N").Substring(0, 8), "G1")
        ' This month's end at 23:45, or next month's if that moment has already passed.
        Dim nextReset = MonthEnd(Now)
        If nextReset < Now Then nextReset = MonthEnd(Now.AddMonths(1))
        ' The limitation feature needs both the config switch and run mode 2.
        SiteConfig.Configure("LOP=ON")
        Try
            SiteConfig.SetRunMode(2)
            Dim b As New Browser
            b.Login("isecadmin", "admin123")
            Db.Exec("UPDATE syssetting SET limitationenabled = 0")
            b.Open("default.aspx?pid=61")
            b.Submit("btnSend", "txtWebTimeout", "35")                    ' limitation off: no reset type is posted
            Assert.EndsWith("pid=611", b.Url.ToString())
            b.Open("default.aspx?pid=61")
            ' These form choices are expected to be stored as reset type 4 (month end) with
            ' interval 2 and time 23:45.
            b.Submit("btnSend", "chkBoxLimitationEnabled", "on", "LOPType", "LOPType3", "LOPTypeMonth", "LOPType32", "Interval3", "2", "ddlHour", "23", "ddlMinute", "45")
            Assert.EndsWith("pid=611", b.Url.ToString())
            Assert.Contains("2" & Resources.Resource.IntervalMonth, b.Html)
            b.Submit("btnHai")
            Assert.EndsWith("pid=612", b.Url.ToString())
            Assert.Equal("1|4|2|23:45|" & nextReset.ToString("yyyy/MM/dd HH:mm", Inv),
                Db.Exec("SELECT concat_ws('|', limitationenabled, resettype, resetinterval, resettime, to_char(resetdatetime, 'YYYY/MM/DD HH24:MI')) FROM syssetting"))
            b.Open("default.aspx?pid=61")
            Assert.Contains(nextReset.ToString("yyyy/MM/dd HH:mm", Inv), b.Html)
            ' An empty interval must give ERROR11 rather than keep the stored value.
            b.Submit("btnSend", "Interval3", "")                          ' interval box emptied: an error, not "unchanged"
            Assert.Contains(Resources.Resource.ERROR11, b.Html)

            ' A reset that has passed: saving again restarts the thread, which starts the new period at once.
            Db.Exec("UPDATE syssetting SET resetdatetime = @p0", MonthEnd(nextReset.AddMonths(-2)))
            b.Open("default.aspx?pid=61")
            b.Submit("btnSend", "txtWebContact", "reset " & serial)
            b.Submit("btnHai")
            ' Waits up to 10 s (20 × 500 ms) for the restarted thread to reset the user.
            For i = 1 To 20
                If CInt(Db.Exec("SELECT pageslimitprinted FROM users WHERE serialno = @p0", serial)) = 0 Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.Equal(0, CInt(Db.Exec("SELECT pageslimitprinted FROM users WHERE serialno = @p0", serial)))
            Assert.Equal(nextReset, CDate(Db.Exec("SELECT resetdatetime FROM syssetting")))

            ' A database error in a pass (the users' reset refused once) does not end the thread: it tries again.
            Dim refused = Logged("reset refused")
            Db.Exec("UPDATE users SET pageslimitprinted = 5 WHERE serialno = @p0", serial)
            ' The trigger makes every UPDATE on users fail, so the thread's pass fails with an
            ' error and the error is logged.
            Db.Exec("CREATE FUNCTION t_refuse() RETURNS trigger LANGUAGE plpgsql AS 'BEGIN RAISE EXCEPTION ''reset refused''; END';" &
                    "CREATE TRIGGER t_refuse BEFORE UPDATE ON users FOR EACH STATEMENT EXECUTE FUNCTION t_refuse()")
            Db.Exec("UPDATE syssetting SET resetdatetime = @p0", MonthEnd(nextReset.AddMonths(-2)))
            b.Open("default.aspx?pid=61")
            b.Submit("btnSend", "txtWebContact", "refused " & serial)
            b.Submit("btnHai")
            For i = 1 To 20
                If Logged("reset refused") > refused Then Exit For
                Threading.Thread.Sleep(500)
            Next
            ' Nothing is saved after the trigger goes; the running thread must retry by itself.
            ' The 70 s wait allows for the delay between its passes.
            Db.Exec("DROP TRIGGER t_refuse ON users; DROP FUNCTION t_refuse(); UPDATE syssetting SET resetdatetime = @p0", MonthEnd(nextReset.AddMonths(-2)))
            For i = 1 To 70
                If CInt(Db.Exec("SELECT pageslimitprinted FROM users WHERE serialno = @p0", serial)) = 0 Then Exit For
                Threading.Thread.Sleep(1000)
            Next
            Assert.Equal(0, CInt(Db.Exec("SELECT pageslimitprinted FROM users WHERE serialno = @p0", serial)))
        Finally
            ' Runs even after a failed assertion, so the trigger cannot be left blocking other
            ' tests.
            Db.Exec("DROP TRIGGER IF EXISTS t_refuse ON users; DROP FUNCTION IF EXISTS t_refuse()")
            RestoreSettings(saved)
            SiteConfig.Configure("LOP=OFF")
        End Try
    End Sub

    <Fact>
    Public Sub AdminListsTheJobsOfTheChosenGroup()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 8), today = Now.ToString("yyyy/MM/dd", Inv)
        Dim a = NewUser("a" & tag, "GA" & tag), other = NewUser("b" & tag, "GB" & tag)
        Dim j1 = NewJob(a, today & " 00:00:01", 1, "docA1" & tag)
        NewJob(a, today & " 00:00:02", 101, "docA2" & tag)
        NewJob(other, today & " 00:00:03", 1, "docB" & tag)
        Dim b As New Browser
        b.Login("isecadmin", "admin123")
        b.Open("default.aspx?pid=62")
        ' The "all" option must come before this test's group in the page.
        Assert.InRange(b.Html.IndexOf(">" & Resources.Resource.AllInJapanese & "<"), 0, b.Html.IndexOf(">GA" & tag & "<"))
        b.Submit("btnView", "lblGroup", "GA" & tag)
        Assert.EndsWith("pid=621", b.Url.ToString())
        Assert.DoesNotContain("docB" & tag, b.Html)
        ' Whitespace is collapsed so the pattern can find the DarkOrange style and docA2 within
        ' one table row.
        Assert.Matches("background-color:DarkOrange;(?:(?!</tr>).)*docA2" & tag, Regex.Replace(b.Html, "\s+", " "))   ' rejected direct print
        ' Sort column 5 orders by document name, ascending, so docA1 comes first.
        b.Open("default.aspx?pid=621&SortBy=5")                                       ' document name, ascending
        Assert.InRange(b.Html.IndexOf("docA1" & tag), 0, b.Html.IndexOf("docA2" & tag))
        b.Submit("btnDownloadCSV")
        Assert.Contains("PrintLogsList.csv", b.Disposition)
        Assert.Contains("""docA2" & tag & """", b.Html)
        Assert.DoesNotContain("docB" & tag, b.Html)
        ' The download is the CSV alone, with no page markup around it.
        Assert.DoesNotContain("<html", b.Html)
        ' The detail page for the admin section, pid 622, must show the chosen job.
        b.Open("default.aspx?pid=622&JobID=" & j1)
        Assert.Contains("docA1" & tag, b.Html)
    End Sub

    <Fact>
    Public Sub AdminDeletesThePrintLogsOfADateRange()
        Dim tag = Guid.NewGuid().ToString("N").Substring(0, 8), y = Now.Year.ToString()
        Dim serial = NewUser("d" & tag, "G1")
        ' Both ends of the range are inclusive to the second, and the job at the next midnight
        ' stays.
        NewJob(serial, y & "/01/01 00:00:00", 1, "in1" & tag)
        NewJob(serial, y & "/01/02 23:59:59", 1, "in2" & tag)
        NewJob(serial, y & "/01/03 00:00:00", 1, "out" & tag)
        Dim detail = "From Date: " & y & "/01/01 00:00:00. To Date: " & y & "/01/02 23:59:59. Changer: isecadmin"
        Dim events = Logged(detail)
        Dim b As New Browser
        b.Login("isecadmin", "admin123")
        b.Open("default.aspx?pid=63")
        ' A start date after the end date gives ERROR02 and deletes nothing.
        b.Submit("btnDelete", "ddlFM", "1", "ddlFD", "3", "ddlTM", "1", "ddlTD", "2")   ' from after to
        Assert.Contains(Resources.Resource.ERROR02, b.Html)
        b.Submit("btnDelete", "ddlFM", "1", "ddlFD", "1", "ddlTM", "1", "ddlTD", "2")
        Assert.EndsWith("pid=631", b.Url.ToString())
        Assert.Contains(y & "/01/01 ~ " & y & "/01/02", b.Html)
        b.Submit("btnHai")
        Assert.EndsWith("pid=632", b.Url.ToString())
        Assert.Equal("out" & tag, Db.Exec("SELECT string_agg(documentname, ',') FROM jobinfo WHERE userserialno = @p0", serial))
        Assert.Equal(events + 1, Logged(detail))
    End Sub

    <Fact>
    Public Sub NextResetFollowsEachScheduleType()
        ' Arguments are type, interval, Date1 and the start date, with the time fixed at 05:30.
        ' Type 1 steps by days, 2 by weeks, 3 by months on a day, 4 to month end, and 5 yearly.
        Dim f = Function(type As Integer, interval As Integer, date1 As Integer, from As String) LimitationOfPrintingOperator.NextResetDateTime(type, interval, date1, "05:30",
            Date.ParseExact(from, "yyyy/MM/dd", Inv)).ToString("yyyy/MM/dd HH:mm", Inv)
        Assert.Equal("2026/12/18 05:30", f(1, 3, 0, "2026/12/15"))      ' every 3 days
        Assert.Equal("2026/12/28 05:30", f(2, 2, 2, "2026/12/14"))      ' every 2 weeks on Monday (Date1 2, 1 = Sunday)
        ' Thursday 2026/12/10 plus one week is Thursday 12/17, and the following Monday is 12/21.
        Assert.Equal("2026/12/21 05:30", f(2, 1, 2, "2026/12/10"))      ' a week on from a Thursday, then the Monday
        Assert.Equal("2027/02/28 05:30", f(3, 1, 31, "2027/01/31"))     ' day 31, clamped to February's end
        Assert.Equal("2027/03/31 05:30", f(3, 1, 31, "2027/02/28"))     ' and back on the 31st
        Assert.Equal("2027/05/31 05:30", f(4, 1, 0, "2027/04/30"))      ' month end
        Assert.Equal("2028/02/29 05:30", f(5, 1, 229, "2027/02/28"))    ' yearly on 2/29 (Date1 = month * 100 + day)
        Assert.Equal("2029/02/28 05:30", f(5, 1, 229, "2028/02/29"))    ' clamped in a common year
        Assert.Equal("2026/11/30 05:30", f(4, -1, 0, "2026/12/31"))     ' a negative interval steps back (period start)
        ' Type 0 is not a schedule type and must throw.
        Assert.Throws(Of ArgumentException)(Function() f(0, 1, 1, "2026/12/15"))
    End Sub

    <Fact>
    Public Sub ResetMovesTheScheduleOnAndStartsEveryUsersNewPeriod()
        Dim saved = SaveSettings()
        Dim serial = NewUser("p" & Guid.NewGuid().ToString("N").Substring(0, 8), "G1")
        ' Worked example: if now is day D at 10:00, late is D−3 at 05:30. Steps of 2 days give D−1
        ' at 05:30, which is past, then D+1 at 05:30, so the missed periods are skipped.
        Dim late = Now.Date.AddDays(-3).AddHours(5).AddMinutes(30), expected = late
        While expected <= Now
            expected = expected.AddDays(2)
        End While
        Try
            Db.Exec("UPDATE syssetting SET resettype = 1, resetinterval = 2, resetdate1 = 0, resettime = '05:30', resetdatetime = @p0", late)
            ' True while the stored reset time has passed; after LimitationResetSysSetting moves
            ' it on, the next check is False.
            Assert.True(LimitationOfPrintingOperator.CheckResetTime(ThreadKey))
            LimitationOfPrintingOperator.LimitationResetSysSetting(ThreadKey)       ' every 2 days, missed periods skipped
            Assert.Equal(expected, CDate(Db.Exec("SELECT resetdatetime FROM syssetting")))
            Assert.False(LimitationOfPrintingOperator.CheckResetTime(ThreadKey))
            LimitationOfPrintingOperator.LimitationResetUsers(ThreadKey)
            Assert.Equal(0, CInt(Db.Exec("SELECT pageslimitprinted FROM users WHERE serialno = @p0", serial)))
            Dim ms = (expected - Now).TotalMilliseconds
            ' The wait until the next reset, in milliseconds, must be within 5 s below the value
            ' computed here.
            Assert.InRange(LimitationOfPrintingOperator.GetResetTimeInterval(ThreadKey), ms - 5000, ms)
            ' The current period runs from one interval before the next reset up to that reset.
            Assert.Equal(expected.AddDays(-2).ToString("yyyy/MM/dd HH:mm", Inv) & " - " & expected.ToString("yyyy/MM/dd HH:mm", Inv),
                LimitationOfPrintingOperator.GetLimitationPeriod(ThreadKey))
        Finally
            RestoreSettings(saved)
        End Try
    End Sub
End Class
