' The approver area (issue 5): print status of one's users (pids 5, 51, 511, 512), the user list (52) and editing a user (521, 522).
Imports System.Net
Imports System.Text.RegularExpressions
Imports TORDALOR.Web.Components.DataAccess

Public Class ApproverTests
    Private Shared ReadOnly Today As String = DateTime.Now.ToString("yyyy/MM/dd")

    ''' <summary>A new user (password pw1) named prefix + name; gives the serial number.</summary>
    Private Shared Function NewUser(name As String, role As String, group As String, approver As String) As String
        Dim serial = "ap" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Db.Exec("INSERT INTO users (serialno, username, password, role, groupcode, approverserialno) VALUES (@p0, @p1, 'pw1', @p2, @p3, @p4)", serial, name, role, group, approver)
        Return serial
    End Function

    Private Shared Function NewJob(serial As String, time As String, eventId As Integer, pages As Integer) As Integer
        Return CInt(Db.Exec("INSERT INTO jobinfo (userserialno, username, starttime, eventtime, eventid, documentname, pages, pagescurrent)" &
            " VALUES (@p0, (SELECT username FROM users WHERE serialno = @p0), @p1, @p1, @p2, 'doc', @p3, @p3) RETURNING jobid", serial, Today & " " & time, eventId, pages))
    End Function

    Private Shared Function Ids(html As String, pattern As String) As String
        Return String.Join(",", Regex.Matches(html, pattern).Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub ApproverListsSortsAndDownloadsTheJobsOfOwnUsers()
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim appr = NewUser(p & "boss", "2", "G", ""), u1 = NewUser(p & "b", "4", "G", appr), u2 = NewUser(p & "a", "4", "G", appr)
        Dim stranger = NewUser(p & "x", "4", "G", "0000000001")
        Dim j1 = NewJob(u1, "00:00:01", 1, 3), j2 = NewJob(u2, "00:00:02", 101, 5), j3 = NewJob(u1, "00:00:03", 102, 1)
        NewJob(stranger, "00:00:04", 1, 9)
        NewJob(appr, "00:00:05", 1, 9)
        Dim b As New Browser
        b.Login(p & "boss", "pw1")
        b.Open("default.aspx?pid=5")
        Assert.Contains("href=""default.aspx?pid=51""", b.Html)
        Assert.Contains("href=""default.aspx?pid=52""", b.Html)
        Assert.Contains("href=""default.aspx?pid=65""", b.Html)
        b.Open("default.aspx?pid=51")
        b.Submit("btnView")
        Assert.EndsWith("pid=511", b.Url.ToString())
        Assert.Equal($"{j3},{j2},{j1}", Ids(b.Html, "pid=512&amp;JobID=(\d+)"""))
        Assert.Contains("全 3 件中 1-3 件を表示", b.Html)
        Assert.Matches($"<tr style=""background-color:DarkOrange;"">\s*<td><a[^>]*JobID={j2}""", b.Html)
        b.Open("default.aspx?pid=511&SortBy=4")                      ' user name, ascending
        Assert.Equal($"{j2},{j3},{j1}", Ids(b.Html, "pid=512&amp;JobID=(\d+)"""))
        Assert.Contains("SortBy=4>ユーザー名</a>▲", b.Html)
        b.Submit("btnDownloadCSV", "cbHeadings", Nothing)
        Assert.Equal("attachment; filename=PrintLogsList.csv", b.Disposition)
        Assert.Equal($"{j2},{j3},{j1}", Ids(b.Html, "(?m)^""(\d+)"","))
        b.Open("default.aspx?pid=512&JobID=" & j2)
        Assert.Matches($"id=""[^""]*_lblJobID"">{j2}<", b.Html)
        Assert.Matches($"id=""[^""]*_lblUserName"">{p}a<", b.Html)
        b.Submit("btnBackOnOne")
        Assert.EndsWith("pid=511", b.Url.ToString())
    End Sub

    <Fact>
    Public Sub AppGetUserInfoSortSortsByTheChosenColumnThenTheOthers()
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6), sid = Guid.NewGuid().ToString()
        Dim appr = NewUser(p & "boss", "2", "G", "")
        NewUser(p & "b", "4", p & "1", appr)
        NewUser(p & "a", "6", p & "1", appr)
        NewUser(p & "c", "5", p & "2", appr)
        NewUser(p & "z", "4", p & "1", "0000000001")
        Dim provider As New SPSDB2Provider
        Dim rows = Function(sortBy As String, ad1 As String, ad2 As String, ad3 As String) String.Join(",",
            provider.AppGetUserInfoSort(appr, sortBy, ad1, ad2, ad3, sid).Tables(0).Rows.Cast(Of DataRow)().Select(
                Function(r) $"{r("GroupCode")}/{r("UserName")}/{r(2)}/{r("ApproverName")}".Replace(p, "")))
        Assert.Equal("1/a/6/boss,1/b/4/boss,2/c/5/boss", rows("1", "A", "A", "A"))
        Assert.Equal("2/c/5/boss,1/a/6/boss,1/b/4/boss", rows("1", "D", "A", "D"))
        Assert.Equal("2/c/5/boss,1/b/4/boss,1/a/6/boss", rows("2", "A", "D", "A"))
        Assert.Equal("1/b/4/boss,1/a/6/boss,2/c/5/boss", rows("3", "A", "D", "D"))
        provider.ClearConnection(sid)
    End Sub

    <Fact>
    Public Sub ApproverJobQueriesTakeOnlyTheUsersOfTheApprover()
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6), sid = Guid.NewGuid().ToString()
        Dim appr = NewUser(p & "boss", "2", "G", ""), u1 = NewUser(p & "u", "4", "G", appr), other = NewUser(p & "o", "4", "G", "0000000001")
        Dim a = NewJob(u1, "10:00:00", 1, 2), b = NewJob(u1, "11:00:00", 101, 0)
        NewJob(other, "10:30:00", 1, 1)
        NewJob(appr, "10:40:00", 1, 1)
        Dim provider As New SPSDB2Provider, from = Today & " 00:00:00", till = Today & " 23:59:59"
        Dim ds = provider.GetJobInfoByAppSerialNo_New(from, till, appr, {1, 101, 0}, "3"c, "D"c, "", sid, 60)
        Assert.Equal($"{b},{a}", String.Join(",", ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r("JobID"))))
        Assert.Equal(2L, provider.CountJobInfoByAppSerialNo(from, till, appr, {1, 101, 0}, "3"c, "D"c, "", sid))
        Assert.Equal(1L, provider.CountJobInfoByAppSerialNo(from, till, appr, {0, 101, 0}, "3"c, "D"c, "", sid))
        Assert.Equal(0L, provider.CountJobInfoByAppSerialNo(from, till, u1, {1, 101, 102}, "3"c, "D"c, "", sid))
        provider.ClearConnection(sid)
    End Sub
End Class
