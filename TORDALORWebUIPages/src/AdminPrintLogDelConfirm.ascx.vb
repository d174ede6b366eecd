' Asks an authorized user to confirm deleting jobs in a date range that earlier pages store in
' session. Page_Load checks the role and, on the first request only, shows the range. The confirm
' button checks the role again, then calls DeleteJobByDate with the same session dates. It writes
' an information event only when that call succeeds, exports a trace of the call, and redirects to
' pid=632. The other buttons only redirect. SessionFromDateDel and SessionToDateDel must already
' be set when this control loads.
Imports System
Imports System.Data.SqlClient
Imports TORDALOR.Web.Components.BU
Imports TORDALOR.Web.Components.BU.Common

Public Class AdminPrintLogDelConfirm
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Check Admin role:
            Dim _role As Char = CType(Session(Resources.Resource.SessionRoleName), Char)
            ' The same four role codes are repeated in HasAdminRole, so change both places
            ' together.
            If _role = "1" _
               Or _role = "3" _
               Or _role = "5" _
               Or _role = "7" Then
                'Co quyen vao man hinh nay

                If Not Me.Page.IsPostBack Then
                    'Get session's values
                    Dim _format As Components.BU.Common.FormatDateTime = New Components.BU.Common.FormatDateTime
                    ' For example, the two formatted session dates are joined as "from ~ to".
                    lblDate.Text = _format.FormatDateStr(CType(Session(Resources.Resource.SessionFromDateDel), String)) _
                                        + " ~ " _
                                        + _format.FormatDateStr(CType(Session(Resources.Resource.SessionToDateDel), String))
                End If
            Else
                'Overwrite response location
                Response.Redirect("default.aspx?pid=1", False)
                ' Redirect is called with endResponse False, so without Exit Sub the method would
                ' keep running.
                Exit Sub
            End If
        Catch ex As Exception
            Dim _common As New TORDALOR.Web.Components.BU.Common.Common
            lblMsg.Text = _common.ErrorException()
            ' The error is logged and not rethrown, so the control still renders with the message
            ' in lblMsg.
            EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, CType(8, String), ex.Message.ToString, "Page_Load()", _
                                                           EventLogEntryType.Error, 5004)
        End Try
    End Sub

    ''' <summary>
    ''' Gives click handlers the same role rule that Page_Load uses.
    ''' </summary>
    Private Function HasAdminRole() As Boolean
        Dim _role As Char = CType(Session(Resources.Resource.SessionRoleName), Char)
        Return _role = "1" _
               Or _role = "3" _
               Or _role = "5" _
               Or _role = "7"
    End Function

    ''' <summary>
    ''' Leaves for pid=63 without deleting anything.
    ''' </summary>
    Private Sub btnIie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIie.Click
        Response.Redirect("default.aspx?pid=63", False)
    End Sub

    Private Sub btnHai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHai.Click
        Dim _job As JobManagement.JobOperator = New JobManagement.JobOperator
        Dim _traceManagement As TraceManagement.TraceOperator = New TraceManagement.TraceOperator
        Try
            ' Page_Load's redirect does not end the response, so a click event can still run for a
            ' user without the role. This check stops the delete in that case.
            If Not HasAdminRole() Then
                'Overwrite response location
                Response.Redirect("default.aspx?pid=1", False)
                Exit Sub
            End If

            _traceManagement.InException = False
            _traceManagement.AddMethodName("AdminPrintLogDelConfirm - btnHai_Click()")
            _traceManagement.AddStartDateTime(Now)

            Dim _fromDate As String = CType(Session(Resources.Resource.SessionFromDateDel), String)
            Dim _toDate As String = CType(Session(Resources.Resource.SessionToDateDel), String)
            ' The changer name is found from the session serial number and session ID. It is used
            ' only in the trace and in the event text.
            Dim _changer As String = UserManagement.UserOperator.GetUserInfoBySerialNo( _
                                                CType(Session(Resources.Resource.SessionSerialNoName), String), _
                                                Session.SessionID.ToString).UserName

            _traceManagement.AddVariable("strFromDate", _fromDate)
            _traceManagement.AddVariable("strToDate", _toDate)
            _traceManagement.AddVariable("strChanger", _changer)

            ' The info event 5212 is written only when this returns True. A False result still
            ' goes on to the redirect with no message.
            If JobManagement.JobOperator.DeleteJobByDate(CType(Session(Resources.Resource.SessionFromDateDel), String), _
                                                        CType(Session(Resources.Resource.SessionToDateDel), String), _
                                                        Session.SessionID.ToString) Then
                EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5212, _
                    CType(1, String), "From Date: " & _fromDate & ". To Date: " & _toDate & ". Changer: " & _changer, "btnHai_Click()", _
                    EventLogEntryType.Information, 5212)
            End If

            _traceManagement.AddEndDateTime(Now)
            _traceManagement.ExportMethodInfo()

            Response.Redirect("default.aspx?pid=632", False)
        Catch ex As Exception
            Dim _common As New TORDALOR.Web.Components.BU.Common.Common
            lblMsg.Text = _common.ErrorException()
            ' On an exception the trace is still closed and exported, marked as in exception.
            ' There is no redirect, so lblMsg is shown.
            _traceManagement.InException = True
            _traceManagement.AddEndDateTime(Now)
            _traceManagement.ExportMethodInfo()

            EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, CType(9, String), ex.Message.ToString, "btnHai_Click()", _
                                                           EventLogEntryType.Error, 5004)
        End Try
    End Sub

    Private Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click

        'Back to home page
        Response.Redirect("default.aspx?pid=1", False)

    End Sub


    ''' <summary>
    ''' Goes back to pid=6.
    ''' </summary>
    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)
    End Sub

End Class
