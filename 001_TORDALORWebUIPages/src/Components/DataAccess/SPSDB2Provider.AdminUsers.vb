Namespace Global.TORDALOR.Web.Components.DataAccess
    Partial Public Class SPSDB2Provider
        ''' <summary>Users of the groups in the comma list groupCodes ("ALL" = every group), for the admin user list (pid 641).</summary>
        Public Function AdminGetUserInfoByGroups(ByVal groupCodes As String, ByVal sessionID As String) As DataSet
            Dim codes As Object = Split(groupCodes, ",") ' As Object, so the array is one argument, not the ParamArray
            Return Query(sessionID, "SELECT u.groupcode AS ""GroupCode"", u.username AS ""UserName"", u.role AS ""Role""," &
                " COALESCE(a.username, '') AS ""ApproverName"", u.serialno AS ""SerialNo""" &
                " FROM users u LEFT JOIN users a ON a.serialno = u.approverserialno" &
                " WHERE 'ALL' = ANY(@p0) OR u.groupcode = ANY(@p0) ORDER BY 1, 2", codes)
        End Function
    End Class
End Namespace
