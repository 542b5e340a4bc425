Imports System.IO
Imports Xunit
Imports Setup = RaldeRix.FTPSetup

''' <summary>FTP_Link's FTP Setup window, opened as the program opens it (its default instance).</summary>
<Collection("UI")>
Public Class FTPSetupTests
    Private Const SettingsFile = "C:\Stocks8\ftp_server_settings.txt"
    Private form As Setup

    Public Sub New()
        UI.Reset()
        FTPLinkTests.Settings(sftpDefault:=True)
        Server.MakeFolder("/stocks")
        UI.Run(Sub()
                   form = RaldeRix.My.MyProject.Forms.FTPSetup
                   form.Show()
               End Sub)
    End Sub

    Private Sub Pick(index As Integer)
        UI.Run(Sub()
                   form.ServerNameCB.SelectedIndex = index
                   GetType(ComboBox).GetMethod("OnDropDownClosed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.ServerNameCB, {EventArgs.Empty})
               End Sub)
    End Sub


    Private Shared Function Lines() As String()
        Return File.ReadAllLines(SettingsFile)
    End Function

    <Fact>
    Public Sub PickEditAndSaveOnClose_WritesTheFileBackInItsFormat()
        Assert.Equal("127.0.0.1", form.FTPAddress.Text)
        Assert.Equal(Server.Fingerprint, form.FTPSecurityKey.Text)
        Assert.True(form.DefaultCheckBox.Checked)

        Pick(1)
        Assert.Equal(Server.FtpPort, form.FTPPort.Text)
        Assert.True(form.PassiveCheckBox.Checked)
        UI.Run(Sub() form.FTPPort.Text = "2122")
        Dialogs.Answers.Enqueue(DialogResult.Cancel)
        UI.Click(form.CloseButton)
        Assert.False(form.IsDisposed, "Cancel closed the window")
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        UI.Click(form.CloseButton)

        Assert.Equal({"Save your changes?", "Save your changes?"}, Dialogs.Messages)
        Assert.Equal($"""Local SFTP"",""127.0.0.1"",{Server.SftpPort},""ftptest"",""ftptest"",""/stocks"",1,""{Server.Fingerprint}"",""0""", Lines()(0))
        Assert.Equal("""Local FTP"",""127.0.0.1"",2122,""ftptest"",""ftptest"",""/stocks"",0,"""",""1""", Lines()(1))
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub AddNew_AddsANamedRowThatNoOnCloseTakesAway()
        Dialogs.OnDialog = Sub(dialog)
                               dialog.Controls.OfType(Of TextBox).First().Text = "Backup server"
                               dialog.AcceptButton.PerformClick()
                           End Sub
        UI.Click(form.AddNewButton)

        Assert.Equal("Backup server", form.ServerNameCB.Text)
        Assert.Equal("""Backup server"","""",0,"""","""","""",0,"""",""1""", Lines()(2))
        Dialogs.Answers.Enqueue(DialogResult.No)
        UI.Click(form.CloseButton)

        Assert.Equal(2, Lines().Length)
    End Sub

    <Fact>
    Public Sub AddHosted_AddsItsRowOnceAndSavesOnlyItsStartFolder()
        UI.Click(form.AddWelvenexButton)
        Assert.False(form.FTPAddress.Enabled)
        UI.Run(Sub() form.FTPStartFolder.Text = "/outlets")
        UI.Click(form.AddWelvenexButton)
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        UI.Click(form.CloseButton)

        Assert.Equal({"You have already added settings for the Welvenex server.", "Save your changes?"}, Dialogs.Messages)
        Assert.Equal("""Welvenex Hosted"","""",0,"""","""",""/outlets"",0,"""",""0""", Lines()(2))
    End Sub

    <Fact>
    Public Sub DeleteAndMakeDefault_RewriteTheDefaultFlag()
        Pick(1)
        UI.Click(form.TestButton)
        UI.Click(form.DefaultCheckBox)
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        UI.Click(form.CloseButton)
        Assert.EndsWith(",0,""" & Server.Fingerprint & """,""0""", Lines()(0))
        Assert.EndsWith(",1,"""",""1""", Lines()(1))

        UI.Run(Sub()
                   form = RaldeRix.My.MyProject.Forms.FTPSetup
                   form.Show()
               End Sub)
        Assert.Equal("Local FTP", form.ServerNameCB.Text)
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        UI.Click(form.DeleteButton)

        Assert.StartsWith("Are you sure you want to delete Local FTP (127.0.0.1)?", Dialogs.Messages.Last())
        Assert.Equal({"Local SFTP"}, Lines().Select(Function(l) l.Split(","c)(0).Trim(""""c)))
        Assert.EndsWith(",0,""" & Server.Fingerprint & """,""0""", Lines()(0))
    End Sub

    <Fact>
    Public Sub Test_SaysWhetherTheSettingsOnScreenWork()
        UI.Click(form.TestButton)
        UI.Run(Sub() form.FTPPassword.Text = "wrong")
        UI.Click(form.TestButton)
        UI.Run(Sub()
                   form.FTPPassword.Text = "ftptest"
                   form.FTPStartFolder.Text = "/missing"
               End Sub)
        UI.Click(form.TestButton)

        Assert.Equal({"Settings OK", "Address, Port, Username or Password is incorrect", "Start folder is incorrect"}, Dialogs.Messages)
    End Sub
End Class
