Namespace Global.TORDALOR.Web.Components.BU.SysSetting
    ''' <summary>The system settings row. WebTimeout -1 means the settings could not be read.</summary>
    Public Class SysSettingInfo
        Public Property WebTimeout As Integer
        Public Property WebContact As String = ""
        Public Property LDAPServerHostname As String = ""
        Public Property LDAPServerPortNumber As Integer
        Public Property LDAPServerProtocolVersion As Integer
        Public Property LDAPServerBaseDN As String = ""
        Public Property LDAPServerAuthMethod As Integer
        Public Property LimitationEnabled As Integer
        ''' <summary>1 every N days, 2 weekly, 3 monthly on Date1, 4 month end, 5 yearly (Date1 = month*100+day).</summary>
        Public Property LimitationResetType As Integer
        Public Property LimitationResetDate1 As Integer
        ''' <summary>"HH:mm"</summary>
        Public Property LimitationResetTime As String = ""
        Public Property LimitationResetInterval As Integer
        ''' <summary>Next reset, "yyyy/MM/dd HH:mm:ss".</summary>
        Public Property LimitationResetDateTime As String = ""
    End Class
End Namespace
