Imports System.Diagnostics

''' <summary>Jobs 1 to 4 of GSTPrint.exe, run under Mono as a user runs it, on the stand-in host.</summary>
Public Class LauncherTests

    ''' <summary>A copy of the built GSTPrint.exe under that name in a new folder.</summary>
    Private Shared Function CopyLauncher(ByVal paraName As String) As String
        Dim VarExe As String = Path.Combine(Path.GetTempPath(), "gstprint-" & Path.GetRandomFileName(), paraName & ".exe")
        Directory.CreateDirectory(Path.GetDirectoryName(VarExe))
        File.Copy(Path.Combine(BinDir, "GSTPrint.exe"), VarExe)
        Return VarExe
    End Function

    ''' <summary>Runs a launcher on a host, with the downloads stand-in when one is given.</summary>
    Private Shared Function RunLauncher(ByVal paraExe As String, ByVal paraHost As String, Optional ByVal paraServer As Process = Nothing) As Process
        Dim VarProxy As String = If(paraServer Is Nothing, "http://127.0.0.1:9", "http://127.0.0.1:" & paraServer.StandardOutput.ReadLine())
        Return Start("mono", {paraExe}, "MONO_REGISTRY_PATH=" & Path.Combine(paraHost, "registry"), "http_proxy=" & VarProxy)
    End Function

    <Fact>
    Public Sub GSTPrintMakesOneLauncherPerLayout()
        Dim VarExe As String = CopyLauncher("GSTPrint")
        Dim VarSettings As String = Path.Combine(Path.GetDirectoryName(VarExe), "PrintSettings")
        Directory.CreateDirectory(VarSettings)
        For Each VarName As String In {"GSTSaleBill.xml", "GSTSaleReturn.xml", "Old.exe", "Old.pdf", "Notes.txt"}
            File.WriteAllText(Path.Combine(VarSettings, VarName), "")
        Next
        ' With no host installed, the run goes on to "Patch cannot be run..." and waits there.
        Dim VarRun As Process = RunLauncher(VarExe, Path.GetDirectoryName(VarExe))
        Assert.True(WaitForWindow("GST Patch"))
        VarRun.Kill()
        Assert.Equal({"GSTSaleBill.exe", "GSTSaleBill.xml", "GSTSaleReturn.exe", "GSTSaleReturn.xml", "Notes.txt"}, Directory.GetFiles(VarSettings).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        Assert.Equal(File.ReadAllBytes(VarExe), File.ReadAllBytes(Path.Combine(VarSettings, "GSTSaleBill.exe")))
    End Sub

    <Fact>
    Public Sub LauncherDownloadsLayoutInstallsAndStartsPatch()
        Dim VarHost As String = Install()
        Dim VarCommon As String = Path.Combine(VarHost, "Common")
        Dim VarServer As Process = Start("python3", {Path.Combine(StubsDir, "downloads.py"), "0"})
        Try
            Dim VarRun As Process = RunLauncher(CopyLauncher("GSTSaleBill"), VarHost, VarServer)
            Assert.True(VarRun.WaitForExit(60000))
            Assert.Equal(File.ReadAllBytes(Path.Combine(StubsDir, "GSTSaleBill.xml")), File.ReadAllBytes(Path.Combine(VarCommon, "GST_PrintConfig.xml")))
            For Each VarName As String In {"Logic.GSTPrintingPatch.exe", "Logic.GSTPrintingPatch.exe.config", "System.Resources.Extensions.dll"}
                Assert.True(File.Exists(Path.Combine(VarCommon, VarName)), VarName)
            Next
            Dim VarPatch As String = Path.Combine(VarCommon, "Logic.GSTPrintingPatch.exe")
            Dim VarPid As String = Directory.GetDirectories("/proc").Select(AddressOf Path.GetFileName).FirstOrDefault(
                Function(d) d.All(AddressOf Char.IsDigit) AndAlso File.Exists("/proc/" & d & "/cmdline") AndAlso File.ReadAllText("/proc/" & d & "/cmdline").Contains(VarPatch))
            Assert.NotNull(VarPid)
            Process.GetProcessById(CInt(VarPid)).Kill()
        Finally
            VarServer.Kill()
        End Try
    End Sub

    ''' <summary>A patch file that cannot be copied into Common stops the run at an error message.</summary>
    <Fact>
    Public Sub LauncherReportsAFailedInstall()
        Dim VarHost As String = Install()
        ' A folder stands where the patch's config goes; Mono copies into a folder, so it holds one more of that name.
        Directory.CreateDirectory(Path.Combine(VarHost, "Common", "Logic.GSTPrintingPatch.exe.config", "Logic.GSTPrintingPatch.exe.config"))
        Dim VarServer As Process = Start("python3", {Path.Combine(StubsDir, "downloads.py"), "0"})
        Try
            Dim VarRun As Process = RunLauncher(CopyLauncher("GSTSaleBill"), VarHost, VarServer)
            Assert.True(WaitForWindow("Error"))
            VarRun.Kill()
            Assert.True(File.Exists(Path.Combine(VarHost, "Common", "GST_PrintConfig.xml")))
        Finally
            VarServer.Kill()
        End Try
    End Sub

    ''' <summary>An outdated host, and a download that fails, each stop the run at their message.</summary>
    <Theory>
    <InlineData(True, "GST Patch")>
    <InlineData(False, "Error")>
    Public Sub HostCheckAndFailedDownloadStopTheRun(ByVal paraOldHost As Boolean, ByVal paraTitle As String)
        Dim VarHost As String = Install()
        Dim VarCommon As String = Path.Combine(VarHost, "Common")
        If paraOldHost Then File.SetLastWriteTime(Path.Combine(VarCommon, "Logic.VB.Main.dll"), New DateTime(2017, 6, 9))
        Dim VarRun As Process = RunLauncher(CopyLauncher("GSTSaleBill"), VarHost)
        Assert.True(WaitForWindow(paraTitle))
        VarRun.Kill()
        Assert.False(File.Exists(Path.Combine(VarCommon, "GST_PrintConfig.xml")))
        Assert.False(File.Exists(Path.Combine(VarCommon, "Logic.GSTPrintingPatch.exe")))
    End Sub
End Class
