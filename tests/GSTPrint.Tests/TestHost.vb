Imports System.Diagnostics
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Lays stand-in host installs with stubs/install-host.sh, each in a new temp folder with its own
''' registry folder, and runs, reads and closes what the tests start on them.
''' </summary>
Friend Module TestHost
    Friend ReadOnly BinDir As String = Path.GetDirectoryName(GetType(TestHost).Assembly.Location)
    Friend ReadOnly StubsDir As String = FindStubs()
    ''' <summary>Captions of the message boxes that ShowForm closed.</summary>
    Friend ReadOnly Captions As New List(Of String)

    Private Function FindStubs() As String
        Dim VarDir As String = BinDir
        Do Until Directory.Exists(Path.Combine(VarDir, "stubs", "LogicHost"))
            VarDir = Path.GetDirectoryName(VarDir)
        Loop
        Return Path.Combine(VarDir, "stubs")
    End Function

    ''' <summary>Installs a host and returns its folder; the registry is kept in its "registry".</summary>
    Friend Function Install() As String
        Dim VarDir As String = Path.Combine(Path.GetTempPath(), "gsthost-" & Path.GetRandomFileName())
        Dim VarInstall As Process = Start("bash", {Path.Combine(StubsDir, "install-host.sh"), VarDir, Path.Combine(BinDir, "Logic.VB.Main.dll")}, "MONO_REGISTRY_PATH=" & Path.Combine(VarDir, "registry"))
        VarInstall.WaitForExit()
        Assert.Equal(0, VarInstall.ExitCode)
        Return VarDir
    End Function

    ''' <summary>Starts a program with NAME=value settings added to its environment.</summary>
    Friend Function Start(ByVal paraFile As String, ByVal paraArgs As String(), ParamArray paraEnv As String()) As Process
        Dim VarInfo As New ProcessStartInfo(paraFile, String.Join(" ", paraArgs.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        For Each VarPair As String In paraEnv
            VarInfo.EnvironmentVariables(VarPair.Split("="c)(0)) = VarPair.Substring(VarPair.IndexOf("="c) + 1)
        Next
        Return Process.Start(VarInfo)
    End Function

    ''' <summary>Waits up to a minute for a window of that title on the test's display.</summary>
    Friend Function WaitForWindow(ByVal paraTitle As String) As Boolean
        For VarTry As Integer = 1 To 120
            Dim VarList As Process = Start("xwininfo", {"-root", "-tree"})
            Dim VarText As String = VarList.StandardOutput.ReadToEnd()
            VarList.WaitForExit()
            If VarText.Contains("""" & paraTitle & """") Then Return True
            Threading.Thread.Sleep(500)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Points the in-process host stand-in at a new install (LogicHost.ini beside Logic.VB.Main.dll,
    ''' a later line winning) and lays the sample layout beside the patch; returns the database.
    ''' </summary>
    Friend Function UseHost(ParamArray paraSettings As String()) As String
        Dim VarCommon As String = Path.Combine(Install(), "Common")
        File.WriteAllLines(Path.Combine(BinDir, "LogicHost.ini"), File.ReadAllLines(Path.Combine(VarCommon, "LogicHost.ini")).Concat({"DataPath=" & Path.Combine(VarCommon, "Data")}).Concat(paraSettings))
        File.Copy(Path.Combine(StubsDir, "GSTSaleBill.xml"), Path.Combine(BinDir, "GST_PrintConfig.xml"), True)
        Return Path.Combine(VarCommon, "Data", "C001.db")
    End Function

    ''' <summary>Runs SQL on a database; returns each row's values joined by "|".</summary>
    Friend Function Rows(ByVal paraDb As String, ByVal paraSQL As String) As String()
        Using VarConnection As New SqliteConnection("Data Source=" & paraDb)
            VarConnection.Open()
            Using VarCommand As SqliteCommand = VarConnection.CreateCommand()
                VarCommand.CommandText = paraSQL
                Dim VarTable As New DataTable
                VarTable.Load(VarCommand.ExecuteReader())
                Return VarTable.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Shows the patch form; while the test thread pumps messages, any other form that opens (a
    ''' message box) is closed and its caption kept in Captions.
    ''' </summary>
    Friend Function ShowForm() As Logic.GSTPrintingPatch.FrmGSTPrintingPatch
        Captions.Clear()
        Dim VarTimer As New Timer With {.Interval = 100}
        AddHandler VarTimer.Tick, Sub()
                                      For Each VarForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                          If Not TypeOf VarForm Is Logic.GSTPrintingPatch.FrmGSTPrintingPatch Then
                                              Captions.Add(VarForm.Text)
                                              VarForm.Close()
                                          End If
                                      Next
                                  End Sub
        VarTimer.Start()
        Dim VarPatch As New Logic.GSTPrintingPatch.FrmGSTPrintingPatch
        AddHandler VarPatch.FormClosed, Sub() VarTimer.Dispose()
        VarPatch.Show()
        Return VarPatch
    End Function

    Friend Function Find(Of T As Control)(ByVal paraForm As Form, ByVal paraName As String) As T
        Return CType(paraForm.Controls.Find(paraName, True)(0), T)
    End Function
End Module
