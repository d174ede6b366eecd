''' <summary>
''' Collects a from and to date for the print log deletion flow and passes that range to another
''' page through the session. On the first load for a permitted role, Page_Load fills the six year,
''' month and day drop-downs. Later, btnDelete_Click joins their selected values into two date-time
''' strings, traces and validates them, stores them under two session keys and redirects to pid 631.
''' No log rows are touched here. Errors in either handler show a generic message in lblMsg and are
''' written to the event log with ID 5004.
''' </summary>
Public Class AdminPrintLogDelete
    Inherits System.Web.UI.UserControl

    '''<summary>
    '''btnBackHome control.
    '''</summary>
    Protected WithEvents btnBackHome As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnBackOnOne control.
    '''</summary>
    Protected WithEvents btnBackOnOne As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lbDeletePrintLog control.
    '''</summary>
    Protected WithEvents lbDeletePrintLog As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblMsg control.
    '''</summary>
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlFY control.
    '''</summary>
    Protected WithEvents ddlFY As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlFM control.
    '''</summary>
    Protected WithEvents ddlFM As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlFD control.
    '''</summary>
    Protected WithEvents ddlFD As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlTY control.
    '''</summary>
    Protected WithEvents ddlTY As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlTM control.
    '''</summary>
    Protected WithEvents ddlTM As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlTD control.
    '''</summary>
    Protected WithEvents ddlTD As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnDelete control.
    '''</summary>
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel1 control.
    '''</summary>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

#Region "Private Const"
#End Region

#Region "Private Variables"
#End Region

#Region "Private Properties"
#End Region

#Region "inheritdoc"
#End Region

#Region "overridable"
#End Region

#Region "Public Function"
#End Region

#Region "Public Method"

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region "Page_Load"
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim _AuthenUserLvl As Char = CChar(Session(Resources.Resource.SessionRoleName))
            ' Only role characters 1, 3, 5 and 7 get the form; every other value falls through to
            ' the redirect in the Else branch.
            If _AuthenUserLvl = "1" Or _AuthenUserLvl = "3" Or _AuthenUserLvl = "5" Or _AuthenUserLvl = "7" Then
                ' The lists are filled only on the first request; on postbacks view state keeps
                ' the items and the user's selections, and refilling would duplicate items and
                ' reset the choice.
                If Not Page.IsPostBack Then
                    Dim dtNow As DateTime = Now()
                    Dim year As Integer = dtNow.Year
                    Dim i_year As Integer = 0

                    ' Each year list holds a single entry, the current year, so both ends of the
                    ' range always fall within this year.
                    Me.ddlFY.Items.Add(year)
                    Me.ddlFY.Items(0).Selected = True
                    ' Months are added in order 1 to 12, so month i sits at index i - 1; the
                    ' current month is preselected.
                    For i As Integer = 1 To 12
                        Me.ddlFM.Items.Add(i)
                        If i = Month(Now) Then
                            Me.ddlFM.Items(i - 1).Selected = True
                        End If
                    Next
                    ' All 31 days are offered whatever the month, so an impossible day is left to
                    ' the IsDate check in btnDelete_Click; the from day defaults to 1.
                    For i As Integer = 1 To 31
                        Me.ddlFD.Items.Add(i)
                        If i = 1 Then
                            Me.ddlFD.Items(i - 1).Selected = True
                        End If
                    Next

                    i_year = 0

                    Me.ddlTY.Items.Add(year)
                    Me.ddlTY.Items(0).Selected = True
                    For i As Integer = 1 To 12
                        Me.ddlTM.Items.Add(i)
                        If i = Month(Now) Then
                            Me.ddlTM.Items(i - 1).Selected = True
                        End If
                    Next
                    ' The to day defaults to today, so the untouched form covers the first of the
                    ' current month up to today.
                    For i As Integer = 1 To 31
                        Me.ddlTD.Items.Add(i)
                        If i = Day(Now) Then
                            Me.ddlTD.Items(i - 1).Selected = True
                        End If
                    Next
                End If

                Me.Page.DataBind()
            Else
                ' Passing False does not end the response, so no ThreadAbortException reaches the
                ' Catch below.
                Response.Redirect("~/default.aspx?pid=1", False)
            End If
        Catch ex As Exception
            ' Only the generic text from ErrorException reaches the user; the exception message
            ' goes to the event log with category 6.
            Dim objCommon As New Components.BU.Common.Common
            Me.lblMsg.Text = objCommon.ErrorException()
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, CStr(6), ex.Message.ToString(), "Page_Load()", EventLogEntryType.Error, 5004)
        End Try

    End Sub
#End Region

#Region "Delete Log"
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Created outside the Try so the Catch can still mark the trace as failed and export it.
        Dim objTracelog As New Components.BU.TraceManagement.TraceOperator
        Try
            Dim objFormatDateTime As New Components.BU.Common.FormatDateTime

            objTracelog.InException = False
            objTracelog.AddMethodName("AdminPrintLogDelete - btnDelete_Click()")
            objTracelog.AddStartDateTime(Now())

            ' The from end gets 00:00:00 and the to end 23:59:59, so both end days are included in
            ' full; picking the same day twice covers that whole day.
            Dim strFromDate As String = ddlFY.SelectedValue & "/" & ddlFM.SelectedValue & "/" & ddlFD.SelectedValue & " 00:00:00"
            ' Both strings pass through ConvertStr before tracing and validation, so every check
            ' below applies to its output, not to the raw joined text.
            strFromDate = objFormatDateTime.ConvertStr(strFromDate)
            Dim strToDate As String = ddlTY.SelectedValue & "/" & ddlTM.SelectedValue & "/" & ddlTD.SelectedValue & " 23:59:59"
            strToDate = objFormatDateTime.ConvertStr(strToDate)

            objTracelog.AddVariable("strFromDate", strFromDate)
            objTracelog.AddVariable("strToDate", strToDate)
            objTracelog.AddEndDateTime(Now())
            ' The trace is exported before validation, so a rejected range is recorded as well.
            objTracelog.ExportMethodInfo()

            ' AndAlso keeps CDate from running on text that failed IsDate. For example, from month
            ' 5 day 1 to month 4 day 30 of the same year fails the order test and shows ERROR02
            ' instead.
            If IsDate(strFromDate) AndAlso IsDate(strToDate) AndAlso CDate(strFromDate) <= CDate(strToDate) Then
                ' These two session values are the only hand-off of the range to the page at pid
                ' 631.
                Session(Resources.Resource.SessionFromDateDel) = strFromDate
                Session(Resources.Resource.SessionToDateDel) = strToDate
                ' False keeps the redirect from raising ThreadAbortException inside this Try,
                ' which the Catch would otherwise log as an error.
                Response.Redirect("default.aspx?pid=631", False)
            Else
                Me.lblMsg.Text = Resources.Resource.ERROR02 & "<br/>"
            End If
        Catch ex As Exception
            Dim objCommon As New Components.BU.Common.Common
            Me.lblMsg.Text = objCommon.ErrorException()
            ' On failure the same trace is exported a second time with InException set and a fresh
            ' end time.
            objTracelog.InException = True
            objTracelog.AddEndDateTime(Now())
            objTracelog.ExportMethodInfo()
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, CStr(7), ex.Message.ToString(), "btnDelete_Click()", EventLogEntryType.Error, 5004)
        End Try
    End Sub
#End Region

#Region "Back Button"
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub btnBackHome_Click(sender As Object, e As EventArgs) Handles btnBackHome.Click
        ' Home goes to pid 1, the same target used for unpermitted roles.
        Response.Redirect("default.aspx?pid=1", False)
    End Sub

    Protected Sub btnBackOnOne_Click(sender As Object, e As EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)  'Redirect to Page ID = 6
    End Sub
#End Region

#End Region

End Class
