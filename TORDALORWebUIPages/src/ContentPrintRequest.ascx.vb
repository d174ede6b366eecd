Imports System.Web.ui
Imports TORDALOR.Web
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.EventLogManagement
Imports TORDALOR.Web.Components.BU.JobManagement
Imports System.Web.UI.WebControls
Imports System.DateTime
Imports System.Web.Security
Imports System.Web
Imports Resources

''' <summary>
''' Shows every field of one print job read by the JobID query value, plus a breadcrumb and a back
''' button that both depend on the session's page type.
''' </summary>
Public Class UI_PageModules_Common_DisplayPrintState_ContentPrintRequest
    Inherits System.Web.UI.UserControl

#Region "Fields"
    ''' <summary>
    ''' Reloaded from the session in each handler that needs it, not kept between requests.
    ''' </summary>
    Private intPageTypeID As Integer
#End Region

#Region "declare control"
    Protected WithEvents hlTop As HyperLink
    Protected WithEvents hlSub1 As HyperLink
    Protected WithEvents hlSub2 As HyperLink
    Protected WithEvents hlSub3 As HyperLink
    Protected WithEvents hlSub4 As HyperLink

    '--------------------------------------------------------------------------
    Protected WithEvents btnBackHome As Button
    Protected WithEvents btnBackOnOne As Button
    '--------------------------------------------------------------------------

    '--------------------------------------------------------------------------
    Protected WithEvents lblContentPrintRequest As Label
    Protected WithEvents lblJobID As Label
    Protected WithEvents lblEventState As Label
    Protected WithEvents lblEventDay As Label
    Protected WithEvents lblEventTime As Label
    Protected WithEvents lblUserName As Label
    Protected WithEvents lblComputerName As Label
    Protected WithEvents lblIPAddress As Label
    Protected WithEvents lblHostname As Label
    Protected WithEvents lblMacAddress As Label
    Protected WithEvents lblStartTime As Label
    Protected WithEvents lblEndTime As Label
    Protected WithEvents lblDocumentName As Label
    Protected WithEvents lblPages As Label
    Protected WithEvents lblPaperName As Label
    Protected WithEvents lblPaperSize As Label
    Protected WithEvents lblColor As Label
    Protected WithEvents lblDuplex As Label
    Protected WithEvents lblCopies As Label
    Protected WithEvents lblPrinterName As Label
    Protected WithEvents lblPortName As Label
    Protected WithEvents lblApplication As Label
    Protected WithEvents lblOS As Label
    Protected WithEvents lblHeader As Label
    Protected WithEvents lblFooter As Label
    Protected WithEvents lblWaterMark As Label
    Protected WithEvents lblTotalPages As Label
    Protected WithEvents lblApproverName As Label
    Protected WithEvents lblDescription As Label
    Protected WithEvents lblProManagInfo As Label
    Protected WithEvents lblClientVersion As Label
    Protected WithEvents lblSettingVersion As Label
    Protected WithEvents lblLocalLog As Label
    '--------------------------------------------------------------------------

    Protected WithEvents lblMsg As Label
#End Region

#Region "Event Handlers"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Everything is filled only on the first GET. On a postback from the two buttons the
            ' labels keep their text through view state.
            If Not Page.IsPostBack Then

                Dim jiJobInfo As New JobInfo
                Dim fdtFormatDateTime As New FormatDateTime
                Dim cmCommon As New Common

                ' A query value that does not convert to an Integer throws here, and the Catch
                ' below shows the error message instead of the job.
                Dim intJobIDView As Integer = CType(Request.QueryString(Resource.ContentPrintRequestJobID), Integer)
                ' Puts the viewed job ID into the session for other code to read.
                Session("AdJobIDView") = intJobIDView

                ' 4, 2 and 1 select three sets of breadcrumb targets. Any other value leaves the
                ' hyperlinks as the markup defines them.
                intPageTypeID = CType(Session(Resource.SessionPageTypeID), Integer)
                ' Each branch points the four links at a section root, its search page, its print
                ' list, and this detail page. For page type 1 these are pid 6, 62, 621 and 622.
                If intPageTypeID = 4 Then
                    hlSub1.Text = Resource.NavigateUT
                    hlSub1.NavigateUrl = "~/default.aspx?pid=4"
                    hlSub2.Text = Resource.NavigateDSPT
                    hlSub2.NavigateUrl = "~/default.aspx?pid=41"
                    hlSub3.Text = Resource.NavigateDSPL
                    hlSub3.NavigateUrl = "~/default.aspx?pid=411"
                    hlSub4.Text = Resource.NavigateCPR
                    ' The last link carries the job ID back, so it reopens this same job. For
                    ' example, job 57 gives ~/default.aspx?pid=412&JobID=57.
                    hlSub4.NavigateUrl = "~/default.aspx?pid=412&JobID=" + CType(intJobIDView, String)

                ElseIf intPageTypeID = 2 Then
                    hlSub1.Text = Resource.NavigateAppT
                    hlSub1.NavigateUrl = "~/default.aspx?pid=5"
                    hlSub2.Text = Resource.NavigateDSPT
                    hlSub2.NavigateUrl = "~/default.aspx?pid=51"
                    hlSub3.Text = Resource.NavigateDSPL
                    hlSub3.NavigateUrl = "~/default.aspx?pid=511"
                    hlSub4.Text = Resource.NavigateCPR
                    hlSub4.NavigateUrl = "~/default.aspx?pid=512&JobID=" + CType(intJobIDView, String)

                ElseIf intPageTypeID = 1 Then
                    hlSub1.Text = Resource.NavigateAdminT
                    hlSub1.NavigateUrl = "~/default.aspx?pid=6"
                    hlSub2.Text = Resource.NavigateDSPT
                    hlSub2.NavigateUrl = "~/default.aspx?pid=62"
                    hlSub3.Text = Resource.NavigateDSPL
                    hlSub3.NavigateUrl = "~/default.aspx?pid=621"
                    hlSub4.Text = Resource.NavigateCPR
                    hlSub4.NavigateUrl = "~/default.aspx?pid=622&JobID=" + CType(intJobIDView, String)
                End If

                '-----------------------hien thi thong tin-----------------------
                jiJobInfo = JobOperator.GetJobInfoByID(intJobIDView, Session.SessionID.ToString)

                lblJobID.Text = CType(jiJobInfo.JobID, String)

                ' The message is looked up again for the assignment, so a Nothing result leaves
                ' the label with its markup text.
                If JobOperator.GetEventMessageByEventID(jiJobInfo.EventID, Session.SessionID.ToString) IsNot Nothing Then
                    lblEventState.Text = JobOperator.GetEventMessageByEventID(jiJobInfo.EventID, Session.SessionID.ToString)
                End If

                lblEventDay.Text = fdtFormatDateTime.FormatDate(jiJobInfo.EventTime)
                lblEventTime.Text = fdtFormatDateTime.FormatTime(jiJobInfo.EventTime)

                ' Free-text fields are passed through the Common helpers with 50 and then
                ' HTML-encoded, so job data is shown as text, not markup.
                lblUserName.Text = Server.HtmlEncode(cmCommon.BreakStr_Old(jiJobInfo.UserName, 50))
                lblComputerName.Text = Server.HtmlEncode(cmCommon.BreakStr_Old(jiJobInfo.ComputerName, 50))
                lblIPAddress.Text = Server.HtmlEncode(jiJobInfo.IPAddress)
                lblHostname.Text = Server.HtmlEncode(jiJobInfo.Hostname)
                lblMacAddress.Text = Server.HtmlEncode(jiJobInfo.MACAddress)
                lblStartTime.Text = Server.HtmlEncode(jiJobInfo.StartTime)
                ' The all-zero timestamp marks a job with no end time, which is shown as an empty
                ' label.
                If jiJobInfo.EndTime.Trim <> "0000/00/00 00:00:00" Then
                    lblEndTime.Text = Server.HtmlEncode(jiJobInfo.EndTime)
                Else
                    lblEndTime.Text = ""
                End If
                lblDocumentName.Text = Server.HtmlEncode(cmCommon.BreakStr(jiJobInfo.DocumentName, 50))
                ' For events 101 and 102, the page, paper, colour, duplex, copies, header, footer
                ' and watermark labels are all left empty, whatever the job row holds. Each field
                ' repeats this same test.
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblPages.Text = ""
                Else
                    ' A page count of 0 or below is shown as blank rather than as a number.
                    If jiJobInfo.Pages > 0 Then
                        lblPages.Text = jiJobInfo.Pages
                    Else
                        lblPages.Text = ""
                    End If
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblPaperName.Text = ""
                Else
                    lblPaperName.Text = Server.HtmlEncode(jiJobInfo.PaperName)
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblPaperSize.Text = ""
                Else
                    lblPaperSize.Text = Server.HtmlEncode(jiJobInfo.PaperSize)
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblColor.Text = ""
                Else
                    ' Colour codes: "2" is colour, "1" is monochrome, and any other value gives an
                    ' empty label.
                    If jiJobInfo.Color = "2" Then
                        lblColor.Text = Resource.ColorValueColor
                    ElseIf jiJobInfo.Color = "1" Then
                        lblColor.Text = Resource.ColorValueMonochrome
                    Else
                        lblColor.Text = ""
                    End If
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblDuplex.Text = ""
                Else
                    ' Duplex codes: "1" is simplex, "2" long edge and "3" short edge; anything
                    ' else is shown blank.
                    Select Case jiJobInfo.Duplex
                        Case "1"
                            lblDuplex.Text = Resource.DuplexSimplex
                        Case "3"
                            lblDuplex.Text = Resource.DuplexShortEdge
                        Case "2"
                            lblDuplex.Text = Resource.DuplexLongEdge
                        Case Else
                            lblDuplex.Text = ""
                    End Select
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblCopies.Text = ""
                Else
                    If jiJobInfo.Copies > 0 Then
                        lblCopies.Text = jiJobInfo.Copies
                    Else
                        lblCopies.Text = ""
                    End If
                End If
                lblPrinterName.Text = Server.HtmlEncode(cmCommon.BreakStr(jiJobInfo.PrinterName, 50))
                lblPortName.Text = Server.HtmlEncode(jiJobInfo.PortName)
                lblApplication.Text = Server.HtmlEncode(jiJobInfo.Application)
                lblOS.Text = Server.HtmlEncode(jiJobInfo.OS)
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblHeader.Text = ""
                Else
                    ' Header, footer and watermark share one mapping: "1" is Yes, "0" is No, and
                    ' anything else is blank.
                    If jiJobInfo.Header = "1" Then
                        lblHeader.Text = Resource.YesValue
                    ElseIf jiJobInfo.Header = "0" Then
                        lblHeader.Text = Resource.NoValue
                    Else
                        lblHeader.Text = ""
                    End If
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblFooter.Text = ""
                Else
                    If jiJobInfo.Footer = "1" Then
                        lblFooter.Text = Resource.YesValue
                    ElseIf jiJobInfo.Footer = "0" Then
                        lblFooter.Text = Resource.NoValue
                    Else
                        lblFooter.Text = ""
                    End If
                End If
                If jiJobInfo.EventID = 101 Or jiJobInfo.EventID = 102 Then
                    lblWaterMark.Text = ""
                Else
                    If jiJobInfo.WaterMark = "1" Then
                        lblWaterMark.Text = Resource.YesValue
                    ElseIf jiJobInfo.WaterMark = "0" Then
                        lblWaterMark.Text = Resource.NoValue
                    Else
                        lblWaterMark.Text = ""
                    End If
                End If
                ' Shown without encoding or the 101/102 check, unlike the per-job page count
                ' above.
                lblTotalPages.Text = jiJobInfo.PagesCurrent
                lblApproverName.Text = Server.HtmlEncode(cmCommon.BreakStr_Old(jiJobInfo.ApproverName, 50))
                lblDescription.Text = Server.HtmlEncode(jiJobInfo.Description)
                lblClientVersion.Text = Server.HtmlEncode(jiJobInfo.SoftwareVersion)
                lblSettingVersion.Text = Server.HtmlEncode(jiJobInfo.SettingVersion)
                ' "0" shows the no-local-log text, "1" the local-log text, and any other value
                ' leaves the label empty.
                If jiJobInfo.LocalLog = "0" Then
                    lblLocalLog.Text = Resource.NoLocalLog
                ElseIf jiJobInfo.LocalLog = "1" Then
                    lblLocalLog.Text = Resource.LocalLog
                Else
                    lblLocalLog.Text = ""
                End If
            End If
        Catch ex As Exception
            ' Any failure while loading, such as a bad JobID or a lookup that throws, replaces the
            ' page's content with the common error text and writes event 5004 with the exception
            ' message.
            Dim cmCommon As New Common
            lblMsg.Text = cmCommon.ErrorException
            Call EventLogOperator.WriteEntry(Resource.EventLogMessage5004, Category.ContentPrintRequest, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

    Protected Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click
        ' Always goes to pid 1, regardless of the page type.
        Response.Redirect("default.aspx?pid=1")
    End Sub

    ''' <summary>
    ''' Returns to the print list that the breadcrumb's third link points to for the same page type.
    ''' </summary>
    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Try
            ' When the session has no page type, or a value other than 4, 2 or 1, no redirect
            ' happens and the page simply posts back.
            intPageTypeID = CType(Session(Resource.SessionPageTypeID), Integer)
            If intPageTypeID = 4 Then
                Response.Redirect("default.aspx?pid=411")
            ElseIf intPageTypeID = 2 Then
                Response.Redirect("default.aspx?pid=511")
            ElseIf intPageTypeID = 1 Then
                Response.Redirect("default.aspx?pid=621")

            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

End Class
