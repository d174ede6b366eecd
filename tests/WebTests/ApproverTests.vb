' The approver area: print status of one's users (pids 5, 51, 511, 512), the user list (52) and editing a user (521, 522).
Imports System.Net
Imports System.Text.RegularExpressions
Imports TORDALOR.Web.Components.DataAccess

Public Class ApproverTests
    ''' <summary>
    ''' The date prefix for every job time and date range in this class, taken once when the class
    ''' is first used so all tests share one day, in the yyyy/MM/dd form the jobinfo rows and the
    ''' pages show.
    ''' </summary>
    Private Shared ReadOnly Today As String = DateTime.Now.ToString("yyyy/MM/dd")

    ''' <summary>A new user (password pw1) named prefix + name; gives the serial number.</summary>
    Private Shared Function NewUser(name As String, role As String, group As String, approver As String) As String
        ' "ap" plus 10 hex characters of a fresh GUID makes a 12-character serial per call. Tests
        ' never reuse each other's rows, and this file deletes none.
        Dim serial = "ap" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' Values bind in order as @p0…@p4. An approver is created with approver "" and its users
        ' point at its serial, which is how the approver pages pick "own" users.
        Db.Exec("INSERT INTO users (serialno, username, password, role, groupcode, approverserialno) VALUES (@p0, @p1, 'pw1', @p2, @p3, @p4)", serial, name, role, group, approver)
        Return serial
    End Function

    ''' <summary>
    ''' Inserts one job and returns its new jobid through RETURNING, since Db.Exec gives back the
    ''' first column of the first row.
    ''' </summary>
    Private Shared Function NewJob(serial As String, time As String, eventId As Integer, pages As Integer) As Integer
        ' The username is copied from the users row by subquery. Start and event time are both
        ' Today plus time. Pages and pagescurrent get the same value; for example NewJob(u1,
        ' "00:00:01", 1, 3) stores pages 3 and pagescurrent 3 at "yyyy/MM/dd 00:00:01".
        Return CInt(Db.Exec("INSERT INTO jobinfo (userserialno, username, starttime, eventtime, eventid, documentname, pages, pagescurrent)" &
            " VALUES (@p0, (SELECT username FROM users WHERE serialno = @p0), @p1, @p1, @p2, 'doc', @p3, @p3) RETURNING jobid", serial, Today & " " & time, eventId, pages))
    End Function

    ''' <summary>
    ''' Joins group 1 of each match in page order, so one Assert.Equal checks both which IDs appear
    ''' and their order. It gives "" when nothing matches.
    ''' </summary>
    Private Shared Function Ids(html As String, pattern As String) As String
        Return String.Join(",", Regex.Matches(html, pattern).Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>The rows of the user list as colour/group/serial/marks (o = ○, - = none)/approver, the prefix p removed.</summary>
    Private Shared Function UserRows(html As String, p As String) As String
        ' Each match is one list row: colour cell, group cell, edit link with the serial, a nested
        ' mark table, and the approver cell. Inner cells ending in "&nbsp;</td>" become "o" when
        ' preceded by ○ and "-" otherwise. The final Replace strips the random prefix, so group p
        ' & "1" reads "1" and approver p & "boss" reads "boss".
        Return String.Join(",", Regex.Matches(html, "<td style=""background-color:(\w+);"">([^<]*)</td><td><a href=""default.aspx\?pid=521&amp;SelectedSerialNo=(\w+)"">.*?</a></td><td>(.*?)</table></td><td>([^<]*)</td>").Cast(Of Match)().Select(
            Function(m) ($"{m.Groups(1).Value}/{m.Groups(2).Value}/{m.Groups(3).Value}/" &
                String.Concat(Regex.Matches(m.Groups(4).Value, ">(○)?&nbsp;</td>").Cast(Of Match)().Select(Function(x) If(x.Groups(1).Success, "o", "-"))) &
                $"/{m.Groups(5).Value}").Replace(p, "")))
    End Function

    <Fact>
    Public Sub ApproverListsSortsAndDownloadsTheJobsOfOwnUsers()
        ' A random 6-hex prefix keeps this run's user names apart from every other run's.
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' "b" is created before "a", so sorting by user name must reverse the creation order.
        Dim appr = NewUser(p & "boss", "2", "G", ""), u1 = NewUser(p & "b", "4", "G", appr), u2 = NewUser(p & "a", "4", "G", appr)
        ' This user belongs to another approver serial, so its job must never reach appr's list.
        Dim stranger = NewUser(p & "x", "4", "G", "0000000001")
        Dim j1 = NewJob(u1, "00:00:01", 1, 3), j2 = NewJob(u2, "00:00:02", 101, 5), j3 = NewJob(u1, "00:00:03", 102, 1)
        NewJob(stranger, "00:00:04", 1, 9)
        ' The approver's own job must stay out too. Only jobs of users whose approver is appr
        ' count, which gives the total of 3 asserted below.
        NewJob(appr, "00:00:05", 1, 9)
        Dim b As New Browser
        b.Login(p & "boss", "pw1")
        b.Open("default.aspx?pid=5")
        ' The menu must link to 51 and 52, plus the printer link to pid 65 under the default
        ' LUP=ON. The third test shows that link vanish with LUP=OFF.
        Assert.Matches("(?s)ApproverTop.*pid=51"".*pid=52"".*hlManagePrinter"" href=""default.aspx\?pid=65""", b.Html)
        b.Submit("btnBackOnOne")
        Assert.EndsWith("pid=1", b.Url.ToString())
        b.Open("default.aspx?pid=51")
        ' The search runs with the form's default field values and lands on the list page 511.
        b.Submit("btnView")
        Assert.EndsWith("pid=511", b.Url.ToString())
        ' The default order is start time descending: j3 at 00:00:03, then j2, then j1.
        Assert.Equal($"{j3},{j2},{j1}", Ids(b.Html, "pid=512&amp;JobID=(\d+)"""))
        Assert.Contains("全 3 件中 1-3 件を表示", b.Html)
        ' The event 101 job is the row coloured DarkOrange.
        Assert.Matches($"<tr style=""background-color:DarkOrange;"">\s*<td><a[^>]*JobID={j2}""", b.Html)
        b.Open("default.aspx?pid=511&SortBy=4")                      ' user name, ascending
        ' j2 belongs to user "a" and comes first; the two jobs of "b" keep j1 before j3.
        Assert.Equal($"{j2},{j1},{j3}", Ids(b.Html, "pid=512&amp;JobID=(\d+)"""))
        Assert.Contains("SortBy=4>ユーザー名</a>▲", b.Html)
        ' Passing Nothing removes cbHeadings from the post, i.e. unchecks it, so the CSV has no
        ' heading line. Every line then starts with a quoted job ID in the list's current sort
        ' order.
        b.Submit("btnDownloadCSV", "cbHeadings", Nothing)
        Assert.Equal("attachment; filename=PrintLogsList.csv", b.Disposition)
        Assert.Equal($"{j2},{j1},{j3}", Ids(b.Html, "(?m)^""(\d+)"","))
        ' The detail page pid 512 is opened for j2, whose user is p & "a".
        b.Open("default.aspx?pid=512&JobID=" & j2)
        Assert.Matches($"id=""[^""]*_lblJobID"">{j2}<", b.Html)
        Assert.Matches($"id=""[^""]*_lblUserName"">{p}a<", b.Html)
        ' Going back from the detail returns to the list 511, not to the search 51.
        b.Submit("btnBackOnOne")
        Assert.EndsWith("pid=511", b.Url.ToString())
    End Sub

    <Fact>
    Public Sub ApproverListsAndSortsOwnUsers()
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6)
        ' This approver has role "3", where the first test used role "2".
        Dim appr = NewUser(p & "boss", "3", "G", "")
        ' Users span roles 4, 6 and 5 and groups p1 and p2. In the expected rows the roles map to
        ' marks as 4 → o--, 5 → o-o, 6 → oo-, 7 → ooo.
        Dim ub = NewUser(p & "b", "4", p & "1", appr), ua = NewUser(p & "a", "6", p & "1", appr), uc = NewUser(p & "c", "5", p & "2", appr)
        Dim ud = NewUser(p & "d", "7", p & "1", appr)
        ' This user is approved by another serial and must not be listed.
        NewUser(p & "z", "4", p & "1", "0000000001")
        Dim b As New Browser
        b.Login(p & "boss", "pw1")
        b.Open("default.aspx?pid=52")
        ' The default sort is group ascending, then name ascending (a, b, d). The group cell is
        ' filled only where the group changes. The colour flips from Cyan to LightGrey at each new
        ' group.
        Assert.Equal($"Cyan/1/{ua}/oo-/boss,Cyan//{ub}/o--/boss,Cyan//{ud}/ooo/boss,LightGrey/2/{uc}/o-o/boss", UserRows(b.Html, p))
        Assert.Contains("SortBy=1>グループ</a>▲", b.Html)
        b.Open("default.aspx?pid=52&SortBy=2")                      ' user name, descending first
        ' Descending by name gives d, c, b, a. The group cell is filled at each change (1, 2, 1)
        ' and blank for a, which repeats b's group. The colour flips with each change: Cyan,
        ' LightGrey, Cyan, Cyan.
        Assert.Equal($"Cyan/1/{ud}/ooo/boss,LightGrey/2/{uc}/o-o/boss,Cyan/1/{ub}/o--/boss,Cyan//{ua}/oo-/boss", UserRows(b.Html, p))
        Assert.Contains("SortBy=2>ユーザー</a>▼", b.Html)
        ' Asking for SortBy=1 again turns group descending: c's group 2 comes first in Cyan, then
        ' group 1 in LightGrey.
        b.Open("default.aspx?pid=52&SortBy=1")
        Assert.Equal($"Cyan/2/{uc}/o-o/boss,LightGrey/1/{ud}/ooo/boss,LightGrey//{ub}/o--/boss,LightGrey//{ua}/oo-/boss", UserRows(b.Html, p))
        Assert.Contains("SortBy=1>グループ</a>▼", b.Html)               ' then user names, still descending
        ' Opens the edit page of user b directly by serial.
        b.Open($"default.aspx?pid=521&SelectedSerialNo={ub}")
        Assert.Contains($"CellUserNameValue"">{p}b<", b.Html)
        Assert.Contains("txtPwd", b.Html)
        Assert.DoesNotContain("txtPagesDefault", b.Html)              ' LOP off: no page limits
        ' Back from the edit page leads to the user list 52.
        b.Submit("btnBackOnOne")
        Assert.EndsWith("pid=52", b.Url.ToString())
    End Sub

    <Fact>
    Public Sub ApproverChangesPageLimitsOfAUser()
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim appr = NewUser(p & "boss", "2", "G", ""), u = NewUser(p & "u", "4", "G", appr)
        ' Sets known limits and a current page count of 7 for the edit page to show.
        Db.Exec("UPDATE users SET pagescurrent = 7, pageslimitdefault = 50, pageslimitadded = 1, pageslimitprinted = 2 WHERE serialno = @p0", u)
        ' Reads the three limits and the password as one string, so each check also proves the
        ' password was left as pw1.
        Dim limits = Function() CStr(Db.Exec("SELECT concat_ws(',', pageslimitdefault, pageslimitadded, pageslimitprinted, password) FROM users WHERE serialno = @p0", u))
        ' Configure rewrites both CFG files and restarts the site. The Finally block puts back
        ' LOP=OFF and LUP=ON, the values the other tests expect.
        SiteConfig.Configure("LOP=ON", "LUP=OFF")
        Try
            ' Writes RunMode 2 to the registry before signing in. ShellTests shows that LOP=ON
            ' without it sends sign-in to the error page.
            SiteConfig.SetRunMode(2)
            Dim b As New Browser
            b.Login(p & "boss", "pw1")
            b.Open("default.aspx?pid=5")
            Assert.DoesNotContain("hlManagePrinter", b.Html)             ' LUP off: no printer link
            b.Open("default.aspx?pid=52")
            ' Follows the edit link from the list instead of building the URL. HtmlDecode turns
            ' &amp; back into &. The edit page opened this way remembers the user, which the later
            ' pid=521 without SelectedSerialNo relies on.
            b.Open(WebUtility.HtmlDecode(Regex.Match(b.Html, "href=""(default.aspx\?pid=521&amp;SelectedSerialNo=" & u & ")""").Groups(1).Value))
            Assert.Contains("CellPagesValue"">7<", b.Html)
            ' The lookahead finds the input whose attributes mention txtPagesDefault and checks
            ' that its value is 50.
            Assert.Matches("<input(?=[^>]*txtPagesDefault"")[^>]*value=""50""", b.Html)
            ' A valid change moves to the done page 522 and stores all three limits.
            b.Submit("cmdChange", "txtPagesDefault", "100", "txtPagesAdded", "20", "txtPagesPrinted", "5")
            Assert.EndsWith("pid=522", b.Url.ToString())
            Assert.Equal("100,20,5,pw1", limits())
            ' Reopens the edit page for the same user without a serial in the URL.
            b.Open("default.aspx?pid=521")
            ' "many" is not a number, so the page stays on 521. Neither it nor the added limit 30
            ' is stored.
            b.Submit("cmdChange", "txtPagesDefault", "many", "txtPagesAdded", "30")
            Assert.EndsWith("pid=521", b.Url.ToString())
            Assert.Equal("100,20,5,pw1", limits())
        Finally
            SiteConfig.Configure("LOP=OFF", "LUP=ON")
        End Try
    End Sub

    <Fact>
    Public Sub AppGetUserInfoSortSortsByTheChosenColumnThenTheOthers()
        ' sid is a fresh session ID handed to every provider call and cleared at the end.
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6), sid = Guid.NewGuid().ToString()
        Dim appr = NewUser(p & "boss", "2", "G", "")
        NewUser(p & "b", "4", p & "1", appr)
        NewUser(p & "a", "6", p & "1", appr)
        NewUser(p & "c", "5", p & "2", appr)
        NewUser(p & "z", "4", p & "1", "0000000001")
        Dim provider As New SPSDB2Provider
        ' Each row reads group, user name, the third column and approver, with the prefix
        ' stripped. In the expected strings the third column equals the user's role (a → 6).
        Dim rows = Function(sortBy As String, ad1 As String, ad2 As String, ad3 As String) String.Join(",",
            provider.AppGetUserInfoSort(appr, sortBy, ad1, ad2, ad3, sid).Tables(0).Rows.Cast(Of DataRow)().Select(
                Function(r) $"{r("GroupCode")}/{r("UserName")}/{r(2)}/{r("ApproverName")}".Replace(p, "")))
        ' The expected rows fit ad1, ad2 and ad3 as the directions of group, user name and
        ' approver. Sorting starts with the chosen key and falls back to the rest; here group
        ' ascending, then name ascending.
        Assert.Equal("1/a/6/boss,1/b/4/boss,2/c/5/boss", rows("1", "A", "A", "A"))
        ' Group descending puts 2/c first; the group-1 tie is broken by name ascending (ad2 = A),
        ' giving a before b.
        Assert.Equal("2/c/5/boss,1/a/6/boss,1/b/4/boss", rows("1", "D", "A", "D"))
        ' Sorting by name with ad2 = D gives c, b, a regardless of group.
        Assert.Equal("2/c/5/boss,1/b/4/boss,1/a/6/boss", rows("2", "A", "D", "A"))
        ' All approvers are "boss", so sorting by approver ties. Group ascending then name
        ' descending (ad2 = D) gives b, a, then c.
        Assert.Equal("1/b/4/boss,1/a/6/boss,2/c/5/boss", rows("3", "A", "D", "D"))
        provider.ClearConnection(sid)
    End Sub

    <Fact>
    Public Sub ApproverJobQueriesTakeOnlyTheUsersOfTheApprover()
        Dim p = Guid.NewGuid().ToString("N").Substring(0, 6), sid = Guid.NewGuid().ToString()
        ' Besides u1, one user belongs to another approver and the approver has a job of its own.
        ' Both must be left out.
        Dim appr = NewUser(p & "boss", "2", "G", ""), u1 = NewUser(p & "u", "4", "G", appr), other = NewUser(p & "o", "4", "G", "0000000001")
        Dim a = NewJob(u1, "10:00:00", 1, 2), b = NewJob(u1, "11:00:00", 101, 0)
        NewJob(other, "10:30:00", 1, 1)
        NewJob(appr, "10:40:00", 1, 1)
        Dim provider As New SPSDB2Provider, from = Today & " 00:00:00", till = Today & " 23:59:59"
        ' The events array lists the event IDs to take, and an entry of 0 takes none. Sort "3" D
        ' is start time descending, so b at 11:00 precedes a at 10:00. The last argument 60
        ' exceeds the row count.
        Dim ds = provider.GetJobInfoByAppSerialNo_New(from, till, appr, {1, 101, 0}, "3"c, "D"c, "", sid, 60)
        Assert.Equal($"{b},{a}", String.Join(",", ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r("JobID"))))
        Assert.Equal(2L, provider.CountJobInfoByAppSerialNo(from, till, appr, {1, 101, 0}, "3"c, "D"c, "", sid))
        ' With event 1 replaced by 0, only b (event 101) is counted.
        Assert.Equal(1L, provider.CountJobInfoByAppSerialNo(from, till, appr, {0, 101, 0}, "3"c, "D"c, "", sid))
        ' u1 approves nobody, so using it as the approver serial finds 0 jobs.
        Assert.Equal(0L, provider.CountJobInfoByAppSerialNo(from, till, u1, {1, 101, 102}, "3"c, "D"c, "", sid))
        provider.ClearConnection(sid)
    End Sub
End Class
