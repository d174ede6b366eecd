Imports TORDALOR.Web.Components.BU.UserManagement
Imports TORDALOR.Web.Components.BU.UserManagement.UserOperator
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.Common.Common
Imports TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
Imports TORDALOR.Web.Components.BU.ConfigFileManagement.ReadLimitationConfigFile
Imports System.Web.UI.WebControls
Imports TORDALOR.Web.Components.BU.ConfigFileManagement

Public Class ChangeUserInfoTop
    Inherits System.Web.UI.UserControl

    Private intRole As Integer
    Private intPageTypeID As Integer
    Private strSerialNo As String
    Private intNewPagesDefault As Integer
    Private intNewPagesAdded As Integer
    Private intNewPagesPrinted As Integer

#Region " Web Form Designer Generated Code "


#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objTrace As New TraceOperator
        Dim objCommon As New Common

        Try
            If Not Page.IsPostBack Then
                'check if selected role in session = changer role

                'check if selected user has changer role for the requested page
                Dim chrRole As Char
                chrRole = Session(Resources.Resource.SessionRoleName)

                If Not Page.IsPostBack Then
                    'pages: all roles change password
                    Dim strPageType As String = Request.QueryString("pid").Substring(0, 1)

                    Dim strSelectedSerialNo As String = ""

                    'do not overwrite current serial no when changing password
                    strSelectedSerialNo = Request.QueryString(Resources.Resource.SessionSelectedSerialNo)

                    If strSelectedSerialNo <> "" Then
                        Session(Resources.Resource.SessionSelectedSerialNo) = strSelectedSerialNo
                    End If

                    'SECCO
                    Select Case strPageType
                        Case "4"
                            'in this page st, kt and zt have no right to be - not valid
                            'all other roles have right to be
                            If chrRole = "4" Or chrRole = "5" Or chrRole = "6" Or chrRole = "7" Then
                                'valid - this page will show only data of logged in user
                                Session(Resources.Resource.SessionPageTypeID) = 4
                            Else
                                'all other roles get routed to start page
                                Response.Redirect("default.aspx?pid=1", True)
                            End If

                        Case "5"
                            'in this page ct, kt and sdt have no right to be - not valid
                            'all other roles have right to be
                            If chrRole = "2" Or chrRole = "3" Or chrRole = "6" Or chrRole = "7" Then
                                'valid - this page will show only data of all users with page limts less or 
                                'equal logged in users page limit (consider parents)
                                Session(Resources.Resource.SessionPageTypeID) = 2
                            Else
                                'all other roles get routed to start page
                                Response.Redirect("default.aspx?pid=1", True)
                            End If

                        Case "6"
                            'in this page at, s3t, and auth have no right to be - not valid
                            'all other roles have right to be
                            If chrRole = "1" Or chrRole = "3" Or chrRole = "5" Or chrRole = "7" Then
                                'valid - this page will show all users
                                Session(Resources.Resource.SessionPageTypeID) = 1
                            Else
                                'all other roles get routed to start page
                                Response.Redirect("default.aspx?pid=1", True)
                            End If

                        Case Else
                            'all other roles get routed to start page
                            Response.Redirect("default.aspx?pid=1", True)
                    End Select

                End If

                If ReadConfigFile.WebEditPwdKeyValue Then
                    TableRowPwd.Visible = True
                Else
                    TableRowPwd.Visible = False
                End If

                intPageTypeID = Session(Resources.Resource.SessionPageTypeID)

                '************************
                'NAVIGATION SECTION
                '************************
                hlTop.Text = "ISec"

                If intPageTypeID = 4 Then
                    'SECCO
                    hlSub1.Text = Resources.Resource.NavigateUT
                    hlSub1.NavigateUrl = "~/default.aspx?pid=4"
                    hlSub2.Text = Resources.Resource.NavigateUCUIT
                    hlSub2.NavigateUrl = "~/default.aspx?pid=42"
                    hlSub3.Visible = False
                    LblSeparate.Visible = False
                ElseIf intPageTypeID = 2 Then
                    hlSub1.Text = Resources.Resource.NavigateAppT
                    hlSub1.NavigateUrl = "~/default.aspx?pid=5"
                    hlSub2.Text = Resources.Resource.NavigateAppCUIT
                    hlSub2.NavigateUrl = "~/default.aspx?pid=52"
                    hlSub3.Text = Resources.Resource.NavigateAppCUIC
                    hlSub3.NavigateUrl = "~/default.aspx?pid=521"
                ElseIf intPageTypeID = 1 Then
                    hlSub1.Text = Resources.Resource.NavigateAdminT
                    hlSub1.NavigateUrl = "~/default.aspx?pid=6"
                    hlSub2.Text = Resources.Resource.NavigateAdminCUIT
                    hlSub2.NavigateUrl = "~/default.aspx?pid=64"
                    hlSub3.Text = Resources.Resource.NavigateAdminCUIC
                    hlSub3.NavigateUrl = "~/default.aspx?pid=642"
                End If

                'show/hide pages limitations
                If intPageTypeID = 1 Or intPageTypeID = 2 Then
                    If ReadLimitationConfigFile.LOPKeyValue Then
                        TableRowPagesDefault.Visible = True
                        TableRowPagesAdded.Visible = True
                        TableRowPagesPrinted.Visible = True
                    Else
                        TableRowPagesDefault.Visible = False
                        TableRowPagesAdded.Visible = False
                        TableRowPagesPrinted.Visible = False
                    End If
                End If

                If intPageTypeID = 4 Then
                    TableRowPagesDefault.Visible = False
                    TableRowPagesAdded.Visible = False
                    TableRowPagesPrinted.Visible = False
                End If

                '//      get userinfo of user to be changed from muhs and write it into textboxes

                objTrace.AddStartDateTime(Now())
                objTrace.AddMethodName("ChangeUserInfoTop - Page_Load()")
                objTrace.InException = False
                objTrace.AddVariable("chrRole", chrRole)

                If Char.IsNumber(chrRole) Then
                    intRole = AscW(chrRole) - AscW(0)
                End If

                If intRole > 0 And intRole < 8 Then
                    '//      create userinfo object
                    Dim objUser As New UserOperator
                    Dim objUserInfo As New UserInfo

                    Dim strSelectedSerialNo As String = Session(Resources.Resource.SessionSelectedSerialNo)

                    'SECCO, ALL DELETED SITUATIONS
                    If Not intPageTypeID = 4 Then
                        'only sec, app and adm page uses this page
                        strSerialNo = strSelectedSerialNo
                    Else
                        'SECCO
                        strSerialNo = Session(Resources.Resource.SessionSerialNoName)
                    End If

                    'get userinfo from db
                    objUserInfo = TORDALOR.Web.Components.BU.UserManagement.UserOperator.GetUserInfoBySerialNo(strSerialNo, Session.SessionID.ToString)
                    CellUserNameValue.Text = Server.HtmlEncode(objCommon.BreakStr_Old(objUserInfo.UserName, 35))

                    'save old password in an extra session field for checking later on if changed
                    Session(Resources.Resource.SessionOldPassword) = Trim(objUserInfo.Password)
                    ' The password is not sent to the browser: an empty box keeps it.
                    txtPwd.Attributes.Add("value", "")

                    CellPagesValue.Text = objUserInfo.PagesCurrent
                    txtPagesDefault.Text = objUserInfo.PagesLimitDefault
                    txtPagesAdded.Text = objUserInfo.PagesLimitAdded
                    txtPagesPrinted.Text = objUserInfo.PagesLimitPrinted

                    objTrace.AddVariable("strSerialNo", strSerialNo)
                    objTrace.AddVariable("objUser.Password", "***")
                Else
                    Response.Redirect("default.aspx?pid=1")
                End If
            End If
            Page.DataBind()


        Catch ex As System.Threading.ThreadAbortException
            ' A redirect to the start page ended the response: no error.
        Catch ex As Exception
            'stop writing traceinfo to xml file
            objTrace.InException = True
            objTrace.AddVariable("lblPassword", "***")

            lblMsg.Text = objCommon.ErrorException

            WriteEntry(Resources.Resource.EventLogMessage5004, 12, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try

        objTrace.AddEndDateTime(Now())
        objTrace.ExportMethodInfo()
    End Sub

    Protected Sub cmdChangePasswordClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click

        '//      get new password from text field from form
        '//      get old password from session object
        '//      get selected user's serial no from querystring
        '//      check if password was changed
        '//      if yes, update db
        Dim objUserOp As New UserOperator
        Dim strSelectedSerialNo As String = ""
        Dim strPwdKey As String = Resources.Resource.SessionOldPassword

        Dim objTrace As New TraceOperator
        Try
            'get selected serial no
            intPageTypeID = Session(Resources.Resource.SessionPageTypeID)

            'SECCO
            If Not intPageTypeID = 4 Then
                'only sec, app and adm page uses this page
                strSelectedSerialNo = Session(Resources.Resource.SessionSelectedSerialNo)
            Else
                'SECCO
                strSelectedSerialNo = Session(Resources.Resource.SessionSerialNoName)
            End If

            '//who did chenge
            objTrace.AddStartDateTime(Now())
            objTrace.AddMethodName("ChangeUserInfoTop - cmChange_ServerClick()")
            objTrace.InException = False
            objTrace.AddVariable("lblPassword", "***")
            objTrace.AddVariable("strSelectedSerialNo", strSelectedSerialNo)
            objTrace.AddVariable("Session(OldPass)", "***")

            Dim pwd As String = If(ReadConfigFile.WebEditPwdKeyValue AndAlso txtPwd.Text <> "", txtPwd.Text, Session(strPwdKey)) ' editing off or an empty box: keep the password

            If Session(strPwdKey) <> pwd Or CompareLimitationSettings() Then
                'update password
                If Session(strPwdKey) <> pwd AndAlso UpdateUserPassword(strSelectedSerialNo, Session(strPwdKey), pwd, Session.SessionID.ToString) Then

                    '// write eventlog
                    Dim strChanger As String = GetUserInfoBySerialNo(Session(Resources.Resource.SessionSerialNoName), Session.SessionID.ToString).UserName

                    Dim strUser As String = GetUserInfoBySerialNo(strSelectedSerialNo, Session.SessionID.ToString).UserName

                    WriteEntry(Resources.Resource.EventLogMessage5208, 2, "Item name: Password. User: " & strUser & ". Changer: " & strChanger, "cmdChangePasswordClick()", EventLogEntryType.Information, 5208)
                End If

                '//if changed limitation settings -> update settings for user in db
                If SetLimitationSettingsPerUser(intNewPagesDefault, intNewPagesAdded, intNewPagesPrinted, strSelectedSerialNo, Session.SessionID) Then
                End If

                'route to the right starting page
                If intPageTypeID = 1 Then
                    Response.Redirect("default.aspx?pid=6421", False)
                ElseIf intPageTypeID = 2 Then
                    Response.Redirect("default.aspx?pid=522", False)
                ElseIf intPageTypeID = 4 Then
                    'SECCO
                    Response.Redirect("default.aspx?pid=421", False)
                End If

            Else

                '//route to the right starting page
                If intPageTypeID = 1 Then
                    Response.Redirect("default.aspx?pid=642", False)
                ElseIf intPageTypeID = 2 Then
                    Response.Redirect("default.aspx?pid=521", False)
                ElseIf intPageTypeID = 4 Then
                    'SECCO
                    Response.Redirect("default.aspx?pid=42", False)
                End If
            End If

        Catch ex As Exception
            objTrace.InException = True
            objTrace.AddVariable("lblPassword", "***")
            objTrace.AddVariable("Session(strSerialNo)", strSelectedSerialNo)
            objTrace.AddVariable("Session(OldPass)", "***")
            Dim objCommon As New Common

            lblMsg.Text = objCommon.ErrorException
            WriteEntry(Resources.Resource.EventLogMessage5004, 13, ex.Message.ToString, "cmdChangePasswordClick()", EventLogEntryType.Error, 5004)
        End Try
        objTrace.AddEndDateTime(Now())
        objTrace.ExportMethodInfo()
    End Sub

    Private Function CompareLimitationSettings() As Boolean
        Try
            'get limitations for user from db
            Dim objUserInfo As New UserInfo

            Dim strSelectedSerialNo As String = Session(Resources.Resource.SessionSelectedSerialNo)
            intPageTypeID = Session(Resources.Resource.SessionPageTypeID)

            'SECCO
            If Not intPageTypeID = 4 Then
                'only sec, app and adm page uses this page
                strSerialNo = strSelectedSerialNo
            Else
                'SECCO
                strSerialNo = Session(Resources.Resource.SessionSerialNoName)
            End If

            objUserInfo = GetUserInfoBySerialNo(strSerialNo, Session.SessionID.ToString)

            intNewPagesDefault = CInt(txtPagesDefault.Text)
            intNewPagesAdded = CInt(txtPagesAdded.Text)
            intNewPagesPrinted = CInt(txtPagesPrinted.Text)

            If intNewPagesDefault <> objUserInfo.PagesLimitDefault Or intNewPagesAdded <> objUserInfo.PagesLimitAdded Or intNewPagesPrinted <> objUserInfo.PagesLimitPrinted Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' A limit that is not a number: the caller shows the error and saves nothing.
            Throw
        End Try
    End Function

    Protected Sub cmdHome_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHome.ServerClick
        Response.Redirect("default.aspx?pid=1")
    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Try
            intPageTypeID = Session(Resources.Resource.SessionPageTypeID)
            'SECCO
            If intPageTypeID = 4 Then
                Response.Redirect("default.aspx?pid=4")
            ElseIf intPageTypeID = 2 Then
                Response.Redirect("default.aspx?pid=52")
            ElseIf intPageTypeID = 1 Then
                Response.Redirect("default.aspx?pid=641")
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
