Imports TORDALOR.Web.Components.BU.SysSetting
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Imports TORDALOR.Web.Components.BU.RegistryKeyManagement
Imports TORDALOR.Web.Components.BU.Common
Public Class Home
    Inherits System.Web.UI.UserControl

    Protected WithEvents lblM2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblM3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents hlUserMain As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents blUser As Global.System.Web.UI.WebControls.BulletedList
    Protected WithEvents hlApproverMain As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents blApprover As Global.System.Web.UI.WebControls.BulletedList
    Protected WithEvents hlAdminMain As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents blAdmin As Global.System.Web.UI.WebControls.BulletedList
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblWebContact As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVersion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMode As Global.System.Web.UI.WebControls.Label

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
      Dim objSysSetting As TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo = New TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo()
      Dim objSysSettingOp As TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator = New TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator()
      objSysSetting = TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID.ToString())

      ' The contact is kept in session for other pages and encoded before display. A missing
      ' contact throws here and goes to the catch.
      Session(Resources.Resource.SessionWebContactName) = objSysSetting.WebContact
      Me.lblWebContact.Text = System.Web.HttpUtility.HtmlEncode(Session(Resources.Resource.SessionWebContactName).ToString())

      Me.lblVersion.Text = TORDALOR.Web.Components.BU.ConfigFileManagement.ReadConfigFile.VerKeyValue

      ' Only the first character of the stored role is compared. The digit works as a mask: 4
      ' shows the user menu, 2 the approver menu and 1 the admin menu, so 7 shows all three.
      Dim chrRole As Char = Session.Item(Resources.Resource.SessionRoleName)
      Select Case chrRole
        Case "4", "5", "6", "7"
          Me.hlUserMain.Visible = True
          blUser.Visible = True
        Case Else
          Me.hlUserMain.Visible = False
          blUser.Visible = False
      End Select

      Select Case chrRole
        Case "2", "3", "6", "7"
          Me.hlApproverMain.Visible = True
          Me.blApprover.Visible = True
          ' The manage-printer link is added only when the limitation setting is on, and only on the
          ' first load: view state keeps it on a postback. Its value is set after Add because Add
          ' uses the text as the value.
          If (ReadLimitationConfigFile.LUPKeyValue = True) And Not Page.IsPostBack Then 'if LUP is true, ADD/UPDATE linkbutton to approver
            blApprover.Items.Add(Resources.Resource.LinkManagePrinter)
            blApprover.Items.FindByText(Resources.Resource.LinkManagePrinter).Value = "default.aspx?pid=65"
          End If
        Case Else
          Me.hlApproverMain.Visible = False
          Me.blApprover.Visible = False
      End Select

      Select Case chrRole
        Case "1", "3", "5", "7"
          Me.hlAdminMain.Visible = True
          Me.blAdmin.Visible = True
          If (ReadLimitationConfigFile.LUPKeyValue = True) And Not Page.IsPostBack Then 'if LUP is true, ADD/UPDATE linkbutton to admin
            blAdmin.Items.Add(Resources.Resource.LinkManagePrinter)
            blAdmin.Items.FindByText(Resources.Resource.LinkManagePrinter).Value = "default.aspx?pid=65"
          End If
          If (ReadConfigFile.LDAPAuthKeyValue = True) And Not Page.IsPostBack Then 'If LDAP is true, ADD/UPDATE linkbutton to admin
            blAdmin.Items.Add(Resources.Resource.LinkLDAPSettings)
            blAdmin.Items.FindByText(Resources.Resource.LinkLDAPSettings).Value = "default.aspx?pid=66"
          End If
        Case Else
          Me.hlAdminMain.Visible = False
          Me.blAdmin.Visible = False
      End Select

      ' Run mode 1 appends the logging label and 2 the limitation label. Any other value leaves
      ' lblMode unchanged. On a postback view state already holds the label's text.
      If Not Page.IsPostBack Then
        Select Case LimitationOfPrintingKeys.ReadKey(Resources.Resource.RunModeKeyName)
          Case 1
            lblMode.Text += Resources.Resource.LoggingModeLabel()
          Case 2
            lblMode.Text += Resources.Resource.LimitationModeLabel()
        End Select
      End If

      ' Role "0" or blank matches none of the cases above, so every menu stays hidden and this
      ' warning is the only hint. A missing or empty role converts to the null character.
      If (chrRole = "0" Or chrRole.ToString().Trim(ControlChars.NullChar, " "c).Length = 0) Then
        lblM3.Text = Resources.Resource.WARNING01()
      End If

    Catch ex As Exception
      ' A failure stops the remaining steps; anything set before it stays shown next to the red
      ' error.
      Dim oCommon As New Common()
      Me.lblMsg.ForeColor = Drawing.Color.Red
      Me.lblMsg.Text = oCommon.ErrorException
    End Try
  End Sub
End Class
