Namespace Global.TORDALOR.Web.Components.BU.ReadBINfile
    ''' <summary>
    ''' Stand-in for the product's trial/licence check, whose file format is not known. CheckFileExist looks
    ''' for IBMISLIS.BIN at the site root (none is shipped); Read refuses every file, so SetRunMode never
    ''' gives run mode 2 (trial). Run mode 2 is reached only by a test writing RunMode 2 into the registry
    ''' after start.
    ''' </summary>
    Public Class ReadLimitationBINfile
        Private Const FileName As String = "IBMISLIS.BIN"

        Public Shared Function CheckFileExist(ByVal applicationPath As String) As Boolean
            Return System.IO.File.Exists(System.IO.Path.Combine(applicationPath, FileName))
        End Function

        Public Shared Function Read(ByVal applicationPath As String) As Boolean
            Return False
        End Function
    End Class
End Namespace
