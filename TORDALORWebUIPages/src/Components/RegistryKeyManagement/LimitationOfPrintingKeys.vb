Namespace Global.TORDALOR.Web.Components.BU.RegistryKeyManagement
    ''' <summary>
    ''' Integer values under HKEY_LOCAL_MACHINE\SOFTWARE\ISec\Server (under Mono kept in files below
    ''' MONO_REGISTRY_PATH: LocalMachine/software/isec/server/values.xml).
    ''' </summary>
    Public Class LimitationOfPrintingKeys
        Private Const KeyPath As String = "SOFTWARE\ISec\Server"

        ''' <summary>The value, or 0 when it (or the key) is missing or unreadable.</summary>
        Public Shared Function ReadKey(ByVal keyName As String) As Integer
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyPath)
                    If key Is Nothing Then Return 0
                    Return CInt(key.GetValue(keyName, 0))
                End Using
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Shared Function WriteKey(ByVal keyName As String, ByVal value As Integer) As Boolean
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KeyPath)
                    key.SetValue(keyName, value, Microsoft.Win32.RegistryValueKind.DWord)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
