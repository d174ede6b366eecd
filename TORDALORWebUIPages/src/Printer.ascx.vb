' A user control that lists printers in a paged, sortable DataGrid. A user whose session role
' passes HasManageRole can rename printers and set two checkbox flags on each, add a printer, or
' delete one. Page_Load checks the role, binds the grid through dbBinding on the first request,
' and applies a query-string link that ticks or clears one checkbox column. The sort column and
' direction live in session, and the printer count lives in view state for the pager text that
' ItemCreated builds. Save reads the grid rows into parallel arrays indexed by grid item and
' passes them to PrinterOperator.UpdatePrinters; save, add and delete each redirect to the page on
' success.
Imports TORDALOR.Web.Components.DataAccess
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TORDALOR.Web.Components

Public Class UI_PageModules_Admin_Printer
    Inherits System.Web.UI.UserControl


    ''' <summary>
    ''' Row count from the latest printer query; it sizes the arrays built during save and feeds the
    ''' pager's total and range text.
    ''' </summary>
    Private intTotalPrinters As Integer
    Private idx As Integer = 0
    ''' <summary>
    ''' The four arrays are parallel: index j holds grid item j's print flag, limitation flag, bound
    ''' name and edited name.
    ''' </summary>
    Private blnSelectedPrint() As Boolean
    Private blnSelectedLimitation() As Boolean
    Public strOldPrinters() As String
    Private strNewPrinters() As String

    Protected WithEvents hlTop As HyperLink
    Protected WithEvents hlSub1 As HyperLink
    Protected WithEvents hlSub2 As HyperLink
    Protected WithEvents btnBackHome As Button
    Protected WithEvents btnBackOnOne As Button
    Protected WithEvents lblMP As Label
    Protected WithEvents lblIntroduction As Label
    Protected WithEvents dgPrinter As DataGrid

    Protected WithEvents ValidationSummary3 As ValidationSummary
    Protected WithEvents hlF1 As HyperLink
    Protected WithEvents hlF2 As HyperLink
    Protected WithEvents hlF3 As HyperLink
    Protected WithEvents hlF4 As HyperLink
    Protected WithEvents btnSave As Button
    Protected WithEvents PnlManagePrinter As Panel
    Protected WithEvents lblJ1 As Label
    Protected WithEvents lblErrorMsg As Label
    Protected WithEvents lblJ4 As Label
    Protected WithEvents lblJ5 As Label
    Protected WithEvents Label1 As Label
    Protected WithEvents txtNewPrinterName As TextBox
    Protected WithEvents chkBoxPrint As CheckBox
    Protected WithEvents chkBoxLimitation As CheckBox
    Protected WithEvents btnAdd As Button
    Protected WithEvents vldNewPrinterName As CustomValidator
    Protected WithEvents ValidationSummary2 As ValidationSummary
    Protected WithEvents RqVldPrinterName As RequiredFieldValidator
    Protected WithEvents PnlAddPrinter As Panel

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'put user code to initialize the page here
        Try
            If HasManageRole() Then
                Dim ds As DataSet
                ' The data set is only tested for Nothing here; when it is Nothing the method
                ' returns before binding, so the grid is left unbound.
                ds = PrinterOperator.GetPrinters(Session.SessionID)

                If ds Is Nothing Then
                    Exit Sub
                End If
                ' Binding happens only on the first request; on postback the grid is rebuilt from
                ' view state, so the checkbox and text edits the user posted are still there for
                ' btnSave_Click to read.
                If Not Page.IsPostBack Then
                    dbBinding()
                    'If it has click link on page, select check box corresponding to link click
                    If Not Request.QueryString("link") Is Nothing Then
                        Dim link As String = Request.QueryString("link")
                        ' Runs after dbBinding because it works on the grid items that binding
                        ' creates.
                        CheckAll(link)
                    End If

                End If
            Else
                ' Passing False keeps the response from being ended by an exception, so the rest
                ' of the page lifecycle still runs.
                Response.Redirect("default.aspx?pid=1", False)
            End If

        Catch ex As Exception
            Dim objCommon As New Components.BU.Common.Common
            lblErrorMsg.Text = objCommon.ErrorException
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString(), "Page_Load()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

    Private Function HasManageRole() As Boolean
        Try
            ' The session value is converted to one Char, so only its first character is compared;
            ' any error in reading or converting it returns False and the user is treated as
            ' lacking the role.
            Dim roleName As Char = Session(Resources.Resource.SessionRoleName)
            Return roleName = "1" Or roleName = "3" Or roleName = "5" Or roleName = "7"
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets one checkbox column on every item in the grid: F1 ticks every chkPrintable, F2 clears
    ''' them, F3 ticks every chkLimitation, F4 clears them, and any other value changes nothing.
    ''' Errors are silently ignored.
    ''' </summary>
    Private Sub CheckAll(ByVal linkValue As String)
        Try
            Dim chk As New CheckBox
            For i As Integer = 0 To dgPrinter.Items.Count - 1
                If linkValue = "F1" Or linkValue = "F2" Then
                    chk = dgPrinter.Items(i).FindControl("chkPrintable")
                    If Not chk Is Nothing Then
                        If linkValue = "F1" Then
                            chk.Checked = True
                        Else
                            If linkValue = "F2" Then
                                chk.Checked = False
                            End If
                        End If
                    End If
                End If
                If linkValue = "F3" Or linkValue = "F4" Then
                    chk = dgPrinter.Items(i).FindControl("chkLimitation")
                    If Not chk Is Nothing Then
                        If linkValue = "F3" Then
                            chk.Checked = True
                        Else
                            If linkValue = "F4" Then
                                chk.Checked = False
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dbBinding()
        Dim db As New SPSDB2Provider
        Try
            ' Sort state changes only on a first request, so postback rebinds such as paging keep
            ' the same order. Example: with no SortBy the grid sorts by column 1 descending;
            ' SortBy=3 while session holds 3 and "D" flips to "A", and the next click flips back;
            ' SortBy=2 switches column and resets to descending.
            If Not Page.IsPostBack Then
                If Request.QueryString("SortBy") Is Nothing Then
                    Session(Resources.Resource.SessionSortBy) = 1
                    Session(Resources.Resource.SessionSortAD) = "D"
                Else
                    If Request.QueryString("SortBy") = Session(Resources.Resource.SessionSortBy) Then
                        If Session(Resources.Resource.SessionSortAD) = "A" Then
                            Session(Resources.Resource.SessionSortAD) = "D"
                        Else
                            Session(Resources.Resource.SessionSortAD) = "A"
                        End If
                    Else
                        Session(Resources.Resource.SessionSortBy) = Request.QueryString("SortBy")
                        Session(Resources.Resource.SessionSortAD) = "D"
                    End If
                End If
            End If
            ' The direction is converted to a Char, so only the first character of the session
            ' value is used.
            Dim sortBy As Integer = Session(Resources.Resource.SessionSortBy)
            Dim sortDirection As Char = Session(Resources.Resource.SessionSortAD)

            Dim ds As DataSet = db.GetPrintersWithOrder(sortBy, sortDirection, Session.SessionID.ToString)
            ' The count must be set before DataBind, because ItemCreated builds the pager text
            ' from it while binding; view state keeps it for a postback that does not bind again.
            intTotalPrinters = ds.Tables(0).Rows.Count
            ViewState("TotalPrinters") = intTotalPrinters
            dgPrinter.DataSource = ds
            idx = 0
            dgPrinter.DataBind()

        Catch ex As Exception
            Dim objCommon As New Components.BU.Common.Common
            lblErrorMsg.Text = objCommon.ErrorException
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 2, ex.Message.ToString(), "dbBinding()", EventLogEntryType.Error, 5004)
        End Try



    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim db As New SPSDB2Provider
        Try
            If Not HasManageRole() Then
                Exit Sub
            End If
            Dim sortBy As Integer = Session(Resources.Resource.SessionSortBy)
            Dim sortDirection As Char = Session(Resources.Resource.SessionSortAD)


            ' The printers are queried again with the session's sort order, and only the row count
            ' is used, to size the arrays.
            Dim ds As DataSet = db.GetPrintersWithOrder(sortBy, sortDirection, Session.SessionID.ToString)

            intTotalPrinters = ds.Tables(0).Rows.Count


            ' With zero printers the upper bound is -1, which gives empty arrays.
            ReDim blnSelectedPrint(intTotalPrinters - 1)
            ReDim blnSelectedLimitation(intTotalPrinters - 1)
            ReDim strNewPrinters(intTotalPrinters - 1)

            ' Every flag starts False; GetSelectedPrinters only ever sets entries to True, so an
            ' unticked box leaves False.
            For i As Integer = 0 To intTotalPrinters - 1
                blnSelectedPrint(i) = False
                blnSelectedLimitation(i) = False
            Next

            'Put user code to validate and update here
            GetSelectedPrinters()

            'Update will return false if cannot update the record
            If Not PrinterOperator.UpdatePrinters(strOldPrinters, strNewPrinters, blnSelectedPrint, blnSelectedLimitation, Session.SessionID) Then
                Dim objCommon As New Components.BU.Common.Common
                lblErrorMsg.Text = objCommon.ErrorException
                Exit Sub
            End If
            ' Reached only when UpdatePrinters returns True; the redirect loads the page fresh so
            ' the grid is bound again from the database.
            Response.Redirect("default.aspx?pid=65", False)
        Catch ex As Exception
            Dim objCommon As New Components.BU.Common.Common
            lblErrorMsg.Text = objCommon.ErrorException
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 3, ex.Message.ToString(), "btnSave_Click()", EventLogEntryType.Error, 5004)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the grid items in order and writes item j into index j of each array. The grid holds
    ''' only the current page's rows, so entries past the last item keep False or Nothing.
    ''' </summary>
    Private Sub GetSelectedPrinters()
        Dim strSelectedPrinters(intTotalPrinters - 1) As String

        Try
            ' The old-name array is sized here rather than in btnSave_Click, using the count
            ' btnSave_Click has just set.
            ReDim strOldPrinters(intTotalPrinters - 1)

            For j As Integer = 0 To dgPrinter.Items.Count - 1
                Dim objItem As DataGridItem = dgPrinter.Items(j)
                Dim chk As CheckBox

                chk = objItem.FindControl("chkPrintable")
                If Not chk Is Nothing Then
                    If chk.Checked Then
                        blnSelectedPrint(j) = True
                    End If
                End If
                chk = objItem.FindControl("chkLimitation")
                If Not chk Is Nothing Then
                    If chk.Checked Then
                        blnSelectedLimitation(j) = True
                    End If
                End If

                Dim txt As TextBox = objItem.FindControl("PrinterName")
                ' The edited name is the text the user posted in the row's text box.
                strNewPrinters(j) = txt.Text.ToString

                txt = objItem.FindControl("PrinterName")
                ' The old name is the Value attribute written in dgPrinter_ItemDataBound, so each
                ' row pairs the name it was bound with and the name the user typed.
                strOldPrinters(j) = txt.Attributes("Value").ToString

            Next
        Catch ex As Exception
            ' Passed on to btnSave_Click, so that nothing is saved from a partly read grid.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Copies the row's PrinterName from the data into a Value attribute on the text box, so later
    ''' handlers can tell the stored name from edited text. For header, footer and pager items
    ''' FindControl finds no text box, so nothing is added.
    ''' </summary>
    Protected Sub dgPrinter_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgPrinter.ItemDataBound
        Try
            Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
            Dim txt As TextBox = e.Item.FindControl("PrinterName")
            If Not txt Is Nothing Then
                txt.Attributes.Add("Value", drv.Row.Item("PrinterName"))
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' For the pager item, inserts a left-aligned cell showing the total count and the range of
    ''' rows on the current page, taking width from the existing pager cell. Errors are silently
    ''' ignored.
    ''' </summary>
    Protected Sub dgPrinter_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgPrinter.ItemCreated
        Try
            Dim cell As New TableCell()
            If e.Item.ItemType = ListItemType.Pager AndAlso dgPrinter.PageCount > 0 Then
                Dim pagerCell As TableCell = e.Item.Controls(0)
                pagerCell.Visible = True
                If pagerCell.FindControl("lblNumRecords") Is Nothing Then
                    ' The new cell spans all but two grid columns, and the pager cell keeps the
                    ' rest.
                    cell.ColumnSpan = dgPrinter.Columns.Count - 2
                    Dim cell0 As TableCell = e.Item.Controls(0)
                    cell.HorizontalAlign = HorizontalAlign.Left
                    cell.Text = Resources.Resource.TotalInJapanese
                    ' A postback rebuilds the pager from view state before any bind sets the count.
                    intTotalPrinters = CInt(ViewState("TotalPrinters"))
                    cell.Text += intTotalPrinters.ToString()
                    cell.Style.Add("border-right-width", "0")

                    ' Example: PageSize 10, page index 2, 23 printers gives startNum 20 then 21,
                    ' and endNum 30 capped to 23, so the range reads 21-23. With no printers,
                    ' startNum stays 0 and endNum is capped to 0, giving 0-0.
                    Dim pageNum As Integer = dgPrinter.CurrentPageIndex
                    Dim startNum As Integer = pageNum * dgPrinter.PageSize
                    Dim endNum As Integer = startNum + dgPrinter.PageSize
                    If intTotalPrinters > 0 Then
                        startNum = startNum + 1
                    End If
                    If endNum > intTotalPrinters Then endNum = intTotalPrinters


                    cell.Text += Resources.Resource.FromInJapanese + startNum.ToString + "-" + endNum.ToString + Resources.Resource.ToInJapanese

                    ' Guards against a negative span: with one column the new cell's span would be
                    ' -1.
                    If dgPrinter.Columns.Count > 1 Then
                        e.Item.Controls.AddAt(0, cell)
                        ' The pager cell loses the new cell's span, so the two cells together keep
                        ' the pager's width.
                        cell0.ColumnSpan = cell0.ColumnSpan - cell.ColumnSpan
                        cell0.Style.Add("border-left-width", "0")

                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Adds one printer from the add panel, with each checkbox stored as the character "1" or "0".
    ''' A name that CheckPrinterExist reports as existing is not added; ERROR08 is shown in red and
    ''' the page stays as it is.
    ''' </summary>
    Protected Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            If Not HasManageRole() Then
                Exit Sub
            End If
            Dim NewPrinterName As String = txtNewPrinterName.Text
            Dim IsPrinted, isLimited As Char
            If chkBoxPrint.Checked = True Then
                IsPrinted = "1"
            Else
                IsPrinted = "0"
            End If
            If chkBoxLimitation.Checked = True Then
                isLimited = "1"
            Else
                isLimited = "0"
            End If

            If Not PrinterOperator.CheckPrinterExist(NewPrinterName, Session.SessionID) Then
                PrinterOperator.AddPrinter(NewPrinterName, IsPrinted, isLimited, Session.SessionID)
                Response.Redirect("default.aspx?pid=65", False)
            Else
                lblErrorMsg.Text = Resources.Resource.ERROR08
                lblErrorMsg.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception
            Dim objCommon As New Components.BU.Common.Common
            lblErrorMsg.Text = objCommon.ErrorException
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 4, ex.Message.ToString(), "btnAdd_Click()", EventLogEntryType.Error, 5004)
        End Try
    End Sub

    Protected Sub dgPrinter_PageIndexChanged(ByVal [source] As Object, ByVal e As DataGridPageChangedEventArgs) Handles dgPrinter.PageIndexChanged
        Try
            If Not HasManageRole() Then
                Exit Sub
            End If
            ' The new index must be set before dbBinding so the bind shows the chosen page; on
            ' postback dbBinding leaves the sort state unchanged.
            dgPrinter.CurrentPageIndex = e.NewPageIndex
            dbBinding()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Deletes the clicked row's printer and redirects so the grid is bound again. Errors are
    ''' silently ignored and show no message.
    ''' </summary>
    Protected Sub DeleteCommand(ByVal [source] As Object, ByVal e As DataGridCommandEventArgs) Handles dgPrinter.DeleteCommand
        Try
            If Not HasManageRole() Then
                Exit Sub
            End If
            ' This deletes by the stored name in the row's Value attribute, not by the text box,
            ' which holds the edited text if the user changed it.
            Dim txt As TextBox = e.Item.FindControl("PrinterName")
            Dim PrinterName As String = txt.Attributes("Value")
            PrinterOperator.DeletePrinter(PrinterName, Session.SessionID)
            Response.Redirect("default.aspx?pid=65", False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Navigation only; it runs without a role check and swallows any error.
    ''' </summary>
    Protected Sub btnBackHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackHome.Click
        Try
            Response.Redirect("default.aspx?pid=1", False)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Navigation only; it runs without a role check and swallows any error.
    ''' </summary>
    Protected Sub btnBackOnOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackOnOne.Click
        Try
            Response.Redirect("default.aspx?pid=6", False)
        Catch ex As Exception

        End Try
    End Sub
End Class
