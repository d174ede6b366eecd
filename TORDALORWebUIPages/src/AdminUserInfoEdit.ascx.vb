' Opens the user-info edit view for sessions whose role value is 1, 3, 5 or 7. It sets the session
' page type to 1, records a serial number from the query string and then loads the control at the
' resource path as a child. Other roles are redirected to pid=1, and failures are logged with
' event ID 5004.
#Region " Imports "

Imports System
Imports System.Data.SqlClient

#End Region

#Region " Class Definition "
Partial Public Class AdminUserInfoEdit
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
                Dim serial As String = ""
                Session(Resources.Resource.SessionPageTypeID) = 1
                ' The query-string key is the same resource name as the session key. A missing
                ' parameter yields Nothing, which VB's = treats as equal to an empty string, so
                ' only a non-empty serial overwrites the session value; otherwise the earlier
                ' selection stays in place.
                serial = Request.QueryString(Resources.Resource.SessionSelectedSerialNo)
                If Not serial = "" Then
                    Session(Resources.Resource.SessionSelectedSerialNo) = serial
                End If

                Dim ctl As System.Web.UI.Control = Me.LoadControl(Resources.Resource.PathOfChangeUserInfoTop)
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
