Namespace Global.TORDALOR.Web.Components.BU.EventLogManagement
    Public Enum Category
        ContentPrintRequest = 14
    End Enum

    ''' <summary>
    ''' Writes to the system event log (source "ISecWeb", log "Application") while the EventLog key of
    ''' IBMISSVR.CFG is ON. Under Mono the entries go to files below MONO_EVENTLOG_TYPE=local:&lt;folder&gt;.
    ''' Failures are ignored so the site never breaks because of the log.
    ''' </summary>
    Public Class EventLogOperator
        Public Enum EventLogItemCategory
            General = 1
            Connectivity = 3
            Configuration = 5
            FileSystem = 8
        End Enum

        Private Const SourceName As String = "ISecWeb"
        Private Const LogName As String = "Application"
        Public Shared blnIsEnabled As Boolean
        Private Shared ReadOnly objLock As New Object

        Public Shared Sub Initial()
            blnIsEnabled = ConfigFileManagement.ReadConfigFile.EventLogKeyValue
            If Not blnIsEnabled Then Return
            Try
                If Not System.Diagnostics.EventLog.SourceExists(SourceName) Then
                    System.Diagnostics.EventLog.CreateEventSource(SourceName, LogName)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Sub WriteEntry(ByVal message As String, ByVal category As Integer, ByVal detail As String, ByVal methodName As String, ByVal entryType As EventLogEntryType, ByVal eventID As Integer)
            If Not blnIsEnabled Then Return
            Try
                SyncLock objLock
                    System.Diagnostics.EventLog.WriteEntry(SourceName, message & vbCrLf & "Detail: " & detail & vbCrLf & "Method: " & methodName, entryType, eventID, CShort(category))
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
