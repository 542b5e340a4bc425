Imports System.IO
Imports Xunit
Imports Authorise = StockManagerAuthorisation.Main

''' <summary>ftp_authorise: from its start (the licence server refuses here), then behind the licence checks.</summary>
<Collection("UI")>
Public Class AuthoriseTests
    Private Const Program = "006_StockManagerAuthorisation/src/bin/Debug/net48/ftp_authorise.exe"
    Private Const Status = "C:\Stocks8\ftp_status.txt"
    Private Const AuditLog = "C:\Stocks8\stockmanager_authorisation.log"

    Public Sub New()
        UI.Reset()
        Server.Clear()
        Directory.CreateDirectory("C:\Stocks8")
        For Each f In {Status, AuditLog, "C:\Stocks8\ltauth.txt"}
            File.Delete(f)
        Next
        File.WriteAllText("C:\Stocks8\smversion.ini", "MajorVersion=11" & vbCrLf & "MinorVersion=1e" & vbCrLf & "BitVersion=64" & vbCrLf & "OfficeVersion=16" & vbCrLf)
    End Sub

    Private Shared Function StatusCode() As String
        Return File.ReadAllText(Status).Trim
    End Function

    <Fact>
    Public Sub AuthoriseMode_WithNoCompanyName_LeavesStatus5()
        Dim shown = New ProgramRun(Program, "1234 1003 751 0 0", seconds:=8)
        Dim quiet = New ProgramRun(Program, "1234 1003 751 1 0", seconds:=8)

        Assert.Equal("5", StatusCode())
        Assert.Equal("Cannot read StockManager company name." & vbCrLf, shown.Text("StatusText"))
        ' quiet, the window shows itself for the error, once
        Assert.Equal("StockManager Authorisation 11.1e", quiet.Text("Main"))
        Assert.Equal("Cannot read StockManager company name." & vbCrLf, quiet.Text("StatusText"))
    End Sub

    <Fact>
    Public Sub UpdateMode_WithNoLicenceServer_LeavesStatus2AndALogLine()
        Dim run = New ProgramRun(Program, "0 0 0 0 0", seconds:=15)

        Assert.Equal("2", StatusCode())
        Assert.Equal("StockManager Update 11.1e", run.Text("Main"))
        Assert.Contains("Connection failed", run.Text("StatusText"))
        Assert.Contains("Couldn't contact licence server", File.ReadAllText(AuditLog))
    End Sub

    <Fact>
    Public Sub WrongArgumentCount_SaysSo()
        Dim run = New ProgramRun(Program, "1234 1003", seconds:=8)

        Assert.StartsWith("Incorrect number of arguments passed into link program.", run.Text("StatusText"))
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheWindowThatQuietModeShowedForAnError()
        Dim run = New ProgramRun(Program, "1234 1003 751 1 0", clicks:="QuitButton")

        Assert.True(run.Ended)
    End Sub

    ' Behind the licence checks: the session is opened on the local server, as Login opens it on the licence server.
    Private Shared Function Behind() As Authorise
        Dim form As New Authorise()
        StockManagerAuthorisation.smversion.readSMVersion()
        StockManagerAuthorisation.Publics.audit_trail_file = AuditLog
        StockManagerAuthorisation.Publics.ftp_session = New WinSCP.Session()
        StockManagerAuthorisation.Publics.ftp_session.Open(New WinSCP.SessionOptions With {.Protocol = WinSCP.Protocol.Sftp, .HostName = "127.0.0.1",
            .PortNumber = CInt(Server.SftpPort), .UserName = Server.User, .Password = Server.Password, .SshHostKeyFingerprint = Server.Fingerprint})
        For Each field In {"sm_client_ID", "sm_user_ID", "sm_hw_ID"}
            GetType(Authorise).GetField(field, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, CLng({1234, 1003, 751}(Array.IndexOf({"sm_client_ID", "sm_user_ID", "sm_hw_ID"}, field))))
        Next
        GetType(Authorise).GetField("current_licence_file", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, "C:\Stocks8\licence.txt")
        Return form
    End Function

    Private Shared Function Call_(form As Authorise, name As String) As Object
        Return GetType(Authorise).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)
    End Function

    <Fact>
    Public Sub Authorise_RejectsALicenceLineThatDoesNotDecode()
        File.WriteAllText("C:\Stocks8\licence.txt", "the licence in use")
        Server.Put("/clickandbuilds/WelvenexTechnology/clients/1234_1003/1234_1003_751_auth.txt", "not a licence line")
        UI.Run(Sub()
                   Dim form = Behind()
                   Call_(form, "authorise")
                   Assert.Contains("Received licence file", form.StatusText.Text)
                   Assert.Contains("Cannot read new licence file.", form.StatusText.Text)
               End Sub)

        Assert.Equal("the licence in use", File.ReadAllText("C:\Stocks8\licence.txt"))
    End Sub

    <Fact>
    Public Sub AuditTrail_IsUploadedAndItsTempFileRemoved()
        File.WriteAllText("C:\Stocks8\audit_trail_temp.txt", "audit lines")
        Server.MakeFolder("/clickandbuilds/WelvenexTechnology/clients/1234_1003")
        UI.Run(Sub() Assert.True(CBool(Call_(Behind(), "send_audit_trail_file"))))

        Dim sent = Directory.GetFiles(Server.Local("/clickandbuilds/WelvenexTechnology/clients/1234_1003"))
        Assert.Single(sent)
        Assert.Matches("1234_1003_751_audit_trail_\d{4}_\d\d_\d\d_\d\d_\d\d\.txt$", sent(0))
        Assert.Equal("audit lines", File.ReadAllText(sent(0)))
        Assert.False(File.Exists("C:\Stocks8\audit_trail_temp.txt"))
        Assert.Contains("WTF success  1234,1003,751", File.ReadAllText(AuditLog))
    End Sub

    <Fact>
    Public Sub CheckStockManagerVersion_FindsANewerRelease()
        Server.MakeFolder("/Auto_Install/64/11/1d")
        UI.Run(Sub() Behind())
        Assert.False(StockManagerAuthorisation.FTP_functions.CheckStockManagerVersion())

        Server.MakeFolder("/Auto_Install/64/11/1f")
        Assert.True(StockManagerAuthorisation.FTP_functions.CheckStockManagerVersion())
    End Sub

    <Fact>
    Public Sub DownloadPrograms_FetchesTheReleaseOrRefusesSeveral()
        For Each name In StockManagerAuthorisation.Publics.programs
            Server.Put("/Auto_Install/64/11/1f" & name.Replace("\", "/"), name)
        Next
        Server.Put("/Auto_Install/64/11/1f/releasenotes.pdf", "notes")
        UI.Run(Sub() Behind())

        UI.Run(Sub() Assert.True(StockManagerAuthorisation.FTP_functions.DownloadPrograms()))
        Assert.Equal("\Stock_Manager.accde", File.ReadAllText("C:\Stocks8\sm_update\Stock_Manager.accde"))
        Assert.Equal("notes", File.ReadAllText("C:\Stocks8\sm_update\releasenotes.pdf"))

        Server.MakeFolder("/Auto_Install/64/11/1g")
        UI.Run(Sub() Assert.False(StockManagerAuthorisation.FTP_functions.DownloadPrograms()))
        Assert.Contains("There are multiple releases on the server", UI.Get(Function() StockManagerAuthorisation.My.MyProject.Forms.Main.StatusText.Text))
    End Sub
End Class
