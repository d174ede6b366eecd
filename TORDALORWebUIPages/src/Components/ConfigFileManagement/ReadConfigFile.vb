Namespace Global.TORDALOR.Web.Components.BU.ConfigFileManagement
    ''' <summary>
    ''' Reads &lt;site root&gt;/IBMISSVR.CFG (Resource.ConfigFileName): "key=value" lines, ';' starts a comment,
    ''' keys are case-insensitive. Keys: Version (text), LDAPAuthentication, WebEditPassword, EventLog,
    ''' TraceLog (ON or OFF). A missing or invalid key keeps its default (LDAP OFF, the others ON) and its
    ''' blnKeyStatus entry is False.
    ''' </summary>
    Public Class ReadConfigFile
        Public Shared VerKeyName As String = "Version"
        Public Shared VerKeyValue As String = ""
        Public Shared LDAPAuthKeyValue As Boolean = False
        Public Shared WebEditPwdKeyValue As Boolean = True
        Public Shared EventLogKeyValue As Boolean = True
        Public Shared TraceKeyValue As Boolean = True
        Public Shared strKeyName As String() = {VerKeyName, "LDAPAuthentication", "WebEditPassword", "EventLog", "TraceLog"}
        Public Shared blnKeyStatus As Boolean() = New Boolean(4) {}

        Public Shared Sub ReadKeyValues(ByVal applicationPath As String)
            Dim values As System.Collections.Generic.Dictionary(Of String, String) = ReadKeyFile(applicationPath, Resources.Resource.ConfigFileName)
            Dim strVersion As String = Nothing
            blnKeyStatus(0) = values.TryGetValue(VerKeyName, strVersion) AndAlso strVersion <> ""
            VerKeyValue = If(strVersion, "")
            LDAPAuthKeyValue = GetSwitch(values, strKeyName(1), False, blnKeyStatus(1))
            WebEditPwdKeyValue = GetSwitch(values, strKeyName(2), True, blnKeyStatus(2))
            EventLogKeyValue = GetSwitch(values, strKeyName(3), True, blnKeyStatus(3))
            TraceKeyValue = GetSwitch(values, strKeyName(4), True, blnKeyStatus(4))
        End Sub

        ''' <summary>The key=value pairs of a file at the site root; empty when the file cannot be read.</summary>
        Friend Shared Function ReadKeyFile(ByVal applicationPath As String, ByVal fileName As String) As System.Collections.Generic.Dictionary(Of String, String)
            Dim values As New System.Collections.Generic.Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Try
                For Each strLine As String In System.IO.File.ReadAllLines(System.IO.Path.Combine(applicationPath, fileName))
                    If strLine.IndexOf(";"c) >= 0 Then strLine = strLine.Substring(0, strLine.IndexOf(";"c))
                    Dim intPos As Integer = strLine.IndexOf("="c)
                    If intPos > 0 Then values(strLine.Substring(0, intPos).Trim) = strLine.Substring(intPos + 1).Trim
                Next
            Catch ex As Exception
            End Try
            Return values
        End Function

        ''' <summary>The ON/OFF value of key; defaultValue (and found = False) when it is missing or neither.</summary>
        Friend Shared Function GetSwitch(ByVal values As System.Collections.Generic.Dictionary(Of String, String), ByVal key As String, ByVal defaultValue As Boolean, ByRef found As Boolean) As Boolean
            Dim strValue As String = Nothing
            values.TryGetValue(key, strValue)
            found = True
            Select Case UCase(strValue)
                Case "ON"
                    Return True
                Case "OFF"
                    Return False
            End Select
            found = False
            Return defaultValue
        End Function
    End Class
End Namespace
