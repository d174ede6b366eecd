Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Resources
Imports System.Environment
Imports System.Web.Util
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Security.Principal
Imports System.Security.Cryptography
Imports System.Text

'W89 - new page for the TORDALOR.Web.BU.Agent - 16 April 2007. 
Partial Public Class UI_Pages_Connectivity_ReceiveSendQuerySoftware
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Name of the version file and the folder under the application root that holds the update
    ''' folders. GetGlobalKeys copies both from resources, and they must be set before
    ''' ReadMaxVersionFile builds its paths.
    ''' </summary>
    Private strASUVersionFileName As String = ""
    Private strASURelativePath As String = ""
    ''' <summary>
    ''' Holds the version the client sent in its Current element and the version read from the New
    ''' element of the version file. Either stays empty when its source is missing.
    ''' </summary>
    Private strASUCurrent As String = ""
    Private strASUNew As String = ""
    ''' <summary>
    ''' Relative URL of the update folder, made of the relative path, the new version and a trailing
    ''' slash, and sent back to the client as URL.
    ''' </summary>
    Private strASUPath As String = ""
    ''' <summary>
    ''' File names, without their folders, found in the update folder. intFileCount counts the slots
    ''' filled, and ResponseQuerySoftware lists only that many.
    ''' </summary>
    Private strASUFileNames() As String
    Private intFileCount As Integer = 0

    ''' <summary>
    ''' The client address, used only in event log text.
    ''' </summary>
    Private strIPAddress As String     'W128 - 16 May 2007.
    ''' <summary>
    ''' Holds the server mode from the registry and the mode the client declares. Update details are
    ''' prepared and sent only when the two are equal.
    ''' </summary>
    Private intRunMode As Integer
    Private intClientRunMode As Integer


    ''' <summary>
    ''' Reads the registry run mode, parses the client request, looks up the newest version when the
    ''' modes agree, and then writes a reply. In passive monitoring the reply carries only the run
    ''' mode.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then 'to avoid loading the page twice (POST and GET).
            Try
                intRunMode = TORDALOR.Web.Components.BU.RegistryKeyManagement.LimitationOfPrintingKeys.ReadKey(Resources.Resource.RunModeKeyName)
                If intRunMode <> TORDALOR.Web.Components.BU.Common.CommonOperator.RunMode.PassiveMonitoring Then
                    strIPAddress = Request.UserHostAddress().ToString          'W128 - 16 May 2007.
                    ' This must run before ReadMaxVersionFile, which builds its paths from these
                    ' two resource values.
                    GetGlobalKeys()
                    Dim xmlRdr As XmlReader = TORDALOR.Web.Components.BU.Common.ConnectivityMethods.ReceiveXMLFromClient(Request)
                    ReadXMLReader(xmlRdr)
                    If intRunMode = intClientRunMode Then
                        ReadMaxVersionFile()        'W128 - 16 May 2007.
                    End If
                End If
                ' The reply is called outside the mode checks, so the client always gets at least
                ' the server run mode. An exception before this point skips the reply and is only
                ' logged as 5004.
                ResponseQuerySoftware()
            Catch ex As Exception
                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                        Resources.Resource.EventLogMessage5004, _
                        TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, _
                        ex.Message, "Page_Load()", _
                        EventLogEntryType.Error, _
                        5004)
            End Try
        End If
    End Sub

    Public Sub GetGlobalKeys()

        strASUVersionFileName = Resources.Resource.ASUVersionFileName
        strASURelativePath = Resources.Resource.ASURelativePath

    End Sub

    Public Sub ReadXMLReader(ByVal objXMLReader As XmlReader)

        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        Dim strClientType As String = ""     'W128 - 16 May 2007.
        Try
            objTrace.InException = False
            objTrace.AddMethodName("UI_Pages_Connectivity_ReceiveSendQuerySoftware - ReadXMLReader()")
            objTrace.AddStartDateTime(Now)
            ' Scans every node in the request. ReadElementString consumes the element and leaves
            ' the reader on the node after it, and Read then moves one node further. When an
            ' element occurs more than once, the last one read wins.
            Do While Not objXMLReader.EOF
                If objXMLReader.IsStartElement AndAlso objXMLReader.Name = "Client" Then
                    strClientType = objXMLReader.ReadElementString("Client")
                End If
                If objXMLReader.IsStartElement AndAlso objXMLReader.Name = "Current" Then
                    strASUCurrent = objXMLReader.ReadElementString("Current")
                End If
                objXMLReader.Read()
            Loop
            objXMLReader.Close()
            ' A missing or empty Current is only logged as warning 5101 and processing goes on.
            ' Compare then fails to parse the empty string and returns False, so no update is
            ' offered.
            If strASUCurrent = "" Then
                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                        Resources.Resource.EventLogMessage5101, _
                        TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, _
                        "IP Address: " & strIPAddress, "ReadXMLReader()", _
                        EventLogEntryType.Warning, _
                        5101)
            End If
            ' Maps the Client text to 1 for logging or 2 for limitation. Any other text leaves
            ' intClientRunMode at 0, so Page_Load skips the version file and the reply omits
            ' QuerySoftware.
            If strClientType = Resources.Resource.LoggingMode Then                                        'W128 - 16 May 2007.
                intClientRunMode = 1
            ElseIf strClientType = Resources.Resource.LimitationMode Then
                intClientRunMode = 2
            End If
            objTrace.AddVariable("strASUCurrent", strASUCurrent)
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        Catch ex As Exception
            ' A parse failure is logged as warning 5101 and swallowed, so Page_Load still replies
            ' using whatever fields were set before the failure.
            TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                                Resources.Resource.EventLogMessage5101, _
                                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, _
                                "SoftwareInfo. IPAddress: " & strIPAddress, "ReadXMLReader()", _
                                EventLogEntryType.Warning, _
                                5101)
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try
    End Sub 'ReadXMLReader

    ''' <summary>
    ''' Reads the first non-empty New element of the version file and lists the files in the
    ''' matching folder. For example, a relative path of Updates/ and a New of 1.2.0 give the folder
    ''' "application root + Updates/1.2.0" and the URL path Updates/1.2.0/.
    ''' </summary>
    Public Sub ReadMaxVersionFile()

        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator
        ' The parts are joined by plain concatenation with no separator added, so the resource
        ' values must carry their own slashes.
        Dim strASUFullPath As String = System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath & strASURelativePath
        Dim strASUVersionPath As String = strASUFullPath & strASUVersionFileName 'W115 - 27 Apr 2007.

        objTrace.InException = False
        objTrace.AddMethodName("UI_Pages_Connectivity_ReceiveSendQuerySoftware - ReadMaxVersionFile()")
        objTrace.AddStartDateTime(Now)
        ' Slashes become backslashes only in the traced copies; the fields keep their forward
        ' slashes.
        objTrace.AddVariable("strServerPath", Replace(strASUFullPath, "/", "\"))
        objTrace.AddVariable("strMaxVersionPath", Replace(strASUVersionPath, "/", "\"))
        Dim xmlRdr As XmlTextReader = Nothing
        Try
            If IO.File.Exists(strASUVersionPath) Then
                xmlRdr = New XmlTextReader(strASUVersionPath)
                xmlRdr.WhitespaceHandling = WhitespaceHandling.None
                ' With no resolver, the reader does not fetch external resources such as a
                ' referenced DTD.
                xmlRdr.XmlResolver = Nothing
                Do While Not xmlRdr.EOF
                    ' Read is called only on nodes that are not a New start element. After
                    ' ReadElementString the reader has already moved on, so an empty New just lets
                    ' the loop test the next node.
                    If xmlRdr.IsStartElement Then
                        If xmlRdr.Name = "New" Then
                            strASUNew = xmlRdr.ReadElementString("New")
                            If strASUNew.Length <> 0 Then
                                Dim strFolder As String = strASUFullPath & strASUNew
                                strASUPath = strASURelativePath & strASUNew & "/"
                                objTrace.AddVariable("strASUNew", Replace(strASUNew, "/", "\"))
                                objTrace.AddVariable("strDirPath", Replace(strFolder, "/", "\"))
                                objTrace.AddVariable("strASUPath", Replace(strASUPath, "/", "\"))
                                If IO.Directory.Exists(strFolder) Then
                                    If IO.Directory.GetFiles(strFolder).Length > 0 Then
                                        ' The array is sized from the file count, then filled by
                                        ' index. intFileCount rises once for each name stored.
                                        ReDim strASUFileNames(IO.Directory.GetFiles(strFolder).Length - 1)
                                        Dim strFileName As String
                                        For indexFiles As Integer = 0 To IO.Directory.GetFiles(strFolder).Length - 1
                                            strFileName = IO.Path.GetFileName(CStr(IO.Directory.GetFiles(strFolder).GetValue(indexFiles)))
                                            strASUFileNames(indexFiles) = strFileName
                                            intFileCount = intFileCount + 1
                                        Next
                                    End If
                                Else
                                    ' A New version whose folder is missing is logged as error
                                    ' 5003 and the method returns. strASUNew and strASUPath stay
                                    ' set with no file names, so an offered update carries
                                    ' FileList NoFiles.
                                    TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                                        Resources.Resource.EventLogMessage5003, _
                                        TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.FileSystem, _
                                        "Folder Name: " & Replace(strFolder, "/", "\"), "ReadMaxVersionFile()", _
                                        EventLogEntryType.Error, _
                                        5003)                       'W170 - 26 Jun 2007.
                                    xmlRdr.Close()
                                    Exit Sub
                                End If
                                ' Only the first non-empty New counts; any later ones are never
                                ' read.
                                Exit Do
                            End If
                        Else
                            xmlRdr.Read()
                        End If
                    Else
                        xmlRdr.Read()
                    End If
                Loop
                xmlRdr.Close()
            Else
                ' When the version file is missing, this logs error 5003 and strASUNew stays
                ' empty, so the reply says no update is needed.
                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                                    Resources.Resource.EventLogMessage5003, _
                                    TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Configuration, _
                                    "File Name: " & Replace(strASUVersionPath, "/", "\"), "ReadMaxVersionFile()", _
                                    EventLogEntryType.Error, _
                                    5003)                       'W170 - 26 Jun 2007.
            End If
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        Catch ex As Exception
            TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                                Resources.Resource.EventLogMessage5003, _
                                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, _
                                "File Name: " & Replace(strASUVersionPath, "/", "\"), "ReadMaxVersionFile()", _
                                EventLogEntryType.Error, _
                                5003)                       'W170 - 26 Jun 2007.
            ' The reader may still be open if the exception came while scanning.
            If Not xmlRdr Is Nothing Then xmlRdr.Close()
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try
    End Sub 'ReadMaxVersionFile

    ''' <summary>
    ''' Builds the reply XML in memory and writes it to the response in one piece. Reply always
    ''' holds RunMode/Server. QuerySoftware is added only when the server is not in passive
    ''' monitoring and the client mode matches.
    ''' </summary>
    Public Sub ResponseQuerySoftware()

        Dim objTrace As New TORDALOR.Web.Components.BU.TraceManagement.TraceOperator

        Try
            Dim sWriter As New IO.StringWriter
            Dim xmlWSet As New XmlWriterSettings
            objTrace.InException = False
            objTrace.AddMethodName("UI_Pages_Connectivity_ReceiveSendQuerySoftware - ResponseQuerySoftware()")
            objTrace.AddStartDateTime(Now)
            objTrace.AddVariable("strASUNew", Replace(strASUNew, "/", "\"))
            objTrace.AddVariable("strASUPath", Replace(strASUPath, "/", "\"))
            xmlWSet.Encoding = System.Text.Encoding.UTF8
            xmlWSet.Indent = True

            ' Each request that reaches this point is logged as information 5206 with the address
            ' and both versions, even when the versions are empty.
            TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry( _
                        Resources.Resource.EventLogMessage5206, _
                        TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.General, _
                        "IP Address: " & strIPAddress & ". Current Version: " & strASUCurrent & ". New Version: " & strASUNew, _
                        "Page_Load()", _
                        EventLogEntryType.Information, _
                        5206)

            Using xmlWrtr As XmlWriter = XmlWriter.Create(sWriter, xmlWSet)

                xmlWrtr.WriteProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8""")
                xmlWrtr.WriteStartElement("Reply")

                'write the xml that contains the run mode
                xmlWrtr.WriteStartElement("RunMode")
                xmlWrtr.WriteStartElement("Server")
                xmlWrtr.WriteValue(intRunMode)
                xmlWrtr.WriteEndElement()
                xmlWrtr.WriteEndElement()

                If intRunMode <> TORDALOR.Web.Components.BU.Common.CommonOperator.RunMode.PassiveMonitoring And intRunMode = intClientRunMode Then

                    'write the xml that contains asu software information
                    xmlWrtr.WriteStartElement("QuerySoftware")
                    ' NeedsToUpdate is 1 only when New is not empty and Compare finds it strictly
                    ' newer than Current. For example, Current 1.2 against New 1.2.1 gives 1,
                    ' while Current 1.10 against New 1.9 gives 0.
                    If Not Compare(strASUCurrent, strASUNew) Or strASUNew.Length = 0 Then
                        xmlWrtr.WriteStartElement("NeedsToUpdate")
                        xmlWrtr.WriteValue("0")
                        xmlWrtr.WriteEndElement()
                    Else
                        xmlWrtr.WriteStartElement("NeedsToUpdate")
                        xmlWrtr.WriteValue("1")
                        xmlWrtr.WriteEndElement()
                        xmlWrtr.WriteStartElement("Version")
                        xmlWrtr.WriteStartElement("New")
                        xmlWrtr.WriteValue(strASUNew)
                        xmlWrtr.WriteEndElement()
                        xmlWrtr.WriteEndElement()
                        xmlWrtr.WriteStartElement("URL")
                        xmlWrtr.WriteValue(strASUPath)
                        xmlWrtr.WriteEndElement()
                        xmlWrtr.WriteStartElement("FileList")
                        ' NoFiles is written when there are no names to list: the folder was
                        ' missing, empty or never read.
                        If strASUFileNames Is Nothing Or intFileCount = 0 Then
                            xmlWrtr.WriteValue("NoFiles")
                        Else
                            For indexFiles As Integer = 0 To intFileCount - 1
                                If Not (strASUFileNames(indexFiles) Is Nothing) Then
                                    xmlWrtr.WriteStartElement("File")
                                    xmlWrtr.WriteValue(strASUFileNames.GetValue(indexFiles))
                                    xmlWrtr.WriteEndElement()
                                End If
                            Next
                        End If
                        xmlWrtr.WriteEndElement()
                    End If
                    xmlWrtr.WriteEndElement()
                End If

                xmlWrtr.WriteEndElement()
                xmlWrtr.Flush()
                xmlWrtr.Close()
                objTrace.AddEndDateTime(Now)
                objTrace.ExportMethodInfo()
                ' This is written after the writer is closed, so the StringWriter holds the
                ' complete document.
                Response.Write(sWriter.ToString)
            End Using

        Catch ex As Exception                           'W170 - 26 Jun 2007.
            ' A failure while building the reply is only traced, not sent to the event log, and
            ' nothing reaches the response because Response.Write is the last step of the Try.
            objTrace.InException = True
            objTrace.AddEndDateTime(Now)
            objTrace.ExportMethodInfo()
        End Try

    End Sub 'ResponseQuerySoftware

    ''' <summary>
    ''' Returns True only when strASUNew is a higher dotted version than strASUCurrent, comparing
    ''' the parts as unsigned integers from left to right. Slots added by ReDim Preserve are
    ''' Nothing, which Convert.ToUInt32 turns into 0. So 1.2 against 1.2.1 compares 0 with 1 at the
    ''' third part and returns True, while equal versions fall through to False.
    ''' </summary>
    Private Function Compare(ByVal strASUCurrent As String, ByVal strASUNew As String) As Boolean

        Dim retVal As Boolean

        Try
            Dim strCurrentParts(strASUCurrent.Length) As String
            strCurrentParts = strASUCurrent.Split("."c)
            Dim strNewParts(strASUNew.Length) As String
            strNewParts = strASUNew.Split("."c)
            ' A current version with fewer parts is compared with its missing parts as 0.
            If strCurrentParts.Length < strNewParts.Length Then ReDim Preserve strCurrentParts(strNewParts.Length - 1)
            ' The loop runs over the current parts. If Current has more parts than New and all of
            ' New's parts match, indexing past New throws and the result stays False. The same
            ' happens for any part that is empty, negative or not a number.
            For i As Integer = 0 To strCurrentParts.Length - 1
                If Convert.ToUInt32(strCurrentParts(i)) > Convert.ToUInt32(strNewParts(i)) Then
                    retVal = False
                    Exit Try
                ElseIf Convert.ToUInt32(strCurrentParts(i)) < Convert.ToUInt32(strNewParts(i)) Then
                    retVal = True
                    Exit Try

                End If
            Next
            retVal = False
        Catch ex As Exception

        End Try

        Return retVal
    End Function

End Class
