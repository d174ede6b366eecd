' Lets a session with an allowed role pick one or more group codes from a list box and view them
' on page 641. Page_Load fills the list only on the first request: a leading all-groups entry
' comes first, followed by the non-empty codes fetched for the session ID, and that first entry is
' preselected. btnView_Click turns the selection into a comma-separated GroupCode query value,
' sending index 0 as ALL. A failure in either handler shows a generic message and writes an event
' log entry.
Imports TORDALOR.Web.Components.BU.UserManagement

''' <summary>
''' AdminUserInfo class
''' </summary>
Public Class AdminUserInfo
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents btnBackHome As System.Web.UI.WebControls.Button
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lbManageUserTop As System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblGroupCode As System.Web.UI.WebControls.ListBox
    Protected WithEvents btnView As System.Web.UI.WebControls.Button

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Load "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Returning on postback keeps the list from being refilled on each request.
        If Page.IsPostBack Then Return

        Try

            Select Case CChar(Session(Resources.Resource.SessionRoleName))

                Case "1", "3", "5", "7"

                    lblGroupCode.Items.Add(Resources.Resource.AllInJapanese)

                    Dim groupCodes As String() = UserOperator.GetAllGroupCodes(Session.SessionID)

                    If Not (groupCodes Is Nothing) Then
                        ' The loop runs 1 to Length and indexes with i - 1, so it covers every
                        ' element, and empty codes are left out of the list.
                        For i As Integer = 1 To groupCodes.Length
                            If groupCodes(i - 1).Length > 0 Then
                                lblGroupCode.Items.Add(groupCodes(i - 1))
                            End If
                        Next
                    End If

                    ' Index 0 is the all-groups entry added above, which btnView_Click recognises
                    ' by position.
                    lblGroupCode.SelectedIndex = 0

                Case Else
                    Response.Redirect("default.aspx?pid=1", False)
                    Exit Sub

            End Select

        Catch ex As Exception
            Dim cm As New TORDALOR.Web.Components.BU.Common.Common
            lblMsg.Text = cm.ErrorException()
            ' Event ID 5004 is shared with btnView_Click; the category argument 10 here versus 11
            ' there tells the two handlers apart.
            TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, _
                        10, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try

    End Sub
#End Region

#Region " View Button Clicked"
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click

        Try
            Dim strSelected As String = ""

            For i As Integer = 0 To lblGroupCode.Items.Count - 1
                If lblGroupCode.Items(i).Selected Then
                    ' Position 0 is the all-groups entry, so its display text is replaced by ALL,
                    ' while other items send their Value.
                    If i = 0 Then
                        strSelected = strSelected & "ALL,"
                    Else
                        strSelected = strSelected & lblGroupCode.Items(i).Value & ","
                    End If
                End If
            Next

            ' Drops the trailing comma: selecting indexes 0 and 2, where index 2 has value G2,
            ' builds "ALL,G2," and sends "ALL,G2". With nothing selected the string stays empty
            ' and GroupCode is sent blank.
            If strSelected.EndsWith(",") Then
                strSelected = strSelected.Substring(0, strSelected.Length - 1)
            End If

            Response.Redirect("default.aspx?pid=641&GroupCode=" & strSelected, False)
        Catch ex As Exception
            Dim cm As New TORDALOR.Web.Components.BU.Common.Common
            lblMsg.Text = cm.ErrorException()
            TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, _
                        11, ex.Message.ToString, "btnView_Click()", EventLogEntryType.Error, 5004)
        End Try



    End Sub
#End Region

#Region " Back Button Clicked"
    Private Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click

        Response.Redirect("default.aspx?pid=1", False)

    End Sub

    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Response.Redirect("default.aspx?pid=6", False)
    End Sub
#End Region

End Class
