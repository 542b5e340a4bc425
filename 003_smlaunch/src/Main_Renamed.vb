' Runs a launcher window whose buttons start helper programs from the stocks folder, keeps the
' window's size and position in user settings, and installs downloaded updates. Each launch button
' passes through no_double_click and then run_sm_prog, which either brings a matching open window
' forward or starts the file and polls is_prog_running until its window appears. The shared
' Button_Hit_Time, the programs and prog_titles arrays (both indexed by the same program number)
' and My.Settings.stockspath tie these steps together. Updating moves files from a download folder
' into the live executables and a backup folder, then back from the backup folder into the stocks
' folder. It refuses to start while any listed program window is open.
Option Strict Off
Option Explicit On
Partial Friend Class Main_Renamed
    Inherits System.Windows.Forms.Form

    Dim noaccessprogram As Short
    Dim new_time As Date
    Dim time_diff As Integer

    ''' <summary>
    ''' Win32 calls used by ShowAppWindow to maximise a window that is already open and bring it to
    ''' the front.
    ''' </summary>
    Private Declare Function ShowWindow Lib "user32" (ByVal handle As IntPtr, ByVal nCmdShow As Integer) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal handle As IntPtr) As Integer

    ''' <summary>
    ''' Startup order matters: settings are reloaded and recovered before any value is read, then
    ''' the window is placed and shown, and only then is the click timer primed and version
    ''' information read.
    ''' </summary>
    Private Sub Main_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Dim this_dir As String
        Dim myButtonTip As ToolTip

        ' Try to open user.config, which may throw a ConfigurationException if the file is corrupt
        Try
            My.Settings.Reload()
            If My.Settings.upgraded = True Then
            End If

        Catch ex As System.Configuration.ConfigurationException
            ' The caught exception wraps the one that names the corrupt file. That file is deleted
            ' and the process is ended at once, so the next start rebuilds settings from defaults
            ' instead of reading the broken file again.
            Dim filename As String = CType(ex.InnerException,
                       System.Configuration.ConfigurationException).Filename
            MessageBox.Show("SMLauncher has detected that your user settings file has become corrupted. Please try again. If you continue to see this message, contact Welvenex Technology.", "Corrupt user settings", MessageBoxButtons.OK)
            System.IO.File.Delete(filename)
            System.Diagnostics.Process.GetCurrentProcess.Kill()
        End Try

        My.Settings.Reload()
        ' upgraded is false only in a fresh settings file. Upgrade therefore copies values from
        ' the previous settings once, and setting the flag stops it repeating on later starts.
        If My.Settings.upgraded = False Then
            My.Settings.Upgrade()
            My.Settings.upgraded = True
            My.Settings.Save()
        End If

        this_dir = My.Application.Info.DirectoryPath

        My.Settings.Reload()
        delete_ini()

        ' accessprogram is cleared when its stored path no longer exists, so later code sees an
        ' empty string rather than a dead path.
        If accessprogram <> "" Then
            If Not System.IO.File.Exists(accessprogram) Then accessprogram = ""
        End If

        If My.Settings.stockspath = "" Then My.Settings.stockspath = "C:\Stocks8"

        ' A stored height of zero means none was saved. The result is capped at the form's maximum
        ' height.
        If My.Settings.height = 0 Then My.Settings.height = 1000
        Me.Height = Math.Min(My.Settings.height, Me.MaximumSize.Height)

        Me.Location = My.Settings.location

        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.IntersectsWith(Me.Bounds) = False Then
            ' location has been set off the screen (or no settings stored)
            Me.CenterToScreen()

        End If

        ' make sure form isn't located off the screen (which would happen if monitor resolution had changed)
        If Me.Top < System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top Then
            Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top
        End If
        If Me.Left < System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left Then
            Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left
        End If
        ' With a 1920-pixel-wide primary screen and a 300-pixel form at Left 1800, the right edge
        ' of 2100 overflows, so Left becomes 1620. The bottom check works the same way with Top
        ' and Height.
        If (Me.Left + Me.Width) > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right Then
            Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right - Me.Width)
        End If
        If (Me.Top + Me.Height) > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom Then
            Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom - Me.Height)
        End If

        myButtonTip = New ToolTip()
        ' Hovering over the minimise button shows the assembly version.
        myButtonTip.SetToolTip(MinimiseButton, Me.GetType().Assembly.GetName().Version.ToString)

        Me.Show()
        ' Primes the click timer five seconds in the past, so the first click gives a gap above
        ' three and no_double_click accepts it.
        Button_Hit_Time = DateAdd(DateInterval.Second, -5, TimeValue(Now))

        readSMVersion()

        ' The update button is hidden only when OfficeVersion is between 1 and 15. A value of zero
        ' leaves it visible.
        If OfficeVersion < 16 And OfficeVersion > 0 Then UpdateButton.Visible = False
    End Sub

    Private Sub Main_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        ' KeyData keeps the modifier flags above the low 16 bits, so dividing by &H10000 leaves 1
        ' for Shift, 2 for Ctrl and 4 for Alt. Ctrl+A gives &H20041 \ &H10000 = 2. Ctrl+Shift+A
        ' gives 3 and shows nothing.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If Shift = 2 And KeyCode = System.Windows.Forms.Keys.A Then
            MsgBox("Version 11.1b", MsgBoxStyle.OkOnly, "StockMaster Toolbar")
        End If
    End Sub


    ''' <summary>
    ''' Accepts the path only when both its folder and the file exist, and then stores it in
    ''' accessprogram. An invalid path makes GetDirectoryName throw; that exception is swallowed,
    ''' and any failure clears accessprogram and returns False.
    ''' </summary>
    Private Function check_access(ByRef this_path As String) As Boolean
        Dim dir_path As String
        check_access = False

        Try
            dir_path = System.IO.Path.GetDirectoryName(this_path)

            If System.IO.Directory.Exists(dir_path) Then
                If System.IO.File.Exists(this_path) Then
                    accessprogram = this_path
                    check_access = True
                End If
            End If

        Catch ex As Exception ' catch any other error
        End Try

        If Not check_access Then accessprogram = ""
    End Function


    ''' <summary>
    ''' prognum indexes both programs, whose entry is appended straight after the stocks folder to
    ''' form the file path, and prog_titles, the text looked for in the window title.
    ''' </summary>
    Private Sub run_sm_prog(ByRef prognum As Integer)
        Dim no_problems As Boolean
        Dim time_before_wait_in_secs As Date


        If ShowAppWindow(prognum) Then ' program already running
            Exit Sub
        End If

        no_problems = True

        Try

            ' A missing program file is restored from the progbackup subfolder when a copy exists
            ' there. Otherwise the user is told and nothing is started.
            If Not System.IO.File.Exists(My.Settings.stockspath & programs(prognum)) Then
                If System.IO.File.Exists(My.Settings.stockspath & "\progbackup" & programs(prognum)) Then
                    FileCopy((My.Settings.stockspath & "\progbackup") & programs(prognum), My.Settings.stockspath & programs(prognum))
                Else

                    MsgBox("Program file not found " & CR & CR & My.Settings.stockspath & programs(prognum) & CR & CR & "You should contact Welvenex Technology", MsgBoxStyle.Critical, "StockManager")
                    no_problems = False

                End If
            End If


            If no_problems Then
                Process.Start(My.Settings.stockspath & programs(prognum))

                ' The buttons stay disabled for up to 20 seconds while the loop checks once a
                ' second for the new window title. DoEvents keeps the form painting during the
                ' wait. A launch whose window never appears simply ends after the timeout.
                time_before_wait_in_secs = Now
                enableButtons(False)

                Cursor.Current = Cursors.AppStarting
                Do Until DateDiff(DateInterval.Second, time_before_wait_in_secs, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 20
                    System.Threading.Thread.Sleep(1000)
                    Application.DoEvents()
                    If is_prog_running(prognum) Then
                        Exit Do
                    End If
                Loop
                enableButtons(True)
                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception
            ' Err is filled from the caught exception. Number 53 is the runtime's file-not-found
            ' code, and it is reported together with accessprogram.
            If Err.Number = 53 Then
                MsgBox("Microsoft Access program not found " & CR & CR & accessprogram, MsgBoxStyle.Critical, "SMLauncher")
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns -1 to accept a click and 0 to drop it. Every launch handler tests the result for
    ''' non-zero.
    ''' </summary>
    Private Function no_double_click() As Short
        no_double_click = 0
        new_time = TimeValue(Now)
        ' Both times are time of day only. Button_Hit_Time moves only after more than 3 seconds;
        ' for example, 10:00:00 then 10:00:04 gives 4. A negative gap means midnight has passed.
        time_diff = DateDiff(DateInterval.Second, Button_Hit_Time, new_time, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        If time_diff > 3 Or time_diff < 0 Then
            no_double_click = -1
            Button_Hit_Time = new_time
        End If
    End Function

    'sets up path names for stockmaster programs depending on version of Access
    Private Function set_prog_paths() As Boolean
        ' Fills prog_paths with candidate locations in pairs: the 64-bit folder first, then the
        ' (x86) folder, running from older to newer folder layouts.
        prog_paths(0) = "C:\program files\microsoft office\office\msaccess.exe"
        prog_paths(1) = "C:\program files (x86)\microsoft office\office\msaccess.exe"
        prog_paths(2) = "C:\program files\microsoft office\office10\msaccess.exe"
        prog_paths(3) = "C:\program files (x86)\microsoft office\office10\msaccess.exe"
        prog_paths(4) = "C:\program files\microsoft office\office11\msaccess.exe"
        prog_paths(5) = "C:\program files (x86)\microsoft office\office11\msaccess.exe"
        prog_paths(6) = "C:\program files\microsoft office\office12\msaccess.exe"
        prog_paths(7) = "C:\program files (x86)\microsoft office\office12\msaccess.exe"
        prog_paths(8) = "C:\program files\microsoft office\office14\msaccess.exe"
        prog_paths(9) = "C:\program files (x86)\microsoft office\office14\msaccess.exe"
        prog_paths(10) = "C:\program files\microsoft office\office15\msaccess.exe"
        prog_paths(11) = "C:\program files (x86)\microsoft office\office15\msaccess.exe"
        prog_paths(12) = "C:\program files\microsoft office 15\root\office15\msaccess.exe"
        prog_paths(13) = "C:\program files (x86)\microsoft office 15\root\office15\msaccess.exe"
        prog_paths(14) = "C:\program files\microsoft office 16\root\office16\msaccess.exe"
        prog_paths(15) = "C:\program files (x86)\microsoft office 16\root\office16\msaccess.exe"
        prog_paths(16) = "C:\program files\microsoft office\root\office16\msaccess.exe"
        prog_paths(17) = "C:\program files (x86)\microsoft office\root\office16\msaccess.exe"
    End Function

    ''' <summary>
    ''' Each launch button passes its own fixed index into programs and prog_titles, after the
    ''' shared click-gap check.
    ''' </summary>
    Private Sub SMButton_Click(eventSender As Object, eventArgs As EventArgs) Handles SMButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(0)
        End If
    End Sub

    Private Sub ARButton_Click(eventSender As Object, eventArgs As EventArgs) Handles ARButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(1)
        End If
    End Sub

    Private Sub GroupButton_Click(eventSender As Object, eventArgs As EventArgs) Handles GroupButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(2)
        End If
    End Sub
    Private Sub GroupToolsButton_Click(eventSender As Object, eventArgs As EventArgs) Handles GroupToolsButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(8)
        End If
    End Sub
    Private Sub GroupProductsButton_Click(eventSender As Object, eventArgs As EventArgs) Handles GroupProductsButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(9)
        End If
    End Sub
    Private Sub MultiToolsButton_Click(eventSender As Object, eventArgs As EventArgs) Handles MultiToolsButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(7)
        End If
    End Sub
    Private Sub RLButton_Click(eventSender As Object, eventArgs As EventArgs) Handles RLButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(3)
        End If
    End Sub
    Private Sub RDButton_Click(eventSender As Object, eventArgs As EventArgs) Handles RDButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(4)
        End If
    End Sub

    Private Sub CompactButton_Click(eventSender As Object, eventArgs As EventArgs)
        If no_double_click() <> 0 Then
            run_sm_prog(5)
        End If
    End Sub

    Private Sub CompareButton_Click(eventSender As Object, eventArgs As EventArgs) Handles CompareButton.Click
        If no_double_click() <> 0 Then
            run_sm_prog(6)
        End If
    End Sub

    Private Sub ExitButton_Click(eventSender As Object, eventArgs As EventArgs)
        Me.Close()
    End Sub

    Private Sub Main_Renamed_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'if form had been minimised using the little _ button then save settings but don't change the location because it will be -32000
        If Me.WindowState = FormWindowState.Minimized Then
            My.Settings.Save()
        Else
            My.Settings.location = Me.Location
            My.Settings.height = Me.Height
            My.Settings.Save()
        End If

    End Sub

    Private Sub TVButton_Click(sender As Object, e As EventArgs) Handles TVButton.Click


        ' ExpandEnvironmentVariables leaves the text of an undefined variable unchanged. On a
        ' system without these folders the Exists checks then fail and the next candidate is
        ' tried.
        Dim progPathX64 As String = Environment.ExpandEnvironmentVariables("%ProgramW6432%")
        Dim progPathX86 As String = Environment.ExpandEnvironmentVariables("%ProgramFiles(x86)%")


        If no_double_click() <> 0 Then
            ' The search order is the 64-bit Program Files vendor folder, then the (x86) folder,
            ' then the stocks folder with the same backup restore that run_sm_prog uses. Shell
            ' with Wait False returns at once and does not wait for the program.
            If System.IO.File.Exists(progPathX64 & "\RustDesk" & programs(tvprog)) Then
                Shell(progPathX64 & "\RustDesk" & programs(tvprog), AppWinStyle.NormalFocus, False)
            Else

                If System.IO.File.Exists(progPathX86 & "\RustDesk" & programs(tvprog)) Then
                    Shell(progPathX86 & "\RustDesk" & programs(tvprog), AppWinStyle.NormalFocus, False)
                Else
                    If Not System.IO.File.Exists(My.Settings.stockspath & programs(tvprog)) Then
                        If System.IO.File.Exists(My.Settings.stockspath & "\progbackup" & programs(tvprog)) Then
                            FileCopy((My.Settings.stockspath & "\progbackup") & programs(tvprog), My.Settings.stockspath & programs(tvprog))
                        Else

                            MsgBox("Program file not found " & CR & CR & My.Settings.stockspath & programs(tvprog) & CR & CR & "You should contact Welvenex Technology", MsgBoxStyle.Critical, "StockManager")
                            Exit Sub

                        End If
                    End If


                    Try
                        Shell(My.Settings.stockspath & programs(tvprog), AppWinStyle.NormalFocus, False)
                    Catch ex As Exception
                        MsgBox("Could not lauch remote support. Contact Welvenex Technology.")
                    End Try

                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The position is saved before minimising because the closing handler skips the location while
    ''' the form is minimised.
    ''' </summary>
    Private Sub MinimiseButton_Click(sender As Object, e As EventArgs) Handles MinimiseButton.Click
        My.Settings.location = Me.Location
        My.Settings.height = Me.Height
        My.Settings.Save()
        Me.WindowState = FormWindowState.Minimized

    End Sub

    ''' <summary>
    ''' Returns -1 when the file is gone or was never there, and 0 if deleting it throws. Load
    ''' ignores the result.
    ''' </summary>
    Private Function delete_ini() As Integer
        Try
            If My.Computer.FileSystem.FileExists("C:\Stocks8/smlaunch.ini") Then
                My.Computer.FileSystem.DeleteFile("C:\Stocks8/smlaunch.ini")
            End If

            delete_ini = -1

        Catch ex As Exception
            delete_ini = 0
        End Try
    End Function

    ''' <summary>
    ''' Every MSACCESS process whose main window title contains the program's title is handled; the
    ''' match compares both in upper case. Each match is maximised (ShowWindow command 3) and
    ''' brought to the front, and the loop does not stop at the first match. Any exception while
    ''' reading processes makes the result False, even after a window was shown.
    ''' </summary>
    Public Function ShowAppWindow(ByRef progid As Integer) As Boolean
        Dim pr As System.Diagnostics.Process

        ShowAppWindow = False
        Try
            For Each pr In System.Diagnostics.Process.GetProcesses
                If pr.ProcessName.ToUpper = "MSACCESS" Then
                    If pr.MainWindowTitle.ToUpper.Contains(prog_titles(progid).ToUpper) Then
                        ShowWindow(pr.MainWindowHandle, 3)
                        SetForegroundWindow(pr.MainWindowHandle)
                        ShowAppWindow = True
                        is_prog_running(progid)
                    End If
                End If
            Next pr
        Catch ex As Exception

            ShowAppWindow = False
        End Try
    End Function
    ''' <summary>
    ''' Returns True if any MSACCESS process has a main window title containing prog_titles(progid),
    ''' ignoring case. Every process is checked, even after a match is found.
    ''' </summary>
    Public Function is_prog_running(ByVal progid As Integer) As Boolean
        Dim pr As System.Diagnostics.Process

        is_prog_running = False
        For Each pr In System.Diagnostics.Process.GetProcesses
            ' A process that ends while the list is read has no name any more; it isn't running.
            Try
                If pr.ProcessName.ToUpper = "MSACCESS" Then
                    If pr.MainWindowTitle.ToUpper.Contains(prog_titles(progid).ToUpper) Then
                        is_prog_running = True
                    End If
                End If
            Catch ex As InvalidOperationException
            End Try
        Next pr

    End Function

    ''' <summary>
    ''' Toggles the launch buttons during the launch wait. MinimiseButton, TVButton and UpdateButton
    ''' are not in the list and stay usable.
    ''' </summary>
    Private Sub enableButtons(ByVal enable As Boolean)
        SMButton.Enabled = enable
        ARButton.Enabled = enable
        RLButton.Enabled = enable
        GroupButton.Enabled = enable
        GroupToolsButton.Enabled = enable
        GroupProductsButton.Enabled = enable
        MultiToolsButton.Enabled = enable
        RDButton.Enabled = enable
        CompareButton.Enabled = enable
    End Sub

    ''' <summary>
    ''' The update refuses to start while any listed program is open. It then checks versions, asks
    ''' the user and checks again for open programs. After that it downloads, copies the executables
    ''' and fills the backup folder. The final restore from progbackup runs whether or not an update
    ''' was installed, as long as no program is open.
    ''' </summary>
    Private Sub UpdateButton_Click(sender As Object, e As EventArgs) Handles UpdateButton.Click
        Dim updateOK As Boolean = False
        Dim updateThis As Boolean = False

        If programsRunning() Then
            MsgBox("Please close all StockManager programs and try again." & vbCrLf & vbCrLf & "If this error recurrs, restart your computer and try again", MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        End If

        'check for new version of stockmaster and download if exists
        If readSMVersion() = True Then
            Dim prompt As String

            If isDownloadAvailable() Then
                prompt = "Anti-virus software may interfere with the installation of some StockManager programs." & vbCrLf & "Please take note of any messages, particularly regarding quarantined files."
                If MsgBox(prompt & vbCrLf & vbCrLf & "Would you like to continue?", MsgBoxStyle.YesNo, "Install update?") = MsgBoxResult.Yes Then
                    updateThis = True
                End If
            Else
                prompt = "StockManager is up to date." & vbCrLf & vbCrLf &
                    "Anti-virus software may interfere with the installation of some StockManager programs. " & "Please take note of any messages, particularly regarding quarantined files." & vbCrLf & vbCrLf &
                    "Do you want to download the most recent programs anyway?"
                If MsgBox(prompt, MsgBoxStyle.YesNo, "Force update?") = MsgBoxResult.Yes Then
                    updateThis = True
                End If
            End If


            If updateThis Then
                If programsRunning() Then ' check again that programs haven't opened as this scenario has occured a couple of times since version 8.9
                    MsgBox("Please close all StockManager programs and try again." & vbCrLf & vbCrLf & "If this error recurrs, restart your computer and retry", MsgBoxStyle.Exclamation, "Error")
                Else
                    ' The download tool must be present in the stocks folder before anything in
                    ' sm_update is removed.
                    If My.Computer.FileSystem.FileExists("C:\Stocks8\ftp_authorise.exe") Then
                        If downloadFiles() Then
                            updateExecutables()
                            If installProgramsToBackup() Then
                                updateOK = True
                                deleteFTPStatusFile()
                            End If
                        End If
                    Else
                        MsgBox("Authorisation program is missing. Please contact Welvenex Technology", MsgBoxStyle.Exclamation, "Error")
                    End If
                End If
            End If
        End If


        ' If restoreBackupPrograms returns False, it has already shown its own error message, and
        ' the close-programs message follows.
        If Not programsRunning() Then
            'need to put files back
            If restoreBackupPrograms() = True Then

                If updateOK Then
                    If MsgBox("All StockManager programs are up to date" & vbCrLf & vbCrLf & "Do you want to view the release notes?", MsgBoxStyle.YesNo, "Info") = MsgBoxResult.Yes Then
                        Process.Start("C:\Stocks8\training\releasenotes.pdf")
                    End If
                End If

            Else

                MsgBox("Please close all StockManager programs and try again." & vbCrLf & vbCrLf & "If this error recurrs, restart your computer and retry", MsgBoxStyle.Exclamation, "Error")

            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies each .exe from sm_update into the stocks folder when its last write time differs in
    ''' either direction, overwriting the old file. The launcher and the download tool are skipped
    ''' by a case-sensitive EndsWith test. A missing target reports a fixed placeholder write time,
    ''' so it is copied too. A failed copy shows a message and the loop goes on.
    ''' </summary>
    Private Sub updateExecutables()


        Dim update_array = System.IO.Directory.GetFiles("C:\Stocks8\sm_update", "*.exe")

        For Each exe_file As String In update_array
            If Not (exe_file.EndsWith("smlaunch.exe") Or exe_file.EndsWith("ftp_authorise.exe")) Then
                Try
                    If (Not System.IO.File.GetLastWriteTime(exe_file) = System.IO.File.GetLastWriteTime("C:\Stocks8\" & System.IO.Path.GetFileName(exe_file))) Then
                        System.IO.File.Copy(exe_file, "C:\Stocks8\" & System.IO.Path.GetFileName(exe_file), True)
                    End If
                Catch ex As Exception
                    MsgBox("Error copying " & exe_file & " from update folder. Ensure all StockManager programs are closed and try again.", MsgBoxStyle.Exclamation)
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Checks indexes 0 to programs.Length - 1 in order and stops at the first open program. Each
    ''' check lists all processes again.
    ''' </summary>
    Public Function programsRunning() As Boolean
        Dim ii As Integer
        Dim one_running As Boolean

        programsRunning = False
        Dim j As Integer = programs.Length - 1
        For ii = 0 To j
            one_running = is_prog_running(ii)
            If one_running = True Then
                programsRunning = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' sm_update is emptied and recreated first, so leftover files from an earlier attempt cannot
    ''' be taken for new ones. A failure at this stage stops the update.
    ''' </summary>
    Public Function downloadFiles() As Boolean
        Dim updateOK As Boolean = False

        'tidy up if any errors left over from previous download
        Try
            If My.Computer.FileSystem.DirectoryExists("C:\Stocks8\sm_update") Then
                My.Computer.FileSystem.DeleteDirectory("C:\Stocks8\sm_update", FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If

            ' Once the folder exists, the Shell call after this block, with Wait True and a
            ' timeout of -1, blocks until the download tool exits. isDownloadComplete then decides
            ' whether the download succeeded.
            My.Computer.FileSystem.CreateDirectory("C:\Stocks8\sm_update")

        Catch ex As Exception
            MsgBox("Failed to remove old update files. Please try again. If the problem recurrs, call Welvenex Technology.", MsgBoxStyle.Exclamation, "Error")
            Return False
        End Try

        'download files
        Shell("C:\Stocks8\ftp_authorise.exe 0 0 0 0 0", AppWinStyle.NormalFocus, True, -1)
        'even though files download OK, the return code doesn't pick this up, so it is ignored
        If isDownloadComplete() Then
            updateOK = True
        Else
            MsgBox("There was a problem downloading the update. Please try again. If the error persists, please contact Welvenex Technology", MsgBoxStyle.Exclamation, "Error")
            updateOK = False
        End If

        Return updateOK
    End Function

    ''' <summary>
    ''' Copies indexes 0 to 9 of programs from sm_update into progbackup, deleting any old backup
    ''' first because CopyFile here will not replace it. Only files present in sm_update are copied.
    ''' The release notes step after the loop only warns on failure and still returns True.
    ''' </summary>
    Public Function installProgramsToBackup() As Boolean
        Dim ii As Short

        'now copy the new programs to the backup directory
        Try
            For ii = 0 To 9
                If My.Computer.FileSystem.FileExists("C:\Stocks8\sm_update" & programs(ii)) Then
                    If My.Computer.FileSystem.FileExists("C:\Stocks8\progbackup" & programs(ii)) Then
                        My.Computer.FileSystem.DeleteFile("C:\Stocks8\progbackup" & programs(ii))
                    End If
                    My.Computer.FileSystem.CopyFile("C:\Stocks8\sm_update" & programs(ii), "C:\Stocks8\progbackup" & programs(ii))
                End If
            Next
        Catch ex As Exception
            ' ii still holds the index of the file that failed. Replace strips the backslashes
            ' from its name for display.
            MsgBox("Error installing " & programs(ii).Replace("\", ""), MsgBoxStyle.Exclamation, "Error")
            Return False
        End Try

        Try
            If My.Computer.FileSystem.FileExists("C:\Stocks8\sm_update\releasenotes.pdf") Then
                If My.Computer.FileSystem.FileExists("C:\Stocks8\training\releasenotes.pdf") Then
                    My.Computer.FileSystem.DeleteFile("C:\Stocks8\training\releasenotes.pdf")
                End If
                My.Computer.FileSystem.CopyFile("C:\Stocks8\sm_update\releasenotes.pdf", "C:\Stocks8\training\releasenotes.pdf")
            End If
        Catch ex As Exception
            MsgBox("Error copying release notes", MsgBoxStyle.Exclamation, "Error")

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True once the loop finishes. On an exception the message is shown and the function
    ''' falls through to its default result of False, which UpdateButton_Click reports as open
    ''' programs.
    ''' </summary>
    Public Function restoreBackupPrograms() As Boolean
        Dim ii As Short
        Try

            'now put backup programs back into stocks folder
            For ii = 0 To 9
                ' Indexes 0 to 9 only. The live file is deleted first because CopyFile here does
                ' not overwrite.
                If My.Computer.FileSystem.FileExists("C:\Stocks8\progbackup" & programs(ii)) Then
                    If My.Computer.FileSystem.FileExists("C:\Stocks8" & programs(ii)) Then
                        My.Computer.FileSystem.DeleteFile("C:\Stocks8" & programs(ii))
                    End If
                    My.Computer.FileSystem.CopyFile("C:\Stocks8\progbackup" & programs(ii), "C:\Stocks8" & programs(ii))
                End If
            Next
            Return True

        Catch ex As Exception
            MsgBox("Error installing " & programs(ii).Replace("\", ""), MsgBoxStyle.Exclamation, "Error")

        End Try
    End Function

End Class
