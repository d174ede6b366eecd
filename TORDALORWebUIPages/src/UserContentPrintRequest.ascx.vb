Imports System.Web.UI
Public Class UI_PageModules_NormalUser_UserContentPrintRequest
    Inherits System.Web.UI.UserControl

  '<Summary> Control for user to request a print job for a single document.
  '          There are 2 cases for this control
  '          1. redirect to the suitable requesting control if the request is:
  '             page_indirected from control "JobHistory" (whenever user wants to re-print a document)
  '             or page_indirected from control "JobRequest" (whenever user want to change that content)
  '          2. Page_Load at this control if the request is:
  '             1. firstly page_init from the "menu leftside panel"
  '             2. cancel pressed from "self"  </Summary>
  Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      Dim chrRole As Char = Session.Item(Resources.Resource.SessionRoleName)
      Select Case chrRole
        Case "4", "5", "6", "7"
          'Routing
          Dim intJobID As Integer = Me.Request.QueryString(Resources.Resource.ContentPrintRequestJobID)
          ' Page type 1 or 2 hands the job to another request page. These redirects end the
          ' response, unlike the pid=1 one.
          If (Session(Resources.Resource.SessionPageTypeID) = 1) Then
            Me.Response.Redirect("default.aspx?pid=622" & "&JobID=" & intJobID)
          ElseIf (Session(Resources.Resource.SessionPageTypeID) = 2) Then
            Me.Response.Redirect("default.aspx?pid=512" & "&JobID=" & intJobID)
          Else
            ' Resetting to 4 makes later loads render here until the page type is set to 1 or 2
            ' again.
            Session(Resources.Resource.SessionPageTypeID) = 4
            Dim strPathOfControl As String
            strPathOfControl = Resources.Resource.PathOfContentPrintRequest()
            Dim ctl As Control = LoadControl(strPathOfControl)
            Me.Controls.Add(ctl)
          End If
        Case Else
          Me.Response.Redirect("default.aspx?pid=1", False)
      End Select

    Catch ex As System.Threading.ThreadAbortException
      ' A redirect that ended the response is no error.
    Catch ex As Exception
      Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
    End Try

  End Sub

End Class
