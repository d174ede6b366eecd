' The user area: print status search and list, CSV download, job detail, changing one's password.
Imports System.Net
Imports System.Text.RegularExpressions
Imports TORDALOR.Web.Components.DataAccess

Public Class UserAreaTests
    ''' <summary>
    ''' The same date prefix as in ApproverTests, fixed once for all tests of this class.
    ''' </summary>
    Private Shared ReadOnly Today As String = DateTime.Now.ToString("yyyy/MM/dd")

    ''' <summary>A new user of role 4 with password pw1; gives the serial number (the name is "n" + serial).</summary>
    Private Shared Function NewUser() As String
        ' "ua" plus 10 hex characters gives a 12-character serial, unique per call.
        Dim serial = "ua" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Db.Exec("INSERT INTO users (serialno, username, password, role) VALUES (@p0, 'n' || @p0, 'pw1', '4')", serial)
        Return serial
    End Function

    ''' <summary>A job of the user at today's time (HH:mm:ss); gives its job ID.</summary>
    Private Shared Function NewJob(serial As String, time As String, eventId As Integer, doc As String, pages As Integer, Optional user As String = Nothing) As Integer
        ' A time longer than 8 characters is taken as a full date and time. pagescurrent is pages
        ' + 100, so a 5-page job shows 105 in the cumulative column. COALESCE keeps 'n' + serial
        ' unless another user name is passed; DBNull stands for none.
        Return CInt(Db.Exec("INSERT INTO jobinfo (userserialno, username, starttime, eventtime, eventid, documentname, pages, pagescurrent)" &
            " VALUES (@p0, COALESCE(@p5, 'n' || @p0), @p1, @p1, @p2, @p3, @p4, @p4 + 100) RETURNING jobid", serial, If(time.Length > 8, time, Today & " " & time), eventId, doc, pages, If(user, DBNull.Value)))
    End Function

    Private Shared Function SignIn(serial As String, Optional password As String = "pw1") As Browser
        Dim b As New Browser
        ' The user name is "n" + serial, as NewUser stores it.
        b.Login("n" & serial, password)
        Return b
    End Function

    ''' <summary>Runs the search of pid 41 with the fields changed as given.</summary>
    Private Shared Sub Search(b As Browser, ParamArray fields() As String)
        ' Opening pid 41 first gives Submit a fresh search form, whatever page the browser was on.
        b.Open("default.aspx?pid=41")
        b.Submit("btnView", fields)
    End Sub

    ''' <summary>The job IDs of the list rows, in order.</summary>
    Private Shared Function JobIds(html As String) As String
        ' The job IDs of the list links, in page order, joined by commas.
        Return String.Join(",", Regex.Matches(html, "pid=412&amp;JobID=(\d+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    Private Shared Function Label(html As String, id As String) As String
        ' Finds the element whose id ends in _ + id and decodes its text. Expected values like
        ' "host<b>1" compare as plain text; the result is "" when absent.
        Return WebUtility.HtmlDecode(Regex.Match(html, "id=""[^""]*_" & id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    <Fact>
    Public Sub UserSearchesListsSortsAndPagesOwnJobs()
        ' The other user's job and the job from last month must never appear in this user's lists.
        Dim serial = NewUser(), other = NewUser()
        Dim j1 = NewJob(serial, "00:00:01", 1, "doc one", 5), j2 = NewJob(serial, "00:00:02", 101, "doc two", 0)
        ' j4 is stored under the name "Unknown" and is the row coloured Yellow.
        Dim j3 = NewJob(serial, "00:00:03", 102, "doc three", 2), j4 = NewJob(serial, "00:00:04", 1, "doc four", 9, "Unknown")
        NewJob(other, "00:00:05", 1, "not mine", 1)
        NewJob(serial, DateTime.Now.AddMonths(-1).ToString("yyyy/MM/") & "01 12:00:00", 1, "last month", 1)
        Dim b = SignIn(serial)
        b.Open("default.aspx?pid=4")
        Assert.Contains("href=""default.aspx?pid=41""", b.Html)
        Assert.Contains("href=""default.aspx?pid=42""", b.Html)
        b.Submit("btnBackOnOne")
        Assert.EndsWith("pid=1", b.Url.ToString())

        ' Unchecking direct-print-printed drops j3, the event 102 job, leaving j4, j2, j1.
        Search(b, "cbEventDirectPrintPrinted", Nothing)
        Assert.EndsWith("pid=411", b.Url.ToString())
        Assert.Equal($"{j4},{j2},{j1}", JobIds(b.Html))
        Search(b)
        Assert.Equal($"{j4},{j3},{j2},{j1}", JobIds(b.Html))
        Assert.Contains("全 4 件中 1-4 件を表示", b.Html)
        ' Spaces in document names come out as &nbsp;.
        Assert.Matches($"<tr>\s*<td><a[^>]*JobID={j1}"">{j1}</a></td><td>印刷要求</td><td>{Today} 00:00:01</td><td>n{serial}</td><td>doc&nbsp;one</td><td>5</td><td>105</td>", b.Html)
        ' The event 101 row with 0 pages shows an empty pages cell but still shows 100 cumulative.
        Assert.Matches($"<tr style=""background-color:DarkOrange;"">\s*<td><a[^>]*JobID={j2}"">{j2}</a></td><td>直接印刷拒否</td>.*<td>doc&nbsp;two</td><td></td><td>100</td>", b.Html)
        Assert.Matches($"<tr style=""background-color:#FAC525;"">\s*<td><a[^>]*JobID={j3}""", b.Html)
        Assert.Matches($"<tr style=""background-color:Yellow;"">\s*<td><a[^>]*JobID={j4}""", b.Html)

        b.Open("default.aspx?pid=411&SortBy=6")                      ' pages, ascending first
        Assert.Equal($"{j2},{j3},{j1},{j4}", JobIds(b.Html))
        Assert.Contains("SortBy=6>印刷枚数</a>▲", b.Html)
        ' The same SortBy a second time turns the order to descending.
        b.Open("default.aspx?pid=411&SortBy=6")
        Assert.Equal($"{j4},{j1},{j3},{j2}", JobIds(b.Html))

        ' Eight jobs with pages 10 to 17, later than j1–j4, make 12 in all. Ten per page leaves j2
        ' and j1 for page 2.
        For i = 10 To 17 : NewJob(serial, "00:01:" & i, 1, "bulk", i) : Next
        Search(b)
        Assert.Contains("全 12 件中 1-10 件を表示", b.Html)
        ' Page link "2" is a __doPostBack link; its target is taken from the markup and posted as
        ' a link-button click.
        b.Submit(Regex.Match(b.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">2<").Groups(1).Value)
        Assert.Contains("全 12 件中 11-12 件を表示", b.Html)
        Assert.Equal($"{j2},{j1}", JobIds(b.Html))
        Assert.Contains("SortBy=3>印刷開始日時</a>▼", b.Html)
        ' The option value is the count followed by the resource text.
        Search(b, "ddlDisplayNumber", "20" & Resources.Resource.DisplayNumberDropDownEvery)
        Assert.Contains("全 12 件中 1-12 件を表示", b.Html)
    End Sub

    <Fact>
    Public Sub SearchShowsError02ForBadRangeOrNoEvent()
        Dim b = SignIn(NewUser())
        ' All three event boxes unchecked is refused with ERROR02.
        Search(b, "cbEventRequested", Nothing, "cbEventDirectPrintRejected", Nothing, "cbEventDirectPrintPrinted", Nothing)
        Assert.Contains(Resources.Resource.ERROR02, b.Html)
        ' A range from month 12 to month 1 is refused the same way and stays on pid 41.
        Search(b, "ddlFM", "12", "ddlTM", "1")
        Assert.Contains(Resources.Resource.ERROR02, b.Html)
        Assert.EndsWith("pid=41", b.Url.ToString())
    End Sub

    <Fact>
    Public Sub UserDownloadsTheListAsCsv()
        Dim serial = NewUser()
        ' The quotes and comma in the name test CSV quoting: the field is quoted and its inner
        ' quotes are doubled.
        Dim j1 = NewJob(serial, "00:00:01", 1, "say ""hi"", bye", 3), j2 = NewJob(serial, "00:00:02", 101, "second", 0)
        Dim b = SignIn(serial)
        Search(b)
        Dim listed = b.Html, listedAt = b.Url
        ' Each row is quoted per field with CRLF endings, and the last column is pages + 100.
        Dim rows = $"""{j2}"",""直接印刷拒否"",""{Today} 00:00:02"",""n{serial}"",""second"",""0"",""100""" & vbCrLf &
                   $"""{j1}"",""印刷要求"",""{Today} 00:00:01"",""n{serial}"",""say """"hi"""", bye"",""3"",""103""" & vbCrLf
        b.Submit("btnDownloadCSV")
        Assert.Equal("attachment; filename=PrintLogsList.csv", b.Disposition)
        Assert.Equal("ジョブ ID,状況,印刷開始日時,ユーザー名,ドキュメント名,印刷枚数,累計印刷枚数" & vbCrLf & rows, b.Html)
        b.Open("default.aspx?pid=411")
        ' cbHeadings removed from the post means unchecked: no heading line.
        b.Submit("btnDownloadCSV", "cbHeadings", Nothing)
        Assert.Equal(rows, b.Html)

        ' Only the printed event is left, so the list is empty and the download returns ERROR07
        ' with no attachment header.
        Search(b, "cbEventRequested", Nothing, "cbEventDirectPrintRejected", Nothing)
        b.Submit("btnDownloadCSV")
        Assert.Null(b.Disposition)
        Assert.Contains(Resources.Resource.ERROR07, b.Html)
        b.Html = listed : b.Url = listedAt                            ' the earlier list, sent again: its pager keeps the total
        b.Submit("btnDownloadCSV")
        Assert.Contains(Resources.Resource.ERROR07, b.Html)
        Assert.Contains("全 2 件中 1-2 件を表示", b.Html)
    End Sub

    <Fact>
    Public Sub UserOpensJobDetailFromTheList()
        Dim serial = NewUser()
        ' One job with every detail column set. Values holding < > test that the labels show them
        ' as text. The all-zero endtime must show as an empty label.
        Dim id = CInt(Db.Exec("INSERT INTO jobinfo (userserialno, username, approvername, description, computername, ipaddress, hostname, macaddress," &
            " starttime, eventtime, endtime, documentname, pages, pagescurrent, papername, papersize, color, duplex, copies, printername, portname," &
            " application, os, header, footer, watermark, eventid, softwareversion, settingversion, locallog) VALUES (@p0, 'n' || @p0, 'boss', 'a <b>', 'PC1'," &
            " '10.0.0.1', 'host<b>1', 'AA-BB', @p1, @p2, '0000/00/00 00:00:00', 'report.doc', 4, 44, 'A4 <i>paper', 'A4', '1', '3', 2, 'PRN1', 'LPT<1>'," &
            " 'Word', 'Windows', '1', '0', '1', 1, '2.0', '7', '0') RETURNING jobid", serial, Today & " 09:10:11", Today & " 09:10:12"))
        Dim rejected = NewJob(serial, "09:00:00", 101, "no", 6)
        Dim b = SignIn(serial)
        Search(b)
        b.Open(WebUtility.HtmlDecode(Regex.Match(b.Html, "href=""(default.aspx\?pid=412&amp;JobID=" & id & ")""").Groups(1).Value))
        Dim expected = {"lblJobID", CStr(id), "lblEventState", "印刷要求", "lblEventDay", Today, "lblEventTime", "09:10:12", "lblUserName", "n" & serial,
            "lblComputerName", "PC1", "lblIPAddress", "10.0.0.1", "lblHostname", "host<b>1", "lblMacAddress", "AA-BB", "lblStartTime", Today & " 09:10:11",
            "lblEndTime", "", "lblDocumentName", "report.doc", "lblPages", "4", "lblPaperName", "A4 <i>paper", "lblPaperSize", "A4", "lblColor", "モノクロ",
            "lblDuplex", "両面 (短辺とじ)", "lblCopies", "2", "lblPrinterName", "PRN1", "lblPortName", "LPT<1>", "lblApplication", "Word", "lblOS", "Windows",
            "lblHeader", "あり", "lblFooter", "なし", "lblWaterMark", "あり", "lblTotalPages", "44", "lblApproverName", "boss", "lblDescription", "a <b>",
            "lblClientVersion", "2.0", "lblSettingVersion", "7", "lblLocalLog", "なし", "lblMsg", ""}
        ' Pairs of label id and expected text. The message carries the actual text so a failure
        ' names the field.
        For i = 0 To expected.Length - 1 Step 2
            Assert.True(expected(i + 1) = Label(b.Html, expected(i)), expected(i) & " = " & Label(b.Html, expected(i)))
        Next
        b.Open("default.aspx?pid=412&JobID=" & rejected)                ' direct print events leave the print settings blank
        Assert.Equal("直接印刷拒否", Label(b.Html, "lblEventState"))
        Assert.Equal("", Label(b.Html, "lblPages"))
        b.Submit("btnBackOnOne")
        Assert.EndsWith("pid=411", b.Url.ToString())
    End Sub

    <Fact>
    Public Sub UserChangesOwnPassword()
        Dim serial = NewUser()
        Dim b = SignIn(serial)
        b.Open("default.aspx?pid=42")
        Assert.Contains("txtPwd", b.Html)
        Assert.DoesNotContain("pw1", b.Html)                            ' the password is not sent to the browser
        b.Submit("cmdChange")                                           ' nothing changed: the screen again
        Assert.EndsWith("pid=42", b.Url.ToString())
        b.Submit("cmdChange", "txtPwd", "pw2")
        Assert.EndsWith("pid=421", b.Url.ToString())
        Assert.Equal("pw2", Db.Exec("SELECT password FROM users WHERE serialno = @p0", serial))
        Assert.Contains(SiteConfig.EventLogEntries(),
                        Function(t) t.Contains("InstanceID: 5208") AndAlso t.Contains("User: n" & serial & "."))        ' event 5208
        ' The new password signs in to the home page.
        Assert.EndsWith("pid=1", SignIn(serial, "pw2").Url.ToString())
    End Sub

    <Fact>
    Public Sub PasswordRowFollowsWebEditPasswordSetting()
        Dim serial = NewUser()
        ' WebEditPassword=OFF must hide the password row. Finally turns it back ON for the other
        ' tests.
        SiteConfig.Configure("WebEditPassword=OFF")
        Try
            Dim b = SignIn(serial)
            b.Open("default.aspx?pid=42")
            Assert.Contains("CellUserNameValue"">n" & serial, b.Html)
            Assert.DoesNotContain("txtPwd", b.Html)
            b.Submit("cmdChange")
            ' Posting the form without the row leaves the stored password as it was.
            Assert.Equal("pw1", Db.Exec("SELECT password FROM users WHERE serialno = @p0", serial))
        Finally
            SiteConfig.Configure("WebEditPassword=ON")
        End Try
    End Sub

    <Fact>
    Public Sub JobQueriesFilterByUserDatesAndEventsAndSort()
        Dim serial = NewUser(), other = NewUser(), sid = Guid.NewGuid().ToString()
        Dim a = NewJob(serial, "10:00:00", 1, "b", 2), b = NewJob(serial, "11:00:00", 101, "a", 0), c = NewJob(serial, "12:00:00", 102, "c", 5)
        NewJob(other, "11:30:00", 1, "x", 1)
        ' A job one second before today's range must be left out.
        NewJob(serial, DateTime.Now.AddDays(-1).ToString("yyyy/MM/dd") & " 23:59:59", 1, "x", 1)
        Dim p As New SPSDB2Provider, all = {1, 101, 102}, from = Today & " 00:00:00", till = Today & " 23:59:59"
        ' Returns the listed job IDs for a start time, event set, sort key, direction and row
        ' limit. The end time and user stay fixed.
        Dim ids = Function(f As String, evs As Integer(), sortBy As Char, ad As Char, top As Long) String.Join(",",
            p.GetJobInfoBySerialNo_New(f, till, serial, evs, sortBy, ad, "", sid, top).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r("JobID")))
        Assert.Equal($"{c},{b},{a}", ids(from, all, "3"c, "D"c, 60))
        Assert.Equal(3L, p.CountJobInfoBySerialNo(from, till, serial, all, "3"c, "D"c, "", sid))
        Assert.Equal($"{a}", ids(from, {1, 0, 0}, "3"c, "D"c, 60))
        ' Starting at 10:00:01 excludes a; events 101 and 102 with start ascending give b then c.
        Assert.Equal($"{b},{c}", ids(Today & " 10:00:01", {0, 101, 102}, "3"c, "A"c, -6))
        Assert.Equal(2L, p.CountJobInfoBySerialNo(from, till, serial, {0, 101, 102}, "1"c, "A"c, "", sid))
        Assert.Equal($"{a},{c},{b}", ids(from, all, "2"c, "A"c, 0))     ' status text: 印刷要求 < 直接印刷 < 直接印刷拒否
        ' Sort key 5 descending orders by document name: "c", "b", "a", which are jobs c, a, b.
        Assert.Equal($"{c},{a},{b}", ids(from, all, "5"c, "D"c, 0))
        ' Pages ascending with a limit of 2 keeps b (0 pages) and a (2 pages).
        Assert.Equal($"{b},{a}", ids(from, all, "6"c, "A"c, 2))
        ' Key 1 ascending lists by job ID in creation order.
        Assert.Equal($"{a},{b},{c}", ids(from, all, "1"c, "A"c, 0))
        p.ClearConnection(sid)
    End Sub
End Class
