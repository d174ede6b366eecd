Public Class AdminSetENVUpdated
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Put user code to initialize the page here

        Select Case CType(Session(Resources.Resource.SessionRoleName), Char)

            ' After the Char conversion only the role's first character counts; 1, 3, 5 and 7 keep
            ' the panel.
            Case "1", "3", "5", "7"

            Case Else
                ' True ends the response here, so no handler of the panel runs and nothing of it
                ' is rendered.
                Response.Redirect("default.aspx?pid=1", True)

        End Select

    End Sub


    Private Sub btnBackHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackHome.Click

        Response.Redirect("default.aspx?pid=1", False)

    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)

    End Sub


End Class
