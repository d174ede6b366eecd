Imports System
Imports System.Data.SqlClient
Imports TORDALOR.Web.Components.BU
Imports TORDALOR.Web.Components.BU.Common

''' <summary>
''' Result screen shown after print jobs are deleted. It holds only the role check and the
''' navigation buttons.
''' </summary>
Public Class AdminPrintLogDeleted
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Check Admin/Operator role:
            Dim _role As Char = CType(Session(Resources.Resource.SessionRoleName), Char)
            ' Same role set as the other admin screens. Keep them in step.
            If _role = "1" _
               Or _role = "3" _
               Or _role = "5" _
               Or _role = "7" Then
                'Co quyen vao man hinh nay
            Else
                'Overwrite response location
                Response.Redirect("default.aspx?pid=1", False)
                ' Redirect with False does not end the request, so Exit Sub is what stops the rest
                ' of Page_Load.
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click

        'Back to home page
        Response.Redirect("default.aspx?pid=1", False)

    End Sub


    Protected Sub btnBackOnOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)
    End Sub

End Class
