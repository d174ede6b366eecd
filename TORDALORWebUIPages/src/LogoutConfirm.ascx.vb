Public Class LogoutConfirm
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Relative paths here resolve against the hosting page's URL, so that page must sit at the
    ''' site root.
    ''' </summary>
    Private Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click
        ' Ending the response here raises ThreadAbortException; nothing later in the request runs.
        Response.Redirect("default.aspx?pid=1")
    End Sub


    Protected Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click

        Response.Redirect("UI/Pages/LogoutComp.aspx")
    End Sub

    Protected Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click

        Response.Redirect("default.aspx?pid=1")

    End Sub
End Class
