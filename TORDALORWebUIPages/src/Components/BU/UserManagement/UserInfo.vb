Namespace Global.TORDALOR.Web.Components.BU.UserManagement
    ''' <summary>One row of the users table; SerialNo is "" when no user was found.</summary>
    Public Class UserInfo
        Public Property SerialNo As String = ""
        Public Property UserName As String = ""
        Public Property Password As String = ""
        ''' <summary>Digit "0"-"7": bit mask 4 user, 2 approver, 1 admin; "0" no rights.</summary>
        Public Property Role As String = ""
        Public Property ApproverSerialNo As String = ""
        Public Property NoLimitation As String = "0"
        Public Property PagesCurrent As Integer
        Public Property PagesLimitDefault As Integer
        Public Property PagesLimitAdded As Integer
        Public Property PagesLimitPrinted As Integer
    End Class
End Namespace
