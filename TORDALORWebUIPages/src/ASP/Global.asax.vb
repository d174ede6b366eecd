' Runs the web application's lifecycle. At start-up it loads the configuration and reports missing
' keys. It then picks a run mode from the install-type registry key and the limitation files, and
' writes that mode back to the registry. It also opens a database connection under the shared name
' SESSIONTHREAD and reads the system settings. When limitation is on in both the config file and
' the database, it starts a background thread that resets the printing limits on a schedule. Each
' session opens a connection keyed by its SessionID and marks its status, and Session_End undoes
' both.
Imports TORDALOR.Web.UI.Pages
Imports System.Web
Imports System.Web.SessionState
Imports System.Diagnostics
Imports System.Threading
Imports TORDALOR.Web
Imports TORDALOR.Web.Components
Imports System.Web.HttpContext
Imports System.Web.Hosting.HostingEnvironment
Imports System.Drawing.Printing
Imports System.Web.Profile

Namespace Global.ASP
Public Class global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' This name is the connection key for start-up and the reset thread. It keeps their connection
    ''' apart from the per-session connections, which are keyed by SessionID.
    ''' </summary>
    Public Shared SESSIONTHREAD As String = "SessionThread"
    ''' <summary>
    ''' This is the reset thread's sleep length in milliseconds. Each pass sets it, either from the
    ''' stored reset interval or, after an error, to the time left until the next whole minute.
    ''' </summary>
    Public Shared dblTimeSleep As Double
    Dim intInstallType As Integer
    Dim intRunMode As Integer
    Dim intLimitationEnabled As Integer
    Public Shared threadObj As System.Threading.Thread

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        Try
            'Read Config file
            Components.BU.ConfigFileManagement.ReadConfigFile.ReadKeyValues(ApplicationPhysicalPath)

            'Checking Event Log Message
            Components.BU.EventLogManagement.EventLogOperator.Initial()
            ' blnKeyStatus and strKeyName share their indexes. When event logging is enabled, each
            ' key flagged False is logged as warning 5103 with its name.
            If (Components.BU.EventLogManagement.EventLogOperator.blnIsEnabled) Then
                Dim i As Integer
                For i = 0 To Components.BU.ConfigFileManagement.ReadConfigFile.blnKeyStatus.Length - 1
                    If (Components.BU.ConfigFileManagement.ReadConfigFile.blnKeyStatus(i) = False) Then
                        Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5103, 1, "Configuration file's name: " & Resources.Resource.ConfigFileName & "Key: " & _
                        Components.BU.ConfigFileManagement.ReadConfigFile.strKeyName(i), "Application_Start()", EventLogEntryType.Warning, 5103)
                    End If
                Next
            End If

            'Record Start application Event, Read configuration file
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5201, 1, "Nothing", "Application_Start()", EventLogEntryType.Information, 5201)

            'Check Trace log
            TraceLog.Initial(ApplicationPhysicalPath)

            'Determine the intallation type of System
            Me.intInstallType = Components.BU.RegistryKeyManagement.LimitationOfPrintingKeys.ReadKey(Resources.Resource.InstallTypeKeyName)
            ' SetRunMode relies on intInstallType, so the registry read above must come first.
            SetRunMode()
            If (Components.BU.RegistryKeyManagement.LimitationOfPrintingKeys.WriteKey(Resources.Resource.RunModeKeyName, Me.intRunMode) = False) Then
            End If

            'Set time to start a new thread
            Dim dbtemp As New DataAccess.SPSDB2Provider
            Dim scTemp As New BU.SysSetting.SysSettingInfo

            'Continue connect to database
            dbtemp.CreateConnection(SESSIONTHREAD)
            scTemp = BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(SESSIONTHREAD)
            Me.intLimitationEnabled = scTemp.LimitationEnabled
            ' A Boolean And an Integer is a bitwise And. For example, True (-1) And 1 gives 1, so
            ' the thread starts, while False (0) And 1 gives 0, so it does not.
            If (Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue And Me.intLimitationEnabled) Then
                threadObj = New System.Threading.Thread(AddressOf ThreadFunc)
                threadObj.Start()
                ' Lowest priority lets the reset passes give way to request threads.
                threadObj.Priority = ThreadPriority.Lowest
            End If

        Catch ex As Exception
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString(), "Application_Start()", EventLogEntryType.Error, 5004)
        End Try

    End Sub

    ''' <summary>
    ''' Install type 1 gives mode 1. Otherwise, if the limitation file exists: LOP False gives mode
    ''' 1, a missing BIN file gives 3, a successful BIN read gives 2, and a failed read gives 3.
    ''' With no limitation file the mode is 1. An exception leaves intRunMode unchanged.
    ''' </summary>
    Sub SetRunMode()
        Try
            If (Me.intInstallType = 1) Then                     'Installation type = Smart Print System
                Me.intRunMode = 1                            'Run Mode of System is TORDALOR                          
            ElseIf (Components.BU.ConfigFileManagement.ReadLimitationConfigFile.CheckLimitationFileExist(ApplicationPhysicalPath)) Then
                Components.BU.ConfigFileManagement.ReadLimitationConfigFile.ReadLimitationKeyValues(ApplicationPhysicalPath)
                If (Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue = False) Then
                    Me.intRunMode = 1                        'TORDALOR
                ElseIf (Not Components.BU.ReadBINfile.ReadLimitationBINfile.CheckFileExist(ApplicationPhysicalPath)) Then
                    Me.intRunMode = 3                        'Error
                ElseIf (Components.BU.ReadBINfile.ReadLimitationBINfile.Read(ApplicationPhysicalPath)) Then
                    Me.intRunMode = 2                        'Trial Mode
                Else
                    Me.intRunMode = 3                        'Error
                End If
            Else
                intRunMode = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub ThreadFunc()
        Try
            ' An exception in a pass is logged and the pass is tried again at the next whole
            ' minute, so a temporary database error does not end the reset thread. Only an
            ' abort (AdminSetENVConfirm) ends it.
            While (1)
                Try
                    ' When the reset time has come, the SysSetting table is reset before the Users
                    ' table, and the two resets are logged in that order.
                    If (BU.LimitationOfPrintingManagement.LimitationOfPrintingOperator.CheckResetTime(SESSIONTHREAD)) Then
                        BU.LimitationOfPrintingManagement.LimitationOfPrintingOperator.LimitationResetSysSetting(SESSIONTHREAD)
                        BU.LimitationOfPrintingManagement.LimitationOfPrintingOperator.LimitationResetUsers(SESSIONTHREAD)
                        'Record event log 
                        BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5208, 1, "Reset Users table", "ThreadFunc()", EventLogEntryType.Information, 5208)
                        BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5209, 1, "Reset SysSetting table", "ThreadFunc()", EventLogEntryType.Information, 5209)
                    End If
                    ' The interval is read again on every pass, so a changed setting applies from
                    ' the next sleep on.
                    dblTimeSleep = BU.LimitationOfPrintingManagement.LimitationOfPrintingOperator.GetResetTimeInterval(SESSIONTHREAD)
                Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                    BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, 1, ex.Message.ToString(), "ThreadFunc()", EventLogEntryType.Error, 5004)
                    dblTimeSleep = CalculateSleepTime()
                End Try
                Thread.Sleep(dblTimeSleep)
            End While
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' This returns the milliseconds left until the next whole minute. At 12:00:45 Second is 45, so
    ''' (60 - 45) * 1000 = 15000. At Second 0 it gives the full 60000.
    ''' </summary>
    Public Shared Function CalculateSleepTime() As Integer
        Dim dtNow As Date
        Dim intSecond, intValue As Integer
        Try
            dtNow = Now()
            intSecond = dtNow.Second
            intValue = (60 - intSecond) * 1000
            Return intValue
        Catch ex As Exception
        End Try
    End Function

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The provider is created here so the connection can be cleared after the stop event
            ' is logged.
            Dim tordalorTemp As New TORDALOR.Web.Components.DataAccess.SPSDB2Provider
            ' The trace log is exported only if it is enabled and was created. blnCreated is
            ' cleared first, so "End Log" is exported at most once.
            If (TraceLog.blnIsEnable And TraceLog.blnCreated) Then
                TraceLog.blnCreated = False
                TraceLog.ExportLogInfo("End Log")
            End If

            'Record Stop application Event
            Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5202, 1, "Nothing", "Application_End()", EventLogEntryType.Information, 5202)

            'close connect when end application
            tordalorTemp.ClearConnection()

        Catch ex As Exception
        End Try
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Each session gets its own connection keyed by its SessionID. Session_End clears it
            ' with the same key.
            Dim tordalorTemp As New TORDALOR.Web.Components.DataAccess.SPSDB2Provider
            'Continue connect when start session
            tordalorTemp.CreateConnection(Me.Session.SessionID.ToString)
            ' A status of 1 marks a live session, and Session_End sets it back to 0.
            Me.Session(Resources.Resource.SessionStatus) = 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This runs without a Try. It logs first, then releases the session's connection, then sets
    ''' the status to 0.
    ''' </summary>
    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        'Record Stop Session Event
        Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5204, 2, "Nothing", "Session_End()", EventLogEntryType.Information, 5204)
        Dim tordalorSessionEnd As New TORDALOR.Web.Components.DataAccess.SPSDB2Provider
        tordalorSessionEnd.ClearConnection(Me.Session.SessionID.ToString)
        'Session_End process
        Me.Session(Resources.Resource.SessionStatus) = 0
    End Sub
End Class
End Namespace
