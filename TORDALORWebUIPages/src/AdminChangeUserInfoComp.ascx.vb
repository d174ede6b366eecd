' Shows the user-info change component to sessions whose role value is 1, 3, 5 or 7. It sets the
' session page type to 1, loads the control at the path held in resources and adds it as a child.
' Other roles are redirected to pid=1, and any exception is written to the event log with ID 5004.
#Region " Imports "

Imports System
Imports System.Data.SqlClient
#End Region

#Region " Class Definition "
Partial Public Class AdminChangeUserInfoComp
    Inherits System.Web.UI.UserControl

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

            Dim RoleCanAccess As Char = Session(Resources.Resource.SessionRoleName)

            If RoleCanAccess = "1" Or RoleCanAccess = "3" Or RoleCanAccess = "5" Or RoleCanAccess = "7" Then
                ' The page type is written before the child control is created, so it is already
                ' in session when that control is loaded.
                Session(Resources.Resource.SessionPageTypeID) = 1
                Dim ctl As System.Web.UI.Control = Me.LoadControl(Resources.Resource.PathOfChangeUserInfoComp)
                Me.Controls.Add(ctl)
            Else
                Response.Redirect("default.aspx?pid=1", False)
            End If

        Catch ex As Exception
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try

    End Sub

End Class
#End Region
