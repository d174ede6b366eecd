Option Explicit On

Imports TORDALOR.Web.Components.BU.EventLogManagement

Public Class logout
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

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

    Try

            ' Both the role and the serial number must be non-empty to count as signed in;
            ' otherwise there is no session to end and the visitor goes to the start page.
            If Session(Resources.Resource.SessionRoleName) <> "" And Session(Resources.Resource.SessionSerialNoName) <> "" Then

                EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5204, _
            1, _
            "Username: " & Session(Resources.Resource.SessionUserNameName), _
            "Page_Load()", _
            EventLogEntryType.Information, _
            5204)

                Session.RemoveAll()
                ' This is set after RemoveAll, so the sign-out flag is the one entry the session
                ' keeps.
                Session(Resources.Resource.SessionLogout) = True
            Else
                Response.Redirect("~/default.aspx")

            End If
        Catch ex As Exception

    End Try
    End Sub

End Class
