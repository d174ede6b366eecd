<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Files
    ''' <summary>
    ''' A fresh folder under the temp path, named by a 32-hex-digit GUID, so tests never share
    ''' files.
    ''' </summary>
    Function NewDir() As String
        NewDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewDir)
    End Function

    ''' <summary>
    ''' Creates the parent folders first, so names with slashes such as "web/SERVERDATA/d" can be
    ''' written in one call.
    ''' </summary>
    Sub Put(ByVal strDir As String, ByVal strName As String, ByVal strText As String)
        Directory.CreateDirectory(Path.GetDirectoryName(strDir + "/" + strName))
        File.WriteAllText(strDir + "/" + strName, strText)
    End Sub

    Function Read(ByVal strDir As String, ByVal strName As String) As String
        Return File.ReadAllText(strDir + "/" + strName)
    End Function
End Module

Public Class RuleTests
    ''' <summary>
    ''' Parts compare as numbers, not text: 2 is less than 10 in the third part, although "2" sorts
    ''' after "10" as a string. Equal versions are not smaller.
    ''' </summary>
    <Fact> Sub VersionsCompareNumberByNumber()
        Dim objFix As New FixProcess
        Assert.True(objFix.IsVersionSmaller("1.1.2.0", "1.1.10.0"))
        Assert.False(objFix.IsVersionSmaller("1.10", "1.9"))
        Assert.False(objFix.IsVersionSmaller("1.2.0", "1.2.0"))
    End Sub

    ''' <summary>
    ''' "Version=1=2" splits into three parts and is skipped. The spaced second line is trimmed to
    ''' 1.2.3. A folder without the file gives False.
    ''' </summary>
    <Fact> Sub ReadKeyValueTakesTwoPartVersionLine()
        Dim strDir As String = NewDir()
        Put(strDir, "IBMISSVR.CFG", "Version=1=2" + vbLf + " Version = 1.2.3 " + vbLf)
        Assert.True(New FixProcess().ReadKeyValue(strDir))
        Assert.Equal("1.2.3", SubMain.VerKeyValue)
        Assert.False(New FixProcess().ReadKeyValue(strDir + "/none"))
    End Sub

    ''' <summary>
    ''' The parent key exists but the last key in the path does not, and the expected result is an
    ''' empty string rather than an exception.
    ''' </summary>
    <Fact> Sub MissingLastKeyGivesEmptyValue()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\FixPackTests").Close()
        Dim objKey As New UserRegistryKey With {.KeyPath = "SOFTWARE\FixPackTests\None", .KeyValueName = "InstallPath"}
        Assert.Equal("", New FixProcess().GetRegValue(objKey))
    End Sub

    ''' <summary>
    ''' At the root and under web, both CFG files and the SERVERDATA folders are left out. Only a
    ''' and web/c reach the destination.
    ''' </summary>
    <Fact> Sub CopySkipsServerDataAndCfgFiles()
        Dim strSource As String = NewDir(), strDest As String = NewDir()
        For Each strName As String In {"a", "IBMISSVR.CFG", "IBMISLIS.CFG", "SERVERDATA/b", "web/c", "web/IBMISLIS.CFG", "web/SERVERDATA/d"}
            Put(strSource, strName, "")
        Next
        Dim objInstaller As New Installer(strSource, strDest)
        Call New FixProcess().CopySourceFiles(objInstaller, "")
        Assert.True(objInstaller.SuccessInstall)
        Assert.Equal({strDest + "/a", strDest + "/web/c"}, Directory.GetFiles(strDest, "*", SearchOption.AllDirectories).OrderBy(Function(s) s))
    End Sub
End Class

Public Class JobTests
    ' A package folder (the program, its Readme and FixPack), an installed server folder and Mono's registry.
    Private Function Scene() As String
        Dim t As String = NewDir()
        Dim strValue As String = "<values><value name=""{0}"" type=""string"">{1}</value></values>"
        Put(t, "pkg/FixPack/IBMISSVR.CFG", "Version=1.1.3.0")
        Put(t, "pkg/FixPack/IBMISLIS.CFG", "new")
        Put(t, "pkg/FixPack/web/a.aspx", "new")
        Put(t, "pkg/FixPack/web/SERVERDATA/d", "new")
        Put(t, "pkg/Readme.txt", "new")
        Put(t, "srv/IBMISSVR.CFG", ";c" + vbCrLf + "Version=1.1.2.0" + vbCrLf + "Trace=1")
        Put(t, "srv/IBMISLIS.CFG", "old")
        Put(t, "srv/web/SERVERDATA/d", "old")
        Put(t, "reg/LocalMachine/software/ibm/db2/values.xml", String.Format(strValue, "Version", "8"))
        Put(t, "reg/LocalMachine/software/microsoft/inetstp/values.xml", String.Format(strValue, "MajorVersion", "6"))
        ' InstallPath is how the program finds srv, so the test never touches a real install.
        Put(t, "reg/LocalMachine/software/ibm/isecserver/values.xml", String.Format(strValue, "InstallPath", t + "/srv"))
        Put(t, "reg/LocalMachine/system/currentcontrolset/services/aspnet_state/values.xml", String.Format(strValue, "Start", "3"))
        ' The program is copied beside the FixPack folder, as it sits in a shipped package.
        File.Copy(AppDomain.CurrentDomain.BaseDirectory + "/FixPack1Common.exe", t + "/pkg/FixPack1Common.exe")
        Return t
    End Function

    Private Function Start(ByVal t As String, ByVal strDisplay As String) As Process
        Dim strRoot As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test's output folder until it finds the stubs folder. Putting that
        ' folder first on PATH lets stub commands replace real ones.
        Do Until Directory.Exists(strRoot + "/stubs")
            strRoot = Path.GetDirectoryName(strRoot.TrimEnd("/"c))
        Loop
        Dim objInfo As New ProcessStartInfo("mono", """" + t + "/pkg/FixPack1Common.exe""") With {.UseShellExecute = False, .RedirectStandardError = True}
        ' MONO_IOMAP lets Windows-style paths resolve case-insensitively. MONO_REGISTRY_PATH
        ' points the registry at reg. ISEC_IISRESET_LOG is where the stub records its arguments.
        objInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        objInfo.EnvironmentVariables("MONO_REGISTRY_PATH") = t + "/reg"
        objInfo.EnvironmentVariables("ISEC_IISRESET_LOG") = t + "/iis.log"
        objInfo.EnvironmentVariables("PATH") = strRoot + "/stubs:" + objInfo.EnvironmentVariables("PATH")
        ' With no display given, DISPLAY keeps the inherited value.
        If strDisplay <> "" Then objInfo.EnvironmentVariables("DISPLAY") = strDisplay
        Return Process.Start(objInfo)
    End Function

    Private Function XTool(ByVal strDisplay As String, ByVal strArgs As String) As String
        Dim objInfo As New ProcessStartInfo("xdotool", strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        objInfo.EnvironmentVariables("DISPLAY") = strDisplay
        Return Process.Start(objInfo).StandardOutput.ReadToEnd()
    End Function

    <Fact> Sub FixPackUpdatesServerFolder()
        Dim t As String = Scene()
        Dim objProcess As Process = Start(t, "")
        ' A run that hangs is killed after 60 s, and the exit-code assertion then reports it.
        If Not objProcess.WaitForExit(60000) Then objProcess.Kill()
        Assert.Equal(0, objProcess.ExitCode)
        Assert.Equal("new", Read(t, "srv/web/a.aspx"))
        Assert.Equal("new", Read(t, "srv/Readme.txt"))
        ' Both the CFG files and the SERVERDATA contents must keep their installed text, even
        ' though the package carries new copies.
        Assert.Equal("old", Read(t, "srv/IBMISLIS.CFG"))
        Assert.Equal("old", Read(t, "srv/web/SERVERDATA/d"))
        ' Only the Version value changes; the comment line, the Trace line and the CRLF line ends
        ' are kept.
        Assert.Equal(";c" + vbCrLf + "Version=1.1.3.0" + vbCrLf + "Trace=1", Read(t, "srv/IBMISSVR.CFG"))
        ' The stub was called twice, /stop and then /start, around the copy.
        Assert.Equal({"/stop", "/start"}, File.ReadAllLines(t + "/iis.log"))
        Directory.Delete(t, True)
    End Sub

    <Fact> Sub MissingIISKeyStopsWithMessage()
        Dim t As String = Scene()
        ' Removing the IIS key is expected to make the program show a dialog and exit with code 1.
        Directory.Delete(t + "/reg/LocalMachine/software/microsoft", True)
        Dim strDisplay As String = Environment.GetEnvironmentVariable("DISPLAY")
        Dim objX As Process = Nothing
        If strDisplay = "" Then
            ' With -displayfd 1, Xvfb writes the display number it picked to standard output, so
            ' the first line gives ":N".
            objX = Process.Start(New ProcessStartInfo("Xvfb", "-displayfd 1") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            strDisplay = ":" + objX.StandardOutput.ReadLine()
        End If
        Dim objProcess As Process = Nothing
        Dim blnShown As Boolean = False
        ' Mono's WinForms at times cannot open the display and the program ends without a dialog: run it again then.
        For intTry As Integer = 1 To 3
            objProcess = Start(t, strDisplay)
            ' Polls for up to 60 s (120 × 500 ms). Each time the window is found, Return is sent
            ' to dismiss the dialog.
            For i As Integer = 1 To 120
                If objProcess.WaitForExit(500) Then Exit For
                ' Mono mis-encodes a non-ASCII title in WM_NAME, which xdotool searches: match its ASCII head.
                If XTool(strDisplay, "search --name ISec") <> "" Then
                    blnShown = True
                    XTool(strDisplay, "key Return")
                End If
            Next
            If Not objProcess.HasExited Then objProcess.Kill()
            ' A retry happens only when no dialog appeared and standard error shows the display
            ' failure; any other outcome is final.
            If blnShown OrElse Not objProcess.StandardError.ReadToEnd().Contains("Could not open display") Then Exit For
        Next
        If objX IsNot Nothing Then objX.Kill()
        Assert.True(blnShown)
        Assert.Equal(1, objProcess.ExitCode)
        ' The log file's absence proves IIS was never stopped.
        Assert.False(File.Exists(t + "/iis.log"))
        Directory.Delete(t, True)
    End Sub
End Class
