' Checks the session role as the page loads and redirects any role outside codes 4 to 7 to the
' main menu page. Allowed roles fall through, and the control renders as declared. Two buttons
' each send the user back to that same menu page when clicked.
Imports System.Web
Imports IBM.Common
Imports System.Web.UI

Public Class UI_PageModules_NormalUser_UserTop
    Inherits System.Web.UI.UserControl
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach the click handlers to these
    ''' buttons.
    ''' </summary>
    Protected WithEvents btnBackTopMenu As System.Web.UI.WebControls.Button
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblMUser As System.Web.UI.WebControls.Label
    Protected WithEvents lblMIntro As System.Web.UI.WebControls.Label
    Protected WithEvents hlDisplayPrintStateTop As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlChangeUserInfoTop As System.Web.UI.WebControls.HyperLink

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'các trạng thái của tài khoản là kích hoạt, ngừng kích hoạt, khóa, hủy mới được vào
            Select Case CChar(Session(Resources.Resource.SessionRoleName))
                ' Allowed roles need no extra work here, and this empty case lets the control
                ' render unchanged.
                Case "4", "5", "6", "7"

                Case Else
                    Response.Redirect("default.aspx?pid=1", False)
                    Exit Sub
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub btnBackTopMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackTopMenu.Click
        ' Without the False flag used in Page_Load, this redirect ends the response at once.
        Response.Redirect("default.aspx?pid=1")
    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=1")
    End Sub
End Class
