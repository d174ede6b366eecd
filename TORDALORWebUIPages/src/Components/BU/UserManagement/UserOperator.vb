Imports TORDALOR.Web.Components.DataAccess

Namespace Global.TORDALOR.Web.Components.BU.UserManagement
    Public Class UserOperator
        Private Shared Function GetUserInfo(ByVal column As String, ByVal value As String, ByVal sessionID As String) As UserInfo
            Dim objUserInfo As New UserInfo
            ' ORDER BY serialno LIMIT 1 returns at most one row, the lowest serial number, so the
            ' loop runs once or not at all; with no row, SerialNo stays "".
            For Each dr As DataRow In SPSDB2Provider.Query(sessionID, "SELECT * FROM users WHERE " & column & " = @p0 ORDER BY serialno LIMIT 1", value).Tables(0).Rows
                objUserInfo.SerialNo = dr("serialno")
                objUserInfo.UserName = dr("username")
                objUserInfo.Password = dr("password")
                objUserInfo.Role = dr("role")
                objUserInfo.ApproverSerialNo = dr("approverserialno")
                objUserInfo.NoLimitation = dr("nolimitation")
                objUserInfo.PagesCurrent = dr("pagescurrent")
                objUserInfo.PagesLimitDefault = dr("pageslimitdefault")
                objUserInfo.PagesLimitAdded = dr("pageslimitadded")
                objUserInfo.PagesLimitPrinted = dr("pageslimitprinted")
            Next
            Return objUserInfo
        End Function

        Public Shared Function GetUserInfoBySerialNo(ByVal serialNo As String, ByVal sessionID As String) As UserInfo
            Return GetUserInfo("serialno", serialNo, sessionID)
        End Function

        Public Shared Function GetUserInfoByUserName(ByVal userName As String, ByVal sessionID As String) As UserInfo
            ' The user name goes through AsTyped before matching, while a serial number is matched
            ' as given.
            Return GetUserInfo("username", SPSDB2Provider.AsTyped(userName), sessionID)
        End Function

        Public Shared Function GetAllGroupCodes(ByVal sessionID As String) As String()
            Dim lst As New System.Collections.Generic.List(Of String)
            ' DISTINCT with ORDER BY gives each group code once, in sorted order.
            For Each dr As DataRow In SPSDB2Provider.Query(sessionID, "SELECT DISTINCT groupcode FROM users ORDER BY groupcode").Tables(0).Rows
                lst.Add(dr(0))
            Next
            Return lst.ToArray()
        End Function

        ''' <summary>Sets the new password when oldPassword is the stored one and the new one differs.</summary>
        Public Shared Function UpdateUserPassword(ByVal serialNo As String, ByVal oldPassword As String, ByVal newPassword As String, ByVal sessionID As String) As Boolean
            Try
                ' @p2 is used twice, and the stored password is trimmed for the comparison with
                ' oldPassword but not for the one with the new password; for example, stored "abc
                ' " matches old "abc". A wrong old password or an unchanged new one updates no row
                ' and returns False.
                Return SPSDB2Provider.Execute(sessionID, "UPDATE users SET password = @p2 WHERE serialno = @p0 AND trim(password) = @p1 AND password <> @p2",
                    serialNo, If(oldPassword, ""), If(newPassword, "")) > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function SetLimitationSettingsPerUser(ByVal pagesDefault As Integer, ByVal pagesAdded As Integer, ByVal pagesPrinted As Integer, ByVal serialNo As String, ByVal sessionID As String) As Boolean
            Try
                ' Overwrites all three counters of one user; an unknown serialNo updates no row
                ' and returns False.
                Return SPSDB2Provider.Execute(sessionID, "UPDATE users SET pageslimitdefault = @p0, pageslimitadded = @p1, pageslimitprinted = @p2 WHERE serialno = @p3",
                    pagesDefault, pagesAdded, pagesPrinted, serialNo) > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Creates the shared account of unknown job users (serial no = user name = UnknownUserName), if missing,
        ''' with no rights (role 0): signing in as it shows no menus.</summary>
        Public Shared Sub CreateUnknownUser(ByVal sessionID As String)
            ' @p0 fills both serialno and username, and ON CONFLICT (serialno) DO NOTHING lets
            ' repeated calls pass without error or change.
            SPSDB2Provider.Execute(sessionID, "INSERT INTO users (serialno, username, role) VALUES (@p0, @p0, '0') ON CONFLICT (serialno) DO NOTHING", Resources.Resource.UnknownUserName)
        End Sub

        Public Shared Function UpdateUserPagesCurrent(ByVal serialNo As String, ByVal pages As Integer, ByVal sessionID As String) As Boolean
            Try
                ' The addition happens in SQL, so calls for the same user add up instead of
                ' overwriting each other; for example, 10 stored plus pages 3 gives 13.
                Return SPSDB2Provider.Execute(sessionID, "UPDATE users SET pagescurrent = pagescurrent + @p1 WHERE serialno = @p0", serialNo, pages) > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function UpdateUserPagesPrinted(ByVal serialNo As String, ByVal pages As Integer, ByVal sessionID As String) As Boolean
            Try
                ' Same pattern for the period counter that LimitationResetUsers sets back to 0 for
                ' all users.
                Return SPSDB2Provider.Execute(sessionID, "UPDATE users SET pageslimitprinted = pageslimitprinted + @p1 WHERE serialno = @p0", serialNo, pages) > 0
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
