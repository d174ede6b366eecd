Imports TORDALOR.Web.Components.BU.SysSetting
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Public Class blank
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

    ''' <summary>
    ''' Digits 1 to 7 as first role character go home; anything else, or any failure, goes to login.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here

        Try
            Dim rsSetting As New SysSettingInfo
            Dim dataAccessSetting As New TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator

            rsSetting = dataAccessSetting.GetCurrentSysSetting(Session.SessionID.ToString)
            ' If WebContact is Nothing, the read-back below throws and the catch sends the user to
            ' login.
            Session(Resources.Resource.SessionWebContactName) = rsSetting.WebContact
            lblWebContact.Text = Server.HtmlEncode(Session(Resources.Resource.SessionWebContactName).ToString)
            lblVersion.Text = TORDALOR.Web.Components.BU.ConfigFileManagement.ReadConfigFile.VerKeyName

            ' Take the first character of the user's role
            Dim chrMUPRole As Char = CChar(Session(Resources.Resource.SessionRoleName))
            'check first role of user

            If (Char.IsNumber(chrMUPRole)) Then
                ' Digit value from code points, e.g. '3' gives 51 - 48 = 3.
                Select Case AscW(chrMUPRole) - AscW(CStr(0))
                    Case 1, 2, 3, 4, 5, 6, 7 'Manager Account
                        ' False skips ending the response, so no abort exception reaches the
                        ' catch.
                        Response.Redirect("default.aspx?pid=1", False)
                    Case Else
                        Response.Redirect("UI/Pages/login.aspx", False)
                End Select
            Else
                Response.Redirect("UI/Pages/login.aspx", False)
            End If


        Catch ex As Exception
            Response.Redirect("UI/Pages/login.aspx", False)
        End Try
    End Sub

End Class
