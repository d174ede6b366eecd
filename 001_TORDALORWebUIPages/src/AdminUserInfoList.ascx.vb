''' <summary>
''' Admin user list (pid 641): the users of the groups chosen on pid 64 (query GroupCode, comma list, ALL = every
''' group); each user name links to pid 642.
''' </summary>
Public Class AdminUserInfoList
    Inherits System.Web.UI.UserControl
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label
    Protected WithEvents dgAdminUserList As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case CChar(Session(Resource.SessionRoleName))
            Case "1", "3", "5", "7"
                If Not Page.IsPostBack Then dgBinding()
            Case Else
                Response.Redirect("default.aspx?pid=1", False)
        End Select
    End Sub

    Private Sub dgBinding()
        Dim objSPSDB2 As New TORDALOR.Web.Components.DataAccess.SPSDB2Provider
        Try
            Dim dsData As DataSet = objSPSDB2.AdminGetUserInfoByGroups(Request.QueryString("GroupCode"), Session.SessionID.ToString())
            For Each dr As DataRow In dsData.Tables(0).Rows
                For Each strCol As String In New String() {"GroupCode", "UserName", "ApproverName"}
                    dr(strCol) = Server.HtmlEncode(dr(strCol).ToString)
                Next
            Next
            dgAdminUserList.DataSource = dsData
            dgAdminUserList.DataBind()
        Catch ex As Exception
            lblMsg.Text = objSPSDB2.GetErrMsg
        End Try
    End Sub

    Private Sub dgAdminUserList_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgAdminUserList.PageIndexChanged
        dgAdminUserList.CurrentPageIndex = e.NewPageIndex
        dgBinding()
    End Sub

    Private Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=64", False)
    End Sub
End Class
