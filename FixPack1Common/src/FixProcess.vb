' Installer support routines that read values under HKEY_LOCAL_MACHINE by walking a
' backslash-separated key path, read a "Version" entry from a configuration file, and compare
' dotted version strings. They also stop and start IIS through iisreset, copy an installation tree
' and selected top-level files, probe for registry keys, and set the ASP.NET state service to
' start automatically through the service control manager API. Results come back as Boolean or
' String values, or through an Installer object's SuccessInstall flag. Several failure paths also
' show a message box and set SubMain.mstrFlagFrm to "InstallFail", and ReadKeyValue writes
' SubMain.VerKeyValue, so those SubMain fields are state shared with the caller.
Imports Microsoft.Win32
Imports System.IO
Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.ComponentModel
Imports System.Text
Imports System.Threading
Imports System.Data
Imports System.Windows.Forms
Imports System.Reflection

Imports System.ServiceProcess
Public Class FixProcess

    ''' <summary>
    ''' Returns the manager handle as an Integer; SetStateServiceAutoStart wraps it in an IntPtr and
    ''' treats zero as failure.
    ''' </summary>
    Declare Function OpenSCManager Lib "advapi32.dll" Alias "OpenSCManagerW" (ByVal lpMachineName As String, ByVal lpDatabaseName As String, ByVal dwDesiredAccess As Integer) As Integer
    Declare Function OpenService Lib "advapi32.dll" Alias "OpenServiceA" (ByVal hSCManager As IntPtr, ByVal lpServiceName As String, ByVal dwDesiredAccess As Integer) As IntPtr
    Declare Function CloseServiceHandle Lib "advapi32.dll" (ByVal hSCObject As IntPtr) As Boolean
    ''' <summary>
    ''' Nothing for a string argument leaves that setting unchanged, and 0xFFFFFFFF for a numeric
    ''' setting means no change, which SetStateServiceAutoStart relies on.
    ''' </summary>
    Declare Function ChangeServiceConfig Lib "advapi32.dll" Alias "ChangeServiceConfigW" (ByVal hService As Integer, ByVal dwServiceType As ServiceType, ByVal dwStartType As Integer, ByVal dwErrorControl As Integer, ByVal lpBinaryPathName As String, ByVal lpLoadOrderGroup As String, ByVal lpdwTagId As Integer, ByVal lpDependencies As String, ByVal lpServiceStartName As String, ByVal lpPassword As String, ByVal lpDisplayName As String) As Boolean
    ''' <summary>
    ''' Returns "" when any key of the path cannot be opened. For "SOFTWARE\A\B", Index is 2, so
    ''' OpenLocalKey opens "SOFTWARE\A" and "B" is opened from it.
    ''' </summary>
    Public Function GetRegValue(ByVal objReg As UserRegistryKey) As String
        Dim objKey As Microsoft.Win32.RegistryKey
        Dim objSubKey As Microsoft.Win32.RegistryKey
        Dim strValue As String
        ' A path with no backslash gives Index 0, so OpenLocalKey receives -1, returns Nothing and
        ' the function returns "".
        objKey = OpenLocalKey(objReg, Index(objReg.KeyPath) - 1)
        If (objKey Is Nothing) Then
            Return ""
        End If

        ' The last segment is opened writable from its parent, and the parent is closed at once
        ' because only the child is read.
        objSubKey = objKey.OpenSubKey(LastKey(objReg.KeyPath), True)
        objKey.Close()
        If (objSubKey Is Nothing) Then
            Return ""
        End If
        ' GetValue gives Nothing when the value name does not exist, so a missing value returns
        ' Nothing rather than the "" used for a missing key.
        strValue = objSubKey.GetValue(objReg.KeyValueName)
        objSubKey.Close()
        Return strValue
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash: "SOFTWARE\A\B" gives "B", a path without a
    ''' backslash comes back whole, and a trailing backslash gives "".
    ''' </summary>
    Public Function LastKey(ByVal strKey As String) As String
        Dim strTempKey(strKey.Length) As String

        strTempKey = strKey.Split(New [Char]() {"\"c})
        Return strTempKey(strTempKey.Length - 1)
    End Function

    ''' <summary>
    ''' Returns the number of backslashes, which is also the zero-based index of the last segment:
    ''' "SOFTWARE\A\B" gives 2 and "SOFTWARE" gives 0.
    ''' </summary>
    Public Function Index(ByVal strKey As String) As Integer
        Dim strTempKey(strKey.Length) As String

        strTempKey = strKey.Split(New [Char]() {"\"c})
        Return strTempKey.Length - 1
    End Function

    ''' <summary>
    ''' Opens segments 0 through intIndex of the key path under HKEY_LOCAL_MACHINE, each writable,
    ''' and returns the last one still open, so the caller must close it. An intIndex past the last
    ''' segment returns Nothing at once, and a negative one ends in the Catch, also giving Nothing.
    ''' </summary>
    Public Function OpenLocalKey(ByVal objReg As UserRegistryKey, ByVal intIndex As Integer) As Microsoft.Win32.RegistryKey
        Dim intCount As Integer
        Dim strTempKey(objReg.KeyPath.Length) As String
        Dim objKey() As Microsoft.Win32.RegistryKey

        strTempKey = objReg.KeyPath.Split(New [Char]() {"\"c})
        If intIndex > strTempKey.Length - 1 Then
            Return Nothing
        End If

        Try
            ReDim objKey(intIndex)
            ' Each step opens the next segment from the key opened before it and then closes that
            ' parent, so only the returned key stays open.
            For intCount = 0 To intIndex
                If intCount = 0 Then
                    objKey(intCount) = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strTempKey(intCount), True)
                Else
                    ' If a middle segment does not exist, the parent is Nothing, this call throws
                    ' and the Catch returns Nothing; a missing final segment yields Nothing
                    ' without an exception.
                    objKey(intCount) = objKey(intCount - 1).OpenSubKey(strTempKey(intCount), True)
                    objKey(intCount - 1).Close()
                End If
            Next
            OpenLocalKey = objKey(intIndex)
        Catch ex As Exception
            OpenLocalKey = Nothing
        End Try
    End Function

    'Return True if current user is Administrator
    Public Shared Function CheckAdminPermission() As Boolean
        Dim currentDomain As AppDomain = Thread.GetDomain()
        ' Makes Thread.CurrentPrincipal a WindowsPrincipal for this application domain, so the
        ' DirectCast below can succeed; the cast sits outside the Try, so a failure there reaches
        ' the caller.
        currentDomain.SetPrincipalPolicy(PrincipalPolicy.WindowsPrincipal)
        Dim objPrincipal As WindowsPrincipal = DirectCast(Thread.CurrentPrincipal, WindowsPrincipal)

        ' GetValues sorts the enum by value, and Administrator (544) is the lowest
        ' WindowsBuiltInRole, so roles(0) is the Administrator role.
        Dim roles As Array = System.Enum.GetValues(GetType(WindowsBuiltInRole))
        Try
            If objPrincipal.IsInRole(CType(roles(0), WindowsBuiltInRole)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Return Current Path as a String
    Public Function GetCurrentDirectory() As String
        Dim strDirName As String
        ' CodeBase is a file URI; GetDirectoryName leaves the "file:" scheme followed by one
        ' backslash, and Substring(6) removes those six characters, leaving for example "C:\Tools"
        ' or, for a share, "server\share".
        strDirName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Trim.Substring(6)
        If (strDirName.Length > 3) Then
            ' A result whose second and third characters are not ":\" is treated as a share and
            ' gets the "\\" prefix back, so "server\share" becomes "\\server\share"; a short root
            ' such as "C:" becomes "C:\" below.
            If (strDirName.Substring(1, 2) <> ":\") Then
                strDirName = "\\" + strDirName
            End If
        Else
            strDirName = strDirName + "\"
        End If
        Return strDirName
    End Function

    ''' <summary>
    ''' Looks for the first uncommented "Version=value" line in SubMain.mstrConfigFileName inside
    ''' strPath, stores the trimmed value in SubMain.VerKeyValue and returns True; a missing file or
    ''' no such line returns False.
    ''' </summary>
    Public Function ReadKeyValue(ByVal strPath As String) As Boolean
        Dim i As Integer
        Dim strLines As String
        Dim strKey As String
        Dim strValue As String

        Dim arrValues() As String
        Dim arrAllLines() As String = {}
        Dim strFilePath As String

        strFilePath = strPath + "\" + SubMain.mstrConfigFileName

        If Not File.Exists(strFilePath) Then
            ReadKeyValue = False
            Exit Function
        End If

        'Read file into array lines.
        Try
            ' A read error is swallowed: arrAllLines keeps its empty initial array, the loop runs
            ' zero times and the function returns False.
            arrAllLines = File.ReadAllLines(strFilePath)
        Catch ex As Exception
        End Try

        If Not arrAllLines Is Nothing Then
            For i = 0 To arrAllLines.Length - 1 Step 1
                If arrAllLines(i).StartsWith(";") Then
                    Continue For
                End If
                arrValues = Split(arrAllLines(i), "=", -1, CompareMethod.Text)
                ' Lines without "=" or with more than one are skipped, so a value that itself
                ' contains "=" is never read; "  Version = 1.0.2 " yields key "Version" and value
                ' "1.0.2".
                If arrValues.Length <> 2 Then
                    Continue For
                End If
                strKey = arrValues(0).TrimStart().TrimEnd()
                strValue = arrValues(1).TrimStart().TrimEnd()
                If strKey = "Version" Then
                    SubMain.VerKeyValue = strValue
                    Return True
                End If
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when strInput1 is an earlier version than strInput2, comparing dot-separated
    ''' parts as unsigned numbers, so "1.10" against "1.9" gives False because 10 &gt; 9.
    ''' </summary>
    Public Function IsVersionSmaller(ByVal strInput1 As String, ByVal strInput2 As String) As Boolean
        Dim i As Integer
        Try
            Dim arrParts1(strInput1.Length) As String
            Dim arrParts2(strInput2.Length) As String

            arrParts1 = strInput1.Split(New [Char]() {"."c})
            arrParts2 = strInput2.Split(New [Char]() {"."c})
            i = 0
            ' The loop covers the parts of strInput1 only: equal leading parts with a shorter
            ' first input, such as "1.2" against "1.2.1", give False, while a shorter second input
            ' runs past its last part and ends in the Catch.
            While i <= arrParts1.Length - 1
                If System.Convert.ToUInt32(arrParts1(i)) > System.Convert.ToUInt32(arrParts2(i)) Then
                    IsVersionSmaller = False
                    Exit Function
                ElseIf System.Convert.ToUInt32(arrParts1(i)) < System.Convert.ToUInt32(arrParts2(i)) Then
                    IsVersionSmaller = True
                    Exit Function
                End If
                i += 1
            End While
            IsVersionSmaller = False
        Catch ex As Exception
            ' A non-numeric or negative part, or a missing part in strInput2, lands here: the user
            ' sees the configuration error, the run is flagged as failed and the function returns
            ' False.
            MessageBox.Show(Messages.STR_ERROR_READ_CFG, Messages.STR_ERROR_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SubMain.mstrFlagFrm = "InstallFail"
        End Try
    End Function

    ''' <summary>
    ''' Runs "iisreset /stop" and waits for it to end; True means the command ran to completion,
    ''' since its exit code is not read.
    ''' </summary>
    Public Function StopIIS() As Boolean
        Try
            Dim objInfo As New ProcessStartInfo
            objInfo.FileName = "iisreset"
            objInfo.Arguments = " /stop"
            objInfo.WindowStyle = ProcessWindowStyle.Normal
            objInfo.UseShellExecute = False
            objInfo.CreateNoWindow = True
            objInfo.RedirectStandardOutput = True
            objInfo.RedirectStandardError = True
            Dim objProcess As New Process
            objProcess.StartInfo = objInfo
            objProcess.Start()
            objProcess.WaitForExit()

            StopIIS = True
        Catch ex As Exception
            ' Unlike StartIIS, a failure here also clears SubMain.mblnStartStop.
            SubMain.mblnStartStop = False
            MessageBox.Show(Messages.STR_ERROR_STOP_IIS, Messages.STR_ERROR_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SubMain.mstrFlagFrm = "InstallFail"
            StopIIS = False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors StopIIS with "iisreset /start"; on failure it shows the start error and flags the
    ''' run as failed but leaves SubMain.mblnStartStop as it is.
    ''' </summary>
    Public Function StartIIS() As Boolean
        Try
            Dim objInfo As New ProcessStartInfo
            objInfo.FileName = "iisreset"
            objInfo.Arguments = " /start"
            objInfo.WindowStyle = ProcessWindowStyle.Normal
            objInfo.UseShellExecute = False
            objInfo.CreateNoWindow = True
            objInfo.RedirectStandardOutput = True
            objInfo.RedirectStandardError = True
            Dim objProcess As New Process
            objProcess.StartInfo = objInfo
            objProcess.Start()
            objProcess.WaitForExit()

            StartIIS = True
        Catch ex As Exception
            MessageBox.Show(Messages.STR_ERROR_START_IIS, Messages.STR_ERROR_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SubMain.mstrFlagFrm = "InstallFail"
            StartIIS = False
        End Try
    End Function
    ''' <summary>
    ''' Recursively copies SourceDirectory into DestinationDirectory, creating folders as needed and
    ''' handling subfolders before the files of each level. Any subfolder named "SERVERDATA" and the
    ''' two named configuration files are skipped at every depth. Nothing is caught here, so a
    ''' failure stops the copy with earlier files already written and reaches CopySourceFiles.
    ''' </summary>
    Private Sub Copying(ByVal SourceDirectory As DirectoryInfo, ByVal DestinationDirectory As DirectoryInfo, ByVal Overwrite As Boolean)
        Dim objFile As FileInfo
        Dim fiFile As FileInfo = Nothing
        Dim dirSub As DirectoryInfo
        Dim disSub As DirectoryInfo = Nothing
        Dim files() As FileInfo = Nothing
        ' The arrays stay Nothing for an empty folder; the same Length checks guard both loops
        ' below so For Each never runs over Nothing.
        If SourceDirectory.GetFiles().Length > 0 Then
            files = SourceDirectory.GetFiles()
        End If
        Dim dirs() As DirectoryInfo = Nothing
        If SourceDirectory.GetDirectories().Length > 0 Then
            dirs = SourceDirectory.GetDirectories()
        End If
        If DestinationDirectory.Exists = False Then
            DestinationDirectory.Create()
        End If

        If SourceDirectory.GetDirectories().Length > 0 Then
            For Each dirSub In dirs
                If dirSub.Name = "SERVERDATA" Then
                    Continue For
                End If
                disSub = New DirectoryInfo(DestinationDirectory.FullName + "\" + dirSub.Name)
                Copying(dirSub, disSub, Overwrite)
            Next
        End If
        If SourceDirectory.GetFiles().Length > 0 Then
            For Each objFile In files
                If objFile.Name = "IBMISSVR.CFG" Then
                    Continue For
                End If

                If objFile.Name = "IBMISLIS.CFG" Then
                    Continue For
                End If
                fiFile = New FileInfo(DestinationDirectory.FullName + "\" + objFile.Name)
                ' CopyTo with overwrite fails on a read-only target, so that attribute is cleared
                ' from an existing destination file first.
                If fiFile.Exists AndAlso (fiFile.Attributes And FileAttributes.ReadOnly) <> 0 Then
                    fiFile.Attributes = (fiFile.Attributes And Not FileAttributes.ReadOnly)
                End If
                objFile.CopyTo(DestinationDirectory.FullName + "\" + objFile.Name, Overwrite)
            Next
        End If
    End Sub

    ' Copy file to Server folder from source folder
    Public Sub CopySourceFiles(ByVal objInstaller As Installer, ByRef strEx As String)
        Dim SourceDirectory As New DirectoryInfo(objInstaller.SourcePath)
        Dim DestinationDirectory As New DirectoryInfo(objInstaller.DestinationPath)
        ' A missing destination folder fails at once without touching strEx; a missing source
        ' folder throws inside Copying and is reported through the Catch.
        If Directory.Exists(DestinationDirectory.FullName) = False Then
            objInstaller.SuccessInstall = False
            Exit Sub
        End If
        Try
            Copying(SourceDirectory, DestinationDirectory, True)
            objInstaller.SuccessInstall = True
            strEx = ""
        Catch ex As Exception
            ' strEx is ByRef, so the caller receives the exception text here, or "" after a
            ' successful copy.
            strEx = ex.Message
            objInstaller.SuccessInstall = False
        End Try

    End Sub
    ' Copy file to Server folder from source folder
    Public Sub CopyFixPackFiles(ByVal objInstaller As Installer, ByVal strSource As String, ByVal strDestination As String)
        Dim disDestination As DirectoryInfo
        Dim diSource As DirectoryInfo = Nothing
        Dim files() As FileInfo = Nothing
        Dim informationFile As FileInfo
        Dim objFile As FileInfo = Nothing
        Dim disSub As DirectoryInfo = Nothing

        ' Copies from the top level of strSource only the readme, admin and license files named in
        ' SubMain, each overwriting and first losing its read-only attribute; other files are
        ' ignored and objInstaller serves only for the result flag.
        disDestination = New DirectoryInfo(strDestination)
        diSource = New DirectoryInfo(strSource)
        ' GetFiles sits outside the Try, so a missing source folder throws to the caller instead
        ' of setting SuccessInstall.
        files = diSource.GetFiles()
        Try
            For Each informationFile In files
                If informationFile.Name = SubMain.strReadmeFileName Then
                    If File.Exists(disDestination.FullName + "\" + informationFile.Name) Then
                        objFile = New FileInfo(disDestination.FullName + "\" + informationFile.Name)
                        objFile.Attributes = (objFile.Attributes And Not FileAttributes.ReadOnly)
                    End If
                    informationFile.CopyTo(disDestination.FullName + "\" + informationFile.Name, True)
                End If
                If informationFile.Name = SubMain.strAdminFileName Then
                    If File.Exists(disDestination.FullName + "\" + informationFile.Name) Then
                        objFile = New FileInfo(disDestination.FullName + "\" + informationFile.Name)
                        objFile.Attributes = (objFile.Attributes And Not FileAttributes.ReadOnly)
                    End If
                    informationFile.CopyTo(disDestination.FullName + "\" + informationFile.Name, True)
                End If
                If informationFile.Name = SubMain.strLicenseFileName Then
                    If File.Exists(disDestination.FullName + "\" + informationFile.Name) Then
                        objFile = New FileInfo(disDestination.FullName + "\" + informationFile.Name)
                        objFile.Attributes = (objFile.Attributes And Not FileAttributes.ReadOnly)
                    End If
                    informationFile.CopyTo(disDestination.FullName + "\" + informationFile.Name, True)
                End If
            Next
            ' True even when none of the three files is present; a missing destination folder
            ' makes CopyTo throw and sets it False instead.
            objInstaller.SuccessInstall = True
        Catch ex As Exception
            objInstaller.SuccessInstall = False
        End Try

    End Sub

    ''' <summary>
    ''' Shows the file's last write time, turned into text with the current culture, in a message
    ''' box; any error is ignored.
    ''' </summary>
    Public Sub GetTimeStamp(ByVal strPath As String)
        Try
            Dim strTime As String = File.GetLastWriteTime(strPath)
            MessageBox.Show(strTime)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True only when the key at SubMain.mstrDB2Key opens writable and its "Version" value converts
    ''' to 8 or 9; "10" gives False, a missing value becomes 0 through CInt, and a non-numeric value
    ''' or denied write access ends in the Catch.
    ''' </summary>
    Public Function CheckDB2Exist() As Boolean
        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubMain.mstrDB2Key, True)
            If regkey Is Nothing Then
                CheckDB2Exist = False
                Exit Function
            End If
            Dim strVersion As String
            strVersion = regkey.GetValue("Version")
            regkey.Close()
            If CInt(strVersion) = 8 Or CInt(strVersion) = 9 Then
                CheckDB2Exist = True
            Else
                CheckDB2Exist = False
            End If
        Catch ex As Exception
            CheckDB2Exist = False
        End Try
    End Function

    ''' <summary>
    ''' Only tests that the key at SubMain.mstrIISKey can be opened writable; none of its values are
    ''' read.
    ''' </summary>
    Public Function CheckIISExist() As Boolean
        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubMain.mstrIISKey, True)
            If regkey Is Nothing Then
                CheckIISExist = False
                Exit Function
            End If
            regkey.Close()
            CheckIISExist = True
        Catch ex As Exception
            CheckIISExist = False
        End Try
    End Function

    ''' <summary>
    ''' Returns False if strInput contains any of * ? " &lt; &gt; | and True otherwise, including
    ''' for an empty string; ":" and "\" pass, so "C:\Server" is accepted and "C:\a|b" is rejected.
    ''' </summary>
    Public Function CheckString(ByVal strInput As String) As Boolean
        Dim i As Integer = 0
        Dim strCheck As String = "*?""<>|"

        For i = 0 To strCheck.Length - 1 Step 1
            If (InStr(strInput, strCheck.Substring(i, 1), CompareMethod.Text)) > 0 Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' True only when the service's "Start" value reads "4", the disabled start type; a missing key
    ''' makes GetValue throw and ends in False, so an absent service counts as not disabled.
    ''' </summary>
    Public Function IsStateServiceDisabled() As Boolean
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\aspnet_state", False)
            Dim strStartValue As String = regKey.GetValue("Start").ToString()
            regKey.Close()
            If strStartValue.Trim(New Char() {" "c}) = "4" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            Return False
        End Try
    End Function
    ''' <summary>
    ''' Switches the aspnet_state service to automatic start: it opens the service control manager
    ''' with full access, opens the service, then changes only its start type. A failure at any step
    ''' ends the method silently.
    ''' </summary>
    Public Sub SetStateServiceAutoStart()
        Try

            Dim dwAccess As Integer = Convert.ToInt32("0x000F003F", 16) ' Full Access
            ' Despite its name, this 2 is passed as the start type, automatic start in the table
            ' below.
            Dim dwServiceType As Integer = Convert.ToInt32("0x00000002", 16)
            ' Despite its name, this 2 is used as the desired access for OpenService, where it is
            ' the change-configuration right that ChangeServiceConfig needs.
            Dim dwStartType As Integer = Convert.ToInt32("0x0002", 16)
            ' Convert.ToInt32 with base 16 accepts the "0x" prefix and wraps this to -1, the
            ' no-change value, used for both the service type and the error control.
            Dim dwErrorControl As Integer = Convert.ToInt32("0xffffffff", 16)
            Dim lpMachineName As String = Nothing
            Dim lpDatabaseName As String = Nothing
            Dim hSCManager As New System.IntPtr(OpenSCManager(lpMachineName, lpDatabaseName, dwAccess))
            If hSCManager.ToInt32() = 0 Then
                Exit Sub
            End If
            Dim hService As IntPtr = OpenService(hSCManager, "aspnet_state", dwStartType)
            If hService.ToInt32() = 0 Then
                CloseServiceHandle(hSCManager)
                Exit Sub
            End If

            ' Arguments are service type -1 (no change), start type 2 (automatic) and error
            ' control -1 (no change), with Nothing for every path, name and password, so only the
            ' start setting changes; bResult is not examined.
            Dim bResult As Boolean = ChangeServiceConfig(hService, CType(dwErrorControl, ServiceType), dwServiceType, dwErrorControl, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            '-------------------------------
            CloseServiceHandle(hService)
            CloseServiceHandle(hSCManager)
        Catch ex As Exception

        End Try
        'dwServiceType
        '   SERVICE_KERNEL_DRIVER (0x00000001)
        '   SERVICE_FILE_SYSTEM_DRIVER (0x00000002)
        '   SERVICE_INTERACTIVE_PROCESS (0x00000100)
        '   SERVICE_WIN32_OWN_PROCESS (0x00000010)
        '   SERVICE_WIN32_SHARE_PROCESS (0x00000020)
        '
        'dwStartType
        '   SERVICE_AUTO_START (0x00000002)
        '   SERVICE_BOOT_START (0x00000000)
        '   SERVICE_DEMAND_START (0x00000003)
        '   SERVICE_DISABLED (0x00000004)
        '   SERVICE_SYSTEM_START (0x00000001)
        '
        'dwErrorControl
        '   SERVICE_ERROR_CRITICAL (0x00000003)
        '   SERVICE_ERROR_IGNORE (0x00000000)
        '   SERVICE_ERROR_NORMAL (0x00000001)
        '   SERVICE_ERROR_SEVERE (0x00000002)
    End Sub

End Class
