Imports TORDALOR.Web.Components.BU.SysSetting
Imports TORDALOR.Web.Components.DataAccess

Namespace Global.TORDALOR.Web.Components.BU.LimitationOfPrintingManagement
    ''' <summary>The periodic reset of the users' printed-page counters (limitation of printing).</summary>
    Public Class LimitationOfPrintingOperator
        Private Const MinSleep As Double = 1000

        ''' <summary>
        ''' The reset one schedule period after the reset at "from" (a negative interval steps back).
        ''' type 1: every interval days; 2: every interval weeks on weekday date1 (1 = Sunday .. 7);
        ''' 3: every interval months on day date1 (clamped to the month's last day); 4: every interval
        ''' months at the month end; 5: every interval years on date1 = month * 100 + day. Always at time "HH:mm".
        ''' </summary>
        Public Shared Function NextResetDateTime(ByVal type As Integer, ByVal interval As Integer, ByVal date1 As Integer, ByVal time As String, ByVal from As Date) As Date
            If interval = 0 Then interval = 1
            Dim d As Date = from.Date
            Select Case type
                Case 1
                    d = d.AddDays(interval)
                Case 2
                    d = d.AddDays(7 * interval)
                    d = d.AddDays((date1 - 1 - d.DayOfWeek + 7) Mod 7)
                Case 3, 4
                    d = d.AddMonths(interval)
                    Dim intDays As Integer = Date.DaysInMonth(d.Year, d.Month)
                    d = New Date(d.Year, d.Month, If(type = 4, intDays, Math.Min(Math.Max(date1, 1), intDays)))
                Case 5
                    Dim intMonth As Integer = date1 \ 100
                    d = New Date(d.Year + interval, intMonth, Math.Min(date1 Mod 100, Date.DaysInMonth(d.Year + interval, intMonth)))
                Case Else
                    Throw New ArgumentException("reset type " & type)
            End Select
            Return d.AddHours(CInt(time.Substring(0, 2))).AddMinutes(CInt(time.Substring(3, 2)))
        End Function

        Private Shared Function NextReset(ByVal sessionID As String) As Date
            Return CDate(SPSDB2Provider.Query(sessionID, "SELECT resetdatetime FROM syssetting").Tables(0).Rows(0)(0))
        End Function

        ''' <summary>True once the stored next reset date-time has passed.</summary>
        Public Shared Function CheckResetTime(ByVal sessionID As String) As Boolean
            Return NextReset(sessionID) <= Now
        End Function

        ''' <summary>Moves the stored next reset on by the schedule until it lies in the future.</summary>
        Public Shared Sub LimitationResetSysSetting(ByVal sessionID As String)
            Dim objInfo As SysSettingInfo = SysSettingOperator.GetCurrentSysSetting(sessionID)
            Dim dtNext As Date = NextReset(sessionID)
            Do
                dtNext = NextResetDateTime(objInfo.LimitationResetType, objInfo.LimitationResetInterval, objInfo.LimitationResetDate1, objInfo.LimitationResetTime, dtNext)
            Loop While dtNext <= Now
            SPSDB2Provider.Execute(sessionID, "UPDATE syssetting SET resetdatetime = @p0", dtNext)
        End Sub

        ''' <summary>Starts a new period: every user's printed pages back to 0.</summary>
        Public Shared Sub LimitationResetUsers(ByVal sessionID As String)
            SPSDB2Provider.Execute(sessionID, "UPDATE users SET pageslimitprinted = 0")
        End Sub

        ''' <summary>Milliseconds until the stored next reset (at least 1 second, at most Int32.MaxValue).</summary>
        Public Shared Function GetResetTimeInterval(ByVal sessionID As String) As Double
            Dim dblMs As Double = (NextReset(sessionID) - Now).TotalMilliseconds
            Return Math.Min(Math.Max(dblMs, MinSleep), Int32.MaxValue)
        End Function

        ''' <summary>The current period, "yyyy/MM/dd HH:mm - yyyy/MM/dd HH:mm" (previous reset - next reset); "" when unknown.</summary>
        Public Shared Function GetLimitationPeriod(ByVal sessionID As String) As String
            Try
                Dim objInfo As SysSettingInfo = SysSettingOperator.GetCurrentSysSetting(sessionID)
                Dim dtNext As Date = NextReset(sessionID)
                Dim dtPrev As Date = NextResetDateTime(objInfo.LimitationResetType, -Math.Max(objInfo.LimitationResetInterval, 1), objInfo.LimitationResetDate1, objInfo.LimitationResetTime, dtNext)
                Return dtPrev.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture) & " - " & dtNext.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class
End Namespace
