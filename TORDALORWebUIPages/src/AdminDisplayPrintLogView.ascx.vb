' Shows the print-log view only to users whose session role code is one of four allowed values,
' and sends everyone else to the home page. Errors are written to the event log and not shown on
' the page.
Imports System
Imports System.Data.SqlClient
Imports TORDALOR.Web.Components.BU
Imports TORDALOR.Web.Components.BU.Common

Public Class AdminDisplayPrintLogView
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Check Admin/Operator role:
            Dim _role As Char = CType(Session(Resources.Resource.SessionRoleName), Char)
            ' Only role codes "1", "3", "5" and "7" pass this check.
            If _role = "1" _
               Or _role = "3" _
               Or _role = "5" _
               Or _role = "7" Then
                Session(Resources.Resource.SessionPageTypeID) = 1
                ' The page type is stored in session first, so the loaded content control can read
                ' it.
                Dim Display_PrintLogView As Control = Me.LoadControl(Resources.Resource.PathOfContentPrintRequest)
                Me.Controls.Add(Display_PrintLogView)
            Else
                'Overwrite response location
                Response.Redirect("default.aspx?pid=1", False)
            End If
        Catch ex As Exception
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

End Class
