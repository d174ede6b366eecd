' Loads the change-user-info completion control as a child for session roles "4" through "7",
' setting page type 4 as the edit page does; other roles go to pid=1.
Imports System.Web.UI
Public Class UserInfoEdited
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim chrRole As Char = Session.Item(Resources.Resource.SessionRoleName)

            Dim strPathOfControl As String
            Select Case chrRole
                Case "4", "5", "6", "7"
                    Session(Resources.Resource.SessionPageTypeID) = 4
                    strPathOfControl = Resources.Resource.PathOfChangeUserInfoComp()
                    Dim ctl As Control = LoadControl(strPathOfControl)
                    Me.Controls.Add(ctl)
                Case Else
                    ' Passing False lets the request run on instead of ending it, so no abort
                    ' exception is raised.
                    Me.Response.Redirect("default.aspx?pid=1", False)
            End Select

        Catch ex As Exception
        End Try
    End Sub

End Class
