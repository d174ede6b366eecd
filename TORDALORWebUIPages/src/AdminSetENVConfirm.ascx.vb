' Shows an administrator the pending environment settings (web timeout, web contact and, when the
' limitation feature is switched on, the limitation schedule) next to the current ones, and saves
' them once confirmed. The new values come from session keys that an earlier page filled, and the
' current ones come from the session and from SysSettingOperator.GetCurrentSysSetting. Page_Load
' builds the comparison labels on every request, including the postback that runs a button
' handler. btnHai_Click writes both groups of settings and restarts the shared limitation worker
' thread in global_asax. The other buttons only redirect.
Imports TORDALOR.Web.Components.BU
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Imports TORDALOR.Web.Components.BU.EventLogManagement
Imports TORDALOR.Web.Components.BU.SysSetting
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports TORDALOR.Web.Components.BU.UserManagement
Imports System.Threading
Imports System.Drawing
Imports System.Web.Profile
Imports ASP

Public Class AdminSetENVConfirm
    Inherits System.Web.UI.UserControl


    Protected WithEvents cmdHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblTop As System.Web.UI.WebControls.Label
    Protected WithEvents lblWebTimeout As System.Web.UI.WebControls.Label
    Protected WithEvents lblOldWebTimeout As System.Web.UI.WebControls.Label
    Protected WithEvents lblWebContact As System.Web.UI.WebControls.Label
    Protected WithEvents lblOldWebContact As System.Web.UI.WebControls.Label
    Protected WithEvents lblEnabled As System.Web.UI.WebControls.Label
    Protected WithEvents lblOldEnabled As System.Web.UI.WebControls.Label
    Protected WithEvents lblDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblOldDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblTime As System.Web.UI.WebControls.Label
    Protected WithEvents lblOldTime As System.Web.UI.WebControls.Label
    Protected WithEvents lblInterval As System.Web.UI.WebControls.Label
    Protected WithEvents lblOldInterval As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Rows 2 to 5 of this table are switched on or off in Page_Load, so adding or removing rows
    ''' changes which rows that code hides.
    ''' </summary>
    Protected WithEvents TableSetting As System.Web.UI.WebControls.Table
    ''' <summary>
    ''' Confirms the change. Its handler runs after Page_Load has already rebuilt the labels for the
    ''' postback.
    ''' </summary>
    Protected WithEvents btnHai As System.Web.UI.WebControls.Button
    Protected WithEvents btnIie As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Shows the generic error text when either Page_Load or btnHai_Click catches an exception.
    ''' </summary>
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label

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
    ''' <summary>
    ''' Gives typed access to the request profile. The CType cast throws if Context.Profile is not a
    ''' DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return CType(Context.Profile, DefaultProfile)
        End Get
    End Property
    ''' <summary>
    ''' Gives typed access to the running application object. The cast fails if the application
    ''' class is not global_asax.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Context.ApplicationInstance, global_asax)
        End Get
    End Property
    ''' <summary>
    ''' There is no IsPostBack check, so every request reads the session and the stored setting
    ''' again and rebuilds the labels. A changed label is shown in red with the old value in
    ''' parentheses after the BeforeChangeJapan text, and an unchanged one shows only the old value.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lay thong tin
        Dim objTrace As New TraceOperator
        Try
            ' CChar keeps only the first character of the session role value. A missing or empty
            ' value makes the conversion fail, and the Catch block then handles it.
            Dim chrRole As Char = CChar(Session(Resources.Resource.SessionRoleName))
            'Kiem tra quyen truy cap cua user vao man hinh nay
            Dim strNewResetDate As String = ""
            Dim strResetTime As String = ""
            Dim intResetInterval, intResetType As Integer
            ' Only the role characters 1, 3, 5 and 7 may see this screen. Any other role is
            ' redirected away, and the same test is repeated in HasSettingRole.
            If chrRole = "1" Or chrRole = "3" Or chrRole = "5" Or chrRole = "7" Then
                ' Ghi log su kien
                objTrace.InException = False
                objTrace.AddMethodName("AdminChangeENVSettingConfirm - Page_Load()")
                objTrace.AddStartDateTime(Now)

                ' CInt turns the session values into numbers, which are then stored as strings.
                ' The comparison below therefore works on the formatted numbers, and a missing or
                ' non-numeric value throws before any label is set.
                Dim strWebOldTimeout As String = CInt(Session(Resources.Resource.SessionWebOldTimeOut))
                Dim strWebNewTimeout As String = CInt(Session(Resources.Resource.SessionWebNewTimeOut))
                Dim strWebOldContact As String = CStr(Session(Resources.Resource.SessionWebContactName))
                Dim strWebNewContact As String = CStr(Session(Resources.Resource.SessionWebNewContact))
                objTrace.AddVariable("intWebOldTimeOut", strWebOldTimeout)
                objTrace.AddVariable("intWebNewTimeOut", strWebNewTimeout)
                objTrace.AddVariable("strWebOldContact", strWebOldContact)
                objTrace.AddVariable("strWebNewContact", strWebNewContact)
                ' When the timeout is unchanged, only the old label is filled, so lblWebTimeout
                ' keeps its markup text.
                If strWebOldTimeout <> strWebNewTimeout Then
                    lblWebTimeout.Text = strWebNewTimeout
                    lblWebTimeout.ForeColor = Color.Red
                    lblOldWebTimeout.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & CStr(Session(Resources.Resource.SessionWebOldTimeOut)) & ")"
                Else
                    lblOldWebTimeout.Text = CStr(Session(Resources.Resource.SessionWebOldTimeOut))
                End If

                ' The contact text is HTML-encoded wherever it is shown, so markup in the stored
                ' value appears as literal text. The timeout is numeric and is not encoded.
                If strWebOldContact <> strWebNewContact Then
                    lblWebContact.Text = Server.HtmlEncode(strWebNewContact)
                    lblWebContact.ForeColor = Color.Red
                    lblOldWebContact.Text = "(" & Resources.Resource.BeforeChangeJapan & ":" & Server.HtmlEncode(CStr(Session(Resources.Resource.SessionWebContactName))) & ")"
                Else
                    lblOldWebContact.Text = Server.HtmlEncode(CStr(Session(Resources.Resource.SessionWebContactName)))
                End If

                ' The limitation rows and labels are handled only when LOPKeyValue is True.
                ' Otherwise rows 2 to 5 are hidden and the limitation session keys are never read.
                If ReadLimitationConfigFile.LOPKeyValue = True Then
                    Me.TableSetting.Rows(2).Visible = True
                    Me.TableSetting.Rows(3).Visible = True
                    Me.TableSetting.Rows(4).Visible = True
                    Me.TableSetting.Rows(5).Visible = True

                    ' The new flag comes from the session and the old one from the stored setting.
                    ' Together they pick exactly one of the four Enabled/Disabled cases below.
                    Dim newEnabled As Boolean = CBool(Session(Resources.Resource.SessionNewLimitationEnabled))
                    Dim sysSetting As SysSettingInfo = SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
                    Dim oldEnabled As Boolean = CBool(sysSetting.LimitationEnabled)

                    ' The Yes/No text is chosen from the boolean rather than printed directly, so
                    ' a changed flag shows, for example, the YesValue text in red followed by
                    ' "(BeforeChangeJapan: NoValue)".
                    If oldEnabled <> newEnabled Then
                        If newEnabled = False Then
                            lblEnabled.Text = Resources.Resource.NoValue
                        Else
                            lblEnabled.Text = Resources.Resource.YesValue
                        End If
                        lblEnabled.ForeColor = Color.Red
                        lblOldEnabled.Text = "(" & Resources.Resource.BeforeChangeJapan & ": "
                        If oldEnabled = False Then
                            lblOldEnabled.Text = lblOldEnabled.Text & Resources.Resource.NoValue
                        Else
                            lblOldEnabled.Text = lblOldEnabled.Text & Resources.Resource.YesValue
                        End If
                        lblOldEnabled.Text = lblOldEnabled.Text & ")"
                    Else
                        ' When the flag is unchanged, the Yes/No text is appended to whatever
                        ' lblOldEnabled already holds.
                        If oldEnabled = False Then
                            lblOldEnabled.Text = lblOldEnabled.Text & Resources.Resource.NoValue
                        Else
                            lblOldEnabled.Text = lblOldEnabled.Text & Resources.Resource.YesValue
                        End If
                    End If

                    ' Only the first 10 characters are kept, which drops any time part after the
                    ' date. A value of 10 characters or fewer is left whole.
                    Dim oldResetDate As String = sysSetting.LimitationResetDateTime
                    If oldResetDate.Length > 10 Then oldResetDate = oldResetDate.Substring(0, 10)
                    Dim oldResetTime As String = sysSetting.LimitationResetTime
                    Dim oldResetInterval As Integer = sysSetting.LimitationResetInterval
                    Dim oldResetType As Integer = sysSetting.LimitationResetType

                    ' The new schedule is read only when the limitation is being enabled. When it
                    ' is being disabled, strNewResetDate and strResetTime stay empty and the
                    ' interval and type stay 0.
                    If newEnabled = True Then
                        ' strNewResetDate holds the new reset date. It is filled only
                        ' when the session value is longer than 10 characters, and otherwise stays
                        ' empty.
                        If Session(Resources.Resource.SessionNewLimitationResetDateTime).ToString.Length > 10 Then strNewResetDate = Session(Resources.Resource.SessionNewLimitationResetDateTime).ToString.Substring(0, 10)
                        strResetTime = Session(Resources.Resource.SessionNewLimitationResetTime).ToString
                        intResetInterval = CInt(Session(Resources.Resource.SessionNewLimitationResetInterval))
                        intResetType = CInt(Session(Resources.Resource.SessionNewLimitationResetType))
                    End If

                    ' Enabled to disabled: the new labels are blanked and every old value is shown
                    ' in parentheses.
                    If oldEnabled = True And newEnabled = False Then
                        lblDate.Text = " "
                        lblOldDate.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & oldResetDate.Replace("-", "/") & ")"
                        lblTime.Text = " "
                        lblOldTime.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & oldResetTime & ")"
                        lblInterval.Text = " "
                        lblOldInterval.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & oldResetInterval
                        ' The reset type picks the unit text: 1 is day, 2 is week, 3 and 4 are
                        ' both month, and 5 is year. Any other type adds no unit, so an interval
                        ' of 2 with type 2 gives "2" followed by IntervalWeek, while type 9 gives
                        ' just "2".
                        Select Case oldResetType
                            Case 1
                                lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalDay
                            Case 2
                                lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalWeek
                            Case 3, 4
                                lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalMonth
                            Case 5
                                lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalYear

                        End Select
                        lblOldInterval.Text = lblOldInterval.Text & ")"
                    End If

                    ' Enabled on both sides: each schedule field is compared on its own and only
                    ' the fields that differ are marked red.
                    If oldEnabled = True And newEnabled = True Then
                        ' The old date still has its '-' separators here and only gets '/' for
                        ' display, so the comparison uses the truncated strings exactly as stored.
                        If oldResetDate <> strNewResetDate Then
                            lblDate.Text = strNewResetDate
                            lblDate.ForeColor = Color.Red
                            lblOldDate.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & oldResetDate.Replace("-", "/") & ")"
                        Else
                            lblOldDate.Text = oldResetDate.Replace("-", "/")
                        End If

                        If oldResetTime <> strResetTime Then
                            lblTime.Text = strResetTime
                            lblTime.ForeColor = Color.Red
                            lblOldTime.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & oldResetTime & ")"
                        Else
                            lblOldTime.Text = oldResetTime
                        End If

                        ' A change in either the interval count or the unit type marks the whole
                        ' interval as changed. The new and old texts are then each built with the
                        ' same unit mapping.
                        If oldResetInterval <> intResetInterval Or oldResetType <> intResetType Then
                            lblInterval.Text = intResetInterval
                            Select Case intResetType
                                Case 1
                                    lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalDay
                                Case 2
                                    lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalWeek
                                Case 3, 4
                                    lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalMonth
                                Case 5
                                    lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalYear

                            End Select
                            lblInterval.ForeColor = Color.Red
                            lblOldInterval.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & oldResetInterval
                            Select Case oldResetType
                                Case 1
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalDay
                                Case 2
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalWeek
                                Case 3, 4
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalMonth
                                Case 5
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalYear

                            End Select
                            lblOldInterval.Text = lblOldInterval.Text & ")"
                        Else
                            ' When the interval is unchanged, the old interval is shown without
                            ' parentheses, and lblInterval keeps its markup text.
                            lblOldInterval.Text = oldResetInterval
                            Select Case oldResetType
                                Case 1
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalDay
                                Case 2
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalWeek
                                Case 3, 4
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalMonth
                                Case 5
                                    lblOldInterval.Text = lblOldInterval.Text & Resources.Resource.IntervalYear
                            End Select

                        End If
                    End If

                    ' Disabled on both sides: the schedule labels are blanked and the old labels
                    ' are left as they are in the markup.
                    If oldEnabled = False And newEnabled = False Then
                        lblDate.Text = " "
                        lblTime.Text = " "
                        lblInterval.Text = " "
                    End If

                    ' Disabled to enabled: every schedule field counts as new and is shown in red,
                    ' and each old label shows an empty value inside the parentheses.
                    If oldEnabled = False And newEnabled = True Then
                        lblDate.Text = strNewResetDate
                        lblDate.ForeColor = Color.Red
                        lblOldDate.Text = "(" & Resources.Resource.BeforeChangeJapan & ": )"
                        lblTime.Text = strResetTime
                        lblTime.ForeColor = Color.Red
                        lblOldTime.Text = "(" & Resources.Resource.BeforeChangeJapan & ": )"
                        lblInterval.Text = intResetInterval
                        Select Case intResetType
                            Case 1
                                lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalDay
                            Case 2
                                lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalWeek
                            Case 3, 4
                                lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalMonth
                            Case 5
                                lblInterval.Text = lblInterval.Text & Resources.Resource.IntervalYear

                        End Select
                        lblInterval.ForeColor = Color.Red
                        lblOldInterval.Text = "(" & Resources.Resource.BeforeChangeJapan & ": )"

                    End If
                Else
                    ' With the limitation feature off, these rows are hidden so that no schedule
                    ' values are shown.
                    Me.TableSetting.Rows(2).Visible = False
                    Me.TableSetting.Rows(3).Visible = False
                    Me.TableSetting.Rows(4).Visible = False
                    Me.TableSetting.Rows(5).Visible = False
                End If
            Else
                ' Passing False means the response is not ended at this point, so execution
                ' carries on to the trace export after the Try.
                Response.Redirect("default.aspx?pid=1", False)
            End If
        Catch ex As Exception
            ' Any failure while building the labels shows the generic error text and logs event
            ' 5004. The page still renders with whatever labels were already set.
            Dim objComm As New Components.BU.Common.Common
            lblMsg.Text = objComm.ErrorException
            objTrace.InException = True
            EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 4, ex.Message.ToString(), "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
        ' This runs on every path, including the redirect for an unauthorised role, where no
        ' method name or variables were added to the trace.
        objTrace.AddEndDateTime(Now)
        objTrace.ExportMethodInfo()
    End Sub

    ''' <summary>
    ''' Saves the confirmed settings in this order: the web timeout and contact, then the limitation
    ''' schedule, then a restart of the limitation worker thread. On success the user is sent to
    ''' pid=612. Any exception leaves the user on this page with the error label set.
    ''' </summary>
    Private Sub btnHai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHai.Click
        Dim objSysSetting As New SysSettingOperator
        Dim objComm As New Components.BU.Common.Common
        Dim objFormatDateTime As New Components.BU.Common.FormatDateTime
        Dim objTrace As New TraceOperator
        Dim objSysSettingBe As New SysSettingInfo
        Dim blnIsUpdateLimitation As Boolean = True

        Try
            ' The role is checked again on the postback because a button click can arrive without
            ' this screen having been shown. Return is needed because Redirect with False does not
            ' stop execution.
            If Not HasSettingRole() Then
                Response.Redirect("default.aspx?pid=1", False)
                Return
            End If

            Dim intOldWebTimeout As Integer
            Dim strOldWebContact As String

            ' The stored setting is read before anything is written, so it supplies the old values
            ' for the event log lines and the old reset date for the comparison further down.
            objSysSettingBe = SysSettingOperator.GetCurrentSysSetting(Session.SessionID.ToString)
            intOldWebTimeout = objSysSettingBe.WebTimeout()
            strOldWebContact = objSysSettingBe.WebContact
            ' The changer's user name is looked up by the session serial number and is used only
            ' in the event log text. A failed lookup throws and lands in the Catch block.
            Dim strUserName As String = UserManagement.UserOperator.GetUserInfoBySerialNo(Session(Resources.Resource.SessionSerialNoName), Me.Session.SessionID.ToString).UserName
            'Thiet lap cac thong tin de cap nhat vao csdl
            objTrace.InException = False
            objTrace.AddMethodName("AdminChangeENVSettingConfirm - btnHai_Click()")
            objTrace.AddStartDateTime(Now)
            Dim intNewWebTimeout As Integer = CInt(Session(Resources.Resource.SessionWebNewTimeOut))
            Dim strNewWebContact As String = CStr(Session(Resources.Resource.SessionWebNewContact))
            'ghi log test
            objTrace.AddVariable("intNewTimeOut", intNewWebTimeout)
            objTrace.AddVariable("intOldTimeOut", intOldWebTimeout)
            objTrace.AddVariable("strNewContact", strNewWebContact)
            objTrace.AddVariable("strOldWebContact", strOldWebContact)
            ' Single quotes in the contact are doubled before the update, so a'b is passed as
            ' a''b. The comparison and the log below still use the undoubled text.
            If SysSettingOperator.UpdateSysSetting(intNewWebTimeout, Replace(strNewWebContact, "'", "''"), Me.Session.SessionID.ToString) = True Then
                If intOldWebTimeout <> intNewWebTimeout Then
                    EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5209, 1, "Previous TimeOut: " & intOldWebTimeout & ". New TimeOut: " & intNewWebTimeout & ". Changer: " & strUserName, "btnHai_Click()", EventLogEntryType.Information, 5209)
                End If
                If strOldWebContact <> strNewWebContact Then
                    EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5209, 2, "Previous WebContact: " & strOldWebContact & ". New WebContact: " & strNewWebContact & ". Changer: " & strUserName, "Application_Start()", EventLogEntryType.Information, 5209)
                End If
                ' A zero timeout is written to the setting as 0, but the session timeout value
                ' gets MaxMinuteInYear instead. The session value is refreshed only when the
                ' update returns True.
                If intNewWebTimeout = 0 Then
                    intNewWebTimeout = CInt(Resources.Resource.MaxMinuteInYear)
                End If
                ' Sua cac session khi thay appsetting
                Session(Resources.Resource.SessionTimeOutName) = intNewWebTimeout
            End If


            ' The limitation settings are saved whether or not the timeout and contact update
            ' succeeded.
            If ReadLimitationConfigFile.LOPKeyValue Then
                Dim newResetType As Integer = CInt(Session(Resources.Resource.SessionNewLimitationResetType))
                Dim newResetTime As String = CStr(Session(Resources.Resource.SessionNewLimitationResetTime))
                Dim newResetDateTime As String = CStr(Session(Resources.Resource.SessionNewLimitationResetDateTime))
                Dim newResetDate1 As Integer = CInt(Session(Resources.Resource.SessionNewLimitationResetDate1))
                Dim newInterval As Integer = CInt(Session(Resources.Resource.SessionNewLimitationResetInterval))
                Dim newLimitationEnabled As Integer = CInt(Session(Resources.Resource.SessionNewLimitationEnabled))

                ' The stored reset date-time is passed through FormatDateTime.ConvertStr before it
                ' is compared with the session string. If the two texts are equal,
                ' blnIsUpdateLimitation is set to False and sent to UpdateLOPSetting as its last
                ' argument.
                Dim oldResetDateTime As String = objFormatDateTime.ConvertStr(objSysSettingBe.LimitationResetDateTime)

                If oldResetDateTime = newResetDateTime Then
                    blnIsUpdateLimitation = False
                End If


                ' The settings are saved and event 5209 (sub-id 3) is logged every time this
                ' branch runs, even when no limitation value differs.
                SysSettingOperator.UpdateLOPSetting(newLimitationEnabled, newResetType, newResetTime, newResetDateTime, newResetDate1, newInterval, Session.SessionID, blnIsUpdateLimitation)
                EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5209, 3, "LimitationEnabled: " & newLimitationEnabled & ". LimitationType: " & newResetType & ". LimitationTime: " & newResetTime & ". LimitationDateTime: " & newResetDateTime & ". LimitationDate1: " & newResetDate1 & ". LimitationInterval: " & newInterval, "btnHai_Click()", EventLogEntryType.Information, 5209)

                If ReadLimitationConfigFile.LOPKeyValue = True Then

                    ' Stop thread if it is running

                    Try
                        ' threadObj is shared by all requests. A worker still alive, sleeping or
                        ' in a pass, is aborted and waited for, so two workers never run at once.
                        If (Not (global_asax.threadObj) Is Nothing) AndAlso global_asax.threadObj.IsAlive Then
                            ' Abort raises ThreadAbortException in the worker, and Join blocks
                            ' this request until the worker has actually ended, so a new thread is
                            ' never started next to a dying one.
                            global_asax.threadObj.Abort()
                            global_asax.threadObj.Join()
                        End If


                        ' The Integer flag counts as True when it is nonzero. When it is zero the
                        ' old worker stays stopped and no new one is started.
                        If newLimitationEnabled Then
                            global_asax.threadObj = New Thread(New ThreadStart(AddressOf global_asax.ThreadFunc))
                            global_asax.threadObj.Start()
                            ' The priority is set after Start, so the worker may run briefly at
                            ' normal priority. Any exception raised while stopping or starting the
                            ' worker is caught here, and execution continues to the trace export
                            ' and the redirect.
                            global_asax.threadObj.Priority = ThreadPriority.Lowest
                        End If
                    Catch ex As Exception

                    Finally
                    End Try

                End If
            End If
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
            ' This is reached only when no exception escaped. Otherwise the Catch block sets the
            ' error label and the page is shown again.
            Response.Redirect("default.aspx?pid=612", False)


        Catch ex As Exception
            Dim objcommon As New Components.BU.Common.Common
            lblMsg.Text = objcommon.ErrorException
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
            EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 5, ex.Message.ToString(), "btnHai_Click()", EventLogEntryType.Error, 5004)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only for the role characters 1, 3, 5 and 7, the same set Page_Load accepts. It
    ''' throws, like Page_Load, when the session role is missing or empty.
    ''' </summary>
    Private Function HasSettingRole() As Boolean
        Dim chrRole As Char = CChar(Session(Resources.Resource.SessionRoleName))
        Return chrRole = "1" Or chrRole = "3" Or chrRole = "5" Or chrRole = "7"
    End Function

    ''' <summary>
    ''' Sends the user to pid=1 without ending the response.
    ''' </summary>
    Private Sub cmdHome_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHome.ServerClick
        Response.Redirect("default.aspx?pid=1", False)
    End Sub

    ''' <summary>
    ''' Declines the change by sending the user to pid=61. Nothing is written, and the pending
    ''' session values are left in place.
    ''' </summary>
    Private Sub btnIie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIie.Click
        Response.Redirect("default.aspx?pid=61", False)
    End Sub

    ''' <summary>
    ''' Sends the user to pid=6 without saving anything.
    ''' </summary>
    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)
    End Sub

End Class
