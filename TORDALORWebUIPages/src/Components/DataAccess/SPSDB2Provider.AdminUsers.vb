Namespace Global.TORDALOR.Web.Components.DataAccess
    Partial Public Class SPSDB2Provider
        ''' <summary>Users of the groups in the comma list groupCodes ("ALL" = every group), for the admin user list (pid 641).</summary>
        Public Function AdminGetUserInfoByGroups(ByVal groupCodes As String, ByVal sessionID As String) As DataSet
            Return Query(sessionID, "SELECT groupcode AS ""GroupCode"", username AS ""UserName"", serialno AS ""SerialNo"" FROM users" &
                " WHERE 'ALL' = ANY(@p0) OR groupcode = ANY(@p0) ORDER BY 1, 2", Split(groupCodes, ","))
        End Function
    End Class
End Namespace
