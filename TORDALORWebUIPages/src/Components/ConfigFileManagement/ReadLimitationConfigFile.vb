Namespace Global.TORDALOR.Web.Components.BU.ConfigFileManagement
    ''' <summary>
    ''' Reads &lt;site root&gt;/IBMISLIS.CFG (Resource.LimitationConfigFileName), same format as IBMISSVR.CFG.
    ''' Keys: LOP (limitation of printing) and LUP (printer settings menu), ON or OFF; defaults LOP OFF, LUP ON.
    ''' </summary>
    Public Class ReadLimitationConfigFile
        Public Shared LOPKeyValue As Boolean = False
        Public Shared LUPKeyValue As Boolean = True

        Public Shared Function CheckLimitationFileExist(ByVal applicationPath As String) As Boolean
            Return System.IO.File.Exists(System.IO.Path.Combine(applicationPath, Resources.Resource.LimitationConfigFileName))
        End Function

        Public Shared Sub ReadLimitationKeyValues(ByVal applicationPath As String)
            Dim values As System.Collections.Generic.Dictionary(Of String, String) = ReadConfigFile.ReadKeyFile(applicationPath, Resources.Resource.LimitationConfigFileName)
            LOPKeyValue = ReadConfigFile.GetSwitch(values, "LOP", False, False)
            LUPKeyValue = ReadConfigFile.GetSwitch(values, "LUP", True, False)
        End Sub
    End Class
End Namespace
