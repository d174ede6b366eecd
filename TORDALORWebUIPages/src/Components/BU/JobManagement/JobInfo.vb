Namespace Global.TORDALOR.Web.Components.BU.JobManagement
    ''' <summary>One print job (row of the jobinfo table). Times are text "yyyy/MM/dd HH:mm:ss".</summary>
    Public Class JobInfo
        ''' <summary>
        ''' Assigned by the database: InsertJobInfo does not send it, and an empty JobInfo from a
        ''' lookup keeps 0.
        ''' </summary>
        Public Property JobID As Integer
        Public Property LCJobID As Integer
        Public Property PbPJobID As Integer
        ''' <summary>
        ''' String properties start as "", so a JobInfo returned when no row matched holds no
        ''' Nothing strings.
        ''' </summary>
        Public Property UserName As String = ""
        Public Property UserSerialNo As String = ""
        Public Property ApproverName As String = ""
        Public Property Description As String = ""
        Public Property ComputerName As String = ""
        Public Property IPAddress As String = ""
        Public Property Hostname As String = ""
        Public Property MACAddress As String = ""
        ''' <summary>
        ''' Compared as exact text by GetJobInfoByUserSerialNoAndStartTime, so its format must match
        ''' the stored one.
        ''' </summary>
        Public Property StartTime As String = ""
        Public Property EventTime As String = ""
        Public Property EndTime As String = ""
        Public Property DocumentName As String = ""
        Public Property Pages As Integer
        Public Property PagesCurrent As Integer
        Public Property PaperName As String = ""
        Public Property PaperSize As String = ""
        ''' <summary>
        ''' Flag characters: the default ChrW(0) is stored as "" by InsertJobInfo.
        ''' </summary>
        Public Property Color As Char
        Public Property Duplex As Char
        Public Property Copies As Integer
        Public Property PrinterName As String = ""
        Public Property PortName As String = ""
        Public Property Application As String = ""
        Public Property OS As String = ""
        Public Property Header As Char
        Public Property Footer As Char
        Public Property WaterMark As Char
        Public Property DHI As Char
        ''' <summary>
        ''' Looked up in eventmessages by GetEventMessageByEventID for a status text.
        ''' </summary>
        Public Property EventID As Integer
        Public Property SoftwareVersion As String = ""
        Public Property SettingVersion As String = ""
        Public Property LocalLog As Char
    End Class
End Namespace
