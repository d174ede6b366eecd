Namespace Global.TORDALOR.Web.Components.BU.LDAPManagement
    Public Class LDAPOperator
        ''' <summary>
        ''' mode 0: finds the entry under baseDN whose uid is userName (anonymous search), then binds as it
        ''' with password. mode 1: binds anonymously (settings test). authMethod 1 = simple bind over LDAP,
        ''' 2 = over LDAPS, 3 = StartTLS; 4 (SASL) is not supported. Any failure gives False.
        ''' </summary>
        Public Shared Function LDAPAuthentication(ByVal mode As Integer, ByVal hostname As String, ByVal port As Integer, ByVal userName As String, ByVal password As String, ByVal baseDN As String, ByVal authMethod As Integer, ByVal protocolVersion As Integer) As Boolean
            If authMethod < 1 OrElse authMethod > 3 Then Return False
            Dim conn As New Novell.Directory.Ldap.LdapConnection
            Try
                conn.SecureSocketLayer = (authMethod = 2)
                conn.Connect(hostname, port)
                If authMethod = 3 Then conn.startTLS()
                conn.Bind(protocolVersion, "", "")
                If mode = 1 Then Return True
                ' An empty password would be an unauthenticated bind, which servers accept.
                If String.IsNullOrEmpty(userName) OrElse String.IsNullOrEmpty(password) Then Return False
                Dim results As Novell.Directory.Ldap.LdapSearchResults = conn.Search(baseDN, Novell.Directory.Ldap.LdapConnection.SCOPE_SUB, "(uid=" & EscapeFilter(userName) & ")", New String() {"1.1"}, True)
                If Not results.hasMore() Then Return False
                conn.Bind(protocolVersion, results.next().DN, password)
                Return True
            Catch ex As Exception
                Return False
            Finally
                Try
                    ' Mono's Disconnect closes a bound user's stream before it stops the reader thread,
                    ' whose ObjectDisposedException then ends the process; anonymous, it stops it first.
                    If conn.Connected Then conn.Bind(protocolVersion, "", "")
                Catch ex As Exception
                End Try
                Try
                    conn.Disconnect()
                Catch ex As Exception
                End Try
            End Try
        End Function

        ' RFC 4515 escaping of a value in a search filter.
        Private Shared Function EscapeFilter(ByVal value As String) As String
            Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
        End Function
    End Class
End Namespace
