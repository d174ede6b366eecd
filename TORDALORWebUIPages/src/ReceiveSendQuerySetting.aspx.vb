' Answers a client's update query: on the first (non-postback) load it reads the server run mode
' from the registry, parses the client's posted XML for its run mode and current version, and,
' when the two modes match and the server mode is not 3, reads the server's max-version XML file
' to find the newest version and its downloadable files. ResponseUUS then builds a Reply document
' carrying the server run mode and, only under the same run-mode condition, a QuerySetting block
' decided by CompareCurrentNew. The methods share state only through the private fields, so
' ReadXMLReader must run before ReadMaxVersionFile and both before ResponseUUS; ASP.NET creates a
' new page instance per request, so every field starts fresh.
Partial Public Class UI_Pages_Connectivity_ReceiveSendQuerySetting
    Inherits System.Web.UI.Page

#Region "GENERAL VARIABLES"
    ''' <summary>
    ''' Relative folder path of the new version ending in a slash, set by ReadMaxVersionFile and
    ''' sent as the reply's URL.
    ''' </summary>
    Private strUUSPath As String
    ''' <summary>
    ''' Indexed like the folder listing it came from, with Nothing in every slot whose file name
    ''' matched neither resource name.
    ''' </summary>
    Private strUUSFileNames() As String
    ''' <summary>
    ''' Newest version read from the max-version file; stays Nothing when that file is not read.
    ''' </summary>
    Private strUUSNew As String
    ''' <summary>
    ''' Version the client reports in its Current element.
    ''' </summary>
    Private strUUSCurrent As String
    Private strUUSVersionFileName As String
    Private strUUSRelativePath As String
    ''' <summary>
    ''' Counts only the matching file names, not the array length, and decides whether FileList
    ''' reads NoFiles.
    ''' </summary>
    Private intFileCount As Integer = 0
    Private strIPAddress As String
    Private strUserName As String

    ''' <summary>
    ''' Server mode from the registry; 3 skips client parsing, file lookup and the QuerySetting
    ''' block.
    ''' </summary>
    Private intRunMode As Integer
    Private intClientRunMode As Integer  'Client's RunMode
#End Region

#Region "PAGE_LOAD"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (Page.IsPostBack) Then
            Try
                ' The registry is read on every request, and mode 3 still reaches ResponseUUS,
                ' which then replies with only the run mode.
                intRunMode = TORDALOR.Web.Components.BU.RegistryKeyManagement.LimitationOfPrintingKeys.ReadKey(Resources.Resource.RunModeKeyName)
                Dim objXMLReader As System.Xml.XmlReader
                'Bug 1162: Don't process if runmode is retired mode
                If intRunMode <> 3 Then
                    ' Captured before parsing so the warning and information entries written later
                    ' can include the caller's address.
                    strIPAddress = Request.UserHostAddress.ToString()
                    GetGlobalValue()
                    objXMLReader = TORDALOR.Web.Components.BU.Common.ConnectivityMethods.ReceiveXMLFromClient(Request)
                    Call ReadXMLReader(objXMLReader)
                    ' intClientRunMode stays 0 when the client's text matched neither known mode,
                    ' so the max-version file is read only when the client reports the same mode
                    ' as the server.
                    If intRunMode = intClientRunMode Then
                        Call ReadMaxVersionFile()
                    End If
                End If
                ' Runs even when the mode is 3 or the modes differ; ResponseUUS tests the same
                ' condition again to leave out QuerySetting.
                Call ResponseUUS()
            Catch ex As Exception
                ' Catches failures the called methods do not handle themselves, such as the
                ' registry read or receiving the client XML; in those cases nothing is written to
                ' the response.
                Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, ex.Message, "Page_Load()", EventLogEntryType.Error, 5004)
            End Try
        End If
    End Sub
#End Region

#Region "GET_GLOBAL_ACCESS_POINT"
    ''' <summary>
    ''' Loads the version file name and the relative folder that ReadMaxVersionFile joins to the
    ''' application's physical path.
    ''' </summary>
    Sub GetGlobalValue()
        strUUSVersionFileName = Resources.Resource.UUSVersionFileName
        strUUSRelativePath = Resources.Resource.UUSRelativePath
    End Sub
#End Region

#Region "READ_XMLREADER"
    ''' <summary>
    ''' Read XmlReader from client
    ''' </summary>
    ''' <param name="objXMlReader"></param>
    ''' <remarks></remarks>
    Sub ReadXMLReader(ByVal objXMlReader As System.Xml.XmlReader)
        'Tracing Information
        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        Dim strRunMode As String = ""

        Try
            objTrace.InException = False
            objTrace.AddMethodName("UI_Pages_Connectivity_ReceiveSendQuerySetting - ReadXMLReader()")
            objTrace.AddStartDateTime(Now)
            ' Scans the whole document and matches elements by name wherever they appear, so a
            ' later Client or Current element overwrites an earlier value.
            While Not (objXMlReader.EOF)
                If objXMlReader.IsStartElement() Then
                    If (objXMlReader.Name = "Client") Then
                        strRunMode = objXMlReader.ReadElementString("Client")
                    End If
                End If

                If objXMlReader.IsStartElement() Then
                    If (objXMlReader.Name = "Current") Then
                        strUUSCurrent = objXMlReader.ReadElementString("Current")
                    End If
                End If

                objXMlReader.Read()
            End While
            objXMlReader.Close()
            objTrace.AddVariable("strUUSCurrent", strUUSCurrent)
            If strUUSCurrent = "" Then
                'EventLog will be written in the event when UUS doesn't has current version
                Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5101, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, "IP Address: " & strIPAddress, "ReadXMLReader()", EventLogEntryType.Warning, 5101)
            End If
            ' The client's text is compared with the two mode names in the resources and mapped to
            ' 1 or 2 so it can be compared with the registry value in Page_Load; any other text
            ' keeps the default 0.
            If strRunMode = Resources.Resource.LoggingMode Then
                intClientRunMode = 1
            ElseIf strRunMode = Resources.Resource.LimitationMode Then
                intClientRunMode = 2
            End If
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()

        Catch ex As Exception
            ' Repeats the normal-path warning so a parse error before Current was read still
            ' records the caller's address.
            If strUUSCurrent = "" Then
                'EventLog will be written in the event when UUS doesn't has current version
                Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5101, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, "SettingInfo. IPAddress: " & strIPAddress, "ReadXMLReader()", EventLogEntryType.Warning, 5101)
            End If
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try
    End Sub
#End Region

#Region "RESPONSE_UUS"
    Sub ResponseUUS()
        'Tracing Information
        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        Try
            ' The reply is built in memory and written only once complete, so an exception midway
            ' sends the client nothing.
            Dim sw As New System.IO.StringWriter()
            Dim settings As New System.Xml.XmlWriterSettings()
            Dim xmlW As Xml.XmlWriter
            objTrace.InException = False
            objTrace.AddMethodName("UI_Pages_Connectivity_ReceiveSendQuerySetting - ResponseUUS()")
            objTrace.AddStartDateTime(Now)

            settings.Encoding = System.Text.Encoding.UTF8
            settings.Indent = True
            ' Logged on every reply, recording the caller's current version and the newest version
            ' found, which is blank when none was read.
            Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5207, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.General, "IP Address: " & strIPAddress & ". Current Version: " & strUUSCurrent & ". New Version: " & strUUSNew, "Page_Load()", EventLogEntryType.Information, 5207)
            objTrace.AddVariable("strUUSNew", strUUSNew)
            objTrace.AddVariable("strUUSPath", strUUSPath)
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()

            xmlW = System.Xml.XmlWriter.Create(sw, settings)
            Using (xmlW)
                ' Start document.
                xmlW.WriteProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8""")

                ' Start reply
                xmlW.WriteStartElement("Reply")

                ' Write RunMode
                xmlW.WriteStartElement("RunMode")
                xmlW.WriteStartElement("Server")
                ' The server's run mode is always sent, and it is all the client gets when the
                ' modes differ or the server mode is 3.
                xmlW.WriteValue(intRunMode)
                xmlW.WriteEndElement()
                xmlW.WriteEndElement()

                'Bug 1162
                'If intRunMode is Retired mode then the UUS will not check for new updates
                If Not intRunMode = 3 And intRunMode = intClientRunMode Then
                    ' Write QuerySetting
                    xmlW.WriteStartElement("QuerySetting")
                    ' CompareCurrentNew returns True only when the file's version is newer than
                    ' the client's; False, including when no new version was read, gives
                    ' NeedsToUpdate 0 with no version, URL or file list.
                    If Not CompareCurrentNew() Then
                        ' Needs to update
                        xmlW.WriteStartElement("NeedsToUpdate")
                        xmlW.WriteValue("0")
                        xmlW.WriteEndElement()
                    Else
                        ' Needs to update
                        xmlW.WriteStartElement("NeedsToUpdate")
                        xmlW.WriteValue("1")
                        xmlW.WriteEndElement()

                        ' Write Version
                        xmlW.WriteStartElement("Version")
                        ' - Write New Version
                        xmlW.WriteStartElement("New")
                        xmlW.WriteValue(strUUSNew)
                        xmlW.WriteEndElement()
                        xmlW.WriteEndElement()

                        ' Write URL
                        xmlW.WriteStartElement("URL")
                        xmlW.WriteValue(strUUSPath)
                        xmlW.WriteEndElement()

                        ' Wirte File List
                        xmlW.WriteStartElement("FileList")
                        ' When no file name matched, ReadMaxVersionFile still leaves the array
                        ' allocated with every slot Nothing, so intFileCount, not the array, decides
                        ' "NoFiles".
                        If strUUSFileNames Is Nothing Or intFileCount = 0 Then
                            xmlW.WriteValue("NoFiles")
                        Else
                            For cnt As Integer = 0 To strUUSFileNames.Length - 1
                                ' Skipping the Nothing slots means only the names that matched a
                                ' resource name become File elements.
                                If Not strUUSFileNames(cnt) Is Nothing Then
                                    xmlW.WriteStartElement("File")
                                    xmlW.WriteValue(strUUSFileNames.GetValue(cnt))
                                    xmlW.WriteEndElement()
                                End If
                            Next
                        End If
                        xmlW.WriteEndElement()
                    End If
                    ' End QuerySetting
                    xmlW.WriteEndElement()
                End If

                ' End Reply
                xmlW.WriteEndElement()
                xmlW.Flush()
                xmlW.Close()
                ' Written after Close so the StringWriter holds the finished document.
                Response.Write(sw.ToString())
            End Using
        Catch ex As Exception
            ' Any failure here, including a suffix CompareCurrentNew cannot convert, occurs before
            ' Response.Write, so the client receives no Reply.
            Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, ex.Message, "ResponseUUS()", EventLogEntryType.Error, 5004)
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try
    End Sub

#End Region

#Region "COMPARE_CURRENT_VERSION_NEW_VERSION"
    ''' <summary>
    ''' Comparing Current & New Version
    ''' </summary>
    ''' <returns> True - Current Version < New Version
    ''' False - Current Version >= New Version</returns>
    ''' <remarks></remarks>
    Function CompareCurrentNew() As Boolean
        ' A version with nothing after its ninth character counts as suffix 0.
        Dim intCurrentSuffix As Integer = 0
        Dim intNewSuffix As Integer = 0

        'Bug 1162(PF1-8824): If strUUSNew is null or empty, return false and do not perform further 
        'processing
        If strUUSNew Is Nothing OrElse strUUSNew.Length = 0 Then
            Return False
        End If

        ' Left takes what there is of the first 8 characters, so a missing or shorter version is
        ' compared as text too, and a missing one is older than any new version.
        Dim strCurrentYear As String = Left(strUUSCurrent, 8)
        Dim strNewYear As String = Left(strUUSNew, 8)
        ' The first eight characters are compared as text, e.g. current "12345678-9" against new
        ' "12345679-1" returns True without looking at suffixes.
        If strCurrentYear < strNewYear Then
            Return True
        ElseIf strCurrentYear = strNewYear Then
            ' Index 8 is skipped as a separator and the rest must convert with CInt or an
            ' exception reaches ResponseUUS; e.g. current "12345678-2" and new "12345678-10" give
            ' suffixes 2 and 10, so the result is True.
            If strUUSCurrent.Length > 9 Then
                intCurrentSuffix = CInt(strUUSCurrent.Substring(9))
            End If
            If strUUSNew.Length > 9 Then
                intNewSuffix = CInt(strUUSNew.Substring(9))
            End If
            ' Equal suffixes return False, so an identical version never triggers an update.
            If intCurrentSuffix < intNewSuffix Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
#End Region

#Region "READ_MAX_VERSION_FILE"
    ''' <summary>
    ''' Reading IBMMaxSoftwareVersion.Xml file
    ''' </summary>
    ''' <remarks></remarks>
    Sub ReadMaxVersionFile()

        'Tracing Information
        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        objTrace.InException = False
        objTrace.AddMethodName("UI_Pages_Connectivity_ReceiveSendQuerySetting - ReadMaxVersionFile()")
        objTrace.AddStartDateTime(Now)

        ' Get server's folder path
        Dim strServerPath As String = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath & strUUSRelativePath
        ' strUUSRelativePath serves both as a folder under the application root and as the URL
        ' prefix, so these plain concatenations need it to end with a separator.
        Dim strMaxVersionPath As String = strServerPath & strUUSVersionFileName
        ' Slashes become backslashes only in the traced copies; the paths used for file access
        ' keep their original form.
        objTrace.AddVariable("strServerPath", Replace(strServerPath, "/", "\"))
        objTrace.AddVariable("strMaxVersionPath", Replace(strMaxVersionPath, "/", "\"))
        Dim objXmlTextReader As System.Xml.XmlTextReader = Nothing
        Try
            If (System.IO.File.Exists(strMaxVersionPath)) Then
                objXmlTextReader = New System.Xml.XmlTextReader(strMaxVersionPath)
                objXmlTextReader.WhitespaceHandling = Xml.WhitespaceHandling.None
                ' With no resolver, external references in the max-version file are not fetched.
                objXmlTextReader.XmlResolver = Nothing

                ' Only the first New element with non-empty text is used; an empty New lets
                ' scanning continue because ReadElementString has already moved the reader past
                ' it.
                While Not objXmlTextReader.EOF
                    If objXmlTextReader.IsStartElement() Then
                        If (objXmlTextReader.Name = "New") Then
                            strUUSNew = objXmlTextReader.ReadElementString("New")
                            If strUUSNew.Length <> 0 Then
                                Dim strDirPath As String = strServerPath & strUUSNew
                                ' Set before the folder is checked, so the URL is still reported
                                ' when the folder turns out to be missing.
                                strUUSPath = strUUSRelativePath & strUUSNew & "/"
                                objTrace.AddVariable("strUUSNew", Replace(strUUSNew, "/", "\"))
                                objTrace.AddVariable("strDirPath", Replace(strDirPath, "/", "\"))
                                objTrace.AddVariable("strUUSPath", Replace(strUUSPath, "/", "\"))

                                If (System.IO.Directory.Exists(strDirPath)) Then
                                    ' An empty folder logs nothing and leaves the array Nothing,
                                    ' so the reply's FileList reads NoFiles.
                                    If System.IO.Directory.GetFiles(strDirPath).Length > 0 Then
                                        ' The array is sized to every file in the folder and
                                        ' filled at each file's own index; e.g. three files where
                                        ' only the second matches give slots Nothing, that name,
                                        ' Nothing and intFileCount 1.
                                        ReDim strUUSFileNames(System.IO.Directory.GetFiles(strDirPath).Length - 1)
                                        For cnt As Integer = 0 To System.IO.Directory.GetFiles(strDirPath).Length - 1
                                            Dim strFileName As String
                                            ' Names are upper-cased before comparison, so they
                                            ' match only resource names stored in upper case.
                                            strFileName = IO.Path.GetFileName(CStr(System.IO.Directory.GetFiles(strDirPath).GetValue(cnt))).ToUpper
                                            If (strFileName = Resources.Resource.UUSFileName Or strFileName = Resources.Resource.WMPFileName) Then
                                                strUUSFileNames(cnt) = strFileName
                                                intFileCount = intFileCount + 1
                                            End If
                                        Next
                                        'EventLog will be written in the event when UUS has Max Version, but don't download(Don't have file)
                                        If intFileCount = 0 Then
                                            ' An existing folder with no matching file is logged,
                                            ' and the early return skips the trace export below.
                                            Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5003, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Configuration, "File Names: " & Resources.Resource.UUSFileName & ", " & Resources.Resource.WMPFileName, "ReadMaxVersionFile()", EventLogEntryType.Error, 5003)
                                            objXmlTextReader.Close()
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    'EventLog will be written in the event when UUS is being lost
                                    Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5003, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.FileSystem, "Folder Name: " & Replace(strDirPath, "/", "\"), "ReadMaxVersionFile()", EventLogEntryType.Error, 5003)
                                End If
                                Exit While
                            End If
                        Else
                            objXmlTextReader.Read()
                        End If
                    Else
                        ' The reader advances here only for non-New nodes, because
                        ' ReadElementString already advances past a New element.
                        objXmlTextReader.Read()
                    End If
                End While
                objXmlTextReader.Close()
            Else
                'EventLog will be written in the event when UUS is being lost
                Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5003, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Configuration, "File Name: " & Replace(strMaxVersionPath, "/", "\"), "ReadMaxVersionFile()", EventLogEntryType.Error, 5003)
            End If

            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()

        Catch ex As Exception
            'EventLog will be written in the event when error in reading MaxVersion File
            Call TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5003, 2, "File Name: " & Replace(strMaxVersionPath, "/", "\"), "ReadMaxVersionFile()", EventLogEntryType.Error, 5003)
            ' The reader may still be open if the exception came from inside the loop; strUUSNew
            ' and strUUSPath keep whatever was set before the failure.
            If Not objXmlTextReader Is Nothing Then objXmlTextReader.Close()
            'Assign exception will be true
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try

    End Sub
#End Region
End Class
