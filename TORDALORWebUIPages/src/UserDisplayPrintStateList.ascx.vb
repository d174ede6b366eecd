' Guards a user-control slot. When the session role is one of four allowed codes, it marks the
' page type and adds the print-state list control loaded from a resource path. Otherwise it sends
' the browser back to the main menu page.
Imports System.Web
Imports IBM.Common
Imports System.Web.UI

Public Class UI_PageModules_NormalUser_UserDisplayPrintStateList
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
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'các trạng thái của tài khoản là kích hoạt, ngừng kích hoạt, khóa, hủy mới được vào
            Select Case CChar(Session(Resources.Resource.SessionRoleName))
                Case "4", "5", "6", "7"
                    Session(Resources.Resource.SessionPageTypeID) = 4
                    Dim objControl As Control = LoadControl(Resources.Resource.PathOfDisplayPrintStateList)
                    Controls.Add(objControl)
                Case Else
                    Response.Redirect("default.aspx?pid=1", False)
                    Exit Sub
            End Select
        Catch ex As Exception
        End Try
    End Sub
End Class
