' Shows a paged, sortable list of users with their group and group administrator, for sessions
' whose role is 2, 3, 6 or 7. The other roles are sent to the home page. dgBinding does all the
' work: it works out the sort column and toggles its direction in session, fetches the rows with
' all three direction flags, encodes the text fields and binds the grid. After binding it rewrites
' each row's area cell into a small table of marks and merges repeated group codes into colour
' bands. The header links, the first load and the paging handler all lead to dgBinding, so the
' sort state in session must stay consistent across those calls.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Resources

Public Class ApproverUserInfoList
    Inherits System.Web.UI.UserControl
    Protected WithEvents btnBackHome As System.Web.UI.WebControls.Button
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblIntroPage As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Grid columns 0, 1 and 3 carry the sortable group, user and administrator text. Column 2
    ''' holds an area code that dgBinding replaces with HTML after binding.
    ''' </summary>
    Protected WithEvents dgApproverUserList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label

    'intRole判断是哪类user
    Dim intRole As Integer

    'Order Set
    Dim chrDescMark As Char = Resource.chrDescMark
    Dim chrAscMark As Char = Resource.chrAscMark
    ''' <summary>
    ''' The number in each header link matches the Case values dgBinding uses: 1 for column 0, 2 for
    ''' column 1 and 3 for column 3. A click reloads the page as a fresh request, not a postback.
    ''' </summary>
    Dim strHeader1 As String = "<a href=default.aspx?pid=52&SortBy=1>グループ</a>"
    Dim strHeader2 As String = "<a href=default.aspx?pid=52&SortBy=2>ユーザー</a>"
    Dim strHeader3 As String = "<a href=default.aspx?pid=52&SortBy=3>グループ管理者</a>"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        'この呼び出しは、Web フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Role and binding checks run on every load. A redirect passes False, so the rest of the
    ''' request still runs; the Else branch keeps binding from happening for denied roles.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here

        'コントロール初期化処理
        Try
            Dim chrRoleCheck As Char = CType(Session(Resource.SessionRoleName), Char)
            If chrRoleCheck <> "2" And chrRoleCheck <> "3" And chrRoleCheck <> "6" And chrRoleCheck <> "7" Then
                Response.Redirect("default.aspx?pid=1", False)
            Else
                ' Postbacks keep the grid's view state. Paging calls dgBinding itself, so binding
                ' again here would run the query twice.
                If Not Page.IsPostBack Then
                    Call dgBinding()
                End If

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Works out the sort state, queries the provider with the current serial number, sort column,
    ''' the three direction flags and the session ID, then binds and post-processes the grid. Any
    ''' exception is reported through the provider's error message, not rethrown.
    ''' </summary>
    Sub dgBinding()
        Dim objSPSDB2 As New TORDALOR.Web.Components.DataAccess.SPSDB2Provider
        Dim objUser As New TORDALOR.Web.Components.BU.UserManagement.UserOperator
        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator

        Try
            Dim sessionSerialNo As String = Resource.SessionSerialNoName
            Dim sessionSortBy As String = Resource.SessionSortBy
            Dim sessionSortAD1 As String = Resource.SessionSortAD1
            Dim sessionSortAD2 As String = Resource.SessionSortAD2
            Dim sessionSortAD3 As String = Resource.SessionSortAD3
            Dim strAreaHtml As String = ""
            Dim strGroupCode As String = ""
            Dim isGroupCheck As Byte = 0
            Dim intCnt As Integer = 0
            Dim chrUseArea As Char = "0"
            Dim intGWidth As Integer = 20
            Dim intUWidth As Integer = 40
            Dim intAWidth As Integer = 40
            Dim chrSortBy As Char
            Dim chrSortAD As Char
            Dim objCommon As New TORDALOR.Web.Components.BU.Common.Common

            ' Trace timing starts here. The end time and export happen per bound row in the loop
            ' below, or in the Catch block.
            objTrace.InException = False 'エラー状況の初期化
            objTrace.AddMethodName("ApproverUserInfoList - dgBinding()")  'Trace追加
            objTrace.AddStartDateTime(Now)  'Trace追加

            '++++++++++++++++++++++Sort処理 Start++++++++++++++++++++++++++++++++++

            If Not Page.IsPostBack Then
                ' A SortBy value means a header was clicked. Only that column's direction flag
                ' flips: "D" becomes "A", and anything else, including an unset flag, becomes "D".
                ' For example, with flag 2 at "A", clicking the user header sets it to "D", and a
                ' second click sets it back to "A". The other columns keep their flags, and all
                ' three are still sent to the query.
                If Request.QueryString(Resource.SessionSortBy) <> "" Then
                    ' Assigning the query string to a Char keeps only its first character, so a
                    ' value such as "12" is handled as column "1".
                    chrSortBy = Request.QueryString(Resource.SessionSortBy)
                    If chrSortBy = "1" Then
                        If Session(sessionSortAD1) = "D" Then
                            'Change sort type as Asc
                            Session(sessionSortAD1) = "A"
                        Else
                            Session(sessionSortAD1) = "D"
                        End If
                    End If
                    If chrSortBy = "2" Then
                        If Session(sessionSortAD2) = "D" Then
                            'Change sort type as Asc
                            Session(sessionSortAD2) = "A"
                        Else
                            Session(sessionSortAD2) = "D"
                        End If
                    End If
                    If chrSortBy = "3" Then
                        If Session(sessionSortAD3) = "D" Then
                            'Change sort type as Asc
                            Session(sessionSortAD3) = "A"
                        Else
                            Session(sessionSortAD3) = "D"
                        End If
                    End If

                    If Session(sessionSortBy) <> Trim(chrSortBy) Then
                        Session(sessionSortBy) = Trim(chrSortBy)
                    End If

                Else
                    'Initiate AD Value
                    'Default is Asc order
                    Session(sessionSortBy) = "1"
                    ' A request with no sort parameter resets everything to group column,
                    ' ascending. This happens even if the session held an earlier choice.
                    Session(sessionSortAD1) = "A"
                    Session(sessionSortAD2) = "A"
                    Session(sessionSortAD3) = "A"
                    chrSortBy = "1"

                End If
            Else
                ' A postback, such as a page link, keeps the sort column of the session.
                chrSortBy = CChar(Session(sessionSortBy))
            End If

            'Add Mark after Header Name
            dgApproverUserList.Columns(0).HeaderText = strHeader1
            ' Headers are reset to plain links before a mark is appended, so repeated binds, one
            ' per page change, don't pile up marks. Column 2 is left alone because it isn't
            ' sortable.
            dgApproverUserList.Columns(1).HeaderText = strHeader2
            dgApproverUserList.Columns(3).HeaderText = strHeader3
            'When the sort type in this column
            Select Case chrSortBy
                Case "1"
                    ' Only the active sort column gets a direction mark. The other two headers
                    ' stay plain even if their stored flags are "D".
                    chrSortAD = CType(Session(sessionSortAD1), Char)
                    If chrSortAD = "D" Then
                        dgApproverUserList.Columns(0).HeaderText += CStr(chrDescMark)
                    Else
                        dgApproverUserList.Columns(0).HeaderText += CStr(chrAscMark)
                    End If

                Case "2"
                    chrSortAD = CType(Session(sessionSortAD2), Char)
                    If chrSortAD = "D" Then
                        dgApproverUserList.Columns(1).HeaderText += CStr(chrDescMark)
                    Else
                        dgApproverUserList.Columns(1).HeaderText += CStr(chrAscMark)
                    End If

                Case "3"
                    chrSortAD = CType(Session(sessionSortAD3), Char)
                    If chrSortAD = "D" Then
                        dgApproverUserList.Columns(3).HeaderText += CStr(chrDescMark)
                    Else
                        dgApproverUserList.Columns(3).HeaderText += CStr(chrAscMark)
                    End If
            End Select

            'Error 1598 Start
            objTrace.AddVariable("Session(strSessionSortBy)", Session(sessionSortBy))
            ' The sort flags and serial number are written to the trace before the query, so a
            ' failing query still logs what was sent.
            objTrace.AddVariable("Session(strSessionSortAD1)", Session(sessionSortAD1))
            objTrace.AddVariable("Session(strSessionSortAD2)", Session(sessionSortAD2))
            objTrace.AddVariable("Session(strSessionSortAD3)", Session(sessionSortAD3))
            objTrace.AddVariable("Session(strSessionSerialNo)", Session(sessionSerialNo))
            'Error 1598 End
            Dim dsData As DataSet = objSPSDB2.AppGetUserInfoSort(Session(sessionSerialNo), Session(sessionSortBy), Session(sessionSortAD1), Session(sessionSortAD2), Session(sessionSortAD3), Session.SessionID.ToString())

            '++++++++++++++++++++++Sort処理 End++++++++++++++++++++++++++++++++++

            For intCnt = 0 To dsData.Tables(0).Rows.Count - 1
                ' Each text field goes through BreakStr_Old, with a limit of 10 for the group code
                ' and 15 for the names, and is then HTML-encoded. The grid shows cell text as
                ' written, so the encoding must be done before binding.
                dsData.Tables(0).Rows(intCnt)("GroupCode") = Server.HtmlEncode(objCommon.BreakStr_Old(dsData.Tables(0).Rows(intCnt)("GroupCode").ToString, 10))
                dsData.Tables(0).Rows(intCnt)("UserName") = Server.HtmlEncode(objCommon.BreakStr_Old(dsData.Tables(0).Rows(intCnt)("UserName").ToString, 15))
                dsData.Tables(0).Rows(intCnt)("ApproverName") = Server.HtmlEncode(objCommon.BreakStr_Old(dsData.Tables(0).Rows(intCnt)("ApproverName").ToString, 15))
            Next
            dgApproverUserList.DataSource = dsData
            dgApproverUserList.DataBind()

            ' Only the items on the current grid page are visited, so the group banding below
            ' starts fresh on every page.
            For intCnt = 0 To dgApproverUserList.Items.Count - 1
                '背景色を設定
                chrUseArea = CType(dgApproverUserList.Items(intCnt).Cells(2).Text, Char)

                strAreaHtml = "<table border='0' cellpadding='0' cellspacing='0' style='border-collapse: collapse' bordercolor='#DCDCDC' width='100%'><tr style='font-family:MS UI Gothic; font-size:x-small'>"
                ' Codes 1 to 7 work as three bits: 4 marks the group sub-cell, 2 the user sub-cell
                ' and 1 the administrator sub-cell. For example, 5 = 4 + 1 puts ○ under group and
                ' administrator, and 7 marks all three. Any other value gives three blank
                ' sub-cells. The sub-cell widths of 20, 40 and 40 percent add up to the full cell.
                Select Case chrUseArea
                    Case "1"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "○" & "&nbsp;" & "</td>"

                    Case "2"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "&nbsp;" & "</td>"

                    Case "3"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "○" & "&nbsp;" & "</td>"

                    Case "4"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "&nbsp;" & "</td>"

                    Case "5"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                    Case "6"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "&nbsp;" & "</td>"
                    Case "7"
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "○" & "&nbsp;" & "</td>"
                    Case Else
                        'Initial Variable Value
                        strAreaHtml += "<td align='center' style='border-right-style: solid; border-right-width: 1; width:" & CStr(intGWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; border-right-style: solid; border-right-width: 1; width:" & CStr(intUWidth) & "%'>" & "&nbsp;" & "</td>"
                        strAreaHtml += "<td align='center' style='border-left-style: solid; border-left-width: 1; width:" & CStr(intAWidth) & "%'>" & "&nbsp;" & "</td>"

                End Select

                strAreaHtml += "</tr></table>"
                ' Setting Text after DataBind replaces the raw code with the marks table. This is
                ' why the code must be read before this line.
                dgApproverUserList.Items(intCnt).Cells(2).Text = strAreaHtml
                'dgApproveUserList タイトル表示部
                If strGroupCode <> dgApproverUserList.Items(intCnt).Cells(0).Text.Trim Then
                    strGroupCode = dgApproverUserList.Items(intCnt).Cells(0).Text
                    'グループ終わり　背景色を振り分る
                    If isGroupCheck = 0 Then
                        isGroupCheck = 1
                        dgApproverUserList.Items(intCnt).Cells(0).BackColor = System.Drawing.Color.Cyan
                    Else
                        isGroupCheck = 0
                        dgApproverUserList.Items(intCnt).Cells(0).BackColor = System.Drawing.Color.LightGray
                    End If
                Else
                    dgApproverUserList.Items(intCnt).Cells(0).Text = ""
                    If isGroupCheck = 0 Then
                        dgApproverUserList.Items(intCnt).Cells(0).BackColor = System.Drawing.Color.LightGray
                    Else
                        dgApproverUserList.Items(intCnt).Cells(0).BackColor = System.Drawing.Color.Cyan
                    End If
                End If

                ' This runs once per grid row, so the trace is exported once per row, and not at
                ' all on success when the page has no rows.
                objTrace.AddEndDateTime(Now)
                objTrace.ExportMethodInfo()
            Next

        Catch ex As Exception
            ' Any failure, including a failed query or cast, writes the provider's last error
            ' message straight into the response and marks the trace as failed.
            Response.Write(objSPSDB2.GetErrMsg)
            objTrace.InException = True 'エラー状況の更新
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try

    End Sub

    Private Sub btnBackHome_Click(sender As Object, e As System.EventArgs) Handles btnBackHome.Click
        ' Goes to the same home page that unauthorised roles are redirected to.
        Response.Redirect("default.aspx?pid=1", False)
    End Sub
    ''' <summary>
    ''' Sets the new page index, then rebinds. Because this is a postback, dgBinding keeps the
    ''' session's sort column and doesn't toggle any direction.
    ''' </summary>
    Private Sub dgApproverUserList_PageIndexChanged1(source As Object, e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgApproverUserList.PageIndexChanged
        dgApproverUserList.CurrentPageIndex = e.NewPageIndex
        Call dgBinding()
    End Sub

    Protected Sub btnBackOnOne_Click(sender As Object, e As System.EventArgs) Handles btnBackOnOne.Click
        ' Goes back to page 5, unlike the home button's page 1.
        Response.Redirect("default.aspx?pid=5", False)
    End Sub
End Class
