''' <summary>
''' Start of the fix-pack installer: the package folder holds this program, the readme, admin and licence
''' files and the folder FixPack with the server's files. The exit code is 1 when a check stops it or
''' the install fails.
''' </summary>
Public Module SubMain
    ''' <summary>
    ''' Set to "InstallFail" by Install when copying or the config update fails; Main then turns a
    ''' True result into exit code 1.
    ''' </summary>
    Public mstrFlagFrm As String = ""
    Public mstrConfigFileName As String = "IBMISSVR.CFG"
    Public VerKeyValue As String = ""
    Public mblnStartStop As Boolean = True
    Public strReadmeFileName As String = "Readme.txt"
    Public strAdminFileName As String = "AdminGuide.pdf"
    Public strLicenseFileName As String = "License.txt"
    Public mstrDB2Key As String = "SOFTWARE\IBM\DB2"
    Public mstrIISKey As String = "SOFTWARE\Microsoft\InetStp"

    Sub Main()
        ' Exit code 0 needs both a True result and no failure flag; for example, a failed copy
        ' still returns True but sets the flag, so the code is 1.
        Environment.ExitCode = If(Install() AndAlso mstrFlagFrm <> "InstallFail", 0, 1)
    End Sub

    ''' <summary>
    ''' Shows the error box and returns False, so a check can end Install with Return Fail(...).
    ''' </summary>
    Private Function Fail(ByVal strMessage As String) As Boolean
        MessageBox.Show(strMessage, Messages.STR_ERROR_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    ' False when a check stopped it.
    Private Function Install() As Boolean
        Dim objFix As New FixProcess
        If Not FixProcess.CheckAdminPermission() Then Return Fail(Messages.STR_NO_PERMISSION)
        Dim strSource As String = Application.StartupPath + "\FixPack"
        If Not Directory.Exists(strSource) Then Return Fail(Messages.STR_NO_SOURCE_FOLDER)
        If Not objFix.CheckIISExist() Then Return Fail(Messages.STR_IIS_DOES_NOT_INSTALL)
        If Not objFix.CheckDB2Exist() Then Return Fail(Messages.STR_DB2_DOES_NOT_SETUP)
        Dim objKey As New UserRegistryKey With {.KeyPath = "SOFTWARE\IBM\ISecServer", .KeyValueName = "InstallPath"}
        Dim strServer As String = objFix.GetRegValue(objKey)
        If strServer = "" Then Return Fail(Messages.STR_CANNOT_FIND_KEY + objKey.KeyPath)
        If Not objFix.CheckString(strServer) OrElse strServer.Length > 220 Then Return Fail(Messages.STR_FOLDER_NAME_TOO_LONG)
        If Not objFix.ReadKeyValue(strSource) Then Return Fail(Messages.STR_ERROR_READ_CFG)
        ' Keeps the package's version before the second ReadKeyValue call, because the comparison
        ' below then reads the installed version from VerKeyValue.
        Dim strNewVersion As String = VerKeyValue
        If Not objFix.ReadKeyValue(strServer) Then Return Fail(Messages.STR_ERROR_READ_CFG)
        ' When this test fails, nothing is stopped or copied and the run ends with exit code 0.
        If Not objFix.IsVersionSmaller(VerKeyValue, strNewVersion) Then Return True
        If objFix.IsStateServiceDisabled() Then
            If MessageBox.Show(Messages.STR_SERVICE_STARTUP_TYPE, Messages.STR_ERROR_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return Fail(Messages.STR_NOT_TO_CHANGE)
            objFix.SetStateServiceAutoStart()
        End If
        ' A False here ends the run with exit code 1 and no message box from this method.
        If Not objFix.StopIIS() Then Return False

        Dim objInstaller As New Installer(strSource, strServer)
        Dim strEx As String = ""
        objFix.CopySourceFiles(objInstaller, strEx)
        ' The fix-pack files are copied only when copying the source files left SuccessInstall
        ' True.
        If objInstaller.SuccessInstall Then objFix.CopyFixPackFiles(objInstaller, Application.StartupPath, strServer)
        If Not objInstaller.SuccessInstall Then
            mstrFlagFrm = "InstallFail"
            Fail(Messages.STR_COPY_ERROR + vbCrLf + strEx)
        Else
            Try
                Dim strCfg As String = strServer + "\" + mstrConfigFileName
                ' Every line made of optional blanks, Version, optional blanks, = and the rest of
                ' the line is rewritten whole; for example, "  Version = 1.0" becomes "Version="
                ' plus the new version.
                File.WriteAllText(strCfg, Text.RegularExpressions.Regex.Replace(File.ReadAllText(strCfg), "(?m)^[ \t]*Version[ \t]*=[^\r\n]*", "Version=" + strNewVersion))
            Catch ex As Exception
                mstrFlagFrm = "InstallFail"
                Fail(Messages.STR_FAIL_TO_UPDATE)
            End Try
        End If
        ' Reached after success and failure alike, so IIS, stopped above, is started again; the
        ' outcome then lies in mstrFlagFrm.
        objFix.StartIIS()
        Return True
    End Function
End Module
