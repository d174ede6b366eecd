' Shows and saves the web environment settings: the web timeout, the contact text and, when the
' config file's limitation key is on, a limitation reset schedule. On the first request Page_Load
' checks the session role, reads the current settings, keeps the old timeout and contact in
' Session, fills the drop-down lists and then sets the form from the stored schedule.
' btnSend_Click compares the form with the stored values, with CompareLimitationSettings working
' out the new schedule into shared fields. On any change it puts the new values in Session and
' redirects to pid=611, otherwise to pid=61. Errors in both handlers are traced, shown in lblMsg
' and written to the event log.
Imports TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator
Imports System.Web.UI
Public Class AdminSetENV
    Inherits System.Web.UI.UserControl

#Region "   Web Form Designer Generated Code"

  

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Session key names taken from resources; Page_Load stores the old timeout and contact under
    ''' them and btnSend_Click compares the posted form against those stored values.
    ''' </summary>
    Dim strSessionOldTimeOut As String = Resources.Resource.SessionWebOldTimeOut
    Dim strSessionContact As String = Resources.Resource.SessionWebContactName

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        Try
            ' Runs only on the first request; on postbacks the controls keep their posted values,
            ' so btnSend_Click sees what the user entered rather than the stored settings.
            If Not Page.IsPostBack Then
                ' The limitation panel is shown only when the config file's limitation key is on;
                ' CompareLimitationSettings checks the same key before comparing anything.
                If TORDALOR.Web.Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue = True Then
                    pnlLOPSettings.Visible = True
                Else
                    pnlLOPSettings.Visible = False
                End If

                objTrace.InException = False
                objTrace.AddMethodName("AdminSetENV - Page_Load()")
                objTrace.AddStartDateTime(Now)

                ' The session role is read as a single character; only 1, 3, 5 and 7 load the
                ' settings, and any other value is sent to pid=1.
                Dim RoleName As Char = CType(Session(Resources.Resource.SessionRoleName), Char)
                If RoleName = "1" Or RoleName = "3" Or RoleName = "5" Or RoleName = "7" Then
                    Dim objSysSettingInfo As New TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo
                    Dim objSysSetting As New TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator
                    ' Settings are read by session ID; ShowCurrentValues and
                    ' CompareLimitationSettings each read them again the same way.
                    objSysSettingInfo = (TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID.ToString))

                    txtWebTimeout.Text = CType(objSysSettingInfo.WebTimeout, String)
                    ' Kept in Session so btnSend_Click, on a later postback, can tell whether the
                    ' timeout or the contact changed.
                    Session(strSessionOldTimeOut) = objSysSettingInfo.WebTimeout

                    txtWebContact.Text = (objSysSettingInfo.WebContact)
                    Session(strSessionContact) = objSysSettingInfo.WebContact

                    objTrace.AddVariable(strSessionOldTimeOut, txtWebTimeout.Text)
                    objTrace.AddVariable(strSessionContact, txtWebContact.Text)
                    ' The lists must be filled before ShowCurrentValues, because it selects
                    ' entries in them by index and an index past an empty list would fail.
                    ShowDDLDayOfWeek()
                    ShowDDLDateOfMonth()
                    ShowDDLMonth()
                    ShowDDLDate()
                    ShowDDLHour()
                    ShowDDLMinute()
                    ShowCurrentValues()

                    chkBoxLimitationEnabled.Checked = objSysSettingInfo.LimitationEnabled <> 0

                    ' Evaluates the page's binding expressions once every control has its value.
                    Page.DataBind()
                Else
                    ' Passing False lets the rest of the method run, so the trace end time below
                    ' is still recorded and exported.
                    Response.Redirect("default.aspx?pid=1", False)
                End If
            End If
        Catch ex As Exception
            ' The form values at the time of the error are added to the trace before the generic
            ' error text is shown.
            objTrace.InException = True
            objTrace.AddVariable("txtWebTimeout", txtWebTimeout.Text)
            objTrace.AddVariable("txtWebContact", txtWebContact.Text)
            Dim objCommon As New TORDALOR.Web.Components.BU.Common.Common
            Me.lblMsg.Text = objCommon.ErrorException
            'Every time error occurs this event will be raised
            WriteEntry(Resources.Resource.EventLogMessage5004, 2, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
        ' Reached both on success and after a caught error, so every call exports its trace.
        objTrace.AddEndDateTime(Now)
        objTrace.ExportMethodInfo()
    End Sub

    ''' <summary>
    ''' Mirrors the config file's limitation key; being Protected, it can be read from the control's
    ''' own markup.
    ''' </summary>
    Protected ReadOnly Property LimitationEnabled() As Boolean
        Get
            If TORDALOR.Web.Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sets the limitation radio buttons, interval boxes and time lists from the stored settings.
    ''' Reset types map to buttons: 1 to LOPType1, 2 to LOPType2 with a weekday, 3 and 4 to LOPType3
    ''' with LOPType31 or LOPType32, and 5 to LOPType5 with a month and a date.
    ''' </summary>
    Private Sub ShowCurrentValues()
        Try
            Dim objSysSettingInfo As TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo
            objSysSettingInfo = TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
            Dim objFormatDateTime As New TORDALOR.Web.Components.BU.Common.FormatDateTime

            Dim isLimitationEnabled As Boolean = (objSysSettingInfo.LimitationEnabled <> 0)
            Dim strResetDate1 As String = CType(objSysSettingInfo.LimitationResetDate1, String)
            Dim strResetTime As String = objSysSettingInfo.LimitationResetTime
            Dim intResetInterval As Integer = objSysSettingInfo.LimitationResetInterval
            ' With the limitation off every type is cleared and the interval boxes emptied, while
            ' LOPType31 stays checked so the monthly group still has a sub-option selected.
            If isLimitationEnabled = False Then
                Me.LOPType1.Checked = False
                Me.LOPType2.Checked = False
                Me.LOPType3.Checked = False
                Me.LOPType31.Checked = True
                Me.LOPType32.Checked = False
                Me.LOPType5.Checked = False
                Me.Interval1.Text = ""
                Me.Interval2.Text = ""
                Me.Interval3.Text = ""
                Me.Interval4.Text = ""
            Else
                Select Case objSysSettingInfo.LimitationResetType
                    Case 1
                        Me.LOPType1.Checked = True
                        Me.LOPType2.Checked = False
                        Me.LOPType3.Checked = False
                        Me.LOPType5.Checked = False
                        Me.Interval1.Text = CType(intResetInterval, String)
                    Case 2
                        Me.LOPType1.Checked = False
                        Me.LOPType2.Checked = True
                        Me.LOPType3.Checked = False
                        Me.LOPType5.Checked = False
                        ' The stored weekday runs 1 to 7 starting at Sunday, matching the list
                        ' order from ShowDDLDayOfWeek, so 1 selects index 0.
                        Me.ddlDayOfWeek.SelectedIndex = objSysSettingInfo.LimitationResetDate1 - 1
                        Me.Interval2.Text = CType(intResetInterval, String)
                    Case 3
                        Me.LOPType1.Checked = False
                        Me.LOPType2.Checked = False
                        Me.LOPType3.Checked = True
                        Me.LOPType31.Checked = True
                        Me.LOPType32.Checked = False
                        Me.LOPType5.Checked = False
                        ' Day of month 1 to 31 maps to list index 0 to 30.
                        Me.ddlDayInMonth.SelectedIndex = CInt(strResetDate1) - 1
                        Me.Interval3.Text = CType(intResetInterval, String)
                    Case 4
                        Me.LOPType1.Checked = False
                        Me.LOPType2.Checked = False
                        Me.LOPType3.Checked = True
                        Me.LOPType31.Checked = False
                        Me.LOPType32.Checked = True
                        Me.LOPType5.Checked = False
                        Me.Interval3.Text = CType(intResetInterval, String)
                    Case 5
                        Me.LOPType1.Checked = False
                        Me.LOPType2.Checked = False
                        Me.LOPType3.Checked = False
                        Me.LOPType5.Checked = True
                        ' The yearly date is stored as the month followed by a two-digit day: 1225
                        ' gives month 12 and day 25 (indexes 11 and 24), 305 gives month 3 and day
                        ' 05 (indexes 2 and 4).
                        Me.ddlMonth.SelectedIndex = CInt(strResetDate1.Substring(0, strResetDate1.Length - 2)) - 1
                        Me.ddlDate.SelectedIndex = CInt(strResetDate1.Substring(strResetDate1.Length - 2, 2)) - 1
                        Me.Interval4.Text = CType(intResetInterval, String)
                End Select
                ' The time is stored as HH:MM; the hour and minute lists start at 0, so each value
                ' equals its index, and 07:30 selects hour index 7 and minute index 30.
                Me.ddlHour.SelectedIndex = CInt(strResetTime.Substring(0, 2))
                Me.ddlMinute.SelectedIndex = CInt(strResetTime.Substring(3, 2))
                ' Appends to, rather than replaces, the label's text with the first 16 characters
                ' of the converted next reset date-time.
                Me.lblF2.Text &= objFormatDateTime.ConvertStr(objSysSettingInfo.LimitationResetDateTime.ToString).Substring(0, 16)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sunday comes first, so index plus one gives the 1 to 7 weekday number used by reset type 2.
    ''' </summary>
    Private Sub ShowDDLDayOfWeek()
        Try
            Me.ddlDayOfWeek.Items.Clear()
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.SundayInJp)
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.MondayInJp)
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.TuesdayInJp)
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.WednesdayInJp)
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.ThursdayInJp)
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.FridayInJp)
            Me.ddlDayOfWeek.Items.Add(Resources.Resource.SaturdayInJp)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Always 31 entries whatever the month; CompareLimitationSettings clamps a day past the
    ''' month's end.
    ''' </summary>
    Private Sub ShowDDLDateOfMonth()
        Try
            Me.ddlDayInMonth.Items.Clear()
            For i As Integer = 1 To 31
                Me.ddlDayInMonth.Items.Add(CStr(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowDDLMonth()
        Try
            Me.ddlMonth.Items.Clear()
            For i As Integer = 1 To 12
                Me.ddlMonth.Items.Add(CStr(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paired with ddlMonth for the yearly reset type; a day is offered even where the chosen month
    ''' is shorter.
    ''' </summary>
    Private Sub ShowDDLDate()
        Try
            Me.ddlDate.Items.Clear()
            For i As Integer = 1 To 31
                Me.ddlDate.Items.Add(CStr(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hours 0 to 23 as plain numbers, so the selected value doubles as the index and needs padding
    ''' when the time string is built.
    ''' </summary>
    Private Sub ShowDDLHour()
        Try
            Me.ddlHour.Items.Clear()
            For i As Integer = 0 To 23
                Me.ddlHour.Items.Add(CStr(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowDDLMinute()
        Try
            Me.ddlMinute.Items.Clear()
            For i As Integer = 0 To 59
                Me.ddlMinute.Items.Add(CStr(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves nothing itself: it validates, compares with the values from Page_Load and hands any
    ''' new values on through Session.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        Dim objCommon As New TORDALOR.Web.Components.BU.Common.Common
        Try
            objTrace.AddMethodName("AdminSetENV - btnSend_Click()")
            objTrace.AddStartDateTime(Now)
            objTrace.InException = False
            objTrace.AddVariable(strSessionOldTimeOut, txtWebTimeout.Text)
            objTrace.AddVariable(strSessionContact, txtWebContact.Text.TrimEnd().TrimStart())
            ' A timeout that is not a number leaves the handler with no redirect and no message.
            If objCommon.CheckIsNumber(Trim(txtWebTimeout.Text)) Then

                ' VB's Or evaluates every operand, so CompareLimitationSettings always runs here
                ' and fills the new schedule fields even when only the timeout or contact changed.
                ' The contact is cut to 64 bytes before comparing, the same cut applied to the
                ' value stored below.
                If Session(strSessionOldTimeOut) <> txtWebTimeout.Text.Trim() Or Session(strSessionContact) <> objCommon.CutStringLimitBytes(txtWebContact.Text.Trim(), 64) Or CompareLimitationSettings() Then

                    Session(Resources.Resource.SessionWebNewTimeOut) = CType(txtWebTimeout.Text.TrimEnd().TrimStart(), Integer)

                    Session(Resources.Resource.SessionWebNewContact) = objCommon.CutStringLimitBytes(txtWebContact.Text.TrimEnd().TrimStart(), 64)

                    'set the Session for limitation updated
                    Session(Resources.Resource.SessionNewLimitationResetType) = intNewResetType
                    Session(Resources.Resource.SessionNewLimitationResetTime) = strNewTime
                    Session(Resources.Resource.SessionNewLimitationResetDateTime) = strNewDateTime
                    Session(Resources.Resource.SessionNewLimitationResetDate1) = intNewDate1
                    ' These fields were filled by CompareLimitationSettings during this request;
                    ' when it returned early they hold their defaults or whatever it set before
                    ' returning.
                    Session(Resources.Resource.SessionNewLimitationResetInterval) = intInterval

                    If chkBoxLimitationEnabled.Checked = True Then
                        Session(Resources.Resource.SessionNewLimitationEnabled) = 1
                    Else
                        Session(Resources.Resource.SessionNewLimitationEnabled) = 0
                    End If

                    ' The new values reach pid=611 only through Session; with nothing changed
                    ' pid=61 is shown instead.
                    Response.Redirect("default.aspx?pid=611", False)
                Else
                    Response.Redirect("default.aspx?pid=61", False)
                End If

            End If

        Catch ex As Exception
            objTrace.InException = True
            objTrace.AddVariable("txtWebTimeOut", txtWebTimeout.Text)
            objTrace.AddVariable("txtWebContact", txtWebContact.Text)
            Dim objcommon1 As New TORDALOR.Web.Components.BU.Common.Common
            Me.lblMsg.Text = objcommon1.ErrorException
            'Every time error occurs this event will be raised
            WriteEntry(Resources.Resource.EventLogMessage5004, 3, ex.Message.ToString, "btnSend_Click()", EventLogEntryType.Error, 5004)
        End Try
        objTrace.AddEndDateTime(Now)
        objTrace.ExportMethodInfo()

    End Sub

    Private Sub cmdHome_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHome.ServerClick
        Response.Redirect("default.aspx?pid=1", False)
    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)
    End Sub

    ''' <summary>
    ''' The computed schedule, passed from CompareLimitationSettings to btnSend_Click within one
    ''' request; as instance fields of the control they are not kept across postbacks.
    ''' </summary>
    Dim strNewDateTime As String
    Dim strNewTime As String
    Dim intNewResetType As Integer
    Dim intNewDate1 As Integer
    Dim intInterval As Integer
    ''' <summary>
    ''' Returns True when the limitation settings on the form differ from the stored ones, and as a
    ''' side effect fills the fields above with the new values for btnSend_Click. Returns False
    ''' without filling them when the limitation key is off in the config file or the limitation
    ''' stays disabled. An exception, such as a non-numeric interval box, reaches btnSend_Click.
    ''' </summary>
    Private Function CompareLimitationSettings() As Boolean
        Try
            Dim limitationModified As Boolean = False
            Dim objFormatDateTime As New TORDALOR.Web.Components.BU.Common.FormatDateTime
            Dim strOldResetDateTime As String = ""

            ' With the config key off the schedule is never compared, so only the timeout and
            ' contact can cause a change.
            If TORDALOR.Web.Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue <> True Then
                Return False
            End If
            Dim objSysSettingInfo As TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo
            objSysSettingInfo = TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)

            Dim intOldResetType As Integer = objSysSettingInfo.LimitationResetType
            Dim intoldResetDate1 As Integer = objSysSettingInfo.LimitationResetDate1
            strOldResetDateTime = objFormatDateTime.ConvertStr(objSysSettingInfo.LimitationResetDateTime)
            Dim strOldResetTime As String = objSysSettingInfo.LimitationResetTime
            Dim intNewLimitationEnabled As Integer
            If chkBoxLimitationEnabled.Checked = True Then
                intNewLimitationEnabled = 1
            Else
                intNewLimitationEnabled = 0
            End If
            Dim oldLimitationEnabled As Integer = objSysSettingInfo.LimitationEnabled
            ' A change in the enabled flag alone counts as modified, even when the schedule itself
            ' is unchanged.
            If oldLimitationEnabled <> intNewLimitationEnabled Then
                limitationModified = True
            ElseIf (oldLimitationEnabled = intNewLimitationEnabled) And (intNewLimitationEnabled = 0) Then
                Return False
            End If

            ' Radio buttons map to the reset type; if none is checked the field keeps its earlier
            ' value, which is 0 on a fresh request, and no branch below runs.
            If Me.LOPType1.Checked Then
                intNewResetType = 1
            End If
            If Me.LOPType2.Checked Then
                intNewResetType = 2
            End If
            If Me.LOPType3.Checked Then
                If Me.LOPType31.Checked Then
                    intNewResetType = 3
                End If
                If Me.LOPType32.Checked Then
                    intNewResetType = 4
                End If

            End If
            If Me.LOPType5.Checked Then
                intNewResetType = 5
            End If

            ' Builds HH:MM with zero padding to match the stored format: hour 7 and minute 5 give
            ' 07:05. The string values are converted to numbers for the less-than tests.
            strNewTime = Me.ddlHour.SelectedValue & ":"
            If Me.ddlHour.SelectedValue < 10 Then
                strNewTime = "0" & strNewTime
            End If
            If Me.ddlMinute.SelectedValue < 10 Then
                strNewTime = strNewTime & "0" & Me.ddlMinute.SelectedValue
            Else
                strNewTime = strNewTime & Me.ddlMinute.SelectedValue
            End If
            If strNewTime <> strOldResetTime Then
                limitationModified = True
            End If

            If intOldResetType <> intNewResetType Then
                limitationModified = True
            End If
            ' Daily reset; each branch computes the next reset moment only when something differs,
            ' and keeps the stored moment otherwise.
            If intNewResetType = 1 Then
                intInterval = Me.Interval1.Text
                If (intInterval <> objSysSettingInfo.LimitationResetInterval) Or (intOldResetType <> intNewResetType) Or (strNewTime <> strOldResetTime) Or (intNewLimitationEnabled <> oldLimitationEnabled) Then
                    'modified
                    limitationModified = True
                    ' Today at the chosen time; if that moment has already passed, the reset moves
                    ' to tomorrow.
                    strNewDateTime = Now.Date & " " & strNewTime
                    If CDate(strNewDateTime) < Now Then
                        strNewDateTime = Date.Parse(strNewDateTime).AddDays(1).ToString
                    End If
                    ' Taking only the date part drops the time so it can be appended again in
                    ' HH:MM form; a Date at midnight converts to a date-only string.
                    strNewDateTime = Date.Parse(strNewDateTime).Date
                    strNewDateTime &= " " & strNewTime
                    strNewDateTime = objFormatDateTime.ConvertStr(strNewDateTime)
                    Return True
                Else
                    'not modified
                    strNewDateTime = strOldResetDateTime
                End If
            ElseIf intNewResetType = 2 Then
                intInterval = Me.Interval2.Text
                intNewDate1 = Me.ddlDayOfWeek.SelectedIndex + 1
                If (intInterval <> objSysSettingInfo.LimitationResetInterval) Or (intoldResetDate1 <> intNewDate1) Or (intOldResetType <> intNewResetType) Or (strNewTime <> strOldResetTime) Or (intNewLimitationEnabled <> oldLimitationEnabled) Then
                    'modified
                    If (intNewDate1 - Now.DayOfWeek - 1) < 0 Then
                        ' DayOfWeek counts Sunday as 0 while intNewDate1 counts it as 1, hence the
                        ' minus one. With today Wednesday (3) and Monday chosen (2): 2-3-1 = -2,
                        ' so 7-2 = 5 days ahead; with Friday (6): 6-3-1 = 2 days ahead.
                        strNewDateTime = Now.AddDays(7 + intNewDate1 - Now.DayOfWeek - 1).Date
                    Else
                        strNewDateTime = Now.AddDays(intNewDate1 - Now.DayOfWeek - 1).Date
                    End If
                    strNewDateTime &= " " & strNewTime
                    ' When the chosen weekday is today and the time has already passed, the reset
                    ' moves one week on.
                    If CDate(strNewDateTime) < Now Then
                        strNewDateTime = (Date.Parse(strNewDateTime)).AddDays(7)
                    End If
                    strNewDateTime = objFormatDateTime.ConvertStr(strNewDateTime)
                    Return True
                Else
                    'not modified
                    strNewDateTime = strOldResetDateTime
                End If
            ElseIf intNewResetType = 3 Then
                intInterval = Me.Interval3.Text
                intNewDate1 = Me.ddlDayInMonth.SelectedIndex + 1
                If (intInterval <> objSysSettingInfo.LimitationResetInterval) Or (intoldResetDate1 <> intNewDate1) Or (intOldResetType <> intNewResetType) Or (strNewTime <> strOldResetTime) Or (intNewLimitationEnabled <> oldLimitationEnabled) Then
                    'modified
                    If intNewDate1 <= Date.DaysInMonth(Now.Year, Now.Month) Then
                        ' A day past the month's end is clamped, so day 31 in a 30-day month gives
                        ' the 30th.
                        strNewDateTime = Now.Year.ToString & "/" & Now.Month.ToString & "/" & intNewDate1.ToString
                    Else
                        strNewDateTime = Now.Year.ToString & "/" & Now.Month.ToString & "/" & Date.DaysInMonth(Now.Year, Now.Month).ToString
                    End If
                    strNewDateTime &= " " & strNewTime
                    ' Once this month's moment has passed, the same day is tried in the next month
                    ' and clamped again: day 31 chosen after January 31 has passed gives the last
                    ' day of February.
                    If CDate(strNewDateTime) < Now Then
                        Dim tempDate As Date
                        tempDate = Date.Parse(strNewDateTime)
                        tempDate = tempDate.AddMonths(1)
                        If intNewDate1 <= Date.DaysInMonth(tempDate.Year, tempDate.Month) Then
                            strNewDateTime = tempDate.Year.ToString & "/" & tempDate.Month.ToString & "/" & intNewDate1.ToString
                        Else
                            strNewDateTime = tempDate.Year.ToString & "/" & tempDate.Month.ToString & "/" & Date.DaysInMonth(tempDate.Year, tempDate.Month).ToString
                        End If
                        strNewDateTime &= " " & strNewTime
                    End If
                    strNewDateTime = objFormatDateTime.ConvertStr(strNewDateTime)
                    Return True
                Else
                    'not modified
                    strNewDateTime = strOldResetDateTime
                End If
            ElseIf intNewResetType = 4 Then
                ' The last-day-of-month type shares Interval3 with type 3 and has no chosen day,
                ' so intNewDate1 is left as it was.
                intInterval = Me.Interval3.Text
                If (intInterval <> objSysSettingInfo.LimitationResetInterval) Or (intOldResetType <> intNewResetType) Or (strNewTime <> strOldResetTime) Or (intNewLimitationEnabled <> oldLimitationEnabled) Then
                    'modified
                    strNewDateTime = Now.Year.ToString & "/" & Now.Month.ToString & "/" & Date.DaysInMonth(Now.Year, Now.Month).ToString & " " & strNewTime
                    ' Last day of this month at the chosen time; if that has passed, the last day
                    ' of next month is used.
                    If CDate(strNewDateTime) < Now Then
                        ' AddMonths keeps the day when it fits: from April 30 it gives May 30, and
                        ' the step below adds one day to reach May 31; from January 31 it already
                        ' gives February's last day.
                        strNewDateTime = (Date.Parse(strNewDateTime).AddMonths(1)).Date.ToString

                        Dim tempDate As Date
                        tempDate = Date.Parse(strNewDateTime)
                        If tempDate.Day < Date.DaysInMonth(tempDate.Year, tempDate.Month) Then
                            strNewDateTime = tempDate.AddDays(Date.DaysInMonth(tempDate.Year, tempDate.Month) - tempDate.Day)
                        End If
                        strNewDateTime = (Date.Parse(strNewDateTime)).Date & " " & strNewTime
                    End If
                    strNewDateTime = objFormatDateTime.ConvertStr(strNewDateTime)
                    Return True
                Else
                    'not modified
                    strNewDateTime = strOldResetDateTime
                End If
            ElseIf intNewResetType = 5 Then
                intInterval = Me.Interval4.Text
                ' Encodes the month and a two-digit day as one number, month 3 and day 5 giving
                ' 305 and month 12 and day 25 giving 1225, the same form ShowCurrentValues splits.
                If (Me.ddlDate.SelectedIndex + 1) < 10 Then
                    intNewDate1 = CInt(CStr(Me.ddlMonth.SelectedIndex + 1) & "0" & CStr(Me.ddlDate.SelectedIndex + 1))
                Else
                    intNewDate1 = CInt(CStr(Me.ddlMonth.SelectedIndex + 1) & CStr(Me.ddlDate.SelectedIndex + 1))
                End If

                If (intInterval <> objSysSettingInfo.LimitationResetInterval) Or (intoldResetDate1 <> intNewDate1) Or (intOldResetType <> intNewResetType) Or (strNewTime <> strOldResetTime) Or (oldLimitationEnabled <> intNewLimitationEnabled) Then
                    strNewDateTime = Now.Year.ToString & "/" & (Me.ddlMonth.SelectedIndex + 1).ToString & "/" & (Me.ddlDate.SelectedIndex + 1).ToString & " " & strNewTime
                    If CDate(strNewDateTime) < Now Then
                        ' If this year's date has passed, one year later is used; AddYears turns
                        ' February 29 into February 28 in a non-leap year, and the check below
                        ' moves the day forward only when the chosen day fits in that month.
                        strNewDateTime = (Date.Parse(strNewDateTime).AddYears(1)).Date
                        Dim tempDate As Date = Date.Parse(strNewDateTime)

                        If tempDate.Day < (Me.ddlDate.SelectedIndex + 1) And ((Me.ddlDate.SelectedIndex + 1) <= Date.DaysInMonth(tempDate.Year, tempDate.Month)) Then
                            tempDate = tempDate.AddDays((Me.ddlDate.SelectedIndex + 1) - tempDate.Day)
                        End If
                        strNewDateTime = tempDate.Date & " " & strNewTime
                    End If
                    strNewDateTime = objFormatDateTime.ConvertStr(strNewDateTime)
                    Return True
                Else
                    'not modified
                    strNewDateTime = strOldResetDateTime
                End If
            End If
            ' Reached when a branch found nothing changed, in which case every flag above is still
            ' False, or when no reset type was selected.
            Return limitationModified
        Catch ex As Exception
            ' Passed on to btnSend_Click, which shows the error and logs it.
            Throw
        End Try
    End Function
End Class
