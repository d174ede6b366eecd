''' <summary>
''' A value under HKEY_LOCAL_MACHINE, as read by FixProcess.GetRegValue.
''' </summary>
Public Class UserRegistryKey
    Public Property KeyPath As String
    Public Property KeyValueName As String
End Class
