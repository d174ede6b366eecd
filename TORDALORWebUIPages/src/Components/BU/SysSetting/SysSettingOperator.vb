Imports TORDALOR.Web.Components.DataAccess

Namespace Global.TORDALOR.Web.Components.BU.SysSetting
    Public Class SysSettingOperator
        ''' <summary>
        ''' Never returns Nothing: a read failure is signalled through WebTimeout only.
        ''' </summary>
        Public Shared Function GetCurrentSysSetting(ByVal sessionID As String) As SysSettingInfo
            Dim objInfo As New SysSettingInfo
            Try
                ' Only the first row is read, and to_char gives resetdatetime as text in the
                ' yyyy/MM/dd HH:mm:ss form that LimitationResetDateTime documents; an empty table
                ' makes Rows(0) throw and ends in the catch.
                Dim dr As DataRow = SPSDB2Provider.Query(sessionID, "SELECT *, to_char(resetdatetime, 'YYYY/MM/DD HH24:MI:SS') AS resetdatetimetext FROM syssetting").Tables(0).Rows(0)
                objInfo.WebTimeout = dr("webtimeout")
                objInfo.WebContact = dr("webcontact")
                objInfo.LDAPServerHostname = dr("ldaphostname")
                objInfo.LDAPServerPortNumber = dr("ldapport")
                objInfo.LDAPServerProtocolVersion = dr("ldapversion")
                objInfo.LDAPServerBaseDN = dr("ldapbasedn")
                objInfo.LDAPServerAuthMethod = dr("ldapauthmethod")
                objInfo.LimitationEnabled = dr("limitationenabled")
                objInfo.LimitationResetType = dr("resettype")
                objInfo.LimitationResetDate1 = dr("resetdate1")
                objInfo.LimitationResetTime = dr("resettime")
                objInfo.LimitationResetInterval = dr("resetinterval")
                objInfo.LimitationResetDateTime = dr("resetdatetimetext")
            Catch ex As Exception
                ' Fields assigned before the failing line keep their values and the rest stay at
                ' the class defaults, so test WebTimeout = -1 before using any of them.
                objInfo.WebTimeout = -1
            End Try
            Return objInfo
        End Function

        ''' <summary>webContact comes with its quotes doubled for an SQL literal (AdminSetENVConfirm); stored as typed.</summary>
        Public Shared Function UpdateSysSetting(ByVal webTimeout As Integer, ByVal webContact As String, ByVal sessionID As String) As Boolean
            Try
                ' No WHERE clause, so every syssetting row is updated; the result is True when at
                ' least one row changed.
                Return SPSDB2Provider.Execute(sessionID, "UPDATE syssetting SET webtimeout = @p0, webcontact = @p1", webTimeout, SPSDB2Provider.AsTyped(webContact)) > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function UpdateLDAPSetting(ByVal hostname As String, ByVal portNumber As Integer, ByVal protocolVersion As Integer, ByVal baseDN As String, ByVal authMethod As Integer, ByVal sessionID As String) As Boolean
            Try
                ' Nothing for hostname or baseDN is stored as "", and like UpdateSysSetting this
                ' writes every row.
                Return SPSDB2Provider.Execute(sessionID, "UPDATE syssetting SET ldaphostname = @p0, ldapport = @p1, ldapversion = @p2, ldapbasedn = @p3, ldapauthmethod = @p4",
                    If(hostname, ""), portNumber, protocolVersion, If(baseDN, ""), authMethod) > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Stores the limitation switch and reset schedule. The next reset date-time is kept when
        ''' isUpdateLimitation is False; the schedule is kept when no reset type was chosen (0).
        ''' </summary>
        Public Shared Sub UpdateLOPSetting(ByVal limitationEnabled As Integer, ByVal resetType As Integer, ByVal resetTime As String, ByVal resetDateTime As String, ByVal resetDate1 As Integer, ByVal resetInterval As Integer, ByVal sessionID As String, ByVal isUpdateLimitation As Boolean)
            ' Any type of 0 or below stores only the enabled switch; the schedule and the next
            ' reset stay as they are.
            If resetType <= 0 Then
                SPSDB2Provider.Execute(sessionID, "UPDATE syssetting SET limitationenabled = @p0", limitationEnabled)
                Return
            End If
            Dim objDateTime As Object = Nothing
            ' objDateTime stays Nothing unless an update was asked for and the text parses as a
            ' date in the current culture.
            If isUpdateLimitation AndAlso IsDate(resetDateTime) Then objDateTime = CDate(resetDateTime)
            ' COALESCE keeps the stored resetdatetime whenever @p3 arrives as NULL; there is no
            ' Try here, so database errors reach the caller.
            SPSDB2Provider.Execute(sessionID, "UPDATE syssetting SET limitationenabled = @p0, resettype = @p1, resettime = @p2, resetdatetime = COALESCE(@p3::timestamp, resetdatetime), resetdate1 = @p4, resetinterval = @p5",
                limitationEnabled, resetType, If(resetTime, ""), objDateTime, resetDate1, resetInterval)
        End Sub
    End Class
End Namespace
