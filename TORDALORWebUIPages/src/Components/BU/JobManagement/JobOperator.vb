Imports TORDALOR.Web.Components.DataAccess

Namespace Global.TORDALOR.Web.Components.BU.JobManagement
    Public Class JobOperator
        Private Const JobColumns As String = "lcjobid, pbpjobid, username, userserialno, approvername, description, computername, ipaddress, hostname, macaddress, starttime, eventtime, endtime, documentname, pages, pagescurrent, papername, papersize, color, duplex, copies, printername, portname, application, os, header, footer, watermark, dhi, eventid, softwareversion, settingversion, locallog"

        ''' <summary>A flag character as text; the unset character (ChrW(0)) becomes "".</summary>
        Private Shared Function Flag(ByVal value As Char) As String
            ' Example: "Y"c gives "Y", and an unset ChrW(0) gives "", so no NUL character is sent
            ' to the database.
            Return If(value = ChrW(0), "", CStr(value))
        End Function

        ''' <summary>
        ''' Maps a jobinfo row by column name; the single-character columns go through CChar, which
        ''' keeps the first character of the text.
        ''' </summary>
        Private Shared Function ToJobInfo(ByVal dr As DataRow) As JobInfo
            Return New JobInfo With {.JobID = dr("jobid"), .LCJobID = dr("lcjobid"), .PbPJobID = dr("pbpjobid"), .UserName = dr("username"),
                .UserSerialNo = dr("userserialno"), .ApproverName = dr("approvername"), .Description = dr("description"), .ComputerName = dr("computername"),
                .IPAddress = dr("ipaddress"), .Hostname = dr("hostname"), .MACAddress = dr("macaddress"), .StartTime = dr("starttime"),
                .EventTime = dr("eventtime"), .EndTime = dr("endtime"), .DocumentName = dr("documentname"), .Pages = dr("pages"),
                .PagesCurrent = dr("pagescurrent"), .PaperName = dr("papername"), .PaperSize = dr("papersize"), .Color = CChar(dr("color")),
                .Duplex = CChar(dr("duplex")), .Copies = dr("copies"), .PrinterName = dr("printername"), .PortName = dr("portname"),
                .Application = dr("application"), .OS = dr("os"), .Header = CChar(dr("header")), .Footer = CChar(dr("footer")),
                .WaterMark = CChar(dr("watermark")), .DHI = CChar(dr("dhi")), .EventID = dr("eventid"), .SoftwareVersion = dr("softwareversion"),
                .SettingVersion = dr("settingversion"), .LocalLog = CChar(dr("locallog"))}
        End Function

        Private Shared Function FirstJob(ByVal ds As DataSet) As JobInfo
            ' No row yields a new JobInfo (JobID 0, strings ""), so callers get an object rather
            ' than Nothing; otherwise only the first row is used.
            If ds.Tables(0).Rows.Count = 0 Then Return New JobInfo
            Return ToJobInfo(ds.Tables(0).Rows(0))
        End Function

        ''' <summary>
        ''' Returns False instead of throwing, so callers must check the result to know the job was
        ''' stored.
        ''' </summary>
        Public Shared Function InsertJobInfo(ByVal jobInfo As JobInfo, ByVal sessionID As String) As Boolean
            Try
                With jobInfo
                    ' If(x, "") turns Nothing strings into "", and the call counts as success when
                    ' at least one row was inserted.
                    Return SPSDB2Provider.Execute(sessionID, "INSERT INTO jobinfo (" & JobColumns & ") VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28, @p29, @p30, @p31, @p32)",
                        .LCJobID, .PbPJobID, SPSDB2Provider.AsTyped(.UserName), If(.UserSerialNo, ""), If(.ApproverName, ""), SPSDB2Provider.AsTyped(.Description), SPSDB2Provider.AsTyped(.ComputerName),
                        If(.IPAddress, ""), SPSDB2Provider.AsTyped(.Hostname), SPSDB2Provider.AsTyped(.MACAddress), If(.StartTime, ""), If(.EventTime, ""), If(.EndTime, ""),
                        SPSDB2Provider.AsTyped(.DocumentName), .Pages, .PagesCurrent, SPSDB2Provider.AsTyped(.PaperName), If(.PaperSize, ""), Flag(.Color), Flag(.Duplex), .Copies,
                        SPSDB2Provider.AsTyped(.PrinterName), SPSDB2Provider.AsTyped(.PortName), SPSDB2Provider.AsTyped(.Application), SPSDB2Provider.AsTyped(.OS), Flag(.Header), Flag(.Footer), Flag(.WaterMark),
                        Flag(.DHI), .EventID, If(.SoftwareVersion, ""), If(.SettingVersion, ""), Flag(.LocalLog)) > 0
                End With
            Catch ex As Exception
                ' Any error in building or running the insert is reported only as False.
                Return False
            End Try
        End Function

        ''' <summary>The newest job of the user from that IP address with that start time (empty JobInfo when none).</summary>
        Public Shared Function GetJobInfoByUserSerialNoAndStartTime(ByVal userSerialNo As String, ByVal ipAddress As String, ByVal startTime As String, ByVal sessionID As String) As JobInfo
            ' Several jobs may share user, address and start time; ordering by jobid descending
            ' with LIMIT 1 keeps the one with the highest jobid.
            Return FirstJob(SPSDB2Provider.Query(sessionID, "SELECT * FROM jobinfo WHERE userserialno = @p0 AND ipaddress = @p1 AND starttime = @p2 ORDER BY jobid DESC LIMIT 1",
                userSerialNo, ipAddress, startTime))
        End Function

        Public Shared Function GetJobInfoByID(ByVal jobID As Integer, ByVal sessionID As String) As JobInfo
            ' An unknown jobID gives the empty JobInfo from FirstJob.
            Return FirstJob(SPSDB2Provider.Query(sessionID, "SELECT * FROM jobinfo WHERE jobid = @p0", jobID))
        End Function

        ''' <summary>The status text of an event ID; Nothing when the ID has no message.</summary>
        Public Shared Function GetEventMessageByEventID(ByVal eventID As Integer, ByVal sessionID As String) As String
            ' Query errors are not caught here and reach the caller.
            Dim rows As DataRowCollection = SPSDB2Provider.Query(sessionID, "SELECT message FROM eventmessages WHERE eventid = @p0", eventID).Tables(0).Rows
            ' No row for the ID returns Nothing; otherwise the message column of the first row is
            ' returned.
            If rows.Count = 0 Then Return Nothing
            Return rows(0)(0)
        End Function

        ''' <summary>Deletes the jobs whose start time lies in the range (texts as given by FormatDateTime.ConvertStr).</summary>
        Public Shared Function DeleteJobByDate(ByVal fromDate As String, ByVal toDate As String, ByVal sessionID As String) As Boolean
            Try
                ' BETWEEN includes both ends, so jobs starting exactly at fromDate or toDate are
                ' deleted too.
                SPSDB2Provider.Execute(sessionID, "DELETE FROM jobinfo WHERE starttime BETWEEN @p0 AND @p1", fromDate, toDate)
                ' True even when no row matched; only an exception yields False.
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
