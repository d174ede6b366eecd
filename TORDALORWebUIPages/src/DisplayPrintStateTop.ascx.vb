' Drives the top panel of the print-state display. It checks the session role against the
' requested page and fills the date-range, page-size and group selectors. On View it hands the
' chosen criteria to a result page through session. Page_Load maps the first character of the pid
' query value to a page type (4, 2 or 1) and stores it in session. Every later handler reads that
' session value back to pick navigation links and redirect targets. Failures are shown in lblMsg
' and written to the event log.
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.UserManagement
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports TORDALOR.Web.Components.BU.EventLogManagement
Imports RES = Resources.Resource

Public Class DisplayPrintStateTop
    Inherits System.Web.UI.UserControl

    Protected WithEvents hlTop As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlSub1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlSub2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents btnBackHome As System.Web.UI.WebControls.Button
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button
    Protected WithEvents lblUser As System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label

    Protected WithEvents ddlDisplayNumber As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlFY As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlFM As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlFD As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTY As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTM As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTD As System.Web.UI.WebControls.DropDownList

    Protected WithEvents lblGroup As System.Web.UI.WebControls.ListBox
    Protected WithEvents PanelGroup As System.Web.UI.WebControls.Panel
    Protected WithEvents lblPrintOperation As System.Web.UI.WebControls.Label

    Protected WithEvents cbEventRequested As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cbEventDirectPrintRejected As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cbEventDirectPrintPrinted As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnView As System.Web.UI.WebControls.Button

    Protected WithEvents pnlDPSTop As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' These are re-read from session in each handler, because a new control instance is built for
    ''' every request and these fields keep nothing between postbacks.
    ''' </summary>
    Dim intRole As Integer, intPageTypeID As Integer
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim chrRole As Char = Session.Item(RES.SessionRoleName)
            Dim strDisplayNumberDropDowAll As String = RES.DisplayNumberDropDowAll
            Dim strDisplayNumberDropDownEvery As String = RES.DisplayNumberDropDownEvery
            If Not Page.IsPostBack Then
                ' Only the first character of pid matters, so pid=41 or pid=411 also selects the
                ' case for 4. A missing or empty pid throws here and ends in the general Catch
                ' below.
                Dim strPageNo As String = Request.QueryString("pid").Substring(0, 1)
                Select Case strPageNo
                    Case "4"
                        ' The role digits allowed here (4–7) are exactly those with the 4 bit set.
                        ' Likewise 2, 3, 6, 7 have the 2 bit and 1, 3, 5, 7 have the 1 bit, and
                        ' each case stores that bit as the page type.
                        Select Case chrRole
                            Case "4", "5", "6", "7"
                                Session.Item(RES.SessionPageTypeID) = 4
                            Case Else
                                ' Redirect with False does not stop the request, so the code below
                                ' still runs with whatever page type session already holds.
                                Response.Redirect("default.aspx?pid=1", False)
                        End Select
                    Case "5"
                        Select Case chrRole
                            Case "2", "3", "6", "7"
                                Session.Item(RES.SessionPageTypeID) = 2
                            Case Else
                                Response.Redirect("default.aspx?pid=1", False)
                        End Select
                    Case "6"
                        Select Case chrRole
                            Case "1", "3", "5", "7"
                                Session.Item(RES.SessionPageTypeID) = 1
                            Case Else
                                Response.Redirect("default.aspx?pid=1", False)
                        End Select
                    Case Else
                        ' WRONG PAGE REQUEST BACK TO DEFAULT PAGE
                        Response.Redirect("default.aspx?pid=1", False)
                End Select
            End If
            ' This is read on every request, including postbacks, because the page type is only
            ' set on the first load.
            intPageTypeID = Session.Item(RES.SessionPageTypeID)
            If intPageTypeID = 4 Then
                hlSub1.Text = RES.NavigateUT
                hlSub1.NavigateUrl = "~/default.aspx?pid=4"
                hlSub2.Text = RES.NavigateDSPT
                hlSub2.NavigateUrl = "~/default.aspx?pid=41"
            ElseIf intPageTypeID = 2 Then
                hlSub1.Text = RES.NavigateAppT
                hlSub1.NavigateUrl = "~/default.aspx?pid=5"
                hlSub2.Text = RES.NavigateDSPT
                hlSub2.NavigateUrl = "~/default.aspx?pid=51"
            ElseIf intPageTypeID = 1 Then
                hlSub1.Text = RES.NavigateAdminT
                hlSub1.NavigateUrl = "~/default.aspx?pid=6"
                hlSub2.Text = RES.NavigateDSPT
                hlSub2.NavigateUrl = "~/default.aspx?pid=62"
            End If

            ' A role that is not a digit skips the whole block without redirecting. A digit
            ' outside 1–7 sends the user to the logoff redirect.
            If Char.IsNumber(chrRole) Then
                intRole = AscW(chrRole) - AscW(0)
                If intRole > 0 And intRole < 8 Then
                    If Not Page.IsPostBack Then

                        Dim strUserName As String = ""
                        Dim strGroup As String = ""

                        Dim oUser As New UserOperator
                        Dim dt As DateTime, intYear As Integer
                        dt = Now()
                        intYear = dt.Year
                        Dim intNumOfYear As Integer = 0
                        ' Both year lists offer only the current year, so a range cannot reach
                        ' into another year.
                        ddlFY.Items.Clear()
                        ddlFY.Items.Add(intYear)
                        ddlFY.Items.Item(0).Selected = True

                        ddlFM.Items.Clear()
                        Dim intMonth As Integer
                        For intMonth = 1 To 12
                            ddlFM.Items.Add(intMonth)
                            If intMonth = Month(Now) Then
                                ddlFM.Items.Item(intMonth - 1).Selected = True
                            End If
                        Next
                        ' Days 1 to 31 are offered for every month. Impossible dates such as month
                        ' 2, day 30 are rejected by the IsDate check in btnView_Click.
                        ddlFD.Items.Clear()
                        Dim intDay As Integer
                        For intDay = 1 To 31
                            ddlFD.Items.Add(intDay)
                            If intDay = 1 Then
                                ddlFD.Items.Item(intDay - 1).Selected = True
                            End If
                        Next
                        intNumOfYear = 0
                        ddlTY.Items.Clear()
                        ddlTY.Items.Add(intYear)
                        ddlTY.Items.Item(0).Selected = True

                        ddlTM.Items.Clear()
                        For intMonth = 1 To 12
                            ddlTM.Items.Add(intMonth)
                            If intMonth = Month(Now) Then
                                ddlTM.Items.Item(intMonth - 1).Selected = True
                            End If
                        Next
                        ' With the From day fixed at 1 and the To day at today, the default range
                        ' runs from the first of the current month to today. For example, on the
                        ' 17th it runs from day 1 to day 17 of this month.
                        ddlTD.Items.Clear()
                        For intDay = 1 To 31
                            ddlTD.Items.Add(intDay)
                            If intDay = Day(Now) Then
                                ddlTD.Items.Item(intDay - 1).Selected = True
                            End If
                        Next

                        ' Items are added as plain strings, so each Value equals its text, suffix
                        ' included. btnView_Click parses the leading digits back out of that
                        ' value.
                        ddlDisplayNumber.Items.Add("10" & strDisplayNumberDropDownEvery)
                        ddlDisplayNumber.Items.Add("20" & strDisplayNumberDropDownEvery)
                        ddlDisplayNumber.Items.Add("30" & strDisplayNumberDropDownEvery)
                        ddlDisplayNumber.Items.Add("40" & strDisplayNumberDropDownEvery)
                        ddlDisplayNumber.Items.Add("50" & strDisplayNumberDropDownEvery)
                        ddlDisplayNumber.Items.Add("100" & strDisplayNumberDropDownEvery)

                        ddlDisplayNumber.Items.Item(0).Selected = True

                        ' Group filtering is offered only for page type 1. For other types
                        ' lblGroup stays empty, and btnView_Click then sends an empty group
                        ' string.
                        If intPageTypeID = 1 Then
                            PanelGroup.Visible = True
                            ' Index 0 is the all-groups entry, and btnView_Click relies on that
                            ' position to send ALL instead of a code.
                            lblGroup.Items.Add(RES.AllInJapanese)
                            Dim arrGroup As String() = UserOperator.GetAllGroupCodes(Session.SessionID)
                            ' remove ""
                            If Not arrGroup Is Nothing Then
                                Dim d As Integer
                                ' Empty codes are skipped so the list holds only real group codes.
                                For d = 1 To arrGroup.Length
                                    If arrGroup(d - 1).Length > 0 Then
                                        lblGroup.Items.Add(arrGroup(d - 1))
                                    End If
                                Next
                            End If
                            lblGroup.SelectedIndex = 0
                        Else
                            PanelGroup.Visible = False
                        End If
                        Page.DataBind()
                    End If
                Else
                    'LOGOFF user
                    Response.Redirect("default.aspx?pid=1")
                End If
            End If
        Catch ex As System.Threading.ThreadAbortException
            ' The logoff redirect ended the response: no error.
        Catch ex As Exception
            ' Any other failure shows the common error text and writes an event log entry with ID
            ' 5004 naming Page_Load().
            Dim objCommon As New Common
            lblMsg.Text = objCommon.ErrorException()
            EventLogOperator.WriteEntry(RES.EventLogMessage5004, 15, ex.Message.ToString, "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

    Protected Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click
        Response.Redirect("~/default.aspx?pid=1")
    End Sub
    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Try
            ' Returns to the menu page of the current type (6, 5 or 4), and an unknown type leaves
            ' the user here. The default Redirect ends the response by throwing
            ' ThreadAbortException, which the empty Catch absorbs.
            intPageTypeID = Session.Item(RES.SessionPageTypeID)
            If intPageTypeID = 1 Then
                Response.Redirect("~/default.aspx?pid=6")
            ElseIf intPageTypeID = 2 Then
                Response.Redirect("~/default.aspx?pid=5")
            ElseIf intPageTypeID = 4 Then
                Response.Redirect("~/default.aspx?pid=4")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' ==========================================================================================
    Protected Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Dim objTrace As New TraceOperator
        Try
            ' The array has fixed slots: index 0 holds requested (ID 1), index 1 direct-print
            ' rejected (101) and index 2 direct-print printed (102). A 0 marks an unchecked event,
            ' so the array always has three entries.
            Dim intEventIDs(2) As Integer
            intEventIDs(0) = 0
            intEventIDs(1) = 0
            intEventIDs(2) = 0

            Dim objFDT As New FormatDateTime
            Dim blnIsEventSelected As Boolean = False
            Dim strFromDate As String = ""
            Dim strToDate As String = ""
            Dim strGroupCode As String = ""

            ' Builds a comma list of the selected groups. For example, selecting the first entry
            ' and G1 gives "ALL,G1,", which becomes "ALL,G1" once the trailing comma is cut.
            For i As Integer = 0 To lblGroup.Items.Count - 1
                If lblGroup.Items.Item(i).Selected = True Then
                    If i = 0 Then
                        strGroupCode += "ALL,"
                    Else
                        strGroupCode += lblGroup.Items.Item(i).Value & ","
                    End If
                End If
            Next
            If strGroupCode.EndsWith(",") Then strGroupCode = strGroupCode.Substring(0, strGroupCode.Length - 1)
            ' for Trace
            objTrace.InException = False
            objTrace.AddMethodName("DisplayPrintStateTop - btnView_Click()")
            objTrace.AddStartDateTime(Now)

            ' From starts at 00:00:00 and To ends at 23:59:59, so both end days are fully included
            ' in the range.
            strFromDate = ddlFY.SelectedValue & "/" & ddlFM.SelectedValue & "/" & ddlFD.SelectedValue & " 00:00:00"
            strFromDate = objFDT.ConvertStr(strFromDate)
            strToDate = ddlTY.SelectedValue & "/" & ddlTM.SelectedValue & "/" & ddlTD.SelectedValue & " 23:59:59"
            strToDate = objFDT.ConvertStr(strToDate)

            If cbEventRequested.Checked Then
                intEventIDs(0) = 1
                blnIsEventSelected = True
            End If
            If cbEventDirectPrintRejected.Checked Then
                intEventIDs(1) = 101
                blnIsEventSelected = True
            End If
            If cbEventDirectPrintPrinted.Checked Then
                intEventIDs(2) = 102
                blnIsEventSelected = True
            End If

            intPageTypeID = Session.Item(RES.SessionPageTypeID)
            objTrace.AddVariable("strFromDate", strFromDate)
            objTrace.AddVariable("strToDate", strToDate)
            objTrace.AddVariable("intPageTypeID", intPageTypeID)
            objTrace.AddVariable("intEventIDs", intEventIDs)
            objTrace.AddVariable("strGroupCode", strGroupCode)
            For iInt As Integer = 0 To intEventIDs.Length - 1
                objTrace.AddVariable("intEventIDs(" & iInt & ")", intEventIDs(iInt))
            Next
            objTrace.AddVariable("intPageTypeID", intPageTypeID)

            ' Rejects impossible dates and reversed ranges with the same ERROR02 message used when
            ' no event is checked.
            If IsDate(strFromDate) AndAlso IsDate(strToDate) AndAlso CDate(strFromDate) <= CDate(strToDate) Then
                If blnIsEventSelected = False Then
                    lblMsg.Text = RES.ERROR02 & "<br/>"
                Else
                    ' The result page reads the criteria from these session keys. The search words
                    ' are cleared so a new search starts without an earlier filter.
                    Session.Item(RES.SessionFromDate) = strFromDate
                    Session.Item(RES.SessionToDate) = strToDate
                    Session.Item(RES.SessionEventIDs) = intEventIDs
                    Session.Item(RES.SessionGroups) = strGroupCode
                    Session.Item(RES.SessionSearchWords) = ""
                    ' Takes up to three leading characters. "100…" keeps 100, while "20…" has a
                    ' non-digit third character and is cut to 20. If the first two characters are
                    ' not both digits, the page size becomes -1.
                    Dim strPageSize As String = ddlDisplayNumber.SelectedValue.Substring(0, 3)
                    If Not Char.IsNumber(strPageSize.Chars(2)) Then
                        strPageSize = strPageSize.Substring(0, 2)
                    End If
                    Dim intPageSize As Integer = (If((Char.IsNumber(strPageSize.Chars(0)) And Char.IsNumber(strPageSize.Chars(1))), CInt(strPageSize), (-1)))
                    Session.Item(RES.SessionPageSize) = intPageSize

                    ' The trace is exported only here and in the Catch, so a validation failure
                    ' ends without exporting it.
                    objTrace.AddEndDateTime(Now)
                    objTrace.ExportMethodInfo()

                    ' The redirect target is the result page for the current type. False lets the
                    ' request finish normally instead of aborting it.
                    If intPageTypeID = 4 Then
                        Response.Redirect("default.aspx?pid=411", False)
                    ElseIf intPageTypeID = 2 Then
                        Response.Redirect("default.aspx?pid=511", False)
                    ElseIf intPageTypeID = 1 Then
                        Response.Redirect("default.aspx?pid=621", False)
                    End If
                End If
            Else
                lblMsg.Text = RES.ERROR02 & "<br/>"
            End If

        Catch ex As Exception
            Dim objCommon As New Common
            lblMsg.Text = objCommon.ErrorException()

            ' Marks the trace as failed before exporting it, then writes an event log entry with
            ' ID 5004 naming btnView_Click().
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()

            EventLogOperator.WriteEntry(RES.EventLogMessage5004, 16, ex.Message.ToString, "btnView_Click()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

End Class
