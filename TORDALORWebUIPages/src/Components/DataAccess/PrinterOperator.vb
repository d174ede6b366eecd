Imports TORDALOR.Web.Components.BU.PrinterManagement

Namespace Global.TORDALOR.Web.Components.DataAccess
    Public Class PrinterOperator
        Public Shared Function GetPrinters(ByVal sessionID As String) As DataSet
            ' The quoted aliases keep their case in PostgreSQL, so callers read the columns as
            ' PrinterName, Printable and Limitation.
            Return SPSDB2Provider.Query(sessionID, "SELECT printername AS ""PrinterName"", printable AS ""Printable"", limitation AS ""Limitation"" FROM printers ORDER BY printername")
        End Function

        ''' <summary>Renames and sets the flags of the printers at the filled indexes (Nothing entries are skipped); False on failure.</summary>
        Public Shared Function UpdatePrinters(ByVal oldPrinterNames As String(), ByVal newPrinterNames As String(), ByVal printable As Boolean(), ByVal limitation As Boolean(), ByVal sessionID As String) As Boolean
            Try
                ' The other three arrays are read at the same index, so each must be at least as
                ' long as oldPrinterNames. Each UPDATE runs on its own pooled connection without a
                ' transaction, so a throw at index 2 leaves rows 0 and 1 changed and returns
                ' False.
                For i As Integer = 0 To oldPrinterNames.Length - 1
                    If oldPrinterNames(i) IsNot Nothing Then
                        ' A Nothing or empty new name becomes NULL through NULLIF, so COALESCE
                        ' keeps the current printername and only the flags change.
                        SPSDB2Provider.Execute(sessionID, "UPDATE printers SET printername = COALESCE(NULLIF(@p1, ''), printername), printable = @p2, limitation = @p3 WHERE printername = @p0",
                            oldPrinterNames(i), newPrinterNames(i), printable(i), limitation(i))
                    End If
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function CheckPrinterExist(ByVal printerName As String, ByVal sessionID As String) As Boolean
            ' AsTyped turns doubled quotes back into one, so a name passed as a''b matches the
            ' stored a'b.
            Return SPSDB2Provider.Query(sessionID, "SELECT 1 FROM printers WHERE printername = @p0", SPSDB2Provider.AsTyped(printerName)).Tables(0).Rows.Count > 0
        End Function

        Public Shared Sub AddPrinter(ByVal printerName As String, ByVal isPrinted As Char, ByVal isLimited As Char, ByVal sessionID As String)
            ' Only the character "1" gives True; any other character stores False.
            SPSDB2Provider.Execute(sessionID, "INSERT INTO printers (printername, printable, limitation) VALUES (@p0, @p1, @p2)", printerName, isPrinted = "1"c, isLimited = "1"c)
        End Sub

        Public Shared Sub DeletePrinter(ByVal printerName As String, ByVal sessionID As String)
            SPSDB2Provider.Execute(sessionID, "DELETE FROM printers WHERE printername = @p0", printerName)
        End Sub

        Public Shared Function GetPrinterSettings(ByVal printerName As String, ByVal sessionID As String) As PrinterInfo
            Dim objPrinterInfo As New PrinterInfo
            ' With no matching row the PrinterInfo keeps its initial values; with several, the
            ' last row read sets them.
            For Each dr As DataRow In SPSDB2Provider.Query(sessionID, "SELECT printable, limitation FROM printers WHERE printername = @p0", SPSDB2Provider.AsTyped(printerName)).Tables(0).Rows
                objPrinterInfo.Printable = CBool(dr("printable"))
                objPrinterInfo.Limitation = CBool(dr("limitation"))
            Next
            Return objPrinterInfo
        End Function
    End Class
End Namespace
