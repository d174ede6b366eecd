Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TORDALOR.Web.Components.BU
Imports TORDALOR.Web.UI.Resources

Public Class ApproverHPage
    Inherits UserControl
    Protected WithEvents btnBackHome As Button
    Protected WithEvents btnBackOnOne As Button
    Protected WithEvents ApproverTop As Label
    Protected WithEvents hlManagePrinter As HyperLink

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Protected WithEvents lblTimeOut As System.Web.UI.WebControls.Label

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bRoleAllowed As Boolean = False
        Try

            ' CChar keeps only the first character of the session value, so a stored "23" is
            ' compared as "2".
            Dim chrRole As Char = CChar(Session(Resource.SessionRoleName))

            If CStr(chrRole) = "2" Or CStr(chrRole) = "3" Or CStr(chrRole) = "6" Or CStr(chrRole) = "7" Then
                bRoleAllowed = True
                Dim blnLUP As Boolean = ConfigFileManagement.ReadLimitationConfigFile.LUPKeyValue
                If blnLUP = True Then
                    hlManagePrinter.Visible = True
                Else
                    hlManagePrinter.Visible = False
                End If
            Else
                ' Redirect with False does not end the response, so the page keeps running; hiding
                ' the control keeps its output out, and CompleteRequest skips the remaining
                ' pipeline events.
                Me.Visible = False
                Response.Redirect("default.aspx?pid=1", False)
                Context.ApplicationInstance.CompleteRequest()
            End If

        Catch ex As Exception
            'NULL
            hlManagePrinter.Visible = False
            ' A failure after the role check leaves the panel visible with only the printer link
            ' hidden; a failure before it hides the whole panel.
            If Not bRoleAllowed Then
                Me.Visible = False
            End If
        End Try
    End Sub

    Private Sub btnBackHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackHome.Click
        ' No CompleteRequest follows here, so the rest of the page lifecycle still runs before the
        ' redirect takes effect.
        Call Response.Redirect("default.aspx?pid=1", False)
    End Sub


    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackOnOne.Click
        Call Response.Redirect("default.aspx?pid=1", False)
    End Sub

End Class
