' Lets a user whose session role passes a check view and edit LDAP server settings. On first load
' it fills the protocol and authentication lists and then preloads the five fields from the
' current system setting, fetched by session ID. The change button calls Compare, which fetches
' that setting again and, only when some field differs, stores all new values in session before
' redirecting to pid=661. The back buttons go to pid=1 and pid=6, and any other role is sent to
' pid=1.
Imports System
Imports System.Data.SqlClient
Imports TORDALOR.Web.Components.BU
Imports System.Environment
Imports System.Web.UI

Partial Public Class UI_PageModules_Admin_AdminChangeLDAPSettingsTop
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "


    Protected WithEvents btnBackHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblM2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtHostname As System.Web.UI.WebControls.TextBox
    Protected WithEvents rqVldHostname As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents custVldHostname As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents txtPort As System.Web.UI.WebControls.TextBox
    Protected WithEvents rqVldPortNumber As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents custVldPortNumber As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents ddlProtocolVersion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBaseDN As System.Web.UI.WebControls.TextBox
    Protected WithEvents custVldBaseDN As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents rqVldBaseDN As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ddlAuthenMethod As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnChange As System.Web.UI.WebControls.Button
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents pnlLDAPSetting As System.Web.UI.WebControls.Panel

#End Region
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' The session role value is converted to a single Char, and only 1, 3, 5 or 7 get in;
            ' any other value is redirected.
            Dim RoleCanAccess As Char = Session(Resources.Resource.SessionRoleName)

            If RoleCanAccess = "1" Or RoleCanAccess = "3" Or RoleCanAccess = "5" Or RoleCanAccess = "7" Then
                ' The lists are filled and the fields preloaded only on the first request, so on
                ' postback the user's edits stay in the controls for Compare to read.
                If Not Page.IsPostBack Then
                    ' Both lists must be filled before the stored values pick an item, because
                    ' each helper clears its list and resets the selection to index 1.
                    Call ShowProtocolVersion()
                    Call ShowAuthenMethod()

                    Dim curSetting As SysSetting.SysSettingInfo = SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
                    Me.txtHostname.Text = curSetting.LDAPServerHostname.ToString
                    Me.txtPort.Text = curSetting.LDAPServerPortNumber.ToString

                    ' Index 0 holds version 2 and index 1 holds version 3, so any stored version
                    ' other than 2 shows as 3. Compare reverses this with SelectedIndex + 2.
                    If curSetting.LDAPServerProtocolVersion = 2 Then
                        Me.ddlProtocolVersion.SelectedIndex = 0
                    Else
                        Me.ddlProtocolVersion.SelectedIndex = 1
                    End If

                    Me.txtBaseDN.Text = curSetting.LDAPServerBaseDN.ToString
                    ' Stored method numbers start at 1 and list indexes start at 0. For example, a
                    ' stored 3 selects index 2, the third entry added in ShowAuthenMethod, and
                    ' Compare turns it back into 3 by adding 1.
                    Me.ddlAuthenMethod.SelectedIndex = curSetting.LDAPServerAuthMethod - 1
                Else

                End If

            Else
                ' Passing True ends the response here, so nothing after the redirect runs for a
                ' role that is turned away.
                Response.Redirect("default.aspx?pid=1", True)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The order of these adds fixes the index-to-version mapping used by Page_Load and Compare.
    ''' Index 1 (version 3) stays selected unless Page_Load overrides it.
    ''' </summary>
    Private Sub ShowProtocolVersion()

        Try
            Me.ddlProtocolVersion.Items.Clear()
            Me.ddlProtocolVersion.Items.Add(2)
            Me.ddlProtocolVersion.Items.Add(3)
            Me.ddlProtocolVersion.SelectedIndex = 1
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The order of these adds defines the stored method numbers 1 to 4 (index + 1), so reordering
    ''' them would change what each saved number means.
    ''' </summary>
    Private Sub ShowAuthenMethod()
        Try
            Me.ddlAuthenMethod.Items.Clear()
            Me.ddlAuthenMethod.Items.Add(Resources.Resource.LDAPAuthenMethodSimple)
            Me.ddlAuthenMethod.Items.Add(Resources.Resource.LDAPAuthenMethodSSL)
            Me.ddlAuthenMethod.Items.Add(Resources.Resource.LDAPAuthenMethodTLS)
            Me.ddlAuthenMethod.Items.Add(Resources.Resource.LDAPAuthenMethodSASL)
            Me.ddlAuthenMethod.SelectedIndex = 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The redirect happens only when Compare reports a change; with no change, or when Compare
    ''' fails, the page stays as it is.
    ''' </summary>
    Protected Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click

        Try

            If Me.Compare Then
                Response.Redirect("default.aspx?pid=661", False)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True after copying the edited values into session, if at least one differs from the
    ''' stored setting. Port text that is not a whole number throws on conversion; the exception is
    ''' swallowed and the function falls through to return False.
    ''' </summary>
    Private Function Compare() As Boolean

        Try
            Dim newHost As String = Me.txtHostname.Text
            Dim newPortNumber As Integer = Me.txtPort.Text
            Dim newProtocol As Integer = Me.ddlProtocolVersion.SelectedIndex + 2
            Dim newBaseDN As String = Me.txtBaseDN.Text
            Dim newAuthenMethod As Integer = ddlAuthenMethod.SelectedIndex + 1

            ' The setting is read again here rather than carried over from the first load.
            Dim OldSetting As SysSetting.SysSettingInfo = SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)

            Dim oldHost As String = OldSetting.LDAPServerHostname.ToString
            Dim oldPortNumber As Integer = OldSetting.LDAPServerPortNumber
            Dim oldProtocol As Integer = OldSetting.LDAPServerProtocolVersion
            Dim oldBaseDN As String = OldSetting.LDAPServerBaseDN.ToString
            Dim oldAuthenMethod As Integer = OldSetting.LDAPServerAuthMethod

            ' Hostname and base DN are compared without regard to case, so changing only their
            ' letter case counts as no change; port, protocol and method are compared as integers.
            If Not newHost.ToLower = oldHost.ToLower _
            Or Not newPortNumber = oldPortNumber _
             Or Not newProtocol = oldProtocol _
             Or Not newBaseDN.ToLower = oldBaseDN.ToLower _
            Or Not newAuthenMethod = oldAuthenMethod Then


                ' All five values are written together even when only one of them changed.
                Session(Resources.Resource.SessionNewLDAPHostname) = newHost
                Session(Resources.Resource.SessionNewLDAPPortNumber) = newPortNumber
                Session(Resources.Resource.SessionNewProtocolVersion) = newProtocol
                Session(Resources.Resource.SessionNewLDAPBaseDN) = newBaseDN
                Session(Resources.Resource.SessionNewLDAPAuthenMethod) = newAuthenMethod

                Return True
            Else
                Return False
            End If


        Catch ex As Exception

        End Try

    End Function

    Protected Sub btnBackHome_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackHome.ServerClick
        Try
            ' Returns to pid=1 without ending the current response.
            Response.Redirect("default.aspx?pid=1", False)
        Catch ex As Exception

        End Try
    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Try
            ' Goes to pid=6 without ending the current response.
            Response.Redirect("default.aspx?pid=6", False)
        Catch ex As Exception

        End Try
    End Sub
End Class
