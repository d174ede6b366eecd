Imports System.Web.UI

Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Principal
Imports TORDALOR.Web.Components.BU
Imports System.Web.SessionState
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports TORDALOR.Web.Components.BU.LDAPManagement
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO


Partial Public Class login
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Signs a user in by checking a typed user name against the back-end user store, either with a
    ''' salted hash compared on the server or with an LDAP bind. On the first request, Page_Load
    ''' reads the system settings into session state, resets the identity keys and picks the error
    ''' text to show. On every request it also sets the LDAP flag used by btnStart_Click.
    ''' btnStart_Click routes to ConnectByISecServer or ConnectByLDAPServer, which write serial
    ''' number, role and user name into the session and redirect on success. GenerateRandomNumber
    ''' stores the per-session salt that the hash check reads.
    ''' </summary>
    Private blnLDAPEnabled As Boolean

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblStart As System.Web.UI.WebControls.Label

    'Subroutine Name:   Page_Init
    '
    'Purpose: To load this page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

    'Subroutine Name:   Page_Load
    '
    'Purpose: To display information on the form when this page is loading

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The trace brackets the whole handler: start time and method name here, end time and
        ' export after the outer Try, so it is exported even when an exception was swallowed.
        Dim objTrace As New TraceOperator
        Dim objSysSetting As SysSetting.SysSettingInfo
        Dim objSysSettingOp As SysSetting.SysSettingOperator
        Try
            objTrace.AddStartDateTime(Now)
            objTrace.AddMethodName("Login - Page_Load()")
            objTrace.InException = False

            ' Settings, session keys and the message label are set up only on the first GET;
            ' postbacks only check that the salt is still in the session.
            If Not Page.IsPostBack Then

                Page.DataBind()

                Try

                    objSysSetting = New SysSetting.SysSettingInfo
                    objSysSettingOp = New SysSetting.SysSettingOperator

                    ' The session ID is passed along with the settings lookup; any exception from
                    ' it is caught below and treated the same as a negative timeout.
                    objSysSetting = SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID.ToString())

                    ' WebTimeout picks the case: 0 stores the settings but hides the timeout
                    ' labels, a positive value also shows it (e.g. 30 displays "30"), and a
                    ' negative value only marks the connection as failed without storing timeout
                    ' or contact.
                    If objSysSetting.WebTimeout = 0 Then
                        Session(Resources.Resource.SessionTimeOutName) = objSysSetting.WebTimeout
                        Session(Resources.Resource.SessionWebContactName) = objSysSetting.WebContact
                        Session(Resources.Resource.SessionConnectionStatus) = "Ok"
                        lblTimeOut1.Visible = False
                        lblTimeOut2.Visible = False
                        lblTimeOutValue.Visible = False
                    ElseIf objSysSetting.WebTimeout > 0 Then
                        Session(Resources.Resource.SessionTimeOutName) = objSysSetting.WebTimeout
                        Session(Resources.Resource.SessionWebContactName) = objSysSetting.WebContact
                        Session(Resources.Resource.SessionConnectionStatus) = "Ok"
                        lblTimeOutValue.Text = Session(Resources.Resource.SessionTimeOutName)
                        lblTimeOut1.Visible = True
                        lblTimeOut2.Visible = True
                        lblTimeOutValue.Visible = True
                    ElseIf objSysSetting.WebTimeout < 0 Then
                        Session(Resources.Resource.SessionConnectionStatus) = "ErrorConnection"
                    End If

                    ' These trace variables are recorded only when the settings were read without
                    ' an exception.
                    objTrace.AddVariable("objSysSetting.WebTimeout", objSysSetting.WebTimeout)
                    objTrace.AddVariable("objSysSetting.WebContact", objSysSetting.WebContact)

                Catch ex As Exception
                    Session(Resources.Resource.SessionConnectionStatus) = "ErrorConnection"
                End Try


                ' During sign-in the session gets the maximum timeout; GetTimeOut replaces it with
                ' the configured value once the user is authenticated.
                Session.Timeout = Resources.Resource.MaxMinuteInYear
                ' HttpSessionState.Add overwrites existing keys, so loading this page afresh
                ' empties any serial number, role and user name already held in the session.
                Session.Add(Resources.Resource.SessionSerialNoName, "")
                Session.Add(Resources.Resource.SessionRoleName, "")
                Session.Add(Resources.Resource.SessionUserNameName, "")

                ' Only one message is shown, and a connection failure takes precedence over any
                ' Error value in the query string.
                If Session(Resources.Resource.SessionConnectionStatus) = "ErrorConnection" Then
                    lblErrorMsg.Text = Resources.Resource.ERROR10
                    lblErrorMsg.ForeColor = System.Drawing.Color.Red
                ElseIf Request.QueryString("Error") = "timeout" Then
                    lblErrorMsg.Text = Resources.Resource.ERROR03
                    lblErrorMsg.ForeColor = System.Drawing.Color.Red
                ElseIf Request.QueryString("Error") = "logout" Then
                    lblErrorMsg.Text = Resources.Resource.ERROR05
                    lblErrorMsg.ForeColor = System.Drawing.Color.Red
                ElseIf Request.QueryString("Error") = "exception" Then
                    lblErrorMsg.Text = Resources.Resource.ERROR11
                    lblErrorMsg.ForeColor = System.Drawing.Color.Red
                End If
            Else
                ' A missing salt on a postback means the session no longer holds the value the
                ' hash check needs, so the page reloads itself with Error=exception, which shows
                ' ERROR11 on the next first-time load.
                If Session(Resources.Resource.RandomNumber) Is Nothing Then
                    ' Passing False to Redirect keeps the current request from being aborted with
                    ' a ThreadAbortException; the rest of this handler still runs.
                    Response.Redirect("./login.aspx?Error=exception", False)
                Else
                    lblErrorMsg.Text = ""
                End If
            End If
            ' The field does not survive between requests, so it is read again on every load; Load
            ' runs before control click events, so btnStart_Click sees the value set here. If an
            ' earlier step throws, this line is skipped and the flag stays False.
            blnLDAPEnabled = ReadConfigFile.LDAPAuthKeyValue
        Catch ex As Exception
            ' Any unexpected failure while loading clears the message rather than showing it; the
            ' trace records that an exception happened.
            lblErrorMsg.Text = ""
            objTrace.InException = True
        End Try
        objTrace.AddEndDateTime(Now)
        objTrace.ExportMethodInfo()

    End Sub

    'Subroutine Name:   btnStart_Click
    '
    'Purpose: To login into ISWUI

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim objTrace As New TraceOperator
        Try

            ' check if no connecting to database
            If (Not Session(Resources.Resource.SessionConnectionStatus) = "ErrorConnection") Then

                objTrace.AddStartDateTime(Now)
                objTrace.AddMethodName("Login - btnStart_Click()")
                objTrace.InException = False

                objTrace.AddVariable("txtUserName.Text", txtUserName.Text)
                ' The password is written to the trace as a fixed mask, never its value.
                objTrace.AddVariable("password.Value", "********")

                ' The built-in administrator name always uses the database check, even when LDAP
                ' is enabled; every other user follows the LDAP flag.
                If txtUserName.Text = Resources.Resource.ISecAdmin Then
                    ConnectByISecServer()
                Else
                    If Not (blnLDAPEnabled) Then
                        ConnectByISecServer()
                    Else
                        ConnectByLDAPServer()
                    End If
                End If
            Else
                ' With no database connection neither check is attempted and the connection error
                ' is shown again.
                lblErrorMsg.Text = Resources.Resource.ERROR10
                lblErrorMsg.ForeColor = System.Drawing.Color.Red
            End If
        Catch ex As Exception
            ' Both connect routines end up here: ConnectByISecServer rethrows everything, while
            ' ConnectByLDAPServer handles its own errors, so in practice this catch sees only
            ' database-path and routing failures.
            Dim objComm As New TORDALOR.Web.Components.BU.Common.Common
            objTrace.InException = True

            ' The full exception text is shown in lblMsg, while lblErrorMsg gets the generic
            ' login-failure text.
            lblMsg.Text = objComm.ErrorException + ex.ToString
            lblMsg.ForeColor = Drawing.Color.Red
            lblErrorMsg.Text = Resources.Resource.ERROR04
            ' Write information of the action into Windows Event Log
            ' in case of no successful login with username incorrect
            EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
            ' Write information of the action into Windows Event Log
            EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, "1", ex.Message.ToString, "btnStart_Click()", EventLogEntryType.Error, 5004)
            ' The trace end time and export happen only inside this catch block.
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try
    End Sub



    'Subroutine Name:   ConnectByISecServer
    '
    'Purpose: To check user information with back end database

    Private Sub ConnectByISecServer()
        Try


            Dim strSerialNo As String = ""
            Dim MD5Enc As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim ASCIIEnc As New System.Text.ASCIIEncoding()
            Dim ByteSourceText As Byte()
            Dim ByteHash As Byte()
            Dim i As Integer
            Dim strText As String
            Dim objUser As TORDALOR.Web.Components.BU.UserManagement.UserInfo

            ' The user record is fetched by name first; Nothing means an unknown user and goes to
            ' the final Else branch.
            objUser = TORDALOR.Web.Components.BU.UserManagement.UserOperator.GetUserInfoByUserName(txtUserName.Text, Session.SessionID.ToString)

            If Not objUser Is Nothing Then
                strText = objUser.Password
                ' The stored password is salted with the session's random number; if that key is
                ' missing, the concatenation adds nothing.
                strText = strText & Session(Resources.Resource.RandomNumber)
                ByteSourceText = ASCIIEnc.GetBytes(strText)
                ByteHash = MD5Enc.ComputeHash(ByteSourceText)

                ByteHash = MD5Enc.ComputeHash(ByteSourceText)

                ' MD5 yields 16 bytes, and Base64 of 16 bytes is 24 characters ending in "==".
                ' Comparing the first 22 characters therefore compares the whole hash without the
                ' padding.
                strText = Convert.ToBase64String(ByteHash)

                ' password.Value is the posted field value and is compared with the server-side
                ' result exactly, case included.
                If (password.Value = Left(strText, 22)) Then
                    strSerialNo = objUser.SerialNo
                End If

                ' A non-empty serial number is the success signal: a wrong hash leaves it empty,
                ' and so does a matching hash for an account whose SerialNo is empty.
                If (strSerialNo.Length > 0) Then
                    Session(Resources.Resource.SessionSerialNoName) = strSerialNo
                    Session(Resources.Resource.SessionRoleName) = objUser.Role
                    Session(Resources.Resource.SessionUserNameName) = objUser.UserName
                    Dim charRole As Char = CType(Session(Resources.Resource.SessionRoleName), Char)
                    ' Write information of the action into Windows Event Log
                    EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5203, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5203)
                    ' The session timeout now switches from the sign-in maximum to the configured
                    ' value.
                    Session.Timeout = GetTimeOut()
                    Server.ClearError()
                    Response.Clear()
                    ' The redirect uses False, so the request is not aborted and the method
                    ' returns normally to btnStart_Click.
                    Response.Redirect("~/default.aspx?pid=1", False)
                Else

                    ' When the salt has gone from the session the check cannot be repeated, so the
                    ' page is reloaded to start over instead of reporting bad credentials.
                    If Session(Resources.Resource.RandomNumber) Is Nothing OrElse Session(Resources.Resource.RandomNumber).ToString.Length = 0 Then
                        Response.Redirect("./login.aspx", False)
                    Else
                        lblErrorMsg.Text = Resources.Resource.ERROR04
                        ' Write information of the action into Windows Event Log
                        EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
                    End If
                End If
            Else
                lblErrorMsg.Text = Resources.Resource.ERROR04

                ' Write information of the action into Windows Event Log
                EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
            End If
        Catch ex As Exception
            ' btnStart_Click reports and logs it.
            Throw
        End Try

    End Sub


    'Subroutine Name:   ConnectByLDAPServer
    '
    'Purpose: To authenticate user name with LDAP server

    Private Sub ConnectByLDAPServer()
        ' Unlike the database check, every failure here is handled locally: it shows ERROR09 and
        ' logs event 5211, so btnStart_Click never receives an exception from this path.
        Try
            Dim strUsername As String = txtUserName.Text
            ' LDAP receives the plain text of txtPassword, not the hashed password field used by
            ' ConnectByISecServer.
            Dim strPassword As String = txtPassword.Text
            Dim strHost As String
            Dim intPort As Integer
            Dim intVersion As Integer
            Dim strBaseDN As String
            Dim intMethod As Integer
            Dim strCheckUser As String
            Dim strAuthMethod As String = ""

            Dim objUser As TORDALOR.Web.Components.BU.UserManagement.UserInfo
            Dim objSysSetting As TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo

            ' The user must also exist in the local user store, and must have a serial number,
            ' before the LDAP server is asked at all.
            objUser = TORDALOR.Web.Components.BU.UserManagement.UserOperator.GetUserInfoByUserName(txtUserName.Text, Session.SessionID.ToString)

            If Not objUser Is Nothing Then

                If objUser.SerialNo = "" Then
                    lblErrorMsg.Text = Resources.Resource.ERROR04
                    lblErrorMsg.ForeColor = System.Drawing.Color.Red
                    ' Write information of the action into Windows Event Log
                    EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
                    Exit Sub
                End If

                ' Connection details are read fresh from the current system settings on each
                ' attempt.
                objSysSetting = SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
                strHost = objSysSetting.LDAPServerHostname

                intPort = objSysSetting.LDAPServerPortNumber

                intVersion = objSysSetting.LDAPServerProtocolVersion

                strBaseDN = objSysSetting.LDAPServerBaseDN

                strAuthMethod = objSysSetting.LDAPServerAuthMethod

                ' The auth method is stored as text; a non-numeric value makes CInt throw, which
                ' lands in the catch below as ERROR09.
                intMethod = CInt(strAuthMethod)

                strCheckUser = TORDALOR.Web.Components.BU.LDAPManagement.LDAPOperator.LDAPAuthentication(0, _
                                                                        strHost, _
                                                                        intPort, _
                                                                        strUsername, _
                                                                        strPassword, _
                                                                        strBaseDN, _
                                                                        intMethod, _
                                                                        intVersion)
                ' The LDAP call returns a string, and only "true" in any letter case counts as
                ' success.
                If strCheckUser.ToLower() = "true" Then
                    ' Write information of the action into Windows Event Log
                    EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5203, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5203)

                    ' The user is looked up again after the bind, and this second result supplies
                    ' the session identity.
                    objUser = UserManagement.UserOperator.GetUserInfoByUserName(txtUserName.Text, Session.SessionID.ToString)
                    Session(Resources.Resource.SessionSerialNoName) = objUser.SerialNo
                    Session(Resources.Resource.SessionRoleName) = objUser.Role
                    Session(Resources.Resource.SessionUserNameName) = objUser.UserName
                    Session.Timeout = GetTimeOut()
                    Server.ClearError()
                    Response.Clear()
                    Response.Redirect("~/default.aspx?pid=1", False)
                Else
                    ' UserID or Password are incorrect
                    lblErrorMsg.Text = Resources.Resource.ERROR09
                    lblErrorMsg.ForeColor = System.Drawing.Color.Red
                    ' Write information of the action into Windows Event Log
                    EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
                End If
            Else
                lblErrorMsg.Text = Resources.Resource.ERROR04
                lblErrorMsg.ForeColor = System.Drawing.Color.Red
                ' Write information of the action into Windows Event Log
                EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
            End If

        Catch ex As Exception
            ' Configuration errors, LDAP exceptions and lookup failures all show the same
            ' credentials message as a rejected bind.
            lblErrorMsg.Text = Resources.Resource.ERROR09
            lblErrorMsg.ForeColor = System.Drawing.Color.Red
            ' Write information of the action into Windows Event Log
            EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5211, "1", "Username: " & txtUserName.Text, "btnStart_Click()", EventLogEntryType.Information, 5211)
        End Try
    End Sub


    'Subroutine Name:   GenerateRandomNumber
    '
    'Purpose: To return a new random number

    Protected ReadOnly Property GenerateRandomNumber() As String
        Get
            ' Four bytes from the cryptographic generator are turned into an Int32 and stored in
            ' the session as the salt read by ConnectByISecServer.
            Dim rng As New RNGCryptoServiceProvider()
            Dim bytRandom(3) As Byte
            rng.GetBytes(bytRandom)
            ' The And with Integer.MaxValue clears the sign bit, keeping the value in 0 to
            ' 2147483647; bytes FF FF FF FF give -1, which becomes 2147483647.
            Session(Resources.Resource.RandomNumber) = BitConverter.ToInt32(bytRandom, 0) And Integer.MaxValue
            ' The value is read back from the session, so the returned string is exactly what the
            ' hash check will later concatenate.
            Dim strRnd As String = Session(Resources.Resource.RandomNumber)
            Return strRnd
        End Get
    End Property


    'Subroutine Name:   GetTimeOut
    '
    'Purpose: To get the suitable timeout for this session

    Private Function GetTimeOut() As Integer
        ' A stored timeout of 0, and also a missing key (which compares as 0 in this late-bound
        ' check), gives the year-long maximum; a stored 20 returns 20 minutes.
        If Session(Resources.Resource.SessionTimeOutName) = 0 Then
            Return Resources.Resource.MaxMinuteInYear
        Else
            Return CType(Session(Resources.Resource.SessionTimeOutName), Integer)
        End If
    End Function
End Class
