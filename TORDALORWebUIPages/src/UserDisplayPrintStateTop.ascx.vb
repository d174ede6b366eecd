' Performs the same role check as the print-state list wrapper but adds the top print-state
' control from its resource path. Page type 4 is written to session before the child control is
' loaded and added.
Imports System.Web
Imports IBM.Common
Imports System.Web.UI

Public Class UserDisplayPrintStateTop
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
                    Dim objControl As Control = LoadControl(Resources.Resource.PathOfDisplayPrintStateTop)
                    Controls.Add(objControl)
                Case Else
                    ' Passing False lets the response keep running instead of aborting the thread,
                    ' so Exit Sub is what stops the rest of this handler.
                    Response.Redirect("default.aspx?pid=1", False)
                    Exit Sub
            End Select
        Catch ex As Exception
        End Try
    End Sub
End Class
