Imports System.Collections.Generic
Imports Npgsql

Namespace Global.TORDALOR.Web.Components.DataAccess
    ''' <summary>
    ''' Database access (PostgreSQL in place of DB2). Every query opens a connection from Npgsql's pool and gives
    ''' it back when done, so nothing is held per key (session ID or "SessionThread"); the key stays in the calls.
    ''' </summary>
    Public Class SPSDB2Provider
        Private Shared strErrMsg As String = ""
        ' Column order of the job list and its CSV: job ID, status, start time, user, document, pages, total pages.
        Private Shared ReadOnly strJobSortColumns As String() = {"j.jobid", """Status""", "j.starttime", "j.username", "j.documentname", "j.pages", "j.pagescurrent"}
        Private Const JobHeadings As String = "ジョブ ID,状況,印刷開始日時,ユーザー名,ドキュメント名,印刷枚数,累計印刷枚数"

        ''' <summary>An open connection from the pool; throws when the database cannot be reached.</summary>
        Private Shared Function Open() As NpgsqlConnection
            Dim csb As New NpgsqlConnectionStringBuilder(System.Configuration.ConfigurationManager.ConnectionStrings("TORDALOR").ConnectionString)
            Dim strPort As String = Environment.GetEnvironmentVariable("TORDALOR_DB_PORT")
            If Not String.IsNullOrEmpty(strPort) Then csb.Port = CInt(strPort)
            Dim conn As New NpgsqlConnection(csb.ConnectionString)
            conn.Open()
            Return conn
        End Function

        ''' <summary>Runs sql on a pooled connection; args are bound in order as @p0, @p1, ... (Nothing = NULL).</summary>
        Private Shared Function Run(Of T)(ByVal sessionID As String, ByVal sql As String, ByVal args As Object(), ByVal work As Func(Of NpgsqlCommand, T)) As T
            ' A lone array argument (e.g. String()) or Nothing arrives as the ParamArray itself: bind it as one value.
            If args Is Nothing OrElse args.GetType() IsNot GetType(Object()) Then args = New Object() {args}
            Try
                Using conn As NpgsqlConnection = Open(), cmd As New NpgsqlCommand(sql, conn)
                    For i As Integer = 0 To args.Length - 1
                        cmd.Parameters.AddWithValue("p" & i, If(args(i), DBNull.Value))
                    Next
                    Return work(cmd)
                End Using
            Catch ex As Exception
                strErrMsg = ex.Message
                Throw
            End Try
        End Function

        ''' <summary>Text as it was typed: the callers double single quotes for the string-built SQL they were written for.</summary>
        Public Shared Function AsTyped(ByVal value As String) As String
            Return If(value, "").Replace("''", "'")
        End Function

        Public Shared Function Query(ByVal sessionID As String, ByVal sql As String, ByVal ParamArray args As Object()) As DataSet
            Return Run(sessionID, sql, args, Function(cmd)
                                                 Dim ds As New DataSet
                                                 Using da As New NpgsqlDataAdapter(cmd)
                                                     da.Fill(ds)
                                                 End Using
                                                 Return ds
                                             End Function)
        End Function

        ''' <summary>Runs an INSERT/UPDATE/DELETE and returns the number of rows it touched.</summary>
        Public Shared Function Execute(ByVal sessionID As String, ByVal sql As String, ByVal ParamArray args As Object()) As Integer
            Return Run(sessionID, sql, args, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        ''' <summary>Tries the database: a connection is opened and given back; throws when it cannot be reached.</summary>
        Public Sub CreateConnection(ByVal sessionID As String)
            Open().Dispose()
        End Sub

        Public Sub GetConnection(ByVal sessionID As String)
            CreateConnection(sessionID)
        End Sub

        ''' <summary>Nothing is held for a key: each query gives its connection back to the pool.</summary>
        Public Sub ClearConnection(ByVal sessionID As String)
        End Sub

        ''' <summary>Closes the pool's idle connections (the application ends).</summary>
        Public Sub ClearConnection()
            NpgsqlConnection.ClearAllPools()
        End Sub

        Public ReadOnly Property GetErrMsg() As String
            Get
                Return strErrMsg
            End Get
        End Property

        Public Function GetEventMessageByEventID(ByVal eventID As Integer, ByVal sessionID As String) As String
            Return BU.JobManagement.JobOperator.GetEventMessageByEventID(eventID, sessionID)
        End Function

        ''' <summary>
        ''' Job list rows (or their count). kind 1: jobs of user serial "who"; 2: jobs of the users whose
        ''' approver is "who"; 3: jobs of the users in the groups of the comma list "who" (ALL = every group).
        ''' </summary>
        Private Shared Function JobList(ByVal kind As Integer, ByVal who As String, ByVal fromDate As String, ByVal toDate As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String, ByVal top As Long, ByVal isCount As Boolean) As DataSet
            Dim ids As Integer() = Array.FindAll(If(eventIDs, New Integer() {}), Function(i) i <> 0)
            Dim objWho As Object = who
            Dim sql As String = " FROM jobinfo j LEFT JOIN users u ON u.serialno = j.userserialno LEFT JOIN eventmessages e ON e.eventid = j.eventid" &
                " WHERE j.starttime BETWEEN @p0 AND @p1 AND j.eventid = ANY(@p2)"
            If kind = 1 Then
                sql &= " AND j.userserialno = @p3"
            ElseIf kind = 2 Then
                sql &= " AND u.approverserialno = @p3"
            Else
                objWho = Split(who, ",")
                If Array.IndexOf(CType(objWho, String()), "ALL") < 0 Then sql &= " AND u.groupcode = ANY(@p3)"
            End If
            If searchWords <> "" Then sql &= " AND (strpos(j.documentname, @p4) > 0 OR strpos(j.username, @p4) > 0)"
            If isCount Then Return Query(sessionID, "SELECT count(*)" & sql, fromDate, toDate, ids, objWho, searchWords)
            Dim intCol As Integer = AscW(sortBy) - AscW("1"c)
            If intCol < 0 Or intCol > 6 Then intCol = 2
            Dim strDir As String = If(sortAD = "D"c, " DESC", " ASC")
            sql = "SELECT j.jobid AS ""JobID"", COALESCE(e.message, j.eventid::text) AS ""Status"", j.starttime AS ""StartTime"", j.username AS ""UserName""," &
                " j.documentname AS ""DocumentName"", j.pages AS ""Pages"", j.pagescurrent AS ""PagesCurrent""" & sql &
                " ORDER BY " & strJobSortColumns(intCol) & strDir & ", j.jobid" & strDir & " LIMIT @p5::bigint"
            Return Query(sessionID, sql, fromDate, toDate, ids, objWho, searchWords, If(top > 0, CType(top, Object), Nothing))
        End Function

        Private Shared Function JobCount(ByVal kind As Integer, ByVal who As String, ByVal fromDate As String, ByVal toDate As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Long
            Return CLng(JobList(kind, who, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID, 0, True).Tables(0).Rows(0)(0))
        End Function

        ''' <summary>Sends the job rows to the browser as a CSV download and completes the request; False when there is no row.</summary>
        Private Shared Function JobCSV(ByVal withHeadings As Boolean, ByVal fileName As String, ByVal kind As Integer, ByVal who As String, ByVal fromDate As String, ByVal toDate As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Boolean
            Dim dt As DataTable = JobList(kind, who, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID, 0, False).Tables(0)
            If dt.Rows.Count = 0 Then Return False
            Dim sb As New System.Text.StringBuilder
            If withHeadings Then sb.Append(JobHeadings).Append(vbCrLf)
            For Each dr As DataRow In dt.Rows
                Dim fields As New List(Of String)
                For Each item As Object In dr.ItemArray
                    fields.Add("""" & Convert.ToString(item).Replace("""", """""") & """")
                Next
                sb.Append(String.Join(",", fields)).Append(vbCrLf)
            Next
            Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
            response.Clear()
            response.ContentType = "text/csv"
            response.AddHeader("Content-Disposition", "attachment; filename=" & fileName)
            response.Write(sb.ToString())
            ' No End(): its ThreadAbortException would reach the caller's Catch (ERROR07, trace exception). The page
            ' rendered after this is suppressed, so the file holds the rows only.
            response.Flush()
            response.SuppressContent = True
            System.Web.HttpContext.Current.ApplicationInstance.CompleteRequest()
            Return True
        End Function

        Public Function GetJobInfoBySerialNo_New(ByVal fromDate As String, ByVal toDate As String, ByVal serialNo As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String, ByVal top As Long) As DataSet
            Return JobList(1, serialNo, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID, top, False)
        End Function

        Public Function CountJobInfoBySerialNo(ByVal fromDate As String, ByVal toDate As String, ByVal serialNo As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Long
            Return JobCount(1, serialNo, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID)
        End Function

        Public Function GetJobInfoBySerialNoForCSV_New(ByVal withHeadings As Boolean, ByVal fileName As String, ByVal fromDate As String, ByVal toDate As String, ByVal serialNo As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Boolean
            Return JobCSV(withHeadings, fileName, 1, serialNo, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID)
        End Function

        Public Function GetJobInfoByAppSerialNo_New(ByVal fromDate As String, ByVal toDate As String, ByVal serialNo As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String, ByVal top As Long) As DataSet
            Return JobList(2, serialNo, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID, top, False)
        End Function

        Public Function CountJobInfoByAppSerialNo(ByVal fromDate As String, ByVal toDate As String, ByVal serialNo As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Long
            Return JobCount(2, serialNo, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID)
        End Function

        Public Function GetJobInfoByAppSerialNoForCSV_New(ByVal withHeadings As Boolean, ByVal fileName As String, ByVal fromDate As String, ByVal toDate As String, ByVal serialNo As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Boolean
            Return JobCSV(withHeadings, fileName, 2, serialNo, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID)
        End Function

        Public Function GetJobInfoByAdmin_New(ByVal fromDate As String, ByVal toDate As String, ByVal groupCodes As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String, ByVal top As Long) As DataSet
            Return JobList(3, groupCodes, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID, top, False)
        End Function

        Public Function CountJobInfoByAdmin(ByVal fromDate As String, ByVal toDate As String, ByVal groupCodes As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Long
            Return JobCount(3, groupCodes, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID)
        End Function

        Public Function GetJobInfoByAdminForCSV_New(ByVal withHeadings As Boolean, ByVal fileName As String, ByVal fromDate As String, ByVal toDate As String, ByVal groupCodes As String, ByVal eventIDs As Integer(), ByVal sortBy As Char, ByVal sortAD As Char, ByVal searchWords As String, ByVal sessionID As String) As Boolean
            Return JobCSV(withHeadings, fileName, 3, groupCodes, fromDate, toDate, eventIDs, sortBy, sortAD, searchWords, sessionID)
        End Function

        ''' <summary>Users whose approver is serialNo, sorted by group (1), user name (2) or approver name (3) first, then by the other two.</summary>
        Public Function AppGetUserInfoSort(ByVal serialNo As String, ByVal sortBy As String, ByVal sortAD1 As String, ByVal sortAD2 As String, ByVal sortAD3 As String, ByVal sessionID As String) As DataSet
            Dim cols As String() = {"""GroupCode""", """UserName""", """ApproverName"""}
            Dim dirs As String() = {sortAD1, sortAD2, sortAD3}
            Dim intFirst As Integer = If(sortBy = "2", 1, If(sortBy = "3", 2, 0))
            Dim order As New List(Of String)
            For Each i As Integer In New Integer() {intFirst, 0, 1, 2}
                Dim strCol As String = cols(i) & If(dirs(i) = "D", " DESC", " ASC")
                If Not order.Contains(strCol) Then order.Add(strCol)
            Next
            Return Query(sessionID, "SELECT u.groupcode AS ""GroupCode"", u.username AS ""UserName"", u.role AS ""Role""," &
                " COALESCE(a.username, '') AS ""ApproverName"", u.serialno AS ""SerialNo""" &
                " FROM users u LEFT JOIN users a ON a.serialno = u.approverserialno WHERE u.approverserialno = @p0" &
                " ORDER BY " & String.Join(", ", order), serialNo)
        End Function

        ''' <summary>Printers sorted by name (1), printable (2) or limitation (3), 'D' = descending.</summary>
        Public Function GetPrintersWithOrder(ByVal sortBy As Integer, ByVal sortDirection As Char, ByVal sessionID As String) As DataSet
            Dim strCol As String = If(sortBy = 2, "printable", If(sortBy = 3, "limitation", "printername"))
            Dim strDir As String = If(sortDirection = "D"c, " DESC", " ASC")
            Return Query(sessionID, "SELECT printername AS ""PrinterName"", printable AS ""Printable"", limitation AS ""Limitation"" FROM printers ORDER BY " &
                strCol & strDir & ", printername" & strDir)
        End Function
    End Class
End Namespace
