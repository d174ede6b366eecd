''' <summary>
''' Uses the same role check, session page type ID and error logging as AdminDisplayPrintLog. The
''' difference is that permitted users, role characters 1, 3, 5 or 7, get the control at the
''' PathOfDisplayPrintStateTop resource path added as a child. All other users are sent to
''' default.aspx?pid=1 without ending the response.
''' </summary>
Public Class AdminPrintLog
    Inherits System.Web.UI.UserControl

#Region "Page_Load"
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim _AuthenUserLvl As Char = CChar(Session(Resources.Resource.SessionRoleName))

            If _AuthenUserLvl = "1" Or _AuthenUserLvl = "3" Or _AuthenUserLvl = "5" Or _AuthenUserLvl = "7" Then
                Session(Resources.Resource.SessionPageTypeID) = 1
                Dim ctlAdminDisplay As System.Web.UI.Control = LoadControl(Resources.Resource.PathOfDisplayPrintStateTop)
                Me.Controls.Add(ctlAdminDisplay)
            Else
                Response.Redirect("default.aspx?pid=1", False)
            End If
        Catch ex As Exception
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
    End Sub
#End Region

End Class
