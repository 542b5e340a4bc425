Imports System.Drawing
Imports System.IO
Imports Xunit
Imports Launcher = smlaunch.Main_Renamed

<Collection("UI")>
Public Class SmlaunchTests
    Private Shared ReadOnly Property Form As Launcher
        Get
            Return UI.Get(Function() smlaunch.My.MyProject.Forms.Main_Renamed)
        End Get
    End Property


    ' A program file as the Access stand-in of the tries: a small executable that notes it was started.
    Friend Shared Sub MakeProgram(path As String, marker As String)
        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path.Replace("\", "/")).Replace("/", "\"))
        File.WriteAllText(path, "#!/bin/sh" & vbLf & "echo started > '" & marker & "'" & vbLf)
        Process.Start("chmod", "+x " & Drive.Linux(path)).WaitForExit()
    End Sub

    Public Sub New()
        UI.Reset()
        Directory.CreateDirectory("C:\Stocks8")
        UI.Run(Sub() Form.Show())
        ' Each test's click comes more than 3 seconds after the last, as a start leaves it.
        smlaunch.Publics.Button_Hit_Time = DateAdd(DateInterval.Second, -5, TimeValue(Now))
    End Sub

    <Fact>
    Public Sub Start_DeletesIniAndKeepsTheWholeWindowOnScreen()
        UI.Run(Sub()
                   Form.Close()
                   File.WriteAllText("C:\Stocks8\smlaunch.ini", "old")
                   smlaunch.My.Settings.location = New Point(-4000, 9000)
                   smlaunch.My.Settings.height = 0 ' none saved, as on the first start
                   smlaunch.My.Settings.Save()
                   Form.Show()
               End Sub)
        Assert.False(File.Exists("C:\Stocks8\smlaunch.ini"))
        Assert.True(smlaunch.My.Settings.upgraded)
        Assert.Equal("C:\Stocks8", smlaunch.My.Settings.stockspath)
        Dim screen = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        Assert.True(screen.Contains(New Rectangle(Form.Left, Form.Top, 1, 1)), Form.Location.ToString)
        Assert.True(Form.Bottom <= screen.Bottom)
        Assert.True(Form.MinimiseButton.Right <= Form.ClientSize.Width, "the _ button is cut off")
    End Sub

    <Fact>
    Public Sub LaunchButton_RestoresAMissingProgramFromProgbackupAndStartsIt()
        Dim marker = Path.GetTempFileName()
        File.Delete(marker)
        If File.Exists("C:\Stocks8\Stock_Manager.accde") Then File.Delete("C:\Stocks8\Stock_Manager.accde")
        MakeProgram("C:\Stocks8\progbackup\Stock_Manager.accde", marker)

        UI.Click(Form.SMButton)

        Assert.True(File.Exists("C:\Stocks8\Stock_Manager.accde"))
        Assert.True(File.Exists(marker), "program not started")
        Assert.Empty(Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub LaunchButton_WithNoProgramFile_SaysNotFound()
        File.Delete("C:\Stocks8\Group_Reports.accde")
        File.Delete("C:\Stocks8\progbackup\Group_Reports.accde")

        UI.Click(Form.GroupButton)

        Assert.Contains(Dialogs.Messages, Function(m) m.StartsWith("Program file not found") AndAlso m.Contains("Group_Reports.accde"))
    End Sub

    <Fact>
    Public Sub RemoteSupport_StartsRustDesk()
        Dim marker = Path.GetTempFileName()
        File.Delete(marker)
        MakeProgram("C:\Stocks8\rustdesk.exe", marker)

        UI.Click(Form.TVButton)

        For i = 1 To 50
            If File.Exists(marker) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(marker), "RustDesk not started")
    End Sub

    <Fact>
    Public Sub Minimise_SavesPositionAndHeight()
        Dim where As Point, height As Integer
        UI.Run(Sub()
                   smlaunch.My.Settings.location = Point.Empty
                   smlaunch.My.Settings.height = 0
                   where = Form.Location
                   height = Form.Height
                   UI.Click(Form.MinimiseButton)
               End Sub)

        Assert.True(UI.WaitFor(Function() Form.WindowState = FormWindowState.Minimized))
        UI.Run(Sub() smlaunch.My.Settings.Reload())
        Assert.Equal(where, smlaunch.My.Settings.location)
        Assert.Equal(height, smlaunch.My.Settings.height)
        UI.Run(Sub() Form.WindowState = FormWindowState.Normal)
        UI.WaitFor(Function() Form.WindowState = FormWindowState.Normal)
    End Sub

    <Fact>
    Public Sub CtrlA_ShowsTheVersion()
        UI.Run(Sub() Form.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                   Invoke(Form, {New KeyEventArgs(Keys.Control Or Keys.A)}))

        Assert.Equal({"Version 11.1b"}, Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub Closing_SavesTheSettings()
        Dim where As Point
        UI.Run(Sub()
                   smlaunch.My.Settings.location = Point.Empty
                   where = Form.Location
                   Form.Close()
                   smlaunch.My.Settings.Reload()
               End Sub)

        Assert.Equal(where, smlaunch.My.Settings.location)
    End Sub
End Class
