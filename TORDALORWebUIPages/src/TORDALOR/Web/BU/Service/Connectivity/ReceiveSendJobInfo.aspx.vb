Imports TORDALOR.Web.UI.Pages
Imports System.Xml
Imports System.IO
Imports System.Threading
Imports TORDALOR.Web.Components.DataAccess
Imports TORDALOR.Web.Components.BU
Imports TORDALOR.Web.Components.BU.Common
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Imports TORDALOR.Web.Components.BU.EventLogManagement
Imports TORDALOR.Web.Components.BU.JobManagement
Imports TORDALOR.Web.Components.BU.LimitationOfPrintingManagement
Imports TORDALOR.Web.Components.BU.PrinterManagement
Imports TORDALOR.Web.Components.BU.RegistryKeyManagement
Imports TORDALOR.Web.Components.BU.SysSetting
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports TORDALOR.Web.Components.BU.UserManagement


Namespace Global.TORDALOR.Web.BU.Service.Connectivity
    ''' <summary>
    ''' Page that receives print-job records posted as XML by a print client, decides for each job
    ''' whether it is stored and counted, and writes an XML reply. Steps pass results to later steps
    ''' through instance fields. ReadXMLReader parses each job and CheckUserOfJobInfo sets
    ''' strUserSerialNo. JobInfoProcess then sends the job to one of three modes, which set
    ''' intPrintableStatus and insert the job. Finally ResponseUpdateJob builds the reply from
    ''' whatever those fields hold after the last job.
    ''' </summary>
    Public Class ReceiveSendJobInfo
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' ID read back after the most recent successful insert. It stays 0 when no job in this
        ''' request was inserted, and ResponseJobInformation reports it as the single JobID.
        ''' </summary>
        Private intJobID As Integer
        ''' <summary>
        ''' Serial number of the user of the job being processed, set by CheckUserOfJobInfo. For
        ''' users not found it holds strUnknownUserName itself. Later methods look up the user
        ''' record by this value, so CheckUserOfJobInfo must run before them.
        ''' </summary>
        Private strUserSerialNo As String = ""
        ''' <summary>
        ''' Set by ReadOneJobInfo from LCJobID. One field serves every job in the request, so the
        ''' reply uses the value left by the last parsed job.
        ''' </summary>
        Private blnLocalLog As Boolean = False

        'userlimitationinfo
        Private intPagesCount As Integer = 0
        ''' <summary>
        ''' Filled by ResponseUserInformation from the freshly read user record just before it is
        ''' written to the reply.
        ''' </summary>
        Private intPagesPrinted As Integer = 0
        ''' <summary>
        ''' Name from the last UserName element as received, after apostrophe doubling and byte
        ''' cutting. CheckUserOfJobInfo changes only the job's own UserName, so the reply echoes the
        ''' client's name even for jobs moved to the unknown user.
        ''' </summary>
        Private strUserName As String = ""


        ''' <summary>
        ''' True when the client reported "limitation mode". It is False for "logging mode", and
        ''' also for any other text, because it then keeps its default.
        ''' </summary>
        Private blnLOPClientValue As Boolean
        ''' <summary>
        ''' Result code sent back as PrintableCode. Codes set in this class: 0 stored, 1 client and
        ''' server modes differ, 2 printer not found, 3 printer not printable, 4 unknown user
        ''' refused, 5 over the page limit. Nothing resets 1, so once set every job in the request
        ''' is skipped.
        ''' </summary>
        Private intPrintableStatus As Integer = 0


        'private printer information
        Private blnPrinterExistence As Boolean
        ''' <summary>
        ''' The printer fields are filled by CheckPrinter, which only the SpecialMode path calls. On
        ''' other paths they stay False, and ResponsePrinterSettings writes them as they are.
        ''' </summary>
        Private blnPrinterPrintable As Boolean
        Private blnPrinterLimitation As Boolean

        ''' <summary>
        ''' Both flags are read from the limitation config file when the page instance is created,
        ''' once per request. Their combination picks the processing mode in JobInfoProcess and the
        ''' reply layout in ResponseUpdateJob.
        ''' </summary>
        Private blnLOP As Boolean = ReadLimitationConfigFile.LOPKeyValue
        Private blnLUP As Boolean = ReadLimitationConfigFile.LUPKeyValue

        ''' <summary>
        ''' Read in Page_Load. When it equals 3 the request body is not parsed, and the reply
        ''' carries only the RunMode element.
        ''' </summary>
        Private intRunMode As Integer

        ''' <summary>
        ''' Page limit computed as PagesLimitDefault plus PagesLimitAdded. CheckOverLimitation and
        ''' ResponseUserInformation each recompute it from the user record.
        ''' </summary>
        Private intPagesMAX As Integer

        ''' <summary>
        ''' Set only on the LUP branch of CheckOverLimitation when the printer enforces limits. When
        ''' True, SpecialMode stores the job without moving the user's counters.
        ''' </summary>
        Private blnNoLimitation As Boolean = False

        '22.12.2006
        Private strUnknownUserName As String = Resources.Resource.UnknownUserName
        ''' <summary>
        ''' Taken from the current system settings in Page_Load. LimitationMode and SpecialMode are
        ''' reachable only when it is True.
        ''' </summary>
        Private LimitationEnabled As Boolean

        ''' <summary>
        ''' Shared lock object, one per application domain. Counter updates and job inserts from
        ''' concurrent requests therefore run one at a time.
        ''' </summary>
        Public Shared objSynchUpdtJbDB2 As New Object

        ''' <summary>
        ''' Holds the TryEnter result; when False the guarded work is skipped and the status keeps
        ''' its earlier value. With TimeOutSyn at -1, Monitor.TryEnter waits without a time limit,
        ''' so it returns only once the lock is held.
        ''' </summary>
        Private blnEnteredOK As Boolean
        Private TimeOutSyn As Integer = -1

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

#End Region

        ''' <summary>
        ''' Request entry point, doing its work only when the request is not a postback. It opens a
        ''' database connection keyed by the session ID, then reads the system setting and run mode.
        ''' Unless the run mode is 3 it parses and processes the posted jobs, and then it writes the
        ''' reply. Exceptions are only recorded in the trace.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim objTraceOperator As New TraceOperator

            If Not Page.IsPostBack Then
                Try   '22.19.2006
                    ' Interval measurement code

                    Dim objSysSettingInfo As New SysSettingInfo
                    Dim objSPSDB2Provider As New SPSDB2Provider
                    ' The connection is registered under the session ID, and every operator call
                    ' below passes the same ID to use it.
                    objSPSDB2Provider.GetConnection(Session.SessionID.ToString)

                    objTraceOperator.AddStartDateTime(Now)
                    objTraceOperator.AddMethodName("ReceiveSendJobInfo - Page_Load()")
                    objTraceOperator.InException = False

                    objSysSettingInfo = SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
                    ' Run mode comes from LimitationOfPrintingKeys under the key name held in the
                    ' resources, and is echoed in every reply.
                    intRunMode = LimitationOfPrintingKeys.ReadKey(Resources.Resource.RunModeKeyName)


                    LimitationEnabled = objSysSettingInfo.LimitationEnabled


                    ' With run mode 3 nothing is parsed, so intPrintableStatus stays 0 and
                    ' ResponseUpdateJob writes only the RunMode part.
                    If intRunMode <> 3 Then
                        Dim objXMLReader As XmlReader
                        objXMLReader = ConnectivityMethods.ReceiveXMLFromClient(Request)
                        ReadXMLReader(objXMLReader)
                    End If

                    ' The reply is built only after every job is processed, so it reflects the
                    ' field values left by the last job.
                    ResponseUpdateJob()

                    objSPSDB2Provider.ClearConnection(Session.SessionID.ToString)
                Catch ex As Exception

                    ' An exception before or inside ResponseUpdateJob ends here with only a trace
                    ' entry. No reply body is written unless ResponseUpdateJob had already written
                    ' one.
                    objTraceOperator.InException = True
                    objTraceOperator.AddVariable("Exception message:", ex.Message)

                End Try
                ' Interval measurement code
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()
            End If
        End Sub

        ''' <summary>
        ''' Walks the posted document forward once. A RunMode element triggers the client mode
        ''' check. UpdateJob/JobList/JobInfo elements are parsed one job at a time: each job is
        ''' resolved to a user, logged and processed before the next is read. The mode check can
        ''' only block jobs that come after RunMode in the document.
        ''' </summary>
        Public Sub ReadXMLReader(ByVal objXMLReader As XmlReader)
            Dim objJobInfo As New JobInfo
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.InException = False
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - ReadXMLReader()")
                objTraceOperator.AddStartDateTime(Now)

                ' The first Read positions the reader on the first node of the document, so the
                ' loop below starts from real content.
                objXMLReader.Read()


                While Not objXMLReader.EOF
                    ' Read steps into RunMode onto its first child. ReadISecSettings acts only
                    ' when that child is the Client element.
                    If objXMLReader.Name = "RunMode" And objXMLReader.IsStartElement Then
                        objXMLReader.Read()
                        ReadISecSettings(objXMLReader)
                    End If

                    ' This test looks at the current node after the RunMode branch may already
                    ' have moved it. The Else at the end advances one node for anything else, so
                    ' the outer loop always makes progress.
                    If objXMLReader.Name = "UpdateJob" And objXMLReader.IsStartElement Then
                        objXMLReader.Read()

                        If objXMLReader.Name = "JobList" And objXMLReader.IsStartElement Then
                            objXMLReader.Read()

                            ' Loops until the JobList end tag or the end of input. Nodes other
                            ' than a JobInfo start tag are stepped over one at a time.
                            While ((objXMLReader.Name <> "JobList") Or (objXMLReader.IsStartElement)) And (Not objXMLReader.EOF)
                                If (objXMLReader.Name = "JobInfo") And (objXMLReader.IsStartElement) Then

                                    objJobInfo = New JobInfo
                                    ' Steps inside the JobInfo start tag so ReadOneJobInfo starts
                                    ' on the first field element.
                                    objXMLReader.Read()

                                    If Not (objXMLReader.EOF) Then
                                        ' ReadOneJobInfo returns with the reader on the JobInfo
                                        ' end tag, or Nothing when a field fails to convert. For
                                        ' Nothing, CheckUserOfJobInfo also returns Nothing and the
                                        ' log call below throws. The outer Catch then ends the
                                        ' loop, leaving earlier jobs processed and later ones
                                        ' unread.
                                        objJobInfo = ReadOneJobInfo(objXMLReader)

                                        ' Must run before JobInfoProcess: it sets strUserSerialNo
                                        ' and may move the job to the unknown user.
                                        objJobInfo = CheckUserOfJobInfo(objJobInfo)

                                        EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5205, 1, "IP Address: " & objJobInfo.IPAddress & ". Username: " & objJobInfo.UserName & ". Document name: " & objJobInfo.DocumentName, "Page_Load()", EventLogEntryType.Information, 5205)


                                        JobInfoProcess(objJobInfo)

                                        ' Steps past the JobInfo end tag so the JobList loop sees
                                        ' the next job.
                                        objXMLReader.Read()
                                    End If
                                Else
                                    If Not objXMLReader.EOF Then
                                        objXMLReader.Read()
                                    End If
                                End If
                            End While
                        Else
                            If Not objXMLReader.EOF Then
                                objXMLReader.Read()
                            End If
                        End If
                    Else
                        objXMLReader.Read()
                    End If
                End While

                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()

            Catch exp As Exception
                ' The warning carries the IP address of the job last assigned, or an empty text if
                ' none. Jobs already processed stay stored.
                EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5101, 1, "JobInfo. IPAddress: " & If(objJobInfo Is Nothing, "", objJobInfo.IPAddress), "ReadXMLReader()", EventLogEntryType.Warning, 5101)
                objTraceOperator.InException = True
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()
            End Try
        End Sub

        ''' <summary>
        ''' Chooses how one job is handled. Status 1 skips it. A non-zero LCJobID, LOP off, or
        ''' limitation disabled all lead to LoggingMode. With LOP on and limitation enabled, LUP
        ''' picks SpecialMode when on and LimitationMode when off. Example: LOP True, LUP False,
        ''' enabled, LCJobID 0 gives LimitationMode.
        ''' </summary>
        Public Sub JobInfoProcess(ByVal objJobInfo As JobInfo)
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - JobInfoProcess()")
                objTraceOperator.InException = False

                ' Status 1 is set only by ReadISecSettings and is never cleared, so a mode
                ' mismatch blocks every job in the request.
                If intPrintableStatus <> 1 Then
                    If (objJobInfo.LCJobID <> 0) Then
                        LoggingMode(objJobInfo)
                    Else
                        If blnLOP = False Then
                            LoggingMode(objJobInfo)
                        Else
                            If LimitationEnabled Then
                                If (blnLOP And Not blnLUP) Then
                                    LimitationMode(objJobInfo)
                                End If

                                If (blnLOP And blnLUP) Then
                                    SpecialMode(objJobInfo)
                                End If
                            Else
                                LoggingMode(objJobInfo)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
            End Try

            objTraceOperator.AddEndDateTime(Now)
            objTraceOperator.ExportMethodInfo()
        End Sub

        ''' <summary>
        ''' Checks run in order: the printer (status 2 or 3, set inside CheckPrinter), then unknown
        ''' user (4), then the page limit (5). Only when all pass is the status 0 and the job
        ''' stored. CheckPrinter must come first because the LUP branch of CheckOverLimitation reads
        ''' blnPrinterLimitation, which CheckPrinter sets.
        ''' </summary>
        Public Sub SpecialMode(ByVal objJobInfo As JobInfo)
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - SpecialMode()")
                objTraceOperator.InException = False


                If CheckPrinter(objJobInfo) Then
                    If objJobInfo.UserName = strUnknownUserName Then
                        intPrintableStatus = 4
                    Else
                        If CheckOverLimitation(objJobInfo) Then
                            intPrintableStatus = 5
                        Else

                            intPrintableStatus = 0
                            blnEnteredOK = Monitor.TryEnter(objSynchUpdtJbDB2, TimeOutSyn)
                            If (blnEnteredOK) Then
                                Try
                                    ' Counters move only when the printer enforces limits and the
                                    ' user is not flagged NoLimitation. The job row is inserted in
                                    ' either case.
                                    If blnPrinterLimitation And Not blnNoLimitation Then
                                        UpdateUsersTable(objJobInfo)
                                    End If
                                    InsertJobInfo(objJobInfo)
                                    ' Adds this job's pages to the running total kept for the
                                    ' request.
                                    intPagesCount = intPagesCount + objJobInfo.Pages
                                Catch ex As Exception
                                Finally
                                    ' An exception in the update or insert is swallowed by the
                                    ' empty Catch. Finally still releases the lock, and the status
                                    ' already set to 0 stays as it is.
                                    Monitor.Exit(objSynchUpdtJbDB2)
                                End Try
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
            End Try

            objTraceOperator.AddEndDateTime(Now)
            objTraceOperator.ExportMethodInfo()
        End Sub

        ''' <summary>
        ''' The whole check runs under the shared lock. An unknown user gets 4 and a job over the
        ''' limit gets 5. Otherwise the status becomes 0, counters are raised and the job inserted.
        ''' Monitor is reentrant, so the inner TryEnter succeeds on the same thread, and the inner
        ''' and outer Finally blocks each call Exit once to balance the two entries.
        ''' </summary>
        Public Sub LimitationMode(ByVal objJobInfo As JobInfo)
            Dim objTraceOperator As New TraceOperator

            objTraceOperator.AddStartDateTime(Now)
            objTraceOperator.AddMethodName("ReceiveSendJobInfo - LimitationMode()")
            objTraceOperator.InException = False

            blnEnteredOK = Monitor.TryEnter(objSynchUpdtJbDB2, TimeOutSyn)
            If (blnEnteredOK) Then
                Try
                    ' An unknown user is refused before the page limit is looked at, so
                    ' CheckOverLimitation never runs for the unknown user's record here.
                    If objJobInfo.UserName = strUnknownUserName Then
                        intPrintableStatus = 4
                    Else
                        If CheckOverLimitation(objJobInfo) Then
                            intPrintableStatus = 5
                        Else
                            blnEnteredOK = Monitor.TryEnter(objSynchUpdtJbDB2, TimeOutSyn)
                            If (blnEnteredOK) Then
                                Try
                                    intPrintableStatus = 0

                                    UpdateUsersTable(objJobInfo)

                                    InsertJobInfo(objJobInfo)
                                    intPagesCount = intPagesCount + objJobInfo.Pages
                                Catch ex As Exception
                                Finally
                                    Monitor.Exit(objSynchUpdtJbDB2)
                                End Try
                            End If
                        End If
                    End If
                Catch ex As Exception
                    objTraceOperator.InException = True
                    objTraceOperator.AddVariable("Exception message:", ex.Message)
                Finally
                    Monitor.Exit(objSynchUpdtJbDB2)
                End Try
            End If

            objTraceOperator.AddEndDateTime(Now)
            objTraceOperator.ExportMethodInfo()
        End Sub

        ''' <summary>
        ''' Stores the job and raises counters unless the user is unknown while LOP is on and
        ''' limitation is disabled, which gives status 4. Local-log jobs also come here, so with
        ''' limitation enabled they are stored even for unknown users. Example: LOP False with an
        ''' unknown user gives status 0 and a job stored under the unknown user's serial.
        ''' </summary>
        Public Sub LoggingMode(ByVal objJobInfo As JobInfo)
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - LoggingMode()")
                objTraceOperator.InException = False


                If objJobInfo.UserName = strUnknownUserName Then
                    If (blnLOP And Not LimitationEnabled) Then
                        intPrintableStatus = 4
                    Else
                        intPrintableStatus = 0

                    End If
                Else
                    intPrintableStatus = 0

                End If

                If intPrintableStatus = 0 Then

                    blnEnteredOK = Monitor.TryEnter(objSynchUpdtJbDB2, TimeOutSyn)
                    If (blnEnteredOK) Then
                        Try
                            ' UpdateUsersTable always raises PagesCurrent, and raises PagesPrinted
                            ' only when LOP is on and limitation is enabled.
                            UpdateUsersTable(objJobInfo)

                            InsertJobInfo(objJobInfo)
                            intPagesCount = intPagesCount + objJobInfo.Pages
                        Catch ex As Exception

                        Finally
                            Monitor.Exit(objSynchUpdtJbDB2)
                        End Try
                    End If
                End If

            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
            End Try

            objTraceOperator.AddEndDateTime(Now)
            objTraceOperator.ExportMethodInfo()
        End Sub

        ''' <summary>
        ''' Reads the user by strUserSerialNo and reports over-limit when pages already printed plus
        ''' this job's pages exceed the maximum. It sets status 5 itself as well. The LUP branch
        ''' applies the limit only when the printer enforces limits, and records the NoLimitation
        ''' flag. On an exception the function falls through and returns the default False, meaning
        ''' not over.
        ''' </summary>
        Public Function CheckOverLimitation(ByVal objJobInfo As JobInfo) As Boolean
            Dim objTraceOperator As New TraceOperator
            Try

                Dim objPrinterInfo As New PrinterInfo


                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - CheckOverLimitation()")
                objTraceOperator.InException = False

                Dim objUserInfo As UserInfo = UserOperator.GetUserInfoBySerialNo(strUserSerialNo, Session.SessionID.ToString)
                Dim intPagesLimitPrinted As Integer = objUserInfo.PagesLimitPrinted
                intPagesMAX = objUserInfo.PagesLimitDefault + objUserInfo.PagesLimitAdded

                If Not blnLUP Then

                    ' NoLimitation is compared as the text "1". Any other value, empty included,
                    ' applies the limit.
                    If objUserInfo.NoLimitation = "1" Then
                        Return False
                    Else
                        ' Example: default 100 plus added 20 gives a maximum of 120. With 115
                        ' printed, a 10-page job reaches 125 and is refused; a 5-page job reaches
                        ' 120, which is not greater, and passes.
                        If (intPagesLimitPrinted + objJobInfo.Pages) > intPagesMAX Then

                            intPrintableStatus = 5
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    If blnPrinterLimitation Then
                        If objUserInfo.NoLimitation = "1" Then
                            blnNoLimitation = True
                            Return False
                        Else
                            blnNoLimitation = False
                            If (intPagesLimitPrinted + objJobInfo.Pages) > intPagesMAX Then

                                intPrintableStatus = 5
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Else
                        Return False
                    End If
                End If

            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
            End Try

            objTraceOperator.AddEndDateTime(Now)
            objTraceOperator.ExportMethodInfo()
        End Function

        ''' <summary>
        ''' Looks up the printer named in the job. A missing printer sets status 2 and returns
        ''' False. A printer that is not printable sets 3 and returns False. Otherwise it returns
        ''' True. It also fills the three printer fields that ResponsePrinterSettings writes. On an
        ''' exception it returns the default False without setting a status.
        ''' </summary>
        Public Function CheckPrinter(ByVal objJobInfo As JobInfo) As Boolean
            Try
                Dim objPrinterInfo As New PrinterInfo
                If (PrinterOperator.CheckPrinterExist(objJobInfo.PrinterName, Session.SessionID)) Then
                    objPrinterInfo = PrinterOperator.GetPrinterSettings(objJobInfo.PrinterName, Session.SessionID)
                    blnPrinterExistence = True
                    blnPrinterPrintable = objPrinterInfo.Printable
                    blnPrinterLimitation = objPrinterInfo.Limitation

                    If objPrinterInfo.Printable = False Then
                        intPrintableStatus = 3
                        Return False
                    Else
                        Return True
                    End If
                Else
                    blnPrinterExistence = False
                    intPrintableStatus = 2
                    Return False
                End If

            Catch exp As Exception

            End Try
        End Function

        ''' <summary>
        ''' Resolves the job's user name to a serial number. When no user or no serial is found, the
        ''' job is moved to the unknown user: the client's name goes to Description, and UserName
        ''' and the serial both become the unknown-user text. The unknown-user record is created if
        ''' it does not exist yet. The same, changed job object is returned, or Nothing on an
        ''' exception.
        ''' </summary>
        Public Function CheckUserOfJobInfo(ByVal objJobInfo As JobInfo) As JobInfo
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - CheckUserOfJobInfo()")
                objTraceOperator.InException = False

                Dim objUserInfo As UserInfo = UserOperator.GetUserInfoByUserName(objJobInfo.UserName, Session.SessionID.ToString)
                If Not (objUserInfo Is Nothing) Then
                    strUserSerialNo = objUserInfo.SerialNo
                Else
                    strUserSerialNo = ""
                End If

                If strUserSerialNo Is Nothing OrElse strUserSerialNo.Length = 0 Then

                    'User doesn't exist

                    strUserSerialNo = strUnknownUserName
                    EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5102, 1, "IP Address: " & objJobInfo.IPAddress & ". User Name: " & objJobInfo.UserName, "ReadXMLReader()", EventLogEntryType.Warning, 5102)


                    ' Description keeps the client's name, which UpdateUsersTable logs as the
                    ' changer for unknown-user jobs.
                    objJobInfo.Description = objJobInfo.UserName
                    objJobInfo.UserName = strUnknownUserName
                    objUserInfo = UserOperator.GetUserInfoBySerialNo(strUnknownUserName, Session.SessionID.ToString)
                    ' The record is created only when the lookup by the unknown serial finds none,
                    ' so all unknown jobs share one record.
                    If (objUserInfo Is Nothing OrElse (objUserInfo.SerialNo.Length = 0)) Then
                        UserOperator.CreateUnknownUser(Session.SessionID.ToString)
                    End If

                End If

                ' Putting the serial on the job keeps UpdateUsersTable's lookup by
                ' objJobInfo.UserSerialNo in step with the strUserSerialNo field.
                objJobInfo.UserSerialNo = strUserSerialNo

                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()

                Return objJobInfo

            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()

                Return Nothing
            End Try
        End Function

        ' 22.12.2006
        Public Function UpdateUsersTable(ByVal objJobInfo As JobInfo) As JobInfo
            ' Adds the job's pages to the user's PagesCurrent, and also to PagesPrinted when LOP
            ' is on and limitation is enabled. Each update writes an event entry with old and new
            ' values computed from the record read before the update, e.g. old 40 plus 3 pages
            ' logs new 43. Known users are named as changer; unknown-user jobs use Description.
            ' Returns the job unchanged, or Nothing on an exception.
            Dim objTraceOperator As New TraceOperator
            Try
                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - UpdateUsersTable()")
                objTraceOperator.InException = False

                ' The record is read before the updates so the old values can be logged; the
                ' updates themselves go through UserOperator.
                Dim objUserInfo As UserInfo = UserOperator.GetUserInfoBySerialNo(objJobInfo.UserSerialNo, Session.SessionID.ToString)
                Dim intPagesCurrent As Integer = objUserInfo.PagesCurrent
                If UserOperator.UpdateUserPagesCurrent(objJobInfo.UserSerialNo, objJobInfo.Pages, Session.SessionID.ToString) Then
                    Dim intnew_PagesCurrent As Integer = intPagesCurrent + objJobInfo.Pages
                    If objJobInfo.UserName <> strUnknownUserName Then

                        Dim strUserName As String = objUserInfo.UserName
                        'Item name. Old value. New value. User Name

                        EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5208, 1, "Item name: PagesCurrent. Old PagesCurrent value: " & intPagesCurrent & ". New PagesCurrent: " & intnew_PagesCurrent & ". Changer: " & strUserName, "UpdateUsersTable()", EventLogEntryType.Information, 5208)

                    ElseIf objJobInfo.UserName = strUnknownUserName Then

                        EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5208, 1, "Item name: PagesCurrent. Old value: " & intPagesCurrent & ". New value: " & intnew_PagesCurrent & ". Changer: " & objJobInfo.Description, "UpdateUsersTable()", EventLogEntryType.Information, 5208)

                    End If

                End If


                If blnLOP And LimitationEnabled Then
                    Dim intPagesPrinted As Integer = objUserInfo.PagesLimitPrinted
                    ' PagesPrinted is keyed by the strUserSerialNo field, while PagesCurrent is
                    ' keyed by objJobInfo.UserSerialNo; CheckUserOfJobInfo sets both to the same
                    ' value.
                    If UserOperator.UpdateUserPagesPrinted(strUserSerialNo, objJobInfo.Pages, Session.SessionID.ToString) Then
                        Dim intnew_PagesPrinted As Integer = intPagesPrinted + objJobInfo.Pages
                        If objJobInfo.UserName <> strUnknownUserName Then

                            Dim strUserName As String = objUserInfo.UserName
                            'Item name. Old value. New value. User Name

                            EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5208, 1, "Item name: PagesPrinted. Old PagesCurrent value: " & intPagesPrinted & ". New PagesCurrent: " & intnew_PagesPrinted & ". Changer: " & strUserName, "UpdateUsersTable()", EventLogEntryType.Information, 5208)

                        ElseIf objJobInfo.UserName = strUnknownUserName Then

                            EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5208, 1, "Item name: PagesPrinted. Old value: " & intPagesPrinted & ". New value: " & intnew_PagesPrinted & ". Changer: " & objJobInfo.Description, "UpdateUsersTable()", EventLogEntryType.Information, 5208)

                        End If

                    End If

                    objUserInfo = UserOperator.GetUserInfoBySerialNo(strUserSerialNo, Session.SessionID.ToString)
                End If

                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()
                Return objJobInfo

            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()
                Return Nothing

            End Try

        End Function

        ''' <summary>
        ''' Fills snapshot fields on the job, inserts it, then reads its new ID back into intJobID.
        ''' The fields are the user's PagesCurrent, the approver name for known users, LocalLog and
        ''' the serial. In the modes that update counters this runs after UpdateUsersTable, so a
        ''' stored PagesCurrent of 40 plus 3 pages shows 43.
        ''' </summary>
        Public Sub InsertJobInfo(ByVal objJobInfo As JobInfo)
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.AddStartDateTime(Now)
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - InsertJobInfo()")
                objTraceOperator.InException = False

                Dim objUserInfo As UserInfo = UserOperator.GetUserInfoBySerialNo(strUserSerialNo, Session.SessionID.ToString)
                objJobInfo.PagesCurrent = objUserInfo.PagesCurrent

                If objJobInfo.UserName <> strUnknownUserName Then

                    ' The approver is found through the user's ApproverSerialNo. Unknown-user jobs
                    ' get no approver name.
                    objJobInfo.ApproverName = UserOperator.GetUserInfoBySerialNo(objUserInfo.ApproverSerialNo, Session.SessionID.ToString).UserName
                End If
                ' LocalLog is '1' for jobs carrying a non-zero LCJobID and '0' otherwise. This
                ' also covers jobs whose LCJobID element was empty, which ReadOneJobInfo leaves
                ' unset.
                If objJobInfo.LCJobID = 0 Then
                    objJobInfo.LocalLog = "0"c
                ElseIf objJobInfo.LCJobID <> 0 Then
                    objJobInfo.LocalLog = "1"c

                End If

                objJobInfo.UserSerialNo = strUserSerialNo


                ' When the insert fails a warning is logged and intJobID keeps its previous value:
                ' 0, or the ID of an earlier job in this request.
                If Not (JobOperator.InsertJobInfo(objJobInfo, Session.SessionID.ToString)) Then
                    EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5101, 1, "IPAddress: " & objJobInfo.IPAddress, "ReadXMLReader()", EventLogEntryType.Warning, 5101)
                Else
                    ' The inserted row is located by user serial, IP address and the converted
                    ' StartTime, all as stored.
                    intJobID = JobOperator.GetJobInfoByUserSerialNoAndStartTime(strUserSerialNo, objJobInfo.IPAddress, objJobInfo.StartTime, Session.SessionID.ToString).JobID
                    EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5212, 1, "Jobinfo is inserted with JobID: " & intJobID, "InsertJobInfo()", EventLogEntryType.Information, 5212)

                End If

            Catch ex As Exception
                objTraceOperator.InException = True
                objTraceOperator.AddVariable("Exception message:", ex.Message)
            End Try

            objTraceOperator.AddEndDateTime(Now)
            objTraceOperator.ExportMethodInfo()
        End Sub


        ''' <summary>
        ''' Compares the mode the client reports with the server's LOP flag and sets status 1 when
        ''' they differ. Example: the client sends "Limitation Mode", giving True, while the
        ''' server's LOP is False, so the status becomes 1. The reader must sit on the Client
        ''' element; ReadElementString consumes it.
        ''' </summary>
        Public Sub ReadISecSettings(ByVal objXMLReader As XmlReader)
            Try
                'PARSER coding

                If objXMLReader.Name = "Client" And objXMLReader.IsStartElement Then
                    Dim strResult As String
                    strResult = objXMLReader.ReadElementString("Client")
                    ' ToLower makes the comparison case-insensitive. Any other text leaves
                    ' blnLOPClientValue unchanged.
                    If strResult.ToLower = "logging mode" Then
                        blnLOPClientValue = False
                    ElseIf strResult.ToLower = "limitation mode" Then
                        blnLOPClientValue = True
                    End If

                    If blnLOPClientValue <> blnLOP Then
                        intPrintableStatus = 1 'Versions are mismatched
                    End If


                End If

            Catch exp As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Reads field elements until the JobInfo end tag. ReadElementString consumes an element
        ''' and leaves the reader on the next node, so one pass can read several fields in the order
        ''' of the checks below. Text fields have apostrophes doubled and are then cut to a byte
        ''' limit. Numbers use CInt with defaults for empty text; any failed conversion returns
        ''' Nothing for the whole job.
        ''' </summary>
        Public Function ReadOneJobInfo(ByVal objXMLReader As XmlReader) As JobInfo
            Try


                Dim objJobInfo As New JobInfo
                Dim objCommon As New TORDALOR.Web.Components.BU.Common.Common
                Dim objFormatDateTime As New TORDALOR.Web.Components.BU.Common.FormatDateTime()
                Dim strValue As String
                Dim strName As String = ""

                ' The loop ends only on an end tag named jobinfo, compared in any letter case.
                While (objXMLReader.Name.ToLower <> "jobinfo") Or (objXMLReader.IsStartElement)

                    If objXMLReader.IsStartElement Then
                        ' strName remembers the element the pass started on, for the skip check at
                        ' the bottom of the loop.
                        strName = objXMLReader.Name


                        If objXMLReader.Name = "LCJobID" Then
                            strValue = objXMLReader.ReadElementString("LCJobID")
                            If strValue <> "" Then

                                ' Non-numeric text makes CInt throw, and the whole job comes back
                                ' as Nothing.
                                objJobInfo.LCJobID = CInt(strValue)

                                If objJobInfo.LCJobID <> 0 Then
                                    ' blnLocalLog is a class field, so it carries this job's value
                                    ' into ResponseJobInformation.
                                    blnLocalLog = True
                                    objJobInfo.LocalLog = "1"c
                                ElseIf objJobInfo.LCJobID = 0 Then
                                    blnLocalLog = False
                                    objJobInfo.LocalLog = "0"c
                                End If
                            Else
                                ' Empty LCJobID gives 0 and leaves LocalLog unset; InsertJobInfo
                                ' fills it later.
                                objJobInfo.LCJobID = 0
                            End If
                        End If

                        If objXMLReader.Name = "PbPJobID" Then
                            strValue = objXMLReader.ReadElementString("PbPJobID")
                            If strValue <> "" Then
                                objJobInfo.PbPJobID = CInt(strValue)
                            Else
                                ' Empty PbPJobID gives -1, unlike the other numeric fields below.
                                objJobInfo.PbPJobID = -1
                            End If
                        End If


                        If objXMLReader.Name = "UserName" Then
                            objJobInfo.UserName = objXMLReader.ReadElementString("UserName")


                            '' If user name has ' then replace to " ' ' "
                            If objJobInfo.UserName <> "" Then
                                ' Example: "O'Neil" becomes "O''Neil", 7 characters, and the
                                ' 256-byte cut is then applied to the doubled text.
                                objJobInfo.UserName = Replace(objJobInfo.UserName, "'", "''")
                            End If
                            objJobInfo.UserName = objCommon.CutStringLimitBytes(objJobInfo.UserName, 256)

                            ' Also copied to the strUserName field, which the reply echoes.
                            strUserName = objJobInfo.UserName
                        End If

                        If objXMLReader.Name = "ComputerName" Then
                            objJobInfo.ComputerName = objXMLReader.ReadElementString("ComputerName")

                            If objJobInfo.ComputerName <> "" Then
                                objJobInfo.ComputerName = Replace(objJobInfo.ComputerName, "'", "''")
                            End If
                            objJobInfo.ComputerName = objCommon.CutStringLimitBytes(objJobInfo.ComputerName, 32)
                        End If

                        If objXMLReader.Name = "IPAddress" Then
                            objJobInfo.IPAddress = objXMLReader.ReadElementString("IPAddress")

                            If objJobInfo.IPAddress <> "" Then
                                objJobInfo.IPAddress = Replace(objJobInfo.IPAddress, "'", "''")
                            End If
                            objJobInfo.IPAddress = objCommon.CutStringLimitBytes(objJobInfo.IPAddress, 40)
                        End If

                        If objXMLReader.Name = "Hostname" Then
                            objJobInfo.Hostname = objXMLReader.ReadElementString("Hostname")

                            If objJobInfo.Hostname <> "" Then
                                objJobInfo.Hostname = Replace(objJobInfo.Hostname, "'", "''")
                            End If
                            objJobInfo.Hostname = objCommon.CutStringLimitBytes(objJobInfo.Hostname, 64)
                        End If

                        If objXMLReader.Name = "MACAddress" Then
                            objJobInfo.MACAddress = objXMLReader.ReadElementString("MACAddress")
                            If objJobInfo.MACAddress <> "" Then
                                objJobInfo.MACAddress = Replace(objJobInfo.MACAddress, "'", "''")
                            End If
                            objJobInfo.MACAddress = objCommon.CutStringLimitBytes(objJobInfo.MACAddress, 20)
                        End If

                        If objXMLReader.Name = "StartTime" Then
                            ' The converted StartTime is later one of the keys used to find the
                            ' inserted job's ID.
                            objJobInfo.StartTime = objFormatDateTime.ConvertStr(objXMLReader.ReadElementString("StartTime"))
                        End If

                        If objXMLReader.Name = "EventTime" Then
                            ' The client's EventTime is consumed and dropped; the server's current
                            ' time is stored instead.
                            objXMLReader.ReadElementString("EventTime")
                            objJobInfo.EventTime = objFormatDateTime.ConvertStr(Now.ToString)
                        End If

                        If objXMLReader.Name = "EndTime" Then
                            objJobInfo.EndTime = objFormatDateTime.ConvertStr(objXMLReader.ReadElementString("EndTime"))
                        End If

                        If objXMLReader.Name = "DocumentName" Then
                            objJobInfo.DocumentName = objXMLReader.ReadElementString("DocumentName")

                            If objJobInfo.DocumentName <> "" Then
                                objJobInfo.DocumentName = Replace(objJobInfo.DocumentName, "'", "''")
                            End If
                            objJobInfo.DocumentName = objCommon.CutStringLimitBytes(objJobInfo.DocumentName, 128)
                        End If

                        If objXMLReader.Name = "Pages" Then
                            strValue = objXMLReader.ReadElementString("Pages")

                            If strValue <> "" Then
                                ' Pages feeds the limit check and both counters; empty text counts
                                ' as 0.
                                objJobInfo.Pages = CInt(strValue)
                            Else
                                objJobInfo.Pages = 0
                            End If
                        End If

                        If objXMLReader.Name = "PaperName" Then
                            objJobInfo.PaperName = objXMLReader.ReadElementString("PaperName")

                            If objJobInfo.PaperName <> "" Then
                                objJobInfo.PaperName = Replace(objJobInfo.PaperName, "'", "''")
                            End If
                            objJobInfo.PaperName = objCommon.CutStringLimitBytes(objJobInfo.PaperName, 32)
                        End If

                        If objXMLReader.Name = "PaperSize" Then
                            ' PaperSize is only cut to 32 bytes; apostrophes are kept as received.
                            objJobInfo.PaperSize = objXMLReader.ReadElementString("PaperSize")

                            objJobInfo.PaperSize = objCommon.CutStringLimitBytes(objJobInfo.PaperSize, 32)
                        End If

                        If objXMLReader.Name = "Color" Then
                            ' CChar keeps the first character of the element text, e.g. "1" gives
                            ' '1' and "Yes" gives 'Y'.
                            objJobInfo.Color = CChar(objXMLReader.ReadElementString("Color"))
                        End If

                        If objXMLReader.Name = "Duplex" Then
                            objJobInfo.Duplex = CChar(objXMLReader.ReadElementString("Duplex"))
                        End If

                        If objXMLReader.Name = "Copies" Then
                            strValue = objXMLReader.ReadElementString("Copies")

                            If strValue <> "" Then
                                objJobInfo.Copies = CInt(strValue)
                            Else
                                ' Empty Copies defaults to 1.
                                objJobInfo.Copies = 1
                            End If
                        End If

                        If objXMLReader.Name = "PrinterName" Then
                            objJobInfo.PrinterName = objXMLReader.ReadElementString("PrinterName")


                            If objJobInfo.PrinterName <> "" Then
                                objJobInfo.PrinterName = Replace(objJobInfo.PrinterName, "'", "''")
                            End If
                            objJobInfo.PrinterName = objCommon.CutStringLimitBytes(objJobInfo.PrinterName, 64)
                        End If

                        If objXMLReader.Name = "PortName" Then
                            objJobInfo.PortName = objXMLReader.ReadElementString("PortName")

                            If objJobInfo.PortName <> "" Then
                                objJobInfo.PortName = Replace(objJobInfo.PortName, "'", "''")
                            End If
                            objJobInfo.PortName = objCommon.CutStringLimitBytes(objJobInfo.PortName, 64)
                        End If

                        If objXMLReader.Name = "Application" Then
                            objJobInfo.Application = objXMLReader.ReadElementString("Application")

                            If objJobInfo.Application <> "" Then
                                objJobInfo.Application = Replace(objJobInfo.Application, "'", "''")
                            End If
                            objJobInfo.Application = objCommon.CutStringLimitBytes(objJobInfo.Application, 32)
                        End If

                        If objXMLReader.Name = "OS" Then
                            objJobInfo.OS = objXMLReader.ReadElementString("OS")

                            If objJobInfo.OS <> "" Then
                                objJobInfo.OS = Replace(objJobInfo.OS, "'", "''")
                            End If
                            objJobInfo.OS = objCommon.CutStringLimitBytes(objJobInfo.OS, 80)
                        End If

                        If objXMLReader.Name = "Header" Then
                            objJobInfo.Header = CChar(objXMLReader.ReadElementString("Header"))
                        End If

                        If objXMLReader.Name = "Footer" Then
                            objJobInfo.Footer = CChar(objXMLReader.ReadElementString("Footer"))
                        End If


                        If objXMLReader.Name = "Watermark" Then
                            objJobInfo.WaterMark = CChar(objXMLReader.ReadElementString("Watermark"))
                        End If

                        If objXMLReader.Name = "DHI" Then
                            objJobInfo.DHI = CChar(objXMLReader.ReadElementString("DHI"))
                        End If

                        If objXMLReader.Name = "EventID" Then
                            ' EventID has no empty-text default, so empty or non-numeric text
                            ' makes CInt throw and the job comes back as Nothing.
                            objJobInfo.EventID = CInt(objXMLReader.ReadElementString("EventID"))
                        End If

                        If objXMLReader.Name = "SoftwareVersion" Then
                            objJobInfo.SoftwareVersion = objXMLReader.ReadElementString("SoftwareVersion")
                        End If

                        If objXMLReader.Name = "SettingVersion" Then
                            ' Version strings are stored as received, without apostrophe doubling
                            ' or byte cutting.
                            objJobInfo.SettingVersion = objXMLReader.ReadElementString("SettingVersion")
                        End If
                    End If

                    ' An element no check above has read (an unlisted field) is skipped whole; a field
                    ' that comes before its check's turn is read on the next pass.
                    If objXMLReader.IsStartElement AndAlso objXMLReader.Name = strName Then
                        objXMLReader.Skip()
                    End If
                End While


                Return objJobInfo

            Catch exp As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds the reply in a StringWriter. The layout is Reply, RunMode/Server, then
        ''' PrintableCode, then LimitationEnabled when LOP is on, then sections chosen by status and
        ''' mode flags. The text goes to Response only after the writer closes, so an exception
        ''' while building sends no body.
        ''' </summary>
        Public Sub ResponseUpdateJob()
            Dim objTraceOperator As New TraceOperator


            Try

                Dim sw As New StringWriter()
                Dim settings As New XmlWriterSettings

                objTraceOperator.InException = False
                objTraceOperator.AddMethodName("ReceiveSendJobInfo - ResponseUpdateJob()")
                objTraceOperator.AddStartDateTime(Now)

                settings.Encoding = System.Text.Encoding.UTF8
                settings.Indent = True

                Using xmlWriter As XmlWriter = XmlWriter.Create(sw, settings)

                    'XML Header code
                    xmlWriter.WriteProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8""")
                    xmlWriter.WriteStartElement("Reply")


                    'Run Mode
                    xmlWriter.WriteStartElement("RunMode")
                    xmlWriter.WriteStartElement("Server")
                    xmlWriter.WriteValue(intRunMode)
                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndElement()

                    objTraceOperator.AddVariable("intRunMode", intRunMode)

                    ' With run mode 3 the reply holds only RunMode.
                    If intRunMode <> 3 Then
                        xmlWriter.WriteStartElement("PrintableCode")
                        xmlWriter.WriteValue(intPrintableStatus)
                        xmlWriter.WriteEndElement()
                        objTraceOperator.AddVariable("intPrintableStatus", intPrintableStatus)

                        ' Logging layout: only status 0 adds user and job sections; every other
                        ' code, 1 included, sends PrintableCode alone.
                        If blnLOP = False Then
                            If intPrintableStatus = 1 Then
                                '? возможно надо будет сделать как и для lop
                            End If
                            If intPrintableStatus = 0 Then
                                ResponseUserInformation(xmlWriter)
                                ResponseJobInformation(xmlWriter)
                            End If
                            objTraceOperator.AddVariable("Mode", "Logging mode")

                        Else
                            ' LimitationEnabled is written whenever LOP is on. The branches below
                            ' depend on LOP and LUP only, so with limitation disabled the reply
                            ' still follows the limitation layout, even though the job went
                            ' through LoggingMode.
                            xmlWriter.WriteStartElement("LimitationEnabled")
                            xmlWriter.WriteValue(LimitationEnabled)
                            xmlWriter.WriteEndElement()
                            ' LOP without LUP: codes 4 and 5 add user information, and 0 adds user
                            ' and job. Codes 2 and 3 add nothing here.
                            If (blnLOP And Not blnLUP) Then
                                If intPrintableStatus = 1 Then
                                    '? возможно надо будет сделать как и для lop
                                End If
                                If intPrintableStatus = 4 Then
                                    ResponseUserInformation(xmlWriter)
                                End If
                                If intPrintableStatus = 5 Then
                                    ResponseUserInformation(xmlWriter)
                                End If
                                If intPrintableStatus = 0 Then
                                    ResponseUserInformation(xmlWriter)
                                    ResponseJobInformation(xmlWriter)
                                End If
                                objTraceOperator.AddVariable("Mode", "Limitation mode")
                            End If

                            ' LOP with LUP: codes 2 and 3 add printer settings, 4 and 5 add
                            ' printer and user, and 0 adds printer, user and job.
                            If (blnLOP And blnLUP) Then
                                If intPrintableStatus = 1 Then
                                    '? возможно надо будет сделать как и для lop
                                End If
                                If intPrintableStatus = 2 Then
                                    ResponsePrinterSettings(xmlWriter)
                                End If
                                If intPrintableStatus = 3 Then
                                    ResponsePrinterSettings(xmlWriter)
                                End If
                                If intPrintableStatus = 4 Then
                                    ResponsePrinterSettings(xmlWriter)
                                    ResponseUserInformation(xmlWriter)
                                End If
                                If intPrintableStatus = 5 Then
                                    ResponsePrinterSettings(xmlWriter)
                                    ResponseUserInformation(xmlWriter)
                                End If
                                If intPrintableStatus = 0 Then

                                    ResponsePrinterSettings(xmlWriter)
                                    ResponseUserInformation(xmlWriter)
                                    ResponseJobInformation(xmlWriter)

                                End If
                                objTraceOperator.AddVariable("Mode", "Special mode")
                            End If
                        End If
                    End If

                    objTraceOperator.AddVariable("strUserSerialNo", strUserSerialNo)
                    objTraceOperator.AddVariable("strUserName", strUserName)
                    objTraceOperator.AddVariable("intJobID", intJobID)

                    xmlWriter.WriteEndElement()
                    xmlWriter.Flush()
                    xmlWriter.Close()

                    objTraceOperator.AddEndDateTime(Now)
                    objTraceOperator.ExportMethodInfo()

                    ' The encoding is set on the Response before the built text is written.
                    Response.ContentEncoding = System.Text.Encoding.UTF8
                    Response.Write(sw.ToString)

                End Using

            Catch exp As Exception

                objTraceOperator.AddVariable("Error Message", exp.Message)
                objTraceOperator.InException = True
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()
            End Try

        End Sub

        ''' <summary>
        ''' Writes the printer flags left by the last CheckPrinter. When that printer was missing,
        ''' Printable and Limitation keep earlier values, False if no printer was found in this
        ''' request.
        ''' </summary>
        Public Sub ResponsePrinterSettings(ByVal xmlWriter As XmlWriter)
            Try
                xmlWriter.WriteStartElement("PrinterSettings")

                xmlWriter.WriteStartElement("Existence")
                xmlWriter.WriteValue(blnPrinterExistence)
                xmlWriter.WriteEndElement()

                xmlWriter.WriteStartElement("Printable")
                xmlWriter.WriteValue(blnPrinterPrintable)
                xmlWriter.WriteEndElement()

                xmlWriter.WriteStartElement("Limitation")
                xmlWriter.WriteValue(blnPrinterLimitation)
                xmlWriter.WriteEndElement()

                xmlWriter.WriteEndElement()
            Catch exp As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Rereads the user record by strUserSerialNo, so the counters include updates made in this
        ''' request. The serial is written as "Unknown" for the unknown user. Example:
        ''' PagesLimitDefault 100 plus PagesLimitAdded 20 gives a PagesMax of 120.
        ''' </summary>
        Public Sub ResponseUserInformation(ByVal xmlWriter As XmlWriter)
            Dim objTraceOperator As New TraceOperator

            Try
                objTraceOperator.InException = False
                objTraceOperator.AddMethodName("ResponseUserInformation()")
                objTraceOperator.AddStartDateTime(Now)

                ' Implemented the method without getting all users. Method Name is GetUserInfoBySerialNo
                Dim objUserInfo As UserInfo = UserOperator.GetUserInfoBySerialNo(strUserSerialNo, Session.SessionID.ToString)

                Dim intPagesCurrent As Integer = objUserInfo.PagesCurrent
                intPagesPrinted = objUserInfo.PagesLimitPrinted
                intPagesMAX = objUserInfo.PagesLimitDefault + objUserInfo.PagesLimitAdded

                xmlWriter.WriteStartElement("UserInfo")
                xmlWriter.WriteStartElement("SerialNo")

                If strUserSerialNo = strUnknownUserName Then
                    xmlWriter.WriteValue("Unknown")
                Else
                    xmlWriter.WriteValue(strUserSerialNo)
                End If
                xmlWriter.WriteEndElement()
                objTraceOperator.AddVariable("strUserSerialNo", strUserSerialNo)

                ' LimitationPeriod is written only when LOP is on and limitation is enabled.
                If (blnLOP And LimitationEnabled) Then
                    Dim strLimitationPeriod As String = LimitationOfPrintingOperator.GetLimitationPeriod(Session.SessionID)

                    xmlWriter.WriteStartElement("LimitationPeriod")
                    xmlWriter.WriteValue(strLimitationPeriod)
                    xmlWriter.WriteEndElement()

                    objTraceOperator.AddVariable("strLimitationPeriod", strLimitationPeriod)

                End If

                xmlWriter.WriteStartElement("PagesCurrent")
                xmlWriter.WriteValue(intPagesCurrent)
                xmlWriter.WriteEndElement()

                ' PagesPrinted and PagesMax go out only for known users with LOP on and limitation
                ' enabled.
                If strUserSerialNo <> strUnknownUserName Then
                    If blnLOP And LimitationEnabled Then
                        'True - Mode LOP. False - PbP Mode
                        xmlWriter.WriteStartElement("PagesPrinted")
                        xmlWriter.WriteValue(intPagesPrinted)
                        xmlWriter.WriteEndElement()

                        xmlWriter.WriteStartElement("PagesMax")
                        xmlWriter.WriteValue(intPagesMAX)
                        xmlWriter.WriteEndElement()

                    End If
                End If


                ' The client's name from strUserName is written, even when the job was moved to
                ' the unknown user.
                xmlWriter.WriteStartElement("UserName")
                xmlWriter.WriteValue(strUserName)
                xmlWriter.WriteEndElement()
                objTraceOperator.AddVariable("strUserName", strUserName)

                xmlWriter.WriteEndElement()
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()

            Catch exp As Exception
                objTraceOperator.AddVariable("Error Message", exp.Message)
                objTraceOperator.InException = True
                objTraceOperator.AddEndDateTime(Now)
                objTraceOperator.ExportMethodInfo()
            End Try

        End Sub

        ''' <summary>
        ''' Writes one JobInfo holding intJobID, and only when the last parsed job was not a
        ''' local-log job. With several jobs only the last inserted ID is reported, and it is 0 when
        ''' nothing was inserted.
        ''' </summary>
        Public Sub ResponseJobInformation(ByVal xmlWriter As XmlWriter)
            Try
                If blnLocalLog = False Then
                    xmlWriter.WriteStartElement("UpdateJob")
                    xmlWriter.WriteStartElement("JobList")

                    xmlWriter.WriteStartElement("JobInfo")
                    xmlWriter.WriteStartElement("JobID")
                    xmlWriter.WriteValue(intJobID)
                    xmlWriter.WriteEndElement()


                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndElement()
                End If
            Catch exp As Exception

            End Try
        End Sub

    End Class
End Namespace
