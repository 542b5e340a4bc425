Imports System.IO
Imports Xunit

<Collection("UI")>
Public Class FTPLinkTests
    Private Const Program = "010_RaldeRix/src/bin/Debug/net48/FTP_Link.exe"
    Private Const Outlet = "C:\Stocks8\hhcomms\out1"
    Private Const Log = "C:\Stocks8\calsavex_ftp.log"

    Public Sub New()
        Server.Clear()
        Server.MakeFolder("/stocks")
        For Each folder In {"C:\Stocks8\hhcomms", "C:\Stocks8\out1"}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        Directory.CreateDirectory(Outlet)
        For Each name In {"hh_products1.txt", "hh_config.txt", "hh_sections.txt", "hh_subsections.txt", "hh_count_order1.txt", "not_sent.txt"}
            File.WriteAllText(Outlet & "\" & name, name)
        Next
        File.Delete(Log)
        Settings(sftpDefault:=True)
    End Sub

    ''' <summary>Writes ftp_server_settings.txt: an SFTP and an FTP row for the local servers.</summary>
    Friend Shared Sub Settings(Optional sftpDefault As Boolean = False, Optional ftpDefault As Boolean = False, Optional passive As Integer = 1, Optional password As String = "ftptest")
        Directory.CreateDirectory("C:\Stocks8")
        File.WriteAllText("C:\Stocks8\ftp_server_settings.txt",
            $"""Local SFTP"",""127.0.0.1"",{Server.SftpPort},""ftptest"",""{password}"",""/stocks"",{If(sftpDefault, 1, 0)},""{Server.Fingerprint}"",0" & vbCrLf &
            $"""Local FTP"",""127.0.0.1"",{Server.FtpPort},""ftptest"",""{password}"",""/stocks"",{If(ftpDefault, 1, 0)},"""",{passive}" & vbCrLf)
    End Sub

    Private Shared Function Link(Optional clicks As String = "", Optional answers As String = "", Optional args As String = "L 1 ""Main Bar"" ""C:\Stocks8""") As ProgramRun
        Return New ProgramRun(Program, args, answers, 40, clicks)
    End Function

    Private Shared Function LogText() As String
        Return If(File.Exists(Log), File.ReadAllText(Log), "")
    End Function

    <Fact>
    Public Sub Start_TakesFoodOrLiquorAndTheOutletAndLogsIn()
        Dim liquor = Link()
        Dim food = Link(args:="F 2 ""Grill Room"" ""C:\Stocks8""")

        Assert.Equal("FTP Link - Liquor", liquor.Text("Main_Renamed"))
        Assert.Contains("Connected", liquor.Text("StatusText"))
        Assert.Equal("Main Bar", liquor.Text("OutName"))
        Assert.Equal("FTP Link - Food", food.Text("Main_Renamed"))
        Assert.Equal("2", food.Text("outid"))
        Assert.Matches("L   1 +Main Bar +Successful login to Local SFTP", LogText())
        Assert.Matches("F   2 +Grill Room +Successful login to Local SFTP", LogText())
        Assert.Contains("Launch", LogText())
    End Sub

    <Fact>
    Public Sub Start_WithFewerArgumentsOrNoHomeFolder_SaysSoAndEnds()
        Dim fewer = Link(args:="L 1 ""Main Bar""")
        Dim noHome = Link(args:="L 1 ""Main Bar"" ""C:\NoSuchHome""")

        Assert.True(fewer.Ended)
        Assert.StartsWith("Incorrect number of arguments", fewer.Messages(0))
        Assert.True(noHome.Ended)
        Assert.Equal({"Cannot find home folder C:\NoSuchHome"}, noHome.Messages)
    End Sub

    <Fact>
    Public Sub Login_OverFtpPassiveActiveAndSftp_SetsTheButtons()
        Server.Put("/stocks/liquor/from_handheld/out1/3/hh_count1.txt")
        For Each passive In {1, 0}
            Settings(ftpDefault:=True, passive:=passive)
            Dim ftp = Link()
            Assert.Contains("Connecting to Local FTP...", ftp.Text("StatusText"))
            Assert.Contains("The following handhelds have uploaded data : 3", ftp.Text("StatusText"))
            Assert.Equal("Retrieve Count", ftp.Text("RetrieveButton"))
        Next
        Directory.Delete(Server.Local("/stocks/liquor/from_handheld/out1/3"), True)
        File.Delete(Outlet & "\hh_config.txt")
        Settings(sftpDefault:=True)

        Dim sftp = Link()

        Assert.Contains("Connecting to Local SFTP...", sftp.Text("StatusText"))
        Assert.Contains("No files to retrieve for this outlet", sftp.Text("StatusText"))
        Assert.Equal("Retrieve Count [disabled]", sftp.Text("RetrieveButton"))
        Assert.Equal("Send Products [disabled]", sftp.Text("SendButton"))
        Assert.Contains("No files to send. Have you done a 'Prepare Data' in StockManager?", sftp.Messages)
    End Sub

    <Fact>
    Public Sub Login_WithSettingsAsFTPMonitorSavesThemWithoutKeyOrPassiveMode()
        File.WriteAllText("C:\Stocks8\ftp_server_settings.txt", $"""Local FTP"",""127.0.0.1"",{Server.FtpPort},""ftptest"",""ftptest"",""/stocks"",1" & vbCrLf)

        Dim run = Link()

        Assert.Contains("Connected", run.Text("StatusText"))
        Assert.Contains("Successful login to Local FTP", LogText())
        Assert.True(File.Exists("C:\Stocks8\ftp_server_settings.txt"))
    End Sub

    <Fact>
    Public Sub Login_WithNoDefaultServerOrAWrongPassword_SaysSoAndLeavesTheButtonsOff()
        Settings()
        Dim noDefault = Link()
        Settings(sftpDefault:=True, password:="wrong")
        Dim wrong = Link()

        Assert.Contains("No default server is set.", noDefault.Text("StatusText"))
        Assert.Single(wrong.Messages)
        For Each attempt In {noDefault, wrong}
            Assert.Equal("Send Products [disabled]", attempt.Text("SendButton"))
            Assert.Equal("Retrieve Count [disabled]", attempt.Text("RetrieveButton"))
            Assert.EndsWith("[disabled]", attempt.Text("TidyButton"))
        Next
    End Sub

    <Fact>
    Public Sub Send_PutsTheOutletsFilesInItsNewFolder()
        Server.Put("/stocks/liquor/to_handheld/out1_Old_Name/hh_products1.txt")
        Server.Put("/stocks/liquor/to_handheld/out2_Other/hh_products1.txt")

        Dim run = Link("SendButton")

        Dim folder = Server.Local("/stocks/liquor/to_handheld/out1_Main_Bar/")
        For Each name In {"hh_products1.txt", "hh_config.txt", "hh_sections.txt", "hh_subsections.txt", "hh_count_order1.txt"}
            Assert.Equal(name, File.ReadAllText(folder & name))
        Next
        Assert.False(Directory.Exists(Server.Local("/stocks/liquor/to_handheld/out1_Old_Name")))
        Assert.True(Directory.Exists(Server.Local("/stocks/liquor/to_handheld/out2_Other")))
        Assert.True(Directory.Exists(Server.Local("/stocks/liquor/from_handheld/out1")))
        Assert.False(File.Exists(Outlet & "\not_sent.txt"))
        Assert.Contains("All files sent to FTP Server", run.Text("StatusText"))
        Assert.Contains("Send products successful", LogText())
    End Sub

    <Fact>
    Public Sub Retrieve_BringsEachHandheldsFilesToTheOutlet()
        Server.Put("/stocks/liquor/from_handheld/out1/3/hh_audit1.txt", "audit 3")
        Server.Put("/stocks/liquor/from_handheld/out1/3/hh_change1.txt", "change 3")
        Server.Put("/stocks/liquor/from_handheld/out1/3/hh_count1.txt", "count 3")
        Server.Put("/stocks/liquor/from_handheld/out1/7/hh_audit1.txt", "audit 7")
        Server.Put("/stocks/liquor/from_handheld/out1/7/hh_count1.txt", "count 7")

        Dim run = Link("RetrieveButton", "Yes")

        For Each pair In {({"hh3_audit.txt", "audit 3"}), ({"hh3_change.txt", "change 3"}), ({"hh3_count1.txt", "count 3"}), ({"hh7_audit.txt", "audit 7"}), ({"hh7_count1.txt", "count 7"})}
            Assert.Equal(pair(1), File.ReadAllText(Outlet & "\" & pair(0)))
            Assert.Equal(pair(1), File.ReadAllText("C:\Stocks8\out1\hhcomms\" & pair(0)))
        Next
        Assert.Contains("You should now use Read Stocks in StockManager", run.Messages)
        Assert.Contains("Retrieved count for hh 3", LogText())
        Assert.Contains("Retrieved count for hh 7", LogText())
    End Sub

    <Fact>
    Public Sub Retrieve_ReportsAHandheldWithoutItsAuditFile_EvenWithAnOldOneAtHand()
        File.WriteAllText(Outlet & "\hh4_audit.txt", "from the last count")
        Server.Put("/stocks/liquor/from_handheld/out1/4/hh_count1.txt")
        Server.Put("/stocks/liquor/from_handheld/out1/5/hh_audit1.txt")
        Server.Put("/stocks/liquor/from_handheld/out1/5/hh_count1.txt")

        Dim run = Link("RetrieveButton", "Yes")

        Assert.Contains("Failed to retrieve audit trail for hh 4", LogText())
        Assert.Contains("Retrieved count for hh 5", LogText())
        Assert.DoesNotContain("Retrieved count for hh 4", LogText())
        Assert.Contains("Some files may not have downloaded. Please retry.", run.Text("StatusText"))
        Assert.False(File.Exists("C:\Stocks8\out1\hhcomms\hh5_count1.txt"))
    End Sub

    <Fact>
    Public Sub Tidy_YesRemovesAllOutletsNoOnlyThisOne()
        For Each remote In {"/stocks/liquor/from_handheld/out1/3/a.txt", "/stocks/liquor/from_handheld/out2/3/a.txt",
                            "/stocks/liquor/to_handheld/out1_Main_Bar/a.txt", "/stocks/liquor/to_handheld/out2_Other/a.txt"}
            Server.Put(remote)
        Next

        Dim onlyThis = Link("TidyButton", "No")

        Assert.False(Directory.Exists(Server.Local("/stocks/liquor/from_handheld/out1")))
        Assert.False(Directory.Exists(Server.Local("/stocks/liquor/to_handheld/out1_Main_Bar")))
        Assert.True(File.Exists(Server.Local("/stocks/liquor/from_handheld/out2/3/a.txt")))
        Assert.True(File.Exists(Server.Local("/stocks/liquor/to_handheld/out2_Other/a.txt")))
        Assert.Contains("Tidy complete", onlyThis.Text("StatusText"))

        Link("TidyButton", "Yes")

        Assert.False(Directory.Exists(Server.Local("/stocks/liquor/from_handheld")))
        Assert.False(Directory.Exists(Server.Local("/stocks/liquor/to_handheld")))
    End Sub

    <Fact>
    Public Sub ViewLog_OpensTheLogInItsViewer()
        Dim viewerLog = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("VIEWER_LOG", viewerLog)
        Try
            Link("ViewLogButton")
            ' The viewer runs beside the program; give it a moment to note the file.
            For wait = 1 To 50
                If New FileInfo(viewerLog).Length > 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(Drive.Linux(Log), File.ReadAllText(viewerLog).Trim())
        Finally
            Environment.SetEnvironmentVariable("VIEWER_LOG", Nothing)
            File.Delete(viewerLog)
        End Try
    End Sub

    <Fact>
    Public Sub Quit_LogsAndCloses()
        Dim run = Link("QuitButton")

        Assert.True(run.Ended)
        Assert.Matches("Launch[\s\S]*Successful login[\s\S]*Quit", LogText())
    End Sub
End Class
