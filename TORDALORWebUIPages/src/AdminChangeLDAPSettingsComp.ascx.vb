' A user control that admits only sessions whose role character is 1, 3, 5 or 7 and shows an LDAP
' connection-failure message when the query string carries Connection=NG. Every other role, and
' the two back buttons, redirect to default.aspx with a pid value.
#Region "Imports"

Imports System.Web
Imports System.Web.Security
Imports System.Web.UI

#End Region

Public Class UI_PageModules_Admin_AdminChangeLDAPSettingsComp
    Inherits System.Web.UI.UserControl

    Protected WithEvents BtnBackWelcome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblM1 As System.Web.UI.WebControls.Label
    Protected WithEvents hplLDAPTop As System.Web.UI.WebControls.HyperLink

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' CChar keeps only the first character of a string role, so a role such as "12" is
            ' treated as "1".
            Select Case CChar(Session(Resources.Resource.SessionRoleName))
                Case "1", "3", "5", "7"
                    Dim connectionstatus As String = Request.QueryString("Connection")
                    ' Any other value, including no Connection parameter, leaves lblM1 with its
                    ' markup text.
                    If connectionstatus = "NG" Then
                        lblM1.Text = "LDAP サーバーとの接続に失敗しました。" & "<br/><br/>" _
                                  & "入力した値を確認してもう一度実行してください。"
                    End If
                Case Else
                    ' False does not end the response, so the page keeps running; hiding the
                    ' control keeps its output out, and CompleteRequest skips the remaining
                    ' pipeline events.
                    Me.Visible = False
                    Response.Redirect("default.aspx?pid=1", False)
                    Context.ApplicationInstance.CompleteRequest()
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub BtnBackWelcome_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBackWelcome.ServerClick
        ' False lets the request finish normally instead of aborting the thread.
        Response.Redirect("default.aspx?pid=1", False)
    End Sub

    Protected Sub BtnBackOnOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBackOnOne.Click
        ' This button returns to pid=6 rather than the welcome page's pid=1.
        Response.Redirect("default.aspx?pid=6", False)
    End Sub
End Class
