Imports System.Drawing
Imports System.IO
Imports Xunit
Imports Monitor = FTPMonitor.Main_Renamed

''' <summary>FTPMonitor, its window being the program's default instance, over the local FTP server.</summary>
<Collection("UI")>
Public Class FTPMonitorTests
    Implements IDisposable
    Private Const Settings = "C:\Stocks8\ftp_server_settings.txt"
    Private form As Monitor

    Public Sub New()
        UI.Reset()
        Server.Clear()
        Directory.CreateDirectory("C:\Stocks8")
        File.WriteAllText("C:\Stocks8\link.txt", "C:\Stocks8" & vbCrLf)
        File.WriteAllText(Settings, $"""Other"",""127.0.0.1"",1,""x"",""x"",""/"",0" & vbCrLf &
                                    $"""Local FTP"",""127.0.0.1"",{Server.FtpPort},""ftptest"",""ftptest"",""/mon"",1" & vbCrLf)
        Server.Put("/mon/food/to_handheld/out3_Grill/hf_products1.txt")
        Server.Put("/mon/liquor/to_handheld/out1_Main_Bar/hh_products1.txt")
        Server.Put("/mon/liquor/from_handheld/out1/2/hh_count1.txt")
        Server.MakeFolder("/mon/liquor/from_handheld/out1/4")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        UI.Run(Sub() If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close())
    End Sub

    Private Sub Start()
        UI.Run(Sub()
                   form = FTPMonitor.My.MyProject.Forms.Main_Renamed
                   form.Show()
               End Sub)
    End Sub


    Private Function Node(ParamArray path As String()) As TreeNode
        Dim nodes = form.TreeView1.Nodes
        Dim found As TreeNode = Nothing
        For Each label In path
            found = nodes.Cast(Of TreeNode).First(Function(n) n.Text = label)
            nodes = found.Nodes
        Next
        Return found
    End Function

    <Fact>
    Public Sub Start_ReadsTheHomeFolderAndTheDefaultServer()
        Start()

        Assert.Equal("C:\Stocks8", FTPMonitor.Publics.HomeDir)
        Assert.Equal("Local FTP", FTPMonitor.Publics.FTP_Servername)
        Assert.Equal("/mon", FTPMonitor.Publics.FTP_StartFolder)
    End Sub

    <Fact>
    Public Sub Start_WithNoSettingsFile_MakesItWithItsDefaultRow()
        File.Delete(Settings)

        Start()

        Assert.Equal({"""localhost"",""127.0.0.1"",21,""FTP1"",""FTP1"",""/handheld"",1"}, File.ReadAllLines(Settings))
        Assert.Equal("localhost", FTPMonitor.Publics.FTP_Servername)
    End Sub

    <Fact>
    Public Sub Refresh_ShowsTheTreeInColoursAndTellsWhatIsNew()
        Start()
        UI.Click(form.Image1)

        Assert.Equal("Local FTP", form.TreeView1.Nodes(0).Text)
        Assert.Equal(Color.Red, Node("Local FTP", "Food", " Grill (3)").ForeColor)
        Assert.Equal(Color.Orange, Node("Local FTP", "Liquor", " Main Bar (1)").ForeColor)
        Assert.Equal(Color.Green, Node("Local FTP", "Liquor", " Main Bar (1)", "2").ForeColor)
        Assert.Equal(Color.Orange, Node("Local FTP", "Liquor", " Main Bar (1)", "4").ForeColor)
        Assert.Equal(3, Dialogs.Messages.Count)
        Assert.Contains(Dialogs.Messages, Function(m) m.StartsWith("Outlet  Main Bar (1) was sent from StockManager to the FTP server at "))
        Assert.Contains(Dialogs.Messages, Function(m) m.StartsWith("Handheld 2 returned the count at "))
        Assert.Contains(Dialogs.Messages, Function(m) m.StartsWith("Handheld 4 retrieved product files at "))

        UI.Click(form.Image1)
        Assert.Equal(3, Dialogs.Messages.Count)
        Server.Put("/mon/liquor/from_handheld/out1/5/hh_count1.txt")
        UI.Click(form.Image1)
        Assert.Equal(4, Dialogs.Messages.Count)
        Assert.StartsWith("Handheld 5 returned the count at ", Dialogs.Messages.Last())
        Assert.Equal(Color.Green, Node("Local FTP", "Liquor", " Main Bar (1)", "5").ForeColor)
    End Sub

    <Fact>
    Public Sub ServerDetails_AddNewMakesTheNewServerTheDefault()
        Start()
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is FTPMonitor.FTPSetup Then
                                   Dim setup = DirectCast(dialog, FTPMonitor.FTPSetup)
                                   Assert.Equal("Local FTP", setup.ServerNameCB.Text)
                                   Assert.Equal("/mon", setup.FTPStartFolder.Text)
                                   UI.Click(setup.AddNewButton)
                                   Dialogs.Answers.Enqueue(DialogResult.No)
                                   UI.Click(setup.CloseButton)
                               Else
                                   Dim add = DirectCast(dialog, FTPMonitor.FTPAddNew)
                                   add.FTPServerName.Text = "Second FTP"
                                   add.FTPAddress.Text = "127.0.0.1"
                                   add.FTPPort.Text = Server.FtpPort
                                   add.FTPUsername.Text = "ftptest"
                                   add.FTPPassword.Text = "ftptest"
                                   add.FTPStartFolder.Text = "mon/liquor/"
                                   UI.Click(add.OKButton)
                               End If
                           End Sub

        UI.Click(form.FTPSetupButton)

        Assert.Equal($"""Second FTP"",""127.0.0.1"",{Server.FtpPort},""ftptest"",""ftptest"",""/mon/liquor"",1", File.ReadAllLines(Settings)(2))
        Assert.EndsWith(",0", File.ReadAllLines(Settings)(1))
        Assert.Equal("Second FTP", FTPMonitor.Publics.FTP_Servername)
        Assert.Equal("Second FTP", form.TreeView1.Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub ServerDetails_EditDeleteAndSaveOnClose()
        Start()
        Dialogs.OnDialog = Sub(dialog)
                               Dim setup = DirectCast(dialog, FTPMonitor.FTPSetup)
                               setup.ServerNameCB.SelectedIndex = 0
                               GetType(ComboBox).GetMethod("OnDropDownClosed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(setup.ServerNameCB, {EventArgs.Empty})
                               Dialogs.Answers.Enqueue(DialogResult.Yes)
                               UI.Click(setup.DeleteButton)
                               setup.FTPStartFolder.Text = "/mon/food"
                               Dialogs.Answers.Enqueue(DialogResult.Yes)
                               UI.Click(setup.CloseButton)
                           End Sub

        UI.Click(form.FTPSetupButton)

        Assert.Equal("Are you sure you want to delete Other (127.0.0.1)?", Dialogs.Messages(0))
        Assert.Equal({$"""Local FTP"",""127.0.0.1"",{Server.FtpPort},""ftptest"",""ftptest"",""/mon/food"",1"}, File.ReadAllLines(Settings))
        Assert.Equal("/mon/food", FTPMonitor.Publics.FTP_StartFolder)
    End Sub

    <Fact>
    Public Sub ServerDetails_KeepFTPLinksKeyAndPassiveMode_WithWhichFTPLinkLogsIn()
        FTPLinkTests.Settings(sftpDefault:=True)
        Server.MakeFolder("/stocks")
        Start()
        Dialogs.OnDialog = Sub(dialog)
                               Dim setup = DirectCast(dialog, FTPMonitor.FTPSetup)
                               setup.ServerNameCB.SelectedIndex = 1
                               GetType(ComboBox).GetMethod("OnDropDownClosed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(setup.ServerNameCB, {EventArgs.Empty})
                               setup.FTPPort.Text = "2100"
                               Dialogs.Answers.Enqueue(DialogResult.Yes)
                               UI.Click(setup.CloseButton)
                           End Sub

        UI.Click(form.FTPSetupButton)
        Dim saved = File.ReadAllLines(Settings)
        Dim link = New ProgramRun("010_RaldeRix/src/bin/Debug/net48/FTP_Link.exe", "L 1 ""Main Bar"" ""C:\Stocks8""", seconds:=40, clicks:="")

        Assert.EndsWith($",1,""{Server.Fingerprint}"",""0""", saved(0))
        Assert.StartsWith("""Local FTP"",""127.0.0.1"",2100,", saved(1))
        Assert.EndsWith(",0,"""",""1""", saved(1))
        Assert.Contains("Connected", link.Text("StatusText"))
    End Sub

    <Fact>
    Public Sub Options_TheStocksPathChangesTheHomeFolderItsSettingsAndWhatQuitKeeps()
        Directory.CreateDirectory("C:\Stocks9")
        Start()
        Dialogs.OnDialog = Sub(dialog)
                               DirectCast(dialog, FTPMonitor.Options).StocksPath.Text = "C:\Stocks9"
                               UI.Click(DirectCast(dialog, FTPMonitor.Options).CloseButton)
                           End Sub
        UI.Click(form.OptionsButton)
        Assert.Equal("C:\Stocks9", FTPMonitor.Publics.HomeDir)
        Dim before = File.ReadAllText(Settings)
        Dialogs.OnDialog = Sub(dialog)
                               Dialogs.Answers.Enqueue(DialogResult.Yes)
                               UI.Click(DirectCast(dialog, FTPMonitor.FTPSetup).CloseButton)
                           End Sub
        UI.Click(form.FTPSetupButton)
        Assert.Equal(before, File.ReadAllText(Settings))
        Assert.StartsWith("""localhost""", File.ReadAllText("C:\Stocks9\ftp_server_settings.txt"))

        UI.Click(form.QuitButton)

        Assert.True(form.IsDisposed)
        Assert.Equal("C:\Stocks9", File.ReadAllLines("C:\Stocks8\link.txt")(0))
    End Sub

    <Fact>
    Public Sub Minimise_GoesToTheTrayAndRefreshesEvery20Seconds()
        Start()
        UI.Click(form.Image1)
        UI.Run(Sub() form.WindowState = FormWindowState.Minimized)

        Assert.True(UI.WaitFor(Function() Not form.Visible AndAlso form.Timer1.Enabled))
        Assert.True(form.NotifyIcon1.Visible)
        Assert.Equal(20000, form.Timer1.Interval)
        Server.Put("/mon/liquor/from_handheld/out1/6/hh_count1.txt")
        UI.Run(Sub() GetType(System.Windows.Forms.Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.Timer1, {EventArgs.Empty}))
        Assert.StartsWith("Handheld 6 returned the count at ", Dialogs.Messages.Last())

        UI.Run(Sub() form.WindowState = FormWindowState.Minimized)
        UI.WaitFor(Function() Not form.Visible)
        UI.Run(Sub() GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                   Invoke(form.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)}))
        Assert.True(UI.WaitFor(Function() form.Visible))
        Assert.False(form.Timer1.Enabled)
        Assert.False(form.NotifyIcon1.Visible)
    End Sub
End Class
