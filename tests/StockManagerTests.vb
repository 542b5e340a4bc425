Imports System.IO
Imports Xunit

<Collection("UI")>
Public Class StockManagerTests
    Private Const Program = "005_StockManager/src/bin/Debug/net48/StockManager.exe"
    Private Const Local = "C:\Stocks8\linksend\out1"
    ' This machine's SFTP server has a host key of its own: the program's setting points at it.
    Private Const FixedKey = "ssh-ed25519 255 1gx2w8Rtv3wCgi7Jh8myf/KVd72cRQbow03UP8P095Q="
    Private Shared ReadOnly Configured As String = ProgramRun.CopyWithConfig(Program, Function(c) c.Replace(FixedKey, Server.Fingerprint))

    Public Sub New()
        UI.Reset()
        Server.Clear()
        Server.MakeFolder("/rl/remote")
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local)
        File.Delete("C:\Stocks8\rl_ftp_flag.txt")
        File.Delete("C:\Stocks8\rl_ftp_log.txt")
    End Sub

    Private Function Transfer(command As String, Optional remote As String = "/rl/remote", Optional password As String = Nothing, Optional fileOrOutlet As String = "outlet1_a.zip", Optional program As String = Nothing, Optional clicks As String = Nothing) As ProgramRun
        Return New ProgramRun(If(program, Configured), String.Join(" ", command, "127.0.0.1", Server.SftpPort, Server.User, If(password, Server.Password), remote, """" & Local & """", fileOrOutlet),
                              seconds:=15, clicks:=clicks)
    End Function

    <Fact>
    Public Sub Send_UploadsTheFileLogsFlagsAndCloses()
        File.WriteAllText(Local & "\outlet1_a.zip", "products")

        Dim run = Transfer("send")

        Assert.True(run.Ended, run.Output)
        Assert.Equal("products", File.ReadAllText(Server.Local("/rl/remote/outlet1_a.zip")))
        Assert.Equal("OK", File.ReadAllText("C:\Stocks8\rl_ftp_flag.txt").Trim)
        Dim log = File.ReadAllLines("C:\Stocks8\rl_ftp_log.txt")
        Assert.Equal(Local, log(0))
        Assert.StartsWith("Login ", log(1))
        Assert.StartsWith("Send file ", log(3))
    End Sub

    <Fact>
    Public Sub Send_WithNoLocalFile_SendsNothingAndStaysOpen()
        Dim run = Transfer("send")

        Assert.Equal(3, run.ExitCode)
        Assert.Empty(Directory.GetFiles(Server.Local("/rl/remote")))
        Assert.False(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))
    End Sub

    <Fact>
    Public Sub Receive_DownloadsTheOutletsFilesOnlyAndCloses()
        For Each name In {"audit1-3.mdb", "outlet1.zip", "outlet1_x.txt", "outlet12.zip", "audit2-1.mdb"}
            Server.Put("/rl/remote/" & name, name)
        Next

        Dim run = Transfer("receive", fileOrOutlet:="1")

        Assert.True(run.Ended, run.Output)
        Assert.Equal({"audit1-3.mdb", "outlet1.zip", "outlet1_x.txt"}, Directory.GetFiles(Local).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.Equal("outlet1.zip", File.ReadAllText(Local & "\outlet1.zip"))
        Assert.True(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))
    End Sub

    <Fact>
    Public Sub Receive_WithNoMatch_WritesNoFlag()
        Server.Put("/rl/remote/outlet2.zip")

        Dim run = Transfer("receive", fileOrOutlet:="1")

        Assert.True(run.Ended, run.Output)
        Assert.False(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))
    End Sub

    <Fact>
    Public Sub Receive_WithMoreMatchesThanItHoldsOrAFailedDownload_WritesNoFlag()
        For i = 1 To 52
            Server.Put("/rl/remote/outlet1_" & i & ".txt")
        Next

        Dim run = Transfer("receive", fileOrOutlet:="1")

        Assert.True(run.Ended, run.Output)
        Assert.False(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))

        ' a file the server's user may not read
        Server.Clear()
        Server.Put("/rl/remote/outlet1.zip")
        Process.Start("chmod", "000 " & Server.Local("/rl/remote/outlet1.zip")).WaitForExit()

        run = Transfer("receive", fileOrOutlet:="1")

        Assert.True(run.Ended, run.Output)
        Assert.False(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheRemoteFolderFlagsAndCloses()
        Server.Put("/rl/remote/sub/outlet1.zip")

        Dim run = Transfer("delete")

        Assert.True(run.Ended, run.Output)
        Assert.False(Directory.Exists(Server.Local("/rl/remote")))
        Assert.True(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))
    End Sub

    <Fact>
    Public Sub LoginFailures_ShowTheirErrorAndStayOpen()
        File.WriteAllText(Local & "\outlet1_a.zip", "products")

        ' the fixed host key that the program has by default is not this server's
        For Each attempt In {Transfer("send", program:=Program), Transfer("send", password:="wrong")}
            Assert.True(attempt.ExitCode = 3, attempt.Output)
            Assert.Single(attempt.Messages)
            Assert.Contains("send" & "|" & "127.0.0.1", attempt.Messages(0))
        Next
        Assert.False(File.Exists(Server.Local("/rl/remote/outlet1_a.zip")))
        Assert.False(File.Exists("C:\Stocks8\rl_ftp_flag.txt"))
    End Sub

    <Fact>
    Public Sub WrongArgumentCount_ShowsTheArgumentsItGot()
        Dim run As New ProgramRun(Configured, "send 127.0.0.1", seconds:=15)

        Assert.Equal("Invalid arguments", run.Messages(0))
        Assert.StartsWith("3|", run.Messages(1))
        Assert.EndsWith("|send|127.0.0.1|", run.Messages(1))
        Assert.Equal(3, run.ExitCode)
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheWindowLeftOpenByAFailedTransfer()
        Dim run = Transfer("send", clicks:="QuitButton")

        Assert.True(run.Ended, run.Output)
    End Sub
End Class
