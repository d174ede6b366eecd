''' <summary>
''' Admin user list (pid 641): the users of the groups chosen on pid 64 (query GroupCode, comma list, ALL = every
''' group; kept in Session for the back buttons of pid 642/6421, which come without it); each name links to pid 642.
''' </summary>
Public Class AdminUserInfoList
    Inherits System.Web.UI.UserControl
    Protected WithEvents dgAdminUserList As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case CChar(Session(Resource.SessionRoleName))
            Case "1", "3", "5", "7"
                If Request.QueryString("GroupCode") IsNot Nothing Then Session("GroupCode") = Request.QueryString("GroupCode")
                Dim objSPSDB2 As New TORDALOR.Web.Components.DataAccess.SPSDB2Provider
                Try
                    Dim dsData As DataSet = objSPSDB2.AdminGetUserInfoByGroups(Session("GroupCode"), Session.SessionID)
                    For Each dr As DataRow In dsData.Tables(0).Rows
                        dr("GroupCode") = Server.HtmlEncode(dr("GroupCode"))
                        dr("UserName") = Server.HtmlEncode(dr("UserName"))
                    Next
                    dgAdminUserList.DataSource = dsData
                    dgAdminUserList.DataBind()
                Catch ex As Exception
                    Response.Write(objSPSDB2.GetErrMsg)
                End Try
            Case Else
                Response.Redirect("default.aspx?pid=1", False)
        End Select
    End Sub
End Class
