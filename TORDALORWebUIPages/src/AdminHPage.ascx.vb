' Shows an admin home panel to sessions whose role code is in an allowed set, and toggles two
' links from configuration flags. Every other session, and both back buttons, go to page 1 of
' default.aspx. Page_Load does the role check on every request, postbacks included.
Imports TORDALOR.Web.Components
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Public Class AdminHPage
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents btnBackHome As System.Web.UI.WebControls.Button
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblIntroPage As System.Web.UI.WebControls.Label
    Protected WithEvents hlManagePrinter As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlLDAPAuthentication As System.Web.UI.WebControls.HyperLink

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' CChar keeps only the first character of the session role value, so the Select compares
        ' that one character against the listed codes.
        Select Case CChar(Session(Resources.Resource.SessionRoleName))

            Case "1", "3", "5", "7"

                ' Each link's visibility follows its configuration flag directly and is set again
                ' on every load.
                If ReadLimitationConfigFile.LUPKeyValue Then
                    Me.hlManagePrinter.Visible = True
                Else
                    Me.hlManagePrinter.Visible = False
                End If
                If ReadConfigFile.LDAPAuthKeyValue Then
                    Me.hlLDAPAuthentication.Visible = True
                Else
                    Me.hlLDAPAuthentication.Visible = False
                End If

            Case Else
                ' Passing False leaves the response running, so Exit Sub is what stops this
                ' handler from doing more.
                Response.Redirect("default.aspx?pid=1", False)
                Exit Sub

        End Select

    End Sub

    Private Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click

        Response.Redirect("default.aspx?pid=1", False)


    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=1", False)
    End Sub
    Protected WithEvents lblTimeOut As System.Web.UI.WebControls.Label

End Class
