' Shows an administrator the pending LDAP settings beside the current ones and, on confirmation,
' tests and saves them. Page_Load checks the role held in session, copies the new hostname, port,
' protocol version, base DN and authentication method from session into fields, and marks each
' changed value in red next to the stored value. btnYes_Click uses those fields, so Page_Load must
' already have filled them on the same request; it traces the values, tries an LDAP connection
' with them, and saves only if that connection succeeds. The remaining buttons only redirect to
' other pid values of default.aspx.
Imports TORDALOR.Web.Components

Partial Class UI_PageModules_Admin_AdminChangeLDAPSettingsConfirm
    Inherits System.Web.UI.UserControl

    'The new LDAP settings to confirm
    Dim strNewHostname As String
    Dim intNewPortNumber As Integer
    Dim intNewProtocolVersion As Integer
    Dim strNewBaseDN As String
    Dim intNewAuthenMethod As Integer
    'Event raised when the page is loaded
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            'Get the Role
            Select Case CType(Session(Resources.Resource.SessionRoleName), Char)
                ' Only role codes 1, 3, 5 and 7 may use this page; any other code, including a
                ' session with no role (which converts to the default Char), goes to the Case Else
                ' redirect.
                Case "1", "3", "5", "7"
                    ' The fields are refilled from session on every request, including the
                    ' postback that raises btnYes_Click, because ASP.NET runs Load before control
                    ' click events.
                    strNewHostname = CType(Session(Resources.Resource.SessionNewLDAPHostname), String)
                    intNewPortNumber = CType(Session(Resources.Resource.SessionNewLDAPPortNumber), Integer)
                    intNewProtocolVersion = CType(Session(Resources.Resource.SessionNewProtocolVersion), Integer)
                    strNewBaseDN = CType(Session(Resources.Resource.SessionNewLDAPBaseDN), String)
                    intNewAuthenMethod = CType(Session(Resources.Resource.SessionNewLDAPAuthenMethod), Integer)
                    Dim objCurSysSettingInfo As TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo
                    objCurSysSettingInfo = Components.BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
                    Dim strCurLDAPHostname As String = objCurSysSettingInfo.LDAPServerHostname.ToString
                    Dim intCurPortNumber As Integer = objCurSysSettingInfo.LDAPServerPortNumber
                    Dim intCurProtocolVersion As Integer
                    If objCurSysSettingInfo.LDAPServerProtocolVersion = 2 Then
                        intCurProtocolVersion = 0
                    Else
                        intCurProtocolVersion = 1
                    End If

                    Dim strCurBaseDN As String = objCurSysSettingInfo.LDAPServerBaseDN.ToString
                    Dim intCurAuthenMethod As Integer = objCurSysSettingInfo.LDAPServerAuthMethod
                    intCurProtocolVersion = objCurSysSettingInfo.LDAPServerProtocolVersion



                    ' Hostnames compare case-insensitively. If new "Srv01" meets current "srv01",
                    ' no red mark is shown and the field takes "srv01", so a later save keeps the
                    ' stored spelling.
                    If strNewHostname.ToLower <> strCurLDAPHostname.ToLower Then
                        lblNewHostname.Text = strNewHostname
                        lblNewHostname.ForeColor = Drawing.Color.Red
                    Else
                        strNewHostname = strCurLDAPHostname
                    End If
                    lblOldHostname.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & strCurLDAPHostname & ")"
                    ' Numbers compare exactly; the new label is rewritten and coloured only when
                    ' the value differs, so an unchanged setting keeps the label's existing text.
                    If intNewPortNumber <> intCurPortNumber Then
                        lblNewPortNumber.Text = CType(intNewPortNumber, String)
                        lblNewPortNumber.ForeColor = Drawing.Color.Red
                    End If
                    lblOldPortNumber.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & intCurPortNumber & ")"
                    If intNewProtocolVersion <> intCurProtocolVersion Then
                        lblNewProtocolVersion.Text = intNewProtocolVersion.ToString
                        lblNewProtocolVersion.ForeColor = Drawing.Color.Red
                    End If
                    lblOldProtocolVersion.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & objCurSysSettingInfo.LDAPServerProtocolVersion & ")"
                    ' Base DN uses the same case-insensitive rule as the hostname, falling back to
                    ' the stored spelling when only case differs.
                    If strNewBaseDN.ToLower <> strCurBaseDN.ToLower Then
                        lblNewBaseDN.Text = strNewBaseDN
                        lblNewBaseDN.ForeColor = Drawing.Color.Red
                    Else
                        strNewBaseDN = strCurBaseDN
                    End If
                    lblOldBaseDN.Text = "(" & Resources.Resource.BeforeChangeJapan & ": " & strCurBaseDN & ")"
                    If intNewAuthenMethod <> intCurAuthenMethod Then
                        ' Codes 1 to 4 map to the Simple, SSL, TLS and SASL resource texts; any
                        ' other code leaves the label text as it was, though it is still coloured
                        ' red.
                        Select Case intNewAuthenMethod
                            Case 1
                                lblNewAuthenMethod.Text = Resources.Resource.LDAPAuthenMethodSimple
                            Case 2
                                lblNewAuthenMethod.Text = Resources.Resource.LDAPAuthenMethodSSL
                            Case 3
                                lblNewAuthenMethod.Text = Resources.Resource.LDAPAuthenMethodTLS
                            Case 4
                                lblNewAuthenMethod.Text = Resources.Resource.LDAPAuthenMethodSASL
                        End Select
                        lblNewAuthenMethod.ForeColor = Drawing.Color.Red
                    End If
                    lblOldAuthenMethod.Text = "(" & Resources.Resource.BeforeChangeJapan & ": "
                    ' The current method uses the same 1 to 4 mapping, appended after the "before
                    ' change" prefix set above.
                    Select Case intCurAuthenMethod
                        Case 1
                            lblOldAuthenMethod.Text &= Resources.Resource.LDAPAuthenMethodSimple & ")"
                        Case 2
                            lblOldAuthenMethod.Text &= Resources.Resource.LDAPAuthenMethodSSL & ")"
                        Case 3
                            lblOldAuthenMethod.Text &= Resources.Resource.LDAPAuthenMethodTLS & ")"
                        Case 4
                            lblOldAuthenMethod.Text &= Resources.Resource.LDAPAuthenMethodSASL & ")"
                    End Select
                Case Else
                    ' Redirect with False does not end the request, so the rest of the page
                    ' lifecycle still runs after this call.
                    Response.Redirect("default.aspx?pid=1", False)
            End Select
        Catch ex As Exception
            ' A missing session value (for example a Nothing hostname reaching ToLower) or a
            ' failed settings lookup lands here. It is logged as event 5004, and the page still
            ' renders with whatever labels were already set.
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try

    End Sub
    'Event raised when user click "No" button
    Protected Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click
        ' Declining saves nothing and returns to pid=66.
        Response.Redirect("default.aspx?pid=66", False)
    End Sub

    'Event raised when user click "Yes" button
    Protected Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        ' The trace records the values about to be tested so they can be compared with the
        ' outcome.
        Dim objTraceOperator As New Components.BU.TraceManagement.TraceOperator

        Try
            objTraceOperator.AddStartDateTime(Now())
            objTraceOperator.AddMethodName("UI_PageModules_Admin_AdminChangeLDAPSettingsConfirm - btnYes_Click()")
            objTraceOperator.InException = False
            objTraceOperator.AddVariable("strNewHostname", strNewHostname)
            objTraceOperator.AddVariable("intNewPortNumber", intNewPortNumber)
            objTraceOperator.AddVariable("strNewBaseDN", strNewBaseDN)
            objTraceOperator.AddVariable("intNewAuthenMethod", intNewAuthenMethod)
            objTraceOperator.AddVariable("intNewProtocolVersion", intNewProtocolVersion)
            objTraceOperator.AddEndDateTime(Now())
            ' The trace is exported before the connection test. The attempted values are therefore
            ' recorded even when the test or the save fails.
            objTraceOperator.ExportMethodInfo()

            ' The new settings are tried with first argument 1 and an empty user name and password
            ' before anything is stored. A False result skips the update entirely.
            If Components.BU.LDAPManagement.LDAPOperator.LDAPAuthentication(1, strNewHostname, intNewPortNumber, "", "", strNewBaseDN, intNewAuthenMethod, intNewProtocolVersion) Then
                ' When the update returns False, the save is reported as a failed connection.
                If Components.BU.SysSetting.SysSettingOperator.UpdateLDAPSetting(strNewHostname, intNewPortNumber, intNewProtocolVersion, strNewBaseDN, intNewAuthenMethod, Session.SessionID.ToString) Then
                    ' The information entry 5209 lists all five new values as text.
                    Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5209, CType(1, String), "Update LDAP Settings. New Hostname: " & strNewHostname & ". New Port number: " & intNewPortNumber & ". New Protocol Version:" & intNewProtocolVersion & ". New Base DN: " & strNewBaseDN & ". New Authentication Method: " & intNewAuthenMethod, "btnYes_Click()", EventLogEntryType.Information, 5209)
                    'Update successfully, redirect with the successful connection flag.
                    Response.Redirect("default.aspx?pid=662" & "&Connection=G", False)
                Else
                    Response.Redirect("default.aspx?pid=662" & "&Connection=NG", False)
                End If
            Else
                'Redirect with the failed connection flag.
                Response.Redirect("default.aspx?pid=662" & "&Connection=NG", False)
            End If
        Catch ex As Exception
            ' Exceptions from tracing, testing or updating also redirect with Connection=NG.
            ' Unlike Page_Load, this handler writes no event log entry.
            Response.Redirect("default.aspx?pid=662" & "&Connection=NG", False)
        End Try


    End Sub
    'Event raised when user click "Quay ve Trang chu  / Back to Welcome Page" button
    Protected Sub BtnBackWelcome_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBackWelcome.ServerClick
        ' Returns to the welcome page, pid=1, the same target used for unauthorised roles.
        Response.Redirect("default.aspx?pid=1", False)
    End Sub
    'Event raised when user click "Quay ve Trang truoc / Back to Previous Page" button
    Protected Sub BtnBackOnOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBackOnOne.Click
        ' Returns to pid=6 without saving anything.
        Response.Redirect("default.aspx?pid=6", False)
    End Sub
End Class
