Imports System.IO
Imports Xunit

''' <summary>smlaunch's Update Programs with ftp_authorise installed in the Stocks8 folder, as an install puts it.</summary>
<Collection("UI")>
Public Class UpdateProgramsTests
    Private Shared ReadOnly Property Form As smlaunch.Main_Renamed
        Get
            Return UI.Get(Function() smlaunch.My.MyProject.Forms.Main_Renamed)
        End Get
    End Property

    Public Sub New()
        UI.Reset()
        For Each folder In {"C:\Stocks8\sm_update", "C:\Stocks8\progbackup", "C:\Stocks8\training"}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        File.WriteAllText("C:\Stocks8\smversion.ini", "MajorVersion=11" & vbCrLf & "MinorVersion=1e" & vbCrLf & "BitVersion=64" & vbCrLf)
        File.WriteAllText("C:\Stocks8\progbackup\Stock_Manager.accde", "backup")
        File.WriteAllText("C:\Stocks8\Stock_Manager.accde", "live")
        UI.Run(Sub() Form.Show())
    End Sub

    <Fact>
    Public Sub UpdatePrograms_RunsFtpAuthoriseAndPutsTheBackupProgramsBack()
        For Each f In Directory.GetFiles(Path.Combine(ProgramRun.Root, "006_StockManagerAuthorisation/src/bin/Debug/net48"))
            File.Copy(f, "C:\Stocks8\" & Path.GetFileName(f), True)
        Next
        Process.Start("chmod", "+x " & Drive.Linux("C:\Stocks8\ftp_authorise.exe")).WaitForExit()
        File.WriteAllText("C:\Stocks8\ftp_status.txt", "6")
        File.WriteAllText("C:\Stocks8\sm_update\old.txt", "from the last update")
        ' The user closes ftp_authorise once it has left its status (the licence server refuses here).
        Dim closer As New Threading.Thread(Sub()
                                               For i = 1 To 300
                                                   Threading.Thread.Sleep(100)
                                                   If File.Exists("C:\Stocks8\ftp_status.txt") AndAlso File.ReadAllText("C:\Stocks8\ftp_status.txt").Trim <> "6" Then Exit For
                                               Next
                                               EndFtpAuthorise()
                                           End Sub)
        closer.Start()
        Dialogs.Answers.Enqueue(DialogResult.Yes)

        ' smlaunch runs from a folder other than ftp_authorise's, as when a user starts it.
        Dim here = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetTempPath()
        Try
            UI.Run(Sub() Form.UpdateButton.PerformClick())
        Finally
            Environment.CurrentDirectory = here
        End Try

        closer.Join()
        Assert.Equal("Anti-virus software may interfere", Dialogs.Messages(0).Substring(0, 33))
        Assert.StartsWith("There was a problem downloading the update.", Dialogs.Messages(1))
        Assert.False(File.Exists("C:\Stocks8\sm_update\old.txt"))
        Assert.Equal("2", File.ReadAllText("C:\Stocks8\ftp_status.txt").Trim)
        Assert.Equal("backup", File.ReadAllText("C:\Stocks8\Stock_Manager.accde"))
    End Sub

    ''' <summary>Ends the ftp_authorise that smlaunch started from this process, by its id.</summary>
    Private Shared Sub EndFtpAuthorise()
        Dim own = CStr(Process.GetCurrentProcess().Id)
        For Each p In Process.GetProcesses()
            Try
                If File.ReadAllText("/proc/" & p.Id & "/stat").Split(")"c).Last.Split(" "c)(2) = own AndAlso
                    File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("ftp_authorise.exe") Then p.Kill()
            Catch ex As Exception ' it ended meanwhile
            End Try
        Next
    End Sub

    <Fact>
    Public Sub ADownloadedRelease_IsInstalledAsTheCodeSays()
        For Each name In {"Stock_Manager.accde", "Group_Reports.accde", "releasenotes.pdf", "Tool.exe", "smlaunch.exe"}
            File.WriteAllText("C:\Stocks8\sm_update\" & name, "new " & name)
        Next
        File.WriteAllText("C:\Stocks8\ftp_status.txt", "7")

        UI.Run(Sub()
                   Assert.True(smlaunch.UpdateStatus.isDownloadComplete())
                   GetType(smlaunch.Main_Renamed).GetMethod("updateExecutables", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, Nothing)
                   Assert.True(Form.installProgramsToBackup())
                   Assert.True(Form.restoreBackupPrograms())
               End Sub)

        Assert.Equal("new Tool.exe", File.ReadAllText("C:\Stocks8\Tool.exe"))
        Assert.False(File.Exists("C:\Stocks8\smlaunch.exe"))
        Assert.Equal("new Stock_Manager.accde", File.ReadAllText("C:\Stocks8\progbackup\Stock_Manager.accde"))
        Assert.Equal("new Group_Reports.accde", File.ReadAllText("C:\Stocks8\Group_Reports.accde"))
        Assert.Equal("new Stock_Manager.accde", File.ReadAllText("C:\Stocks8\Stock_Manager.accde"))
        Assert.Equal("new releasenotes.pdf", File.ReadAllText("C:\Stocks8\training\releasenotes.pdf"))
        Assert.Empty(Dialogs.Messages)
    End Sub
End Class
