' This user control sits on the change-user-information page, and it guards the page and builds
' its breadcrumb trail. On the first load, the first digit of the pid query value and the session
' role digit together decide whether the user may see this section. The chosen page type is stored
' in session. Every load then reads that page type back to set the breadcrumb links and to check
' that the role is between 1 and 7. The back button uses the same stored page type to choose its
' target.
Imports System.Web.UI

Partial Public Class UI_PageModules_Common_ChangeUserInformation_ChangeUserInfoComp
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Numeric value of the session role digit; it stays 0 when the role is not a digit.
    ''' </summary>
    Private intRole As Integer
    ''' <summary>
    ''' Page type read from session: 4, 2 or 1, each with its own breadcrumb and back target.
    ''' </summary>
    Private intPageTypeID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '轉換第二碼role
        Dim chrRole As Char
        chrRole = Session(Resources.Resource.SessionRoleName)

        '檢查是否為第一次載入本頁
        If Not Page.IsPostBack Then
            '由url參數判斷為何頁面代號  
            Dim strPageType As String
            ' Only the first character picks the branch, so pid=42 and pid=4 both take the "4"
            ' case.
            strPageType = Request.QueryString("pid").Substring(0, 1)
            Select Case strPageType
                Case "4"
                    ' In each case, the allowed roles are exactly the digits whose value contains
                    ' the stored bit. Type 4 allows roles 4 to 7, type 2 allows 2, 3, 6 and 7, and
                    ' type 1 allows 1, 3, 5 and 7.
                    If (chrRole = "4" Or chrRole = "5" Or chrRole = "6" Or chrRole = "7") Then
                        Session(Resources.Resource.SessionPageTypeID) = CType("4", Integer)
                    Else
                        ' Redirect with False does not end the request, so the rest of Page_Load
                        ' still runs.
                        Response.Redirect("default.aspx?pid=1", False)
                    End If
                Case "5"
                    If (chrRole = "2" Or chrRole = "3" Or chrRole = "6" Or chrRole = "7") Then
                        Session(Resources.Resource.SessionPageTypeID) = CType("2", Integer)
                    Else
                        Response.Redirect("default.aspx?pid=1", False)
                    End If
                Case "6"
                    If (chrRole = "1" Or chrRole = "3" Or chrRole = "5" Or chrRole = "7") Then
                        Session(Resources.Resource.SessionPageTypeID) = CType("1", Integer)
                    Else
                        Response.Redirect("default.aspx?pid=1", False)
                    End If
                Case Else
                    Response.Redirect("default.aspx?pid=1", False)
            End Select
        End If

        '由session取得startuppage
        intPageTypeID = CType(Session(Resources.Resource.SessionPageTypeID), Integer)
        hlTop.NavigateUrl = "~/default.aspx?pid=1"
        ' On postbacks, the type stored on the first load decides the links. Any other value
        ' leaves the links unchanged.
        Select Case intPageTypeID
            Case 4
                hlSub1.Text = Resources.Resource.NavigateUT
                hlSub1.NavigateUrl = "~/default.aspx?pid=4"
                hlSub2.Text = Resources.Resource.NavigateUCUIT
                hlSub2.NavigateUrl = "~/default.aspx?pid=42"
                hlChangeUserInfoTop.NavigateUrl = "~/default.aspx?pid=42"
                ' The type 4 trail has only two levels, so the third link and its separator are
                ' hidden.
                hlSub3.Visible = False
                LblSeparate.Visible = False
            Case 2
                hlSub1.Text = Resources.Resource.NavigateAppT
                hlSub1.NavigateUrl = "~/default.aspx?pid=5"
                hlSub2.Text = Resources.Resource.NavigateAppCUIT
                hlSub2.NavigateUrl = "~/default.aspx?pid=52"
                hlSub3.Text = Resources.Resource.NavigateAppCUIC
                hlSub3.NavigateUrl = "~/default.aspx?pid=521"
                hlChangeUserInfoTop.NavigateUrl = "~/default.aspx?pid=521"
            Case 1
                hlSub1.Text = Resources.Resource.NavigateAdminT
                hlSub1.NavigateUrl = "~/default.aspx?pid=6"
                hlSub2.Text = Resources.Resource.NavigateAdminCUIT
                hlSub2.NavigateUrl = "~/default.aspx?pid=64"
                hlSub3.Text = Resources.Resource.NavigateAdminCUIC
                hlSub3.NavigateUrl = "~/default.aspx?pid=642"
                hlChangeUserInfoTop.NavigateUrl = "~/default.aspx?pid=642"
        End Select

        '判斷session是否存在
        If Char.IsNumber(chrRole) Then
            ' Turns the digit character into its number; for example, '6' gives 6.
            intRole = AscW(chrRole) - AscW(0)
        End If
        If intRole > 0 And intRole < 8 Then
        Else
            Response.Redirect("default.aspx?pid=3", False)
            Exit Sub
        End If

    End Sub

    Protected Sub btnBackHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackHome.Click
        Response.Redirect("default.aspx?pid=1", False)
    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Try
            '若BD傳入以下參數可導入相關頁面-Start
            intPageTypeID = CType(Session(Resources.Resource.SessionPageTypeID), Integer)
            ' Goes one level up for the stored page type; any other value does nothing.
            Select Case intPageTypeID
                Case 1  '系統管理者：導入「使用者資料新增/修改」
                    Response.Redirect("default.aspx?pid=641", False)
                Case 2  '應用管理者：導入「單位資料新增/修改」 
                    Response.Redirect("default.aspx?pid=52", False)
                Case 4  '單位使用者：導入「使用者資料新增/修改」
                    Response.Redirect("default.aspx?pid=4", False)
            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class
