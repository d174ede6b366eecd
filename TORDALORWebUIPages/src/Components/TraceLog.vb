Namespace Global.TORDALOR.Web.Components
    ''' <summary>
    ''' The trace file: plain text at &lt;site root&gt;/Trace/trace.log, written while the TraceLog key of
    ''' IBMISSVR.CFG is ON.
    ''' </summary>
    Public Class TraceLog
        ''' <summary>
        ''' Set by Initial from the config's trace key; TraceOperator reads it with blnCreated to
        ''' decide whether to write at all.
        ''' </summary>
        Public Shared blnIsEnable As Boolean
        ''' <summary>
        ''' True only after the Trace folder exists and the path is set; stays False when Initial is
        ''' skipped or its folder creation throws.
        ''' </summary>
        Public Shared blnCreated As Boolean
        ''' <summary>
        ''' Stays Nothing while tracing is off, which on its own makes ExportLogInfo return without
        ''' writing.
        ''' </summary>
        Private Shared strFilePath As String
        Private Shared ReadOnly objLock As New Object

        ''' <summary>
        ''' Must run before any ExportLogInfo or ExportMethodInfo call, because those depend on the
        ''' flags and path it sets.
        ''' </summary>
        Public Shared Sub Initial(ByVal applicationPath As String)
            blnIsEnable = BU.ConfigFileManagement.ReadConfigFile.TraceKeyValue
            If Not blnIsEnable Then Return
            Try
                Dim strDir As String = System.IO.Path.Combine(applicationPath, "Trace")
                System.IO.Directory.CreateDirectory(strDir)
                strFilePath = System.IO.Path.Combine(strDir, "trace.log")
                blnCreated = True
                ' Must come after strFilePath is assigned, or ExportLogInfo would see Nothing and
                ' drop this first record.
                ExportLogInfo("Start Log")
            Catch ex As Exception
                blnCreated = False
            End Try
        End Sub

        ''' <summary>Appends one time-stamped record; failures are ignored.</summary>
        Public Shared Sub ExportLogInfo(ByVal text As String)
            If Not blnIsEnable OrElse strFilePath Is Nothing Then Return
            Try
                SyncLock objLock
                    ' The lock stops concurrent requests from interleaving appends. UTF-8 without
                    ' a byte order mark keeps each appended chunk from adding a BOM in the middle
                    ' of the file.
                    System.IO.File.AppendAllText(strFilePath, Now.ToString("yyyy/MM/dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & " " & text & Environment.NewLine, New System.Text.UTF8Encoding(False))
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
