' The admin's user management by group (pids 64, 641, 642, 6421) and printer management (pid 65).
Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports TORDALOR.Web.Components.DataAccess

Public Class AdminUsersPrintersTests
    ''' <summary>
    ''' Eight hex characters of a fresh GUID keep the group codes, serials and names of each run
    ''' apart from rows left by earlier runs and other tests.
    ''' </summary>
    Private Shared Function Id() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A new user (password pw1) of the group; gives the serial number.</summary>
    Private Shared Function NewUser(name As String, group As String) As String
        Dim serial = "au" & Id()
        ' The user row is written straight into the database with the plain password 'pw1' and
        ' role '4', so the test does not depend on any page for creating users.
        Db.Exec("INSERT INTO users (serialno, username, password, role, groupcode) VALUES (@p0, @p1, 'pw1', '4', @p2)", serial, name, group)
        Return serial
    End Function

    ''' <summary>A printer name that sorts above all earlier ones, so first on the page (name descending by default).</summary>
    Private Shared Function PrinterName(tag As String) As String
        ' The tick count rises with time and has the same number of digits for current dates, so a
        ' later name compares greater. The leading "~" sorts after letters and digits in ASCII
        ' order.
        Return "~" & DateTime.UtcNow.Ticks & "-" & tag
    End Function

    Private Shared Function NewPrinter(tag As String, printable As Boolean, limitation As Boolean) As String
        Dim name = PrinterName(tag)
        Db.Exec("INSERT INTO printers (printername, printable, limitation) VALUES (@p0, @p1, @p2)", name, printable, limitation)
        Return name
    End Function

    Private Shared Function Flags(printer As String) As String
        ' PostgreSQL casts the booleans to "true" or "false", giving for example "false,true". The
        ' tests use a Nothing result to mean that no printer of that name exists.
        Return CStr(Db.Exec("SELECT printable::text || ',' || limitation::text FROM printers WHERE printername = @p0", printer))
    End Function

    Private Shared Function AdminAt(path As String) As Browser
        Dim b As New Browser
        ' The admin logs in before the page is opened, so the page is reached with the admin's
        ' session.
        b.Login("isecadmin", "admin123")
        b.Open(path)
        Return b
    End Function

    ''' <summary>The form-name prefix (…$dgPrinter$ctlNN$) of the grid row showing the printer.</summary>
    Private Shared Function RowOf(b As Browser, printer As String) As String
        ' This captures the name attribute up to the "$" before PrinterName, so
        ' "…$dgPrinter$ctl03$PrinterName" yields "…$dgPrinter$ctl03$". It matches only when the
        ' value attribute comes before the name attribute in the tag.
        Dim row = Regex.Match(b.Html, "<input[^>]*value=""" & Regex.Escape(printer) & """[^>]*name=""([^""]*\$)PrinterName""").Groups(1).Value
        ' An empty match means the printer is not on the page, so the test fails here rather than
        ' posting fields that belong to no row.
        Assert.NotEqual("", row)
        Return row
    End Function

    <Fact>
    Public Sub AdminListsTheUsersOfAGroup()
        ' The name "a<b>" checks that the list HTML-encodes names. "other" is in a group whose
        ' code starts with g, so it shows whether the filter matches exactly or by prefix.
        Dim g = "G" & Id(), a = NewUser(g & "a<b>", g), other = NewUser(g & "x", g & "x")
        Dim b = AdminAt("default.aspx?pid=64")
        Assert.Contains($"<option value=""{g}"">", b.Html)
        b.Submit("btnView", "lblGroupCode", g)
        ' Viewing a group redirects to pid=641 with the group code in the query string.
        Assert.EndsWith("pid=641&GroupCode=" & g, b.Url.ToString())
        Assert.Contains($"href=""default.aspx?pid=642&amp;SelectedSerialNo={a}"">{g}a&lt;b&gt;</a>", b.Html)
        ' The user of the group g & "x" is left out, so the list compares group codes exactly.
        Assert.DoesNotContain(other, b.Html)
        ' The group code ALL lists the users of every group.
        b.Open("default.aspx?pid=641&GroupCode=ALL")
        Assert.Contains(a, b.Html)
        Assert.Contains(other, b.Html)
    End Sub

    <Fact>
    Public Sub AdminChangesPasswordAndPageLimitsOfAUserFromTheList()
        Dim g = "G" & Id(), u = NewUser(g & "u", g)
        ' The page limits are changed with LOP=ON and run mode 2. The Finally block switches LOP
        ' off again for the other tests.
        SiteConfig.Configure("LOP=ON")
        Try
            SiteConfig.SetRunMode(2)
            Dim b = AdminAt("default.aspx?pid=641&GroupCode=" & g)
            ' The link in the list is HTML-encoded ("&amp;"), so it is decoded before being opened
            ' as a URL.
            b.Open(WebUtility.HtmlDecode(Regex.Match(b.Html, "href=""(default.aspx\?pid=642&amp;SelectedSerialNo=" & u & ")""").Groups(1).Value))
            Assert.Contains($"CellUserNameValue"">{g}u<", b.Html)
            b.Submit("cmdChange", "txtPwd", "pw2", "txtPagesDefault", "100", "txtPagesAdded", "20", "txtPagesPrinted", "5")
            Assert.EndsWith("pid=6421", b.Url.ToString())
            ' concat_ws joins the password and the three limits, so the four saved values are
            ' checked at once.
            Assert.Equal("pw2,100,20,5", CStr(Db.Exec("SELECT concat_ws(',', password, pageslimitdefault, pageslimitadded, pageslimitprinted) FROM users WHERE serialno = @p0", u)))
            b.Submit("btnBackOnOne")                                      ' back to the list of the same group
            Assert.EndsWith("pid=641", b.Url.ToString())
            Assert.Contains("SelectedSerialNo=" & u, b.Html)
            b.Open("default.aspx?pid=642&SelectedSerialNo=" & u)
            Assert.DoesNotContain("pw2", b.Html)                          ' the password is not sent to the browser
            b.Submit("cmdChange", "txtPwd", "pw3", "txtPagesDefault", "abc")  ' a limit that is no number: nothing is saved
            ' The failed save stays on pid=642, and the database row keeps the values saved by the
            ' first change.
            Assert.Contains("pid=642&", b.Url.ToString())
            Assert.Equal("pw2,100,20,5", CStr(Db.Exec("SELECT concat_ws(',', password, pageslimitdefault, pageslimitadded, pageslimitprinted) FROM users WHERE serialno = @p0", u)))
        Finally
            SiteConfig.Configure("LOP=OFF")
        End Try
    End Sub

    <Fact>
    Public Sub AdminAddsAPrinterOnce()
        Dim name = PrinterName("add")
        Dim b = AdminAt("default.aspx?pid=65")
        ' Nothing leaves chkBoxPrint unchecked and "on" checks chkBoxLimitation, which gives the
        ' flags "false,true".
        b.Submit("btnAdd", "txtNewPrinterName", name, "chkBoxPrint", Nothing, "chkBoxLimitation", "on")
        Assert.EndsWith("pid=65", b.Url.ToString())
        Assert.Equal("false,true", Flags(name))
        ' RowOf fails unless the new printer is shown in the grid.
        RowOf(b, name)
        ' Adding the same name again must be refused with ERROR08, and the page must still carry
        ' its client-side validator.
        b.Submit("btnAdd", "txtNewPrinterName", name)
        Assert.Contains("ERROR08", b.Html)
        Assert.Contains("vldNewPrinterName_Validate(source, args)", b.Html)
    End Sub

    <Fact>
    Public Sub AdminRenamesAPrinterAndSetsItsFlags()
        Dim name = NewPrinter("ren", True, False), taken = NewPrinter("ren", True, False)
        Dim b = AdminAt("default.aspx?pid=65")
        Dim row = RowOf(b, name)
        ' Field names prefixed with the row's prefix change only that row of the grid.
        b.Submit("btnSave", row & "PrinterName", name & "x", row & "chkPrintable", Nothing, row & "chkLimitation", "on")
        Assert.EndsWith("pid=65", b.Url.ToString())
        Assert.Equal("false,true", Flags(name & "x"))
        ' The old name is gone, so the save renamed the printer rather than adding a copy.
        Assert.Null(Flags(name))
        ' The page was posted back, so the row prefix is read again from the new HTML.
        b.Submit("btnSave", RowOf(b, name & "x") & "PrinterName", taken)  ' a name in use: the save fails and says so
        Assert.Contains("ERROR11", b.Html)
        Assert.Equal("false,true", Flags(name & "x"))
    End Sub

    <Fact>
    Public Sub AdminDeletesAPrinter()
        Dim name = NewPrinter("del", True, False), kept = NewPrinter("del", True, False)
        Dim b = AdminAt("default.aspx?pid=65")
        ' Posting the row's ctl00 control deletes that row's printer, as the asserts show. The
        ' other printer is kept.
        b.Submit(RowOf(b, name) & "ctl00")
        Assert.Null(Flags(name))
        Assert.NotNull(Flags(kept))
    End Sub

    <Fact>
    Public Sub UpdatePrintersChangesTheFilledEntriesOnly()
        Dim a = NewPrinter("upd", True, False), c = NewPrinter("upd", True, False)
        ' The arrays are parallel: old names, new names, printable flags and limitation flags. The
        ' entry with a Nothing old name is skipped, so c keeps its name and flags.
        Assert.True(PrinterOperator.UpdatePrinters({a, Nothing}, {a & "2", c & "2"}, {False, False}, {True, True}, "test"))
        Assert.Equal("false,true", Flags(a & "2"))
        Assert.Equal("true,false", Flags(c))                              ' no old name: left alone
        ' An empty new name keeps the name "a2" but still saves the flags.
        Assert.True(PrinterOperator.UpdatePrinters({a & "2"}, {""}, {True}, {False}, "test"))
        Assert.Equal("true,false", Flags(a & "2"))                        ' an empty new name keeps the name
        Dim info = PrinterOperator.GetPrinterSettings(a & "2", "test")
        Assert.True(info.Printable)
        Assert.False(info.Limitation)
        ' A new name that belongs to another printer makes UpdatePrinters return False.
        Assert.False(PrinterOperator.UpdatePrinters({a & "2"}, {c}, {True}, {False}, "test"))   ' name taken
    End Sub

    <Fact>
    Public Sub GetPrintersWithOrderSortsByTheChosenColumn()
        Dim p = PrinterName("ord")
        For Each x In {("a", True, True), ("b", False, False), ("c", True, False)}
            ' With no column list, the values follow the table's column order, which is
            ' printername, printable and limitation, as in NewPrinter.
            Db.Exec("INSERT INTO printers VALUES (@p0, @p1, @p2)", p & x.Item1, x.Item2, x.Item3)
        Next
        ' Only rows with this test's prefix are kept, and their suffix letters are joined, so
        ' other printers in the table do not change the result.
        Dim order = Function(sortBy As Integer, direction As Char) String.Concat(New SPSDB2Provider().GetPrintersWithOrder(sortBy, direction, "test").Tables(0).Rows.
            Cast(Of DataRow)().Select(Function(r) CStr(r("PrinterName"))).Where(Function(n) n.StartsWith(p)).Select(Function(n) n.Substring(p.Length)))
        Assert.Equal("cba", order(1, "D"c))
        Assert.Equal("abc", order(1, "A"c))
        ' Sorting by printable descending puts a and c (true) before b. The ties fall back to
        ' names descending, which gives c, a, b.
        Assert.Equal("cab", order(2, "D"c))                                ' printable first, then names descending
        ' Sorting by limitation ascending puts b and c (false) before a. The ties fall back to
        ' names ascending, which gives b, c, a.
        Assert.Equal("bca", order(3, "A"c))                                ' no limitation first, then names ascending
    End Sub
End Class
