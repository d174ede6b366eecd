Imports TORDALOR.Web.UI.Pages
Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Imports System.Resources
Imports System.Web.Util
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports system.Text

Namespace Global.TORDALOR.Web.BU.Service.Connectivity
    'W89 - moved this page to the TORDALOR.Web.BU.Agent web service - 16 April 2007.
    Partial Public Class ReceiveSendQueryUserInfo
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' Holds the registry run mode and the mode the client declares. User details are sent only
        ''' when the two agree and the server is not in passive monitoring; strUserName is whatever
        ''' the client sent.
        ''' </summary>
        Private intRunMode As Integer
        Private intClientMode As Integer
        Private strUserName As String

        'W68 - 15 Mar 2007.
        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' On the first GET, parses the request only outside passive monitoring, then always
            ' replies, so a passive server still returns its run mode. Failures are logged as
            ' 5004.
            If Not Page.IsPostBack Then
                Try
                    intRunMode = TORDALOR.Web.Components.BU.RegistryKeyManagement.LimitationOfPrintingKeys.ReadKey(Resources.Resource.RunModeKeyName)
                    If intRunMode <> TORDALOR.Web.Components.BU.Common.CommonOperator.RunMode.PassiveMonitoring Then
                        Dim xmlRdr As XmlReader = TORDALOR.Web.Components.BU.Common.ConnectivityMethods.ReceiveXMLFromClient(Request)
                        ReadXMLReader(xmlRdr)
                    End If
                    ResponseUserInfo()
                Catch ex As Exception
                    TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, ex.Message, "Page_Load()", EventLogEntryType.Error, 5004)
                End Try
            End If
        End Sub ' Page_Load

        Private Sub ReadXMLReader(ByVal objXMLReader As XmlReader)
            Dim strLoggingMode As String = ""
            Try
                ' Takes Client and UserName from anywhere in the document. After ReadElementString
                ' the reader sits on the next node, so the UserName test then looks at that node,
                ' and a UserName right after Client is read in the same pass.
                Do While Not objXMLReader.EOF
                    If objXMLReader.IsStartElement Then
                        If objXMLReader.Name = "Client" Then
                            strLoggingMode = objXMLReader.ReadElementString("Client")
                        End If
                        If objXMLReader.Name = "UserName" Then
                            strUserName = objXMLReader.ReadElementString("UserName")
                        End If
                    End If
                    objXMLReader.Read()
                Loop
                objXMLReader.Close()
                ' Client text that matches neither mode leaves intClientMode at 0, which keeps
                ' UserInfo out of the reply.
                If strLoggingMode = Resources.Resource.LoggingMode Then
                    intClientMode = 1
                ElseIf strLoggingMode = Resources.Resource.LimitationMode Then
                    intClientMode = 2
                End If
            Catch ex As Exception
                ' Failures are logged as warning 5101 and swallowed, and the reply still goes out
                ' with whatever was read before the failure.
                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5101, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, "UserInfo. IPAddress: " & Request.UserHostAddress, "ReadXMLReader()", EventLogEntryType.Warning, 5101)
            End Try
        End Sub ' ReadXMLReader

        ''' <summary>
        ''' Builds Reply with RunMode/Server and, when the modes agree, the user's page counts. The
        ''' system settings are fetched by session ID on every call, even when the UserInfo section
        ''' is skipped.
        ''' </summary>
        Private Sub ResponseUserInfo()
            Dim bolLimitationEnabled As Boolean
            Dim strLimitPeriod As String
            Try
                Dim sWriter As New IO.StringWriter
                Dim xmlWSet As New XmlWriterSettings
                Dim objSysSetting As New TORDALOR.Web.Components.BU.SysSetting.SysSettingInfo
                objSysSetting = TORDALOR.Web.Components.BU.SysSetting.SysSettingOperator.GetCurrentSysSetting(Session.SessionID)
                Dim strUnknowUserName As String = Resources.Resource.UnknownUserName
                xmlWSet.Encoding = System.Text.Encoding.UTF8
                xmlWSet.Indent = True
                Using xmlWrtr As XmlWriter = XmlWriter.Create(sWriter, xmlWSet)
                    xmlWrtr.WriteProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8""")
                    xmlWrtr.WriteStartElement("Reply")

                    'write the xml that contains the run mode
                    xmlWrtr.WriteStartElement("RunMode")
                    xmlWrtr.WriteStartElement("Server")
                    xmlWrtr.WriteValue(intRunMode)
                    xmlWrtr.WriteEndElement()
                    xmlWrtr.WriteEndElement()

                    If intRunMode <> TORDALOR.Web.Components.BU.Common.CommonOperator.RunMode.PassiveMonitoring And intRunMode = intClientMode Then

                        'write the xml that contains the LimitationEnabled
                        If TORDALOR.Web.Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue Then
                            ' This is set only when the limitation key is on. Otherwise it stays
                            ' False, which later hides PagesPrinted, PagesMax and
                            ' LimitationPeriod.
                            bolLimitationEnabled = (objSysSetting.LimitationEnabled <> 0)
                            xmlWrtr.WriteStartElement("LimitationEnabled")
                            xmlWrtr.WriteValue(bolLimitationEnabled)
                            xmlWrtr.WriteEndElement()
                            'W68 - 14 Mar 2007.
                        End If

                        'write the xml that contains the LimitationPeriod
                        strLimitPeriod = TORDALOR.Web.Components.BU.LimitationOfPrintingManagement.LimitationOfPrintingOperator.GetLimitationPeriod(Session.SessionID)

                        'write the xml that contains the user information
                        'W188 - 02 Jul 2007.
                        Dim objUserInfo As TORDALOR.Web.Components.BU.UserManagement.UserInfo = TORDALOR.Web.Components.BU.UserManagement.UserOperator.GetUserInfoByUserName(strUserName, Session.SessionID.ToString())
                        Dim strSerialNo As String
                        Dim intPagesCurrent As Integer
                        Dim intPagesMax As Integer
                        Dim intPagesPrinted As Integer

                        ' A user with no serial number is treated as not in the list, and VB
                        ' compares Nothing as equal to an empty string. The serial becomes the
                        ' unknown-user resource name and PagesCurrent comes from the record stored
                        ' under that name, while PagesMax and PagesPrinted stay 0.
                        If objUserInfo.SerialNo Is Nothing Or objUserInfo.SerialNo = "" Then
                            'the user name is not in the list. 
                            strSerialNo = strUnknowUserName
                            intPagesCurrent = TORDALOR.Web.Components.BU.UserManagement.UserOperator.GetUserInfoBySerialNo(strSerialNo, Session.SessionID.ToString()).PagesCurrent
                        Else
                            strSerialNo = objUserInfo.SerialNo
                            intPagesCurrent = objUserInfo.PagesCurrent
                            ' The limit is the default plus any added pages; for example, a
                            ' default of 100 with 50 added gives PagesMax 150.
                            intPagesMax = objUserInfo.PagesLimitAdded + objUserInfo.PagesLimitDefault
                            intPagesPrinted = objUserInfo.PagesLimitPrinted
                        End If

                        xmlWrtr.WriteStartElement("UserInfo")
                        xmlWrtr.WriteStartElement("SerialNo")
                        ' The client sees the fixed text Unknown rather than the resource name. A
                        ' real serial equal to that name would also be shown as Unknown.
                        If strSerialNo = strUnknowUserName Then
                            xmlWrtr.WriteValue("Unknown")
                        Else
                            xmlWrtr.WriteValue(strSerialNo)
                        End If
                        xmlWrtr.WriteEndElement()
                        xmlWrtr.WriteStartElement("PagesCurrent")
                        xmlWrtr.WriteValue(intPagesCurrent)
                        xmlWrtr.WriteEndElement()

                        'we don't want to display the information if the user name is not in the list. 
                        If strSerialNo <> strUnknowUserName Then
                            ' Printed pages, the maximum and the period appear only for known
                            ' users, and only when the limitation key is on and the setting
                            ' enables limitation.
                            If TORDALOR.Web.Components.BU.ConfigFileManagement.ReadLimitationConfigFile.LOPKeyValue And bolLimitationEnabled Then
                                xmlWrtr.WriteStartElement("PagesPrinted")
                                xmlWrtr.WriteValue(intPagesPrinted)
                                xmlWrtr.WriteEndElement()
                                xmlWrtr.WriteStartElement("PagesMax")
                                xmlWrtr.WriteValue(intPagesMax)
                                xmlWrtr.WriteEndElement()
                                xmlWrtr.WriteStartElement("LimitationPeriod")
                                xmlWrtr.WriteValue(strLimitPeriod)
                                xmlWrtr.WriteEndElement()
                            End If
                        End If
                        ' Echoes the name the client sent, even for an unknown user.
                        xmlWrtr.WriteStartElement("UserName")
                        xmlWrtr.WriteValue(strUserName)
                        xmlWrtr.WriteEndElement()
                        xmlWrtr.WriteEndElement()
                    End If

                    xmlWrtr.WriteEndElement()
                    xmlWrtr.Flush()
                    xmlWrtr.Close()

                    Response.ContentEncoding = System.Text.Encoding.UTF8
                    Response.Write(sWriter.ToString)
                End Using
            Catch ex As Exception
                ' A failure before Response.Write is logged as error 5004 and leaves the response
                ' without a reply body.
                TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.WriteEntry(Resources.Resource.EventLogMessage5004, TORDALOR.Web.Components.BU.EventLogManagement.EventLogOperator.EventLogItemCategory.Connectivity, ex.Message, "ResponseUserInfo()", EventLogEntryType.Error, 5004)
            End Try
        End Sub ' ResponseUserInfo

    End Class
End Namespace
