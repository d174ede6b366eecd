Namespace Global.TORDALOR.Web.Components.BU.Common
    Public Class CommonOperator
        ''' <summary>Run mode held in the registry value Resource.RunModeKeyName.</summary>
        Public Enum RunMode
            PassiveMonitoring = 3
        End Enum
    End Class
End Namespace
