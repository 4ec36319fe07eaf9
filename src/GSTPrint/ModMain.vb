' The launcher installs the printing patch into the host program's Common folder. GenerateFiles
' runs first, and only when this executable is named GSTPRINT: it then makes one renamed copy of
' itself per layout. StartInstaller then checks the host's Logic.VB.Main.dll and downloads the
' layout that matches this executable's name. Next it unpacks the embedded patch zip through a zip
' library loaded by reflection, and starts the patch. The steps run in that order, so a run that
' stops early leaves Common without the patch files.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Public Module ModMain

    <STAThread()>
    Public Sub Main()
        StartInstaller()
    End Sub


    ''' <summary>
    ''' Any failure shows a message box and ends the run. The inner handler covers unpacking and
    ''' copying, and the outer handler covers everything before that.
    ''' </summary>
    Private Sub StartInstaller()


        Try
            GenerateFiles()

            Dim ExtractDir, TempName, InstallPath, LogicLibPath As String

            ExtractDir = Path.GetTempPath
            ' GetTempFileName creates a file in the temp folder. The folder made from its name
            ' without the extension sits beside that file, so each run unpacks into a folder of
            ' its own.
            TempName = Path.GetFileNameWithoutExtension(Path.GetTempFileName)
            ExtractDir = Path.Combine(ExtractDir, TempName)
            If Not Directory.Exists(ExtractDir) Then
                Directory.CreateDirectory(ExtractDir)
            End If
            ' An empty installpath value makes Common a path relative to the current directory, so
            ' the dll check below then fails.
            InstallPath = Registry.GetValue("HKEY_LOCAL_MACHINE\Software\CysaVia\nxeeZee", "installpath", "")

            InstallPath = Path.Combine(InstallPath, "Common")

            LogicLibPath = Path.Combine(InstallPath, "Logic.VB.Main.dll")


            If File.Exists(LogicLibPath) Then
                Dim fileInfo = New FileInfo(LogicLibPath)

                Dim lastWriteTime As DateTime = fileInfo.LastWriteTime
                ' The comparison is against midnight, so a dll written at any time on that day
                ' passes. One dated the day before, as in the tests, stops the run with the "GST
                ' Patch" message.
                If lastWriteTime < DateSerial(2017, 6, 10) Then
                    MsgBox("Latest application update missing. Please update your application to use this patch", MsgBoxStyle.Information, "GST Patch")
                    Application.Exit()
                    Exit Sub
                End If
            Else

                MsgBox("Patch cannot be run. Logic installation files are missing", MsgBoxStyle.Information, "GST Patch")
                Application.Exit()
                Exit Sub
            End If

            ' DownloadPrintFile has already shown its own message when it returns False. No files
            ' have been unpacked or copied at this point.
            If DownloadPrintFile(InstallPath) = False Then

                Exit Sub
            End If

            If Not Directory.Exists(ExtractDir) Then
                Directory.CreateDirectory(ExtractDir)
            End If

            Try

                File.WriteAllBytes(Path.Combine(ExtractDir, "C1.C1Zip.2.dll"), My.Resources.C1_C1Zip_2)
                File.WriteAllBytes(Path.Combine(ExtractDir, "LogicGSTPatch.zip"), My.Resources.LogicGSTPatch)

                Dim asm As Assembly = Assembly.LoadFrom(Path.Combine(ExtractDir, "C1.C1Zip.2.dll"))

                Dim type = asm.[GetType]("C1.C1Zip.C1ZipFile")

                If (type IsNot Nothing) Then
                    ' Try to create
                    Dim obj = Activator.CreateInstance(type)
                    ' obj is an Object, so Open, Entries, Extract and FileName are all resolved by
                    ' late binding at run time.
                    obj.Open(Path.Combine(ExtractDir, "LogicGSTPatch.zip"))

                    For Each entry As Object In obj.Entries
                        entry.Extract(Path.Combine(ExtractDir, entry.FileName))

                        If File.Exists(Path.Combine(ExtractDir, entry.FileName)) Then
                            ' Each entry is copied flat by file name only, overwriting any
                            ' existing file. An entry "sub/a.dll" would land as Common\a.dll.
                            File.Copy(Path.Combine(ExtractDir, entry.FileName), Path.Combine(InstallPath, Path.GetFileName(entry.FileName)), True)
                        End If


                    Next

                End If

                Dim patchExePath = Path.Combine(InstallPath, "Logic.GSTPrintingPatch.exe")

                If File.Exists(patchExePath) Then
                    ' The patch is started without waiting for it, and the launcher then exits.
                    System.Diagnostics.Process.Start(patchExePath)
                End If


            Catch ex As Exception
                ' A copy that fails, for example because a folder stands where a file should go,
                ' ends the run here under the title "Error".
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                Application.Exit()
            End Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
        End Try

        Application.Exit()
    End Sub


    ''' <summary>
    ''' The layout file on the server is named after this executable. GSTSaleBill.exe fetches
    ''' GSTSaleBill.xml and saves it as GST_PrintConfig.xml in Common. Any exception shows a message
    ''' and returns False.
    ''' </summary>
    Private Function DownloadPrintFile(ByVal DownloadPath As String) As Boolean

        Try

            Dim client As New WebDownload

            Dim AppName As String = Path.GetFileNameWithoutExtension(Application.ExecutablePath) + ".xml"

            Dim fileName = Path.Combine(DownloadPath, "GST_PrintConfig.xml")

            client.DownloadFile("http://downloads.example/GST/Printing/PrintingSettings/" + AppName, fileName)

            Return True
        Catch ex As Exception
            MsgBox("Unable to download print file. The file might have been removed from server or you have renamed the application. Please run the downloaded application with same name as it is downloaded", MsgBoxStyle.Information, "Error")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' The name check ignores case, but the extension checks below are case-sensitive: ".XML" is
    ''' not matched. All errors are swallowed, including a missing PrintSettings folder.
    ''' </summary>
    Private Sub GenerateFiles()
        Dim printpath As String
        Try
            printpath = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "PrintSettings")

            If Not Path.GetFileNameWithoutExtension(Application.ExecutablePath).ToUpper = "GSTPRINT" Then
                Exit Sub
            End If


            For Each fName As String In Directory.GetFiles(printpath)
                ' Old launchers are deleted first, so a layout whose .xml has been removed loses
                ' its .exe. The running executable lies outside PrintSettings and is not touched.
                If Path.GetExtension(fName) = ".pdf" Or Path.GetExtension(fName) = ".exe" Then
                    Try
                        File.Delete(fName)
                    Catch ex As Exception
                    End Try
                End If
            Next

            For Each fName As String In Directory.GetFiles(printpath)
                If Path.GetExtension(fName) = ".xml" Then
                    Dim Origin = Application.ExecutablePath
                    ' A folder with GSTSaleBill.xml and GSTSaleReturn.xml gains GSTSaleBill.exe
                    ' and GSTSaleReturn.exe, each a byte-for-byte copy of this executable.
                    Dim dest = Path.Combine(printpath, Path.GetFileNameWithoutExtension(fName) + ".exe")
                    File.Copy(Origin, dest, True)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

End Module
