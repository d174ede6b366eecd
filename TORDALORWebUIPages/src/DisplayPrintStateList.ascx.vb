' Shows a paged, sortable list of print jobs filtered by criteria held in session, lets the user
' export the same query as CSV, and offers back navigation. Page_Load checks the role digit in
' session against the requested pid, stores a page type of 4, 2 or 1, and sets the navigation
' links and the clickable column headers, whose links carry a SortBy value. dgBinding then updates
' the sort state in session, fetches a capped number of rows plus a total count for that page
' type, formats and binds them, and colours the rows. Paging postbacks go through
' dgPrintLogList_PageIndexChanged, which restores the sort mark and rebinds with a larger row cap.
' dgPrintLogList_ItemCreated writes the total and the visible record range into the pager row. The
' list query, the count and the CSV export all read the same session keys for dates, groups,
' serial number, event IDs, search words, sort column and direction, so all three see one filter.
Option Explicit On
Imports TORDALOR.Web.Components
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.EventLogManagement
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports System.Drawing
Imports System.IO
Imports System.Web.UI.WebControls

Partial Public Class DisplayPrintStateList
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Total number of matching rows from the count query. dgBinding fills it, and the pager reads
    ''' it again from view state, because each request builds a new instance of the control.
    ''' </summary>
    Private lngTotalRecords As Long
    ''' <summary>
    ''' Page type read from session: 4, 2 or 1. Each value selects its own navigation URLs, header
    ''' links, query and count methods, and CSV export.
    ''' </summary>
    Private intPageTypeID As Integer
    ''' <summary>
    ''' Marks appended to the current sort column's header, one for descending and one for
    ''' ascending. CChar keeps only the first character of the resource text.
    ''' </summary>
    Private chrDescMark As Char = CChar(Resources.Resource.chrDescMark)
    Private chrAscMark As Char = CChar(Resources.Resource.chrAscMark)

    ''' <summary>
    ''' DisplayPrintStateList Page Load
    ''' </summary>
    ''' <param name="sender">Any object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim chrRoleLevel As Char
        Dim stRequest As String
        Dim intRoleLevel As Integer
        Try
            ' The role is kept in session as a single digit character, and CChar takes the first
            ' character of the stored value.
            chrRoleLevel = CChar(Session(Resources.Resource.SessionRoleName))
            lblMsg.Text = ""
            ' The pid check runs only on the first request. Postbacks rely on the page type
            ' already stored in session.
            If Not (Page.IsPostBack) Then
                'Get pageID from ResourceKey
                stRequest = Request.QueryString("pid").Substring(0, 1)
                ' Only the first character of pid decides the branch, so pid=411 and pid=4 both
                ' land in the page-type-4 branch.
                Select Case stRequest
                    Case "4"
                        ' Store page id into session
                        Select Case CStr(chrRoleLevel)
                            Case "4", "5", "6", "7"
                                ' Store page id into session
                                Session(Resources.Resource.SessionPageTypeID) = 4
                            Case Else
                                ' Passing False does not end the response, so the rest of
                                ' Page_Load still runs after the redirect is queued.
                                Response.Redirect("default.aspx?pid=1", False)
                        End Select
                    Case "5"
                        Select Case CStr(chrRoleLevel)
                            Case "2", "3", "6", "7"
                                Session(Resources.Resource.SessionPageTypeID) = 2
                                ' Store page id into session
                            Case Else
                                Response.Redirect("default.aspx?pid=1", False)
                        End Select
                    Case "6"
                        Select Case CStr(chrRoleLevel)
                            Case "1", "3", "5", "7"
                                Session(Resources.Resource.SessionPageTypeID) = 1
                                ' Store page id into session
                            Case Else
                                Response.Redirect("default.aspx?pid=1", False)
                        End Select
                    Case Else
                        Response.Redirect("default.aspx?pid=1", False)
                End Select
            End If
            ' This is read on every request, including postbacks, so the links and headers below
            ' match the page type chosen on the first visit.
            intPageTypeID = CInt(Session(Resources.Resource.SessionPageTypeID))
            ' navigate display string
            If intPageTypeID = 4 Then
                hlSub1.Text = Resources.Resource.NavigateUT
                hlSub1.NavigateUrl = "~/default.aspx?pid=4"
                hlSub2.Text = Resources.Resource.NavigateDSPT
                hlSub2.NavigateUrl = "~/default.aspx?pid=41"
                hlSub3.Text = Resources.Resource.NavigateDSPL
                hlSub3.NavigateUrl = "~/default.aspx?pid=411"
                dgPrintLogList.Columns(0).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=1>ジョブ ID</a>"
                dgPrintLogList.Columns(1).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=2>状況</a>"
                dgPrintLogList.Columns(2).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=3>印刷開始日時</a>"
                dgPrintLogList.Columns(3).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=4>ユーザー名</a>"
                dgPrintLogList.Columns(4).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=5>ドキュメント名</a>"
                dgPrintLogList.Columns(5).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=6>印刷枚数</a>"
                dgPrintLogList.Columns(6).HeaderText = "<a href=default.aspx?pid=411&amp;SortBy=7>累計印刷枚数</a>"
            ElseIf intPageTypeID = 2 Then
                hlSub1.Text = Resources.Resource.NavigateAppT
                hlSub1.NavigateUrl = "~/default.aspx?pid=5"
                hlSub2.Text = Resources.Resource.NavigateDSPT
                hlSub2.NavigateUrl = "~/default.aspx?pid=51"
                hlSub3.Text = Resources.Resource.NavigateDSPL
                hlSub3.NavigateUrl = "~/default.aspx?pid=511"
                dgPrintLogList.Columns(0).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=1>ジョブ ID</a>"
                dgPrintLogList.Columns(1).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=2>状況</a>"
                dgPrintLogList.Columns(2).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=3>印刷開始日時</a>"
                dgPrintLogList.Columns(3).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=4>ユーザー名</a>"
                dgPrintLogList.Columns(4).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=5>ドキュメント名</a>"
                dgPrintLogList.Columns(5).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=6>印刷枚数</a>"
                dgPrintLogList.Columns(6).HeaderText = "<a href=default.aspx?pid=511&amp;SortBy=7>累計印刷枚数</a>"
            ElseIf intPageTypeID = 1 Then
                hlSub1.Text = Resources.Resource.NavigateAdminT
                hlSub1.NavigateUrl = "~/default.aspx?pid=6"
                hlSub2.Text = Resources.Resource.NavigateDSPT
                hlSub2.NavigateUrl = "~/default.aspx?pid=62"
                hlSub3.Text = Resources.Resource.NavigateDSPL
                hlSub3.NavigateUrl = "~/default.aspx?pid=621"
                dgPrintLogList.Columns(0).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=1>ジョブ ID</a>"
                dgPrintLogList.Columns(1).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=2>状況</a>"
                dgPrintLogList.Columns(2).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=3>印刷開始日時</a>"
                dgPrintLogList.Columns(3).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=4>ユーザー名</a>"
                dgPrintLogList.Columns(4).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=5>ドキュメント名</a>"
                dgPrintLogList.Columns(5).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=6>印刷枚数</a>"
                dgPrintLogList.Columns(6).HeaderText = "<a href=default.aspx?pid=621&amp;SortBy=7>累計印刷枚数</a>"

            End If

            ' Converts the digit to its number; for example '5' gives 53 − 48 = 5. A non-digit
            ' leaves intRoleLevel at 0, which fails the 1 to 7 range check and redirects home.
            If Char.IsNumber(chrRoleLevel) Then intRoleLevel = AscW(chrRoleLevel) - AscW(CStr(0))
            If intRoleLevel > 0 And intRoleLevel < 8 Then
                If Not (Page.IsPostBack) Then
                    Dim lngTop As Long = 60
                    ' Fetches six pages' worth of rows up front; for example a session page size
                    ' of 10 gives a cap of 60 rows for the first bind.
                    lngTop = CType(Session(Resources.Resource.SessionPageSize), Long) * 6
                    'Databinding by sending lngTop value. 60 means to warranty the pages.
                    Call dgBinding(lngTop)
                End If
            Else
                Response.Redirect("~/default.aspx?pid=1", False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' function Databinding dgList
    ''' </summary>
    ''' <remarks></remarks>
    Sub dgBinding(ByVal lngTop As Long)
        ' Runs the list query for the current page type with at most lngTop rows, runs the
        ' matching count, and binds the grid. On the first request it also turns the SortBy query
        ' value into the sort column and direction kept in session.
        Dim objTraceOperator As New TraceOperator
        Dim chrSortby As Char
        Dim intIndex As Integer
        Dim strHeader As String
        Dim dgCol As DataGridColumn
        Dim intSortCol As Integer
        Try
            Dim objJobOperator As New Components.BU.JobManagement.JobOperator
            Dim objSPSDB2Provider As New DataAccess.SPSDB2Provider
            Dim ds As New DataSet
            Dim strSessionFromDate As String = Resources.Resource.SessionFromDate
            Dim strSessionToDate As String = Resources.Resource.SessionToDate
            Dim strSessionGroup As String = Resources.Resource.SessionGroups
            Dim strSessionSortBy As String = Resources.Resource.SessionSortBy
            Dim strSessionSortAD As String = Resources.Resource.SessionSortAD
            Dim strSessionEventIDs As String = Resources.Resource.SessionEventIDs
            Dim strSessionSearchWords As String = Resources.Resource.SessionSearchWords
            Dim strSessionSerialNoName As String = Resources.Resource.SessionSerialNoName
            Dim intPageSize As Integer = 10
            Dim i As Integer = 0
            Dim fdObj As New Components.BU.Common.FormatDateTime
            Dim objCommon As New Components.BU.Common.Common
            Dim strUnknownEventMsg As String = ""
            Dim strErrorEventMsg As String = ""
            Dim objColor As Color = Color.FromArgb(250, 197, 37)
            'set method information before calling method.
            objTraceOperator.InException = False
            objTraceOperator.AddMethodName("DisplayPrintStateList - dgBinding()")
            objTraceOperator.AddStartDateTime(Now())
            ' The sort state changes only on a fresh GET from a header link. On postbacks the
            ' session values stay as they are, and dgPrintLogList_PageIndexChanged appends the
            ' mark itself.
            If Not Page.IsPostBack Then
                chrSortby = ChrW(0)

                If Request.QueryString(strSessionSortBy) <> "" Then
                    chrSortby = CChar(Request.QueryString(strSessionSortBy))

                    ' CChar keeps the first character, so SortBy '1' to '7' maps to column index 0
                    ' to 6; for example '3' gives 51 − 48 − 1 = 2.
                    If Char.IsNumber(chrSortby) Then intIndex = AscW(chrSortby) - AscW(CStr(0)) - 1
                    ' Clicking the column that is already sorted flips the direction: D becomes A,
                    ' anything else becomes D, and the matching mark is appended to that header.
                    If Session(strSessionSortBy) = Trim(CStr(chrSortby)) Then
                        strHeader = dgPrintLogList.Columns(intIndex).HeaderText
                        If Session(strSessionSortAD) = "D" Then
                            Session(strSessionSortAD) = "A"
                            dgCol = dgPrintLogList.Columns(intIndex)
                            dgCol.HeaderText = dgCol.HeaderText & chrAscMark
                        Else
                            Session(strSessionSortAD) = "D"
                            dgCol = dgPrintLogList.Columns(intIndex)
                            dgCol.HeaderText = dgCol.HeaderText & chrDescMark
                        End If
                    Else
                        ' A different column was clicked, so it becomes the sort column. Column 1
                        ' starts descending and columns 2 to 7 start ascending.
                        If Char.IsNumber(CChar(Session(strSessionSortBy))) Then
                            intSortCol = CInt(Session(strSessionSortBy)) - 1
                        End If
                        strHeader = dgPrintLogList.Columns(intSortCol).HeaderText
                        strHeader = dgPrintLogList.Columns(intIndex).HeaderText
                        Session(strSessionSortBy) = Trim(CStr(chrSortby))
                        If CStr(chrSortby) = "1" Then
                            Session(strSessionSortAD) = "D"
                            dgCol = dgPrintLogList.Columns(intIndex)
                            dgCol.HeaderText = dgCol.HeaderText & chrDescMark
                        Else
                            Session(strSessionSortAD) = "A"
                            dgCol = dgPrintLogList.Columns(intIndex)
                            dgCol.HeaderText = dgCol.HeaderText & chrAscMark
                        End If
                    End If
                Else
                    ' With no SortBy in the URL, the list defaults to the third column, the print
                    ' start time (index 2), in descending order.
                    Session(strSessionSortBy) = "3"
                    Session(strSessionSortAD) = "D"
                    dgCol = dgPrintLogList.Columns(2)
                    dgCol.HeaderText = dgCol.HeaderText & chrDescMark
                End If
            End If
            ' The trace records the effective filter and sort values, and ExportMethodInfo writes
            ' them out before the query runs.
            objTraceOperator.AddVariable("Session(strSortBy)", Session(strSessionSortBy))
            objTraceOperator.AddVariable("Session(strSortAD)", Session(strSessionSortAD))
            objTraceOperator.AddVariable("Session(strFromDateKey)", Session(strSessionFromDate))
            objTraceOperator.AddVariable("Session(strToDateKey)", Session(strSessionToDate))
            objTraceOperator.AddVariable("Session(strGroupKey)", Session(strSessionGroup))
            objTraceOperator.AddVariable("Session(strEventIDs)", Session(strSessionEventIDs))
            objTraceOperator.AddVariable("Session(strSearchWords)", Session(strSessionSearchWords))
            objTraceOperator.AddVariable("Session(strSerialNo)", Session(strSessionSerialNoName))
            objTraceOperator.AddEndDateTime(Now())
            objTraceOperator.ExportMethodInfo()
            'Get Page type by Session
            intPageTypeID = CInt(Session(Resources.Resource.SessionPageTypeID))
            ' Type 1 filters by the group session value, and types 2 and 4 filter by the serial
            ' number value. Each pair of calls takes the same filters so the count matches the
            ' list, and only the list call is capped by lngTop.
            If intPageTypeID = 1 Then
                ds = objSPSDB2Provider.GetJobInfoByAdmin_New(Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionGroup), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString(), lngTop)
                lngTotalRecords = objSPSDB2Provider.CountJobInfoByAdmin(Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionGroup), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString())
            ElseIf intPageTypeID = 2 Then
                ds = objSPSDB2Provider.GetJobInfoByAppSerialNo_New(Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionSerialNoName), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString(), lngTop)
                lngTotalRecords = objSPSDB2Provider.CountJobInfoByAppSerialNo(Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionSerialNoName), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString())
            ElseIf intPageTypeID = 4 Then
                ds = objSPSDB2Provider.GetJobInfoBySerialNo_New(Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionSerialNoName), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString(), lngTop)
                lngTotalRecords = objSPSDB2Provider.CountJobInfoBySerialNo(Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionSerialNoName), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString())
            End If
            ' The pager reads the total from view state on a postback that does not bind again.
            ViewState("TotalRecords") = lngTotalRecords
            ' btnDownloadCSV_Click checks this NoRecord flag in session before exporting anything.
            If lngTotalRecords = 0 Then
                Session(Resources.Resource.NoRecord) = True
            Else
                Session(Resources.Resource.NoRecord) = False
            End If
            ' A positive session page size is used as is. Zero or less shows every record on one
            ' page, and an empty result falls back to 10, because a DataGrid page size must be at
            ' least 1.
            intPageSize = CInt(Session(Resources.Resource.SessionPageSize))
            If intPageSize > 0 Then
                dgPrintLogList.PageSize = intPageSize
            ElseIf lngTotalRecords > 0 Then
                dgPrintLogList.PageSize = CInt(lngTotalRecords)
            Else
                dgPrintLogList.PageSize = 10
            End If
            ' Formatting is done in the DataSet before binding, so the grid shows the converted,
            ' wrapped and encoded text. The CSV export runs its own query and does not see these
            ' changes.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                'Convert mark time when creating porintLog to standard time
                ds.Tables(0).Rows(i).Item("StartTime") = fdObj.ConvertStr(ds.Tables(0).Rows(i).Item("StartTime"))
                ' BreakStr runs on the raw text, so its limit of 25 applies before encoding.
                ' Encoding must also come before the space replacement on the next line, or the
                ' ampersand in &nbsp; would itself be encoded.
                ds.Tables(0).Rows(i).Item("DocumentName") = Server.HtmlEncode(objCommon.BreakStr(ds.Tables(0).Rows(i).Item("DocumentName"), 25))
                ds.Tables(0).Rows(i).Item("DocumentName") = Replace(ds.Tables(0).Rows(i).Item("DocumentName"), " ", "&nbsp;")
                ' UserName is only encoded, and the unknown-user check below compares the bound
                ' cell text, which is this encoded value.
                ds.Tables(0).Rows(i).Item("UserName") = Server.HtmlEncode(ds.Tables(0).Rows(i).Item("UserName"))
            Next
            dgPrintLogList.DataSource = ds
            dgPrintLogList.DataBind()
            ' deallocate dataset
            ds = Nothing
            'Set color for Rows which has event of Unknown or Error
            strUnknownEventMsg = objSPSDB2Provider.GetEventMessageByEventID(102, Session.SessionID.ToString())
            strErrorEventMsg = objSPSDB2Provider.GetEventMessageByEventID(101, Session.SessionID.ToString())
            ' The colour rules run in order and later ones win. For example, a row whose user name
            ' equals the unknown-user text stays yellow even when its status also matched.
            For i = 0 To dgPrintLogList.Items.Count - 1
                If dgPrintLogList.Items(i).Cells(1).Text = strUnknownEventMsg Then
                    dgPrintLogList.Items(i).BackColor = objColor
                End If
                If dgPrintLogList.Items(i).Cells(1).Text = strErrorEventMsg Then
                    dgPrintLogList.Items(i).BackColor = Color.DarkOrange
                End If
                If dgPrintLogList.Items(i).Cells(3).Text.Trim() = Resources.Resource.UnknownUserName Then
                    dgPrintLogList.Items(i).BackColor = Color.Yellow
                End If
                'Convert mark time when creating porintLog to standard time
                dgPrintLogList.Items(i).Cells(2).Text = fdObj.ConvertStr(dgPrintLogList.Items(i).Cells(2).Text)
                ' A print count of 0 is shown as an empty cell.
                If dgPrintLogList.Items(i).Cells(5).Text.Trim() = "0" Then
                    dgPrintLogList.Items(i).Cells(5).Text = ""
                End If
            Next
        Catch ex As Exception
            ' A failure shows the message from Common.ErrorException, closes the trace as an
            ' exception, and writes event 5004 to the event log.
            Dim objErrCommon As New Components.BU.Common.Common
            lblMsg.Text = objErrCommon.ErrorException()
            'If events related to databases, write log
            objTraceOperator.InException = True
            objTraceOperator.AddEndDateTime(Now())
            objTraceOperator.ExportMethodInfo()
            EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, CStr(17), ex.Message.ToString, "dgBinding()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

    ''' <summary>
    ''' function to Export a CSV file to disk
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Protected Sub btnDownloadCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownloadCSV.Click
        ' Exports the current filter and sort as PrintLogsList.csv through the provider method for
        ' the page type, passing the headings checkbox state along.
        Dim objTraceOperator As New TraceOperator
        Try
            ' dgBinding sets NoRecord, so the export depends on the result of the most recent list
            ' query in this session.
            If Session(Resources.Resource.NoRecord) = False Then
                'Export CSV
                Dim objSPSDB2Provider As New DataAccess.SPSDB2Provider
                Dim strSessionFromDate As String = Resources.Resource.SessionFromDate
                Dim strSessionToDate As String = Resources.Resource.SessionToDate
                Dim strSessionGroup As String = Resources.Resource.SessionGroups
                Dim strSessionEventIDs As String = Resources.Resource.SessionEventIDs
                Dim strSessionSortBy As String = Resources.Resource.SessionSortBy
                Dim strSessionSortAD As String = Resources.Resource.SessionSortAD
                Dim strSessionSearchWords As String = Resources.Resource.SessionSearchWords
                Dim strSessionSerialNoName As String = Resources.Resource.SessionSerialNoName
                Dim bolDownloadSuccess As Boolean
                bolDownloadSuccess = True
                'set method information before calling method.
                objTraceOperator.InException = False
                objTraceOperator.AddMethodName("DisplayPrintStateList - btnDownloadCSV_Click()")
                objTraceOperator.AddStartDateTime(Now())
                'Check page type is PrintLog or JobList
                intPageTypeID = CInt(Session(Resources.Resource.SessionPageTypeID))
                ' The three export calls mirror the list queries in dgBinding, including group
                ' versus serial number filtering. Each returns False on failure.
                If intPageTypeID = 1 Then
                    If Not objSPSDB2Provider.GetJobInfoByAdminForCSV_New(cbHeadings.Checked, "PrintLogsList.csv", Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionGroup), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString()) Then
                        bolDownloadSuccess = False
                    End If
                ElseIf intPageTypeID = 2 Then
                    If Not objSPSDB2Provider.GetJobInfoByAppSerialNoForCSV_New(cbHeadings.Checked, "PrintLogsList.csv", Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionSerialNoName), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString()) Then
                        bolDownloadSuccess = False
                    End If
                ElseIf intPageTypeID = 4 Then
                    If Not objSPSDB2Provider.GetJobInfoBySerialNoForCSV_New(cbHeadings.Checked, "PrintLogsList.csv", Session(strSessionFromDate), Session(strSessionToDate), Session(strSessionSerialNoName), Session(strSessionEventIDs), CChar(Session(strSessionSortBy)), CChar(Session(strSessionSortAD)), Session(strSessionSearchWords), Session.SessionID.ToString()) Then
                        bolDownloadSuccess = False
                    End If
                End If
                objTraceOperator.AddVariable("Session(strSessionFromDate)", Session(strSessionFromDate))
                objTraceOperator.AddVariable("Session(strSessionToDate)", Session(strSessionToDate))
                objTraceOperator.AddVariable("Session(strSessionGroup)", Session(strSessionGroup))
                objTraceOperator.AddVariable("Session(strSessionEventIDs)", Session(strSessionEventIDs))
                objTraceOperator.AddVariable("Session(strSessionSortBy)", Session(strSessionSortBy))
                objTraceOperator.AddVariable("Session(strSessionSortAD)", Session(strSessionSortAD))
                objTraceOperator.AddVariable("Session(strSessionSearchWords)", Session(strSessionSearchWords))
                objTraceOperator.AddVariable("intPageTypeID", intPageTypeID)
                objTraceOperator.AddEndDateTime(Now())
                objTraceOperator.ExportMethodInfo()
                ' On failure the user goes back to the list page for the current type. That page
                ' rebinds from the session filters, but with no SortBy value, so the sort returns
                ' to the start-time default.
                If bolDownloadSuccess = False Then
                    If intPageTypeID = 4 Then
                        Response.Redirect("default.aspx?pid=411", False)
                    ElseIf intPageTypeID = 2 Then

                        Response.Redirect("default.aspx?pid=511", False)
                    ElseIf intPageTypeID = 1 Then
                        Response.Redirect("default.aspx?pid=621", False)

                    End If
                    Exit Sub
                End If
                lblMsg.Text = ""
            Else
                ' With no rows, the export is refused with the same message used when an exception
                ' occurs.
                lblMsg.Text = Resources.Resource.ERROR07
                'Get Page type by Session
                intPageTypeID = CInt(Session(Resources.Resource.SessionPageTypeID))
                Exit Sub
            End If
        Catch ex As Exception
            lblMsg.Text = Resources.Resource.ERROR07
            objTraceOperator.InException = True
            objTraceOperator.AddEndDateTime(Now())
            objTraceOperator.ExportMethodInfo()
        End Try
    End Sub

    ''' <summary>
    ''' function move back to previous page
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackOnOne.Click
        ' Returns to the page one level up for the current type (41, 51 or 62). Redirect without a
        ' second argument ends the response by aborting the thread, and that abort is raised again
        ' after the empty Catch.
        Try
            'Get Page type by Session
            intPageTypeID = CInt(Session(Resources.Resource.SessionPageTypeID))
            If intPageTypeID = 4 Then
                Response.Redirect("default.aspx?pid=41")
            ElseIf intPageTypeID = 2 Then
                Response.Redirect("default.aspx?pid=51")
            ElseIf intPageTypeID = 1 Then
                Response.Redirect("default.aspx?pid=62")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' function change page incase click the page index
    ''' </summary>
    ''' <param name="source">object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Protected Sub dgPrintLogList_PageIndexChanged(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs) Handles dgPrintLogList.PageIndexChanged
        'Get session value
        Dim strSessionSortBy As String = Resources.Resource.SessionSortBy
        ' On a paging postback Page_Load skips dgBinding, so this handler restores the sort mark
        ' that dgBinding would add and then rebinds with a larger row cap.
        Dim strSessionSortAD As String = Resources.Resource.SessionSortAD
        Dim lngTop As Long
        Dim intIndex As Integer
        Dim dgCol As DataGridColumn

        ' CurrentPageIndex is set before rebinding because the pager row, built during DataBind,
        ' reads it to compute the record range.
        lngTop = 0
        'Get page
        dgPrintLogList.CurrentPageIndex = e.NewPageIndex
        ' If the session sort column is not a digit, intIndex stays 0 and the mark goes on the
        ' first column.
        If Char.IsNumber(CChar(Session(strSessionSortBy))) Then intIndex = CInt(Session(strSessionSortBy)) - 1
        If Session(strSessionSortAD) = "D" Then
            dgCol = dgPrintLogList.Columns(intIndex)
            dgCol.HeaderText = dgCol.HeaderText & chrDescMark
        Else
            dgCol = dgPrintLogList.Columns(intIndex)
            dgCol.HeaderText = dgCol.HeaderText & chrAscMark
        End If
        ''Get option to decide get all or get 30+1+30+20+... records
        lngTop = CType(Session(Resources.Resource.SessionPageSize), Long)
        ' The cap grows with the page. Up to index 4 it stays at six pages of rows; beyond that it
        ' is the index plus six pages. For example, size 10 at index 7 fetches 130 rows, five
        ' pages past the one shown.
        If dgPrintLogList.CurrentPageIndex > 4 Then
            lngTop = lngTop * (dgPrintLogList.CurrentPageIndex + 6)
        Else
            lngTop = lngTop * 6
        End If
        dgBinding(lngTop)
    End Sub

    ''' <summary>
    ''' function redirect to default page
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Protected Sub btnBackHome_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackHome.Click
        Try
            ' Sends the user to the home page. As with the back button, Redirect aborts the thread
            ' once the response ends.
            Response.Redirect("default.aspx?pid=1")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' function to Add new column in datagrid
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Protected Sub dgPrintLogList_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgPrintLogList.ItemCreated
        ' Runs for each grid item as it is created. Only the pager row is changed: it gains a left
        ' cell showing the total and the record range of the current page.
        Try
            Dim tc As New TableCell
            Dim intPageIndex, intFirstRecord As Integer
            Dim intLastRecord As Integer
            If (e.Item.ItemType = ListItemType.Pager) Then
                If (dgPrintLogList.PageCount > 0) Then
                    Dim tcl As TableCell = CType(e.Item.Controls(0), TableCell)
                    tcl.Visible = True
                    ' Skipped when lblNumRecords has already been placed in the pager cell, so the
                    ' text is not added twice.
                    If (tcl.FindControl("lblNumRecords") Is Nothing) Then
                        ' With the seven columns, the new cell spans three and the original pager
                        ' cell keeps the rest. A grid of four or fewer columns gives it the full
                        ' column count.
                        If dgPrintLogList.Columns.Count > 4 Then
                            tc.ColumnSpan = dgPrintLogList.Columns.Count - 4
                        Else
                            tc.ColumnSpan = dgPrintLogList.Columns.Count
                        End If
                        Dim tcl0 As TableCell = CType(e.Item.Controls(0), TableCell)
                        intPageIndex = dgPrintLogList.CurrentPageIndex
                        intFirstRecord = intPageIndex * dgPrintLogList.PageSize
                        tc.HorizontalAlign = HorizontalAlign.Left
                        ' dgBinding keeps the total in view state before DataBind, so a postback
                        ' that rebuilds the grid from view state shows it too.
                        lngTotalRecords = CLng(ViewState("TotalRecords"))
                        tc.Text = Resources.Resource.TotalInJapanese + lngTotalRecords.ToString
                        tc.Style.Add("border-right-width", "0")
                        ' For example, page index 2 with size 10 and 25 records gives first 20 + 1
                        ' = 21 and last 30, capped to 25, so the text reads 21-25. With no records
                        ' both stay 0.
                        intLastRecord = intFirstRecord + dgPrintLogList.PageSize
                        If lngTotalRecords > 0 Then
                            intFirstRecord = intFirstRecord + 1
                        End If
                        If intLastRecord > lngTotalRecords Then
                            intLastRecord = CInt(lngTotalRecords)
                        End If
                        tc.Text = tc.Text + Resources.Resource.FromInJapanese + intFirstRecord.ToString + "-" + intLastRecord.ToString + Resources.Resource.ToInJapanese
                        ' Multi-column grids get the new cell inserted before the pager cell,
                        ' which shrinks by the same span so the row keeps its width. A one-column
                        ' grid instead gets lblNumRecords moved into the pager cell.
                        If dgPrintLogList.Columns.Count > 1 Then
                            e.Item.Controls.AddAt(0, tc)
                            tcl0.ColumnSpan = tcl0.ColumnSpan - tc.ColumnSpan
                            tcl0.Style.Add("border-left-width", "0")
                        Else
                            tcl.Controls.AddAt(0, lblNumRecords)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
