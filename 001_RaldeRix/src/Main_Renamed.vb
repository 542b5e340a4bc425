' Moves files between this PC and a handheld device over a RAPI connection, in food or liquor mode
' chosen from the command line. Main_Load reads the mode, the outlet id and name, and the home
' folder into shared settings: hh_prefix, home_path, Z_Max_Bars and outletdir. Each button handler
' connects, confirms with the user, logs to the audit trail and disconnects when done. Send,
' Retrieve and Download first call set_product_files, so the file-name arrays send_files,
' retrieve_files and copy_programs walk match the handheld's number. Progress is appended to
' StatusText through update_status.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports OpenNETCF.IO
Imports OpenNETCF.Desktop.Communication
Imports System.IO
Friend Class Main_Renamed
    Inherits System.Windows.Forms.Form
    Private FileIn As String     'name of file to be opened/copied
    Private FileOut As String    'name of file to be created/copied to
    Private inpath As String 'path to input file - pc for send - ce for retrieve
    Private outpath As String 'path for output file - ce for send - pc for retrieve
    Private outletdir As String 'directory for outlet
    Private app_path As String 'path for hh programs
    Private win_path As String 'path for Windows
    Private DirName As String ' very temporary path
    ''' <summary>
    ''' Slots 0 to Z_Max_Bars hold the per-bar product files; the next three slots hold config,
    ''' sections and subsections. send_files reads up to index Z_Max_Bars + 3, which is 33 in liquor
    ''' mode.
    ''' </summary>
    Private HH_P_Files(38) As String 'list of hh file names (TO CE file names)
    Private HH_CO_Files(38) As String 'list of hh file names (TO CE file names)
    ''' <summary>
    ''' Names the files take once copied to the PC. They embed the handheld number so counts from
    ''' different handhelds do not collide. The highest index used is Z_Max_Bars + 4, which is 34 in
    ''' liquor mode.
    ''' </summary>
    Private PC_Q_Files(35) As String 'list of pc file names (TO PC file names)
    Private HH_Q_Files(35) As String 'list of hh file names (FROM CE file names)
    Private HH_Q_BU_Files(35) As String 'list of hh backup file names (FROM CE file names)
    ''' <summary>
    ''' Only indices 1 to 7 are filled and read; copy_programs picks the device folder by index.
    ''' </summary>
    Private DownloadFiles(12) As String 'list of programs to download
    ''' <summary>
    ''' Counts files copied by retrieve_files; RetrieveButton_Click zeroes it before each retrieve.
    ''' </summary>
    Private filescopied As Short
    Dim transfile As String 'name of file to compare
    Dim sending As Boolean, downloading As Boolean, receiving As Boolean, tidying As Boolean
    ''' <summary>
    ''' Set by the Esc key during a tidy; TidyButton_Click reads it after RapiTidyData to log the
    ''' tidy as cancelled or successful.
    ''' </summary>
    Dim canceltidy As Boolean
    ''' <summary>
    ''' Filled by get_hh_num from the number in the device's auth file name, so it must run before
    ''' set_product_files builds names from it.
    ''' </summary>
    Dim hh_num As String 'hh number of file 1-20

    Private Sub Main_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 leaves just the modifier bits. For Ctrl+A, KeyData is
        ' &H20041, giving 2, so the test below fires for Ctrl alone and not for Ctrl+Shift (3).
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        ' Esc only matters while a tidy is running; at other times the key is ignored here.
        If tidying Then
            If KeyCode = System.Windows.Forms.Keys.Escape Then
                canceltidy = True
            End If
        End If
        If (KeyCode = System.Windows.Forms.Keys.A) And (Shift = 2) Then
            display.display_auths()
        End If
    End Sub

    ''' <summary>
    ''' Runs at load, before any argument parsing. It handles other copies of this program and a
    ''' missing communication library.
    ''' </summary>
    Private Sub CheckIfRunning()

        'Launch of software causes continuous application launch
        Try

            ' Compares process ids so this instance is not counted. It only matches copies in the
            ' same session, so another user's copy on the same machine is left alone.
            Dim procs() As Process = Process.GetProcessesByName("CE_Link")
            If procs.Length > 0 Then
                Dim p As Process
                For Each p In procs
                    'finds the current and other processes 
                    If (p.Id <> Process.GetCurrentProcess().Id And p.SessionId = Process.GetCurrentProcess().SessionId) Then
                        Dim vbResult As MsgBoxResult = MsgBox("You are already running the link program. Click OK to stop the other process and continue, or cancel to exit", MsgBoxStyle.OkCancel, "Link program warning")
                        If vbResult = MsgBoxResult.Ok Then
                            p.Kill()
                        Else
                            Application.Exit()
                        End If

                    End If
                Next
            End If
            'check for File exist
            If Not file_exists(System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\OpenNETCF.Desktop.Communication.dll") Then
                MsgBox("Could not load OpenNETCF.Desktop.Communication.dll. Please contact Welvenex Technology", MsgBoxStyle.Critical, "Fatal Error")
                Application.Exit()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Expects four arguments after the executable path: the mode letter (F or L), the outlet id,
    ''' the outlet name and the home folder. Args(0) is the executable itself, so fewer than five
    ''' entries means arguments are missing.
    ''' </summary>
    Private Sub Main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Visible = True

        CheckIfRunning()

        Dim Args() As String = System.Environment.GetCommandLineArgs()

        'Check Number of Inputs
        If Args.Length < 5 Then
            MsgBox("Incorrect number of arguments passed into link program." + Chr(13) + Chr(10), MsgBoxStyle.OkOnly)
            Application.Exit()
            Exit Sub
        End If

        'Check Home Directory
        HomeDir = Args(4)
        If Not path_exists(HomeDir) Then
            MsgBox("Cannot find home folder " + HomeDir, MsgBoxStyle.OkOnly)
            Application.Exit()
        End If

        'get type of program
        Select Case Args(1)
            Case "F"
                doing_food = True
                hh_prefix = "hf"
                audit_trail_file = "\calsavex_food.log"
                notsent_filename = "food_not_sent.txt"
                Text = "CalsaVex File Transfer - Food"
            Case "L"
                doing_food = False
                hh_prefix = "hh"
                audit_trail_file = "\calsavex_liquor.log"
                notsent_filename = "not_sent.txt"
                Text = "CalsaVex File Transfer - Liquor"
            Case Else
                MsgBox("Link program called with incorrect paramaters.", MsgBoxStyle.OkOnly)
                Application.Exit()
        End Select
        ' Val after Trim makes the id numeric. For example, " 12 " becomes "12" and outletdir
        ' becomes "out12\"; text that is not numeric becomes 0.
        outid.Text = CStr(Val(Trim(Args(2)) & ""))
        OutName.Text = Args(3) & ""
        OutletName = OutName.Text
        OutletID = Val(outid.Text)
        outletdir = "out" & CStr(OutletID) & "\"
        Visible = True
        ' The not-sent marker file in the transfer folder means prepared data is waiting to go.
        ' Without it Send is disabled, and send_files deletes it after a successful send.
        If Not file_exists(HomeDir + "\hhcomms\" & outletdir + notsent_filename) Then
            SendButton.Enabled = False
            update_status("Warning - you've already sent data for this outlet to the scanner.")
            update_status("  or you haven't done a 'Prepare Data'")
        End If

        ' Z_Max_Bars sets how many bar slots the file arrays use: 1 for food and 30 for liquor.
        ' Every loop bound below is derived from it.
        If doing_food Then
            home_path = "\food\"
            Z_Max_Bars = 1
        Else
            home_path = "\liquor\"
            Z_Max_Bars = 30
        End If


        ' Device-side folders; copy_programs, get_hh_num and delete_HH_auths build paths from
        ' them.
        app_path = "\Windows\CalsaVex"
        win_path = "\Windows\"

        Visible = True

    End Sub

    Private Sub Main_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    End Sub

    Private Sub SendButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SendButton.Click
        ' Error 53 (file not found) resumes at the statement after the one that failed. Any other
        ' error is shown and the handler ends.
        On Error GoTo L1

        connect_to_calsavex()

        If (RapiIsConnected()) Then
            If MsgBox("This will overwrite the product files already on CalsaVex for this outlet." + Chr(13) + Chr(13) + "Do you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Send Product") = MsgBoxResult.Yes Then
                filescopied = 0
                add_to_audit_trail("Send Products")
                ' The order matters. The flag check and date check can each cancel before the
                ' handheld number is read or any device file is touched.
                If check_flag_file() Then

                    Dim m As Boolean
                    m = check_file_dates()

                    If m = True Then

                        sending = True
                        receiving = False
                        downloading = False

                        ' get_hh_num must succeed before set_product_files. Otherwise
                        ' CShort(hh_num) would build file names for handheld 0.
                        If get_hh_num() Then
                            update_status("Connected to CalsaVex " & hh_num & Chr(13) & Chr(10))
                            set_product_files(CShort(hh_num))

                            RapiSynchTime()
                            send_files()


                            RapiDisconnect()
                        Else
                            add_to_audit_trail("Invalid CalsaVex")

                        End If
                    End If
                End If
                ' Cleared whether the send ran or was cancelled by a check, though not when the
                ' user declines the first prompt.
                sending = False
            End If
        Else
            update_status("CalsaVex Device is not connected " + Chr(13) + Chr(10))
            MsgBox("Device is not connected. Please connect first.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Send Products")
        End If

Recover:
        Exit Sub
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Recover
    End Sub

    ''' <summary>
    ''' Unlike Send and Download, this connects directly with RapiConnect instead of
    ''' connect_to_calsavex, so no connecting message is written to the status box.
    ''' </summary>
    Private Sub RetrieveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RetrieveButton.Click

        On Error GoTo L1


        If Not (RapiIsConnected()) Then
            RapiConnect()
        End If
        If RapiIsConnected() Then
            If MsgBox("This will overwrite the last quantity files transferred from CalsaVex for this outlet." + Chr(13) + Chr(13) + "Do you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Retrieve Count") = MsgBoxResult.Yes Then
                sending = False
                receiving = True
                downloading = False
                filescopied = 0
                add_to_audit_trail("Retrieve Count")
                If get_hh_num() Then
                    update_status("Connected to CalsaVex " & hh_num & Chr(13) & Chr(10))
                    ' The retrieve paths use HH_Q_Files and PC_Q_Files, so these must be rebuilt
                    ' for this handheld number before retrieve_files runs.
                    set_product_files(CShort(hh_num))

                    retrieve_files()
                    RapiDisconnect()
                Else
                    add_to_audit_trail("Invalid CalsaVex")
                End If
                receiving = False
            End If
        Else
            update_status("CalsaVex Device is not connected " + Chr(13) + Chr(10))
            MsgBox("Device is not connected. Please connect first.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Retrieve Products")

        End If

Recover:
        Exit Sub
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Recover
    End Sub


    Private Sub DownloadButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DownloadButton.Click
        On Error GoTo L1
        connect_to_calsavex()
        If (RapiIsConnected()) Then
            If MsgBox("This copies the CalsaVex App to the Memor." + Chr(13) + Chr(13) + "Do you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Send App") = MsgBoxResult.Yes Then
                sending = False
                receiving = False
                downloading = True
                ' copy_hhauth_file gates the whole download. If it returns false, nothing is sent
                ' or logged and only the downloading flag is cleared.
                If copy_hhauth_file(hh_num) Then
                    add_to_audit_trail("Send App")
                    update_status("Connected to CalsaVex " & hh_num & Chr(13) & Chr(10))
                    set_product_files(CShort(hh_num))

                    download_programs()
                    RapiDisconnect()

                End If
                downloading = False
            End If
        Else
            update_status("CalsaVex Device is not connected " + Chr(13) + Chr(10))
            MsgBox("Device is not connected. Please connect first.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Send App")

        End If

Recover:
        Exit Sub
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Recover
    End Sub


    ''' <summary>
    ''' Replaces the outlet's folder on the device with the prepared files from the PC transfer
    ''' folder. copied starts at 0 and becomes -1 on any failure or missing required file, and
    ''' success is logged only while it stays 0.
    ''' </summary>
    Private Sub send_files()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim filecount As Short
        Dim copied As Short
        Dim status As Short
        copied = 0
        status = -1
        inpath = HomeDir & "\hhcomms\" & outletdir
        RapiConnect()

        status = True
        If status Then
            ' delete_CE_counts removes the whole outlet folder recursively, so both folders are
            ' recreated before copying.
            If delete_CE_counts(home_path & outletdir) Then

                If RapiFileExists(home_path) = False Then
                    status = RapiCreateDirectory(home_path)
                End If
                If RapiFileExists(home_path & outletdir) = False Then
                    status = RapiCreateDirectory(home_path & outletdir)
                End If

                update_status("Sending ... ")
                filecount = 0
                ' In liquor mode this walks indices 0 to 33: bar products, then config, sections
                ' and subsections. In food mode it walks 0 to 4, where only indices 1 to 3 are
                ' named.
                For filecount = 0 To Z_Max_Bars + 3 'to send subsections files also
                    If (HH_P_Files(filecount) <> "") And file_exists(inpath & HH_P_Files(filecount)) Then

                        FileIn = inpath & HH_P_Files(filecount)
                        FileOut = home_path & outletdir & HH_P_Files(filecount)
                        status = RAPICopyPCFileToCE(FileIn, FileOut)

                        If status Then
                        Else
                            ' Setting the counter to the loop's upper bound makes Next end the
                            ' loop, so one failed copy stops the rest.
                            filecount = Z_Max_Bars + 3
                            copied = -1
                        End If
                    Else

                        ' A missing file is an error only for products slot 1, config, sections
                        ' and, in liquor mode, subsections. In food mode Z_Max_Bars is 1, so slot
                        ' 2 is config and slot 3 is sections; slot 4 is skipped. A missing bar
                        ' file in another slot is skipped silently.
                        If filecount = 1 Then
                            update_status("Products file not found ")
                            copied = -1
                        ElseIf filecount = (Z_Max_Bars + 1) Then
                            update_status("Configuration file not found ")
                            copied = -1
                        ElseIf filecount = (Z_Max_Bars + 2) Then
                            update_status("Sections file not found ")
                            copied = -1
                        ElseIf filecount = (Z_Max_Bars + 3) Then
                            If Not doing_food Then
                                update_status("Subsections file not found ")
                                copied = -1
                            End If

                        End If
                    End If
                    ' The count-order file for the same slot goes alongside the product file. It
                    ' is copied only if it exists, and its absence is never an error.
                    If (HH_CO_Files(filecount) <> "") And file_exists(inpath & HH_CO_Files(filecount)) Then
                        FileIn = inpath & HH_CO_Files(filecount)
                        FileOut = home_path & outletdir & HH_CO_Files(filecount)

                        status = RAPICopyPCFileToCE(FileIn, FileOut)

                        If status Then
                        Else
                            filecount = Z_Max_Bars + 3
                            copied = -1
                        End If
                    End If
                Next

                ' With Short flags, Not 0 is -1 (true) and Not -1 is 0, so this branch runs only
                ' when no failure set copied to -1.
                If Not copied Then

                    update_status(Chr(13) & Chr(10) & "All files sent to CalsaVex ")
                    add_to_audit_trail("Send products successful")
                    ' Removing the marker records that this outlet's data has been sent; Main_Load
                    ' then disables Send on the next start.
                    If file_exists(inpath + notsent_filename) Then
                        Kill(inpath + notsent_filename)
                    End If
                    'this prevents re-send on top of retrieve
                    SendButton.Enabled = False
                Else
                    MsgBox("Not all files were sent to CalsaVex", MsgBoxStyle.Exclamation, "Send Products")
                    add_to_audit_trail("Send products failed")
                End If
            End If
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Pulls count, audit, change and money files from the device into the PC transfer folder,
    ''' renaming them with the handheld number. It then hands them on to the outlet folder. Old PC
    ''' copies are deleted first, so a partial retrieve cannot mix with an earlier one.
    ''' </summary>
    Private Sub retrieve_files()
        Dim filecount As Short
        Dim copied As Short
        Dim retrieved As Short
        Dim status As Short
        Dim nof_count_files As Short = 0

        filecount = 0
        retrieved = 0

        delete_pc_quantities()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        outpath = HomeDir & "\hhcomms\"
        'make sure the directory exists on the pc
        If Not path_exists(outpath & outletdir) Then
            MkDir(outpath & outletdir)
        End If

        update_status("Retrieving ... ")
        ' Skips slot Z_Max_Bars + 1, the config file, so it is never brought back. In liquor mode
        ' the loop covers 0 to 34; in food mode it covers 0 to 5.
        For filecount = 0 To Z_Max_Bars + 4

            If filecount <> Z_Max_Bars + 1 Then
                FileIn = home_path & outletdir & HH_Q_Files(filecount)
                ' Renaming example for liquor mode and handheld 3: hh_count5.txt on the device
                ' becomes hh3_count5.txt on the PC.
                FileOut = outpath & outletdir & PC_Q_Files(filecount)

                If ((HH_Q_Files(filecount) <> "") And RapiFileExists(FileIn)) Then
                    status = RAPICopyCEFileToPC(FileIn, FileOut)
                    If status Then
                        filescopied = filescopied + 1
                        If filecount = 0 Then
                            copied = True
                        End If
                        ' Only bar slots 1 to Z_Max_Bars count as count files; slot 0 and audit,
                        ' change and money do not.
                        If filecount > 0 And filecount <= Z_Max_Bars Then
                            nof_count_files = nof_count_files + 1
                        End If

                    Else
                        If Err.Number = 33 Then
                            update_status("**** CALSAVEX APP MAY BE RUNNING.")
                            update_status("**** CLOSE IT DOWN AND TRY AGAIN.")
                            MsgBox("Can't retrieve the count" + Chr(13) + Chr(13) + "CalsaVex App may still be running" + Chr(13) + Chr(13) + "Close it down and try again", MsgBoxStyle.Exclamation, "Retrieve Count")

                        Else
                            update_status("Error retrieving file " & FileIn)
                        End If


                        ' 34 is at least the last index in both modes (34 for liquor, 5 for food),
                        ' so Next leaves the loop after a failed copy.
                        filecount = 34
                        retrieved = -1
                    End If
                End If
            End If

        Next


        Beep()
        ' retrieved is 0 unless a copy failed, so Not retrieved is -1. At least one file must have
        ' arrived as well.
        If filescopied > 0 And Not retrieved Then
            ' Removing the device flag tells check_flag_file on the next send that this outlet's
            ' counts were collected.
            delete_flag_file()
            update_status(Chr(13) & Chr(10) & "All files retrieved from CalsaVex")

            If nof_count_files = 0 Then
                update_status("**** NO COUNT FILES RETRIEVED FROM CALSAVEX")
                add_to_audit_trail("No Count files retrieved")
            End If

            If copy_files_to_outlet() Then
                update_status("All files copied to StockManager")
                MsgBox("You should now use " + Chr(13) + Chr(13) + "Read Stocks in StockManager", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Retrieve Count")
                add_to_audit_trail("Files retrieved successfully")
            Else
                update_status("Couldn't copy files to StockManager")
                add_to_audit_trail("Couldn't copy to StockManager")
            End If
        Else

            update_status("**** NO FILES RETRIEVED FROM CALSAVEX")
            add_to_audit_trail("No files retrieved")
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Copies the retrieved files from HomeDir\hhcomms\outN\ to HomeDir\out N\hhcomms\, the
    ''' outlet's own folder, but only after check_count_files agrees to any overwrite. It returns
    ''' True (-1) once the copy loop finishes and False (0) if the user cancels.
    ''' </summary>
    Private Function copy_files_to_outlet() As Short


        Dim i As Short
        copy_files_to_outlet = False
        On Error GoTo L1
        If Not path_exists(HomeDir & "\out" & OutletID & "\hhcomms") Then
            MkDir(HomeDir & "\out" & OutletID & "\hhcomms")
        End If

        If check_count_files(HomeDir & "\out" & OutletID & "\hhcomms\") Then
            For i = 0 To Z_Max_Bars + 4
                If PC_Q_Files(i) <> "" Then
                    ' A name in the list whose file was not retrieved raises error 53. The handler
                    ' resumes with the next file, so gaps do not stop the copy.
                    FileCopy(HomeDir & "\hhcomms\" & "out" & OutletID & "\" & PC_Q_Files(i), HomeDir & "\out" & OutletID & "\hhcomms\" & PC_Q_Files(i))
                End If
            Next
            copy_files_to_outlet = True
        End If

Recover:
        Exit Function
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Recover
    End Function
    ''' <summary>
    ''' Prepares the device folders and then calls delete_HH_auths and copy_programs. A failed
    ''' folder creation stops both, because status must stay non-zero.
    ''' </summary>
    Private Sub download_programs()
        Dim status As Short
        status = -1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Directories are created parent first: Backup\Windows before Backup\Windows\CalsaVex.
        ' status starts at -1, so folders that already exist count as success.
        If Not RapiFileExists(app_path) Then
            status = RapiCreateDirectory(app_path)
        End If

        If Not RapiFileExists("Backup\Windows") Then
            status = RapiCreateDirectory("Backup\Windows")
        End If

        If Not RapiFileExists("Backup" & app_path) Then
            status = RapiCreateDirectory("Backup" & app_path)
        End If
        If status Then

            ' home_path is "\food\" or "\liquor\", so its backup twin is "Backup\food\" or
            ' "Backup\liquor\".
            If Not RapiFileExists(home_path) Then
                status = RapiCreateDirectory(home_path)
            End If

            If Not RapiFileExists("Backup" & home_path) Then
                status = RapiCreateDirectory("Backup" & home_path)
            End If

        End If

        If status Then
            delete_HH_auths()
            copy_programs()
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends the seven program files from HomeDir\hhprogs\ to the device, writing each one to its
    ''' normal path and again under Backup. ok turns -1 on any missing or failed file, but the loop
    ''' still tries every file.
    ''' </summary>
    Private Sub copy_programs()
        On Error GoTo L1

        Dim status As Short
        Dim ok As Short
        Dim filecount As Short
        ok = False
        status = False
        inpath = HomeDir & "\hhprogs\"

        update_status("Sending ... ")
        For filecount = 1 To 7

            ' Index 2 is the shortcut, which goes to the device desktop; every other index goes to
            ' the app folder.
            If filecount = 3 Or filecount = 4 Then
                outpath = app_path & "\"
            ElseIf filecount = 2 Then
                outpath = win_path & "Desktop\"
            Else
                outpath = app_path & "\"
            End If

            If Dir(inpath & DownloadFiles(filecount), FileAttribute.Normal) <> "" Then 'file exists
                FileIn = inpath & DownloadFiles(filecount)
                FileOut = outpath & DownloadFiles(filecount)

                ' status starts at -1, so a file that is not yet on the device counts as cleared.
                ' A failed delete of either copy leaves status 0 and skips both writes for that
                ' file.
                status = -1
                If RapiFileExists(FileOut) Then
                    status = RapiDeleteFile(FileOut)
                End If
                If RapiFileExists("Backup" + FileOut) Then
                    status = RapiDeleteFile("Backup" + FileOut)
                End If



                ' Directory creation may fail because the folder already exists, so those errors
                ' are ignored. The normal handler is restored right after.
                On Error Resume Next
                m_rapi.CreateDeviceDirectory(outpath)
                m_rapi.CreateDeviceDirectory("Backup" & outpath)

                On Error GoTo L1


                If status Then

                    status = RAPICopyPCFileToCE(FileIn, FileOut)
                    If Not status Then
                        update_status("Error copying file   " & FileIn)
                        ok = -1
                    End If
                    ' Each file is also written under Backup, so \Windows\CalsaVex\x becomes
                    ' Backup\Windows\CalsaVex\x.
                    status = RAPICopyPCFileToCE(FileIn, "Backup" & FileOut)
                    If Not status Then
                        update_status("Error copying file   " & FileIn)
                        ok = -1
                    End If
                End If
            Else 'file does not exist on pc


                update_status("File not found - " & inpath & DownloadFiles(filecount))
                ok = -1
            End If

        Next
        If Not ok Then


            Beep()

            update_status(Chr(13) & Chr(10) & "CalsaVex App sent")
            Beep()
            add_to_audit_trail("Download App successful")
        Else
            MsgBox("Not all files were sent to CalsaVex", MsgBoxStyle.Exclamation, "Send App")
            add_to_audit_trail("Download App failed")
        End If

Recover:
        Exit Sub
L1:


        MsgBox(Err.Description)
        Resume Recover
        Resume Next

    End Sub
    ''' <summary>
    ''' Connects only when no RAPI session is open, so callers can invoke it repeatedly. Callers
    ''' check RapiIsConnected afterwards to learn whether it worked.
    ''' </summary>
    Private Sub connect_to_calsavex()
        On Error GoTo L1

        update_status("***************************")

        If Not (RapiIsConnected()) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            update_status("Connecting to CalsaVex ... " + Chr(13) + Chr(10))

            RapiConnect()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
Recover:
        Exit Sub
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Recover
    End Sub
    ''' <summary>
    ''' Each message goes on its own line. Refresh repaints the box at once, so progress shows while
    ''' long transfer loops hold the UI thread.
    ''' </summary>
    Sub update_status(ByRef newstring As String)
        StatusText.Text = StatusText.Text + Chr(13) + Chr(10) + newstring
        StatusText.Refresh()
        StatusText.SelectionStart = Len(StatusText.Text)
    End Sub
    ''' <summary>
    ''' Clears the base auth file and numbered auth files 1 to 50 from three device folders: the
    ''' data folder, the app folder's backup and the app folder. This runs before copy_programs
    ''' sends the new auth files, so only the handheld number now being installed remains.
    ''' </summary>
    Private Sub delete_HH_auths()
        Dim status As Short
        Dim auth_counter As Short
        Dim authfile As String

        authfile = home_path & hh_prefix & "_auth"
        status = RapiDeleteFile(authfile & ".txt")
        If Not status Then _
        update_status("Error deleting file " & authfile & ".txt")

        For auth_counter = 1 To 50
            status = RapiDeleteFile(authfile & auth_counter & ".txt")
            If Not status Then _
            update_status("Error deleting file " & authfile & auth_counter & ".txt")

        Next

        authfile = "Backup\" & app_path & "\" & hh_prefix & "_auth"
        status = RapiDeleteFile(authfile & ".txt")
        If Not status Then _
        update_status("Error deleting file " & authfile & ".txt")

        For auth_counter = 1 To 50
            status = RapiDeleteFile(authfile & auth_counter & ".txt")
            If Not status Then _
            update_status("Error deleting file " & authfile & auth_counter & ".txt")

        Next

        authfile = app_path & "\" & hh_prefix & "_auth"
        status = RapiDeleteFile(authfile & ".txt")
        If Not status Then _
        update_status("Error deleting file " & authfile & ".txt")

        For auth_counter = 1 To 50
            status = RapiDeleteFile(authfile & auth_counter & ".txt")
            If Not status Then _
            update_status("Error deleting file " & authfile & auth_counter & ".txt")

        Next
    End Sub
    ''' <summary>
    ''' Warns before retrieved counts overwrite files already in the outlet folder given by outpath.
    ''' The prompt appears only when new files exist and at least one destination file is already
    ''' there. Otherwise it returns True without asking. MsgBox returns 1 for OK, which is the only
    ''' reply that gives True.
    ''' </summary>
    Private Function check_count_files(ByRef outpath As String) As Short
        Dim filecount As Short
        Dim count_found As Short
        Dim products_found As Short
        Dim copied As Short
        Dim response As Short
        Dim copy_message As String

        On Error GoTo L1

        check_count_files = False


        ' FileClose with no arguments closes every file opened with the VB file functions, so no
        ' open handle blocks the later copies.
        FileClose()
        copy_message = "This will overwrite the following files in StockManager " & Chr(13) & Chr(13) & "Bars "
        inpath = HomeDir & "\hhcomms\"
        products_found = 0
        count_found = 0
        ' Loops over bar slots only, 0 to Z_Max_Bars. A bar number is added to the message when
        ' both the new file and an existing outlet copy are present; bars 2 and 5 give "Bars 2 5
        ' ".
        For filecount = 0 To Z_Max_Bars
            FileIn = inpath & outletdir & PC_Q_Files(filecount)
            If (PC_Q_Files(filecount) <> "") Then
                'look for bar files to copy

                If File.Exists(FileIn) Then
                    products_found = -1

                    FileIn = outpath & PC_Q_Files(filecount)


                    If File.Exists(FileIn) Then
                        If filecount <= 30 Then count_found = -1


                        If filecount = 31 Then
                            If Not count_found Then
                                copy_message = copy_message + " -  None"
                            End If
                            copy_message = copy_message + Chr(13) + Chr(10) + "Configuration "
                        ElseIf filecount = 32 Then
                            copy_message = copy_message + ", Audit Trail "
                        ElseIf filecount = 33 Then
                            copy_message = copy_message + " Changes "
                        ElseIf filecount = 34 Then
                            copy_message = copy_message + " and Money "
                        Else
                            copy_message = copy_message + CStr(filecount) + " "
                        End If
                        copied = -1
                    End If
                End If
            End If
        Next
        copy_message = copy_message + Chr(13) + Chr(13)
        response = 1
        If products_found And copied Then
            response = MsgBox(copy_message + "Do you want to continue?", MsgBoxStyle.OkCancel, "Retrieve Count - CalsaVex " & hh_num)

        End If
        If response = 1 Then check_count_files = True

Recover:
        FileClose()
        Exit Function
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        Resume Recover
    End Function

    ''' <summary>
    ''' Finds the handheld number from the numbered auth file on the device, checking the data
    ''' folder and the app folder for numbers 1 to 50. For example, hh_auth7.txt in the app folder
    ''' sets hh_num to "7" and returns True. If no file is found, hh_num stays 0 and the result is
    ''' 0.
    ''' </summary>
    Private Function get_hh_num() As Short
        Dim hh_counter As Short
        Dim FilePath As String


        get_hh_num = 0
        hh_num = 0
        For hh_counter = 1 To 50
            If doing_food Then
                FileIn = home_path & "hf_auth" & hh_counter & ".txt"
                FilePath = app_path & "\hf_auth" & hh_counter & ".txt"
            Else
                FileIn = home_path & "hh_auth" & hh_counter & ".txt" 'files spread over folders
                FilePath = app_path & "\hh_auth" & hh_counter & ".txt"
            End If

            If (RapiFileExists(FileIn)) Or (RapiFileExists(FilePath)) Then
                If hh_num <> 0 Then
                    update_status("Invalid CalsaVex configuration.")
                    get_hh_num = False
                Else
                    hh_num = CStr(hh_counter)
                    ' Setting the counter to 50 makes Next end the loop at the first match.
                    hh_counter = 50
                    get_hh_num = True
                End If
            End If
        Next hh_counter
        If hh_num = 0 Then
            update_status("Invalid CalsaVex configuration.")
        End If

    End Function
    ''' <summary>
    ''' Deletes the previous PC copies of the count, audit, change and money files for this handheld
    ''' before a retrieve. Error 53 from a file that is not there resumes at the next Kill, so
    ''' absent files are simply skipped.
    ''' </summary>
    Private Sub delete_pc_quantities()
        On Error GoTo L1

        Dim filecount As Short
        Dim h_str As String

        update_status("Removing old files ...")
        For filecount = 0 To Z_Max_Bars
            Kill(HomeDir & "\HHComms\" & outletdir & PC_Q_Files(filecount))
        Next

        If doing_food Then
            h_str = "hf"
        Else
            h_str = "hh"
        End If
        Kill(HomeDir & "\HHComms\" & outletdir & h_str & hh_num & "_audit1.txt")
        Kill(HomeDir & "\HHComms\" & outletdir & h_str & hh_num & "_audit.txt")
        Kill(HomeDir & "\HHComms\" & outletdir & h_str & hh_num & "_change1.txt")
        Kill(HomeDir & "\HHComms\" & outletdir & h_str & hh_num & "_change.txt")
        Kill(HomeDir & "\HHComms\" & outletdir & h_str & hh_num & "_money1.txt")

Recover:
        Exit Sub
L1:
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Recover
    End Sub

    ''' <summary>
    ''' Removes the device's outlet folder and everything in it, including product and count-order
    ''' files, not only counts. send_files relies on recreating the folder afterwards.
    ''' </summary>
    Private Function delete_CE_counts(ByRef inpath As String) As Short

        update_status("Removing old count files ...")
        Try
            m_rapi.RemoveDeviceDirectory(inpath, True)
            delete_CE_counts = True

        Catch ex As Exception
            'it keeps saying the file name is invalid, even though it is deleted and IS valid (part 2 and part 3 run fine)
            delete_CE_counts = True
        End Try


    End Function
    ''' <summary>
    ''' Deletes each product and count-order file on the device for slots 0 to Z_Max_Bars + 3. It
    ''' reports each failure and returns False if any delete failed.
    ''' </summary>
    Private Function delete_CE_products(ByRef inpath As String) As Short
        Dim status As Boolean
        Dim filecount As Short
        Dim ps As Short
        ps = True

        update_status("Removing old product files ...")
        For filecount = 0 To Z_Max_Bars + 3 'Changed to 3 as was not deleting the subsections and section files (array contains files for both hh and hf)
            status = RapiDeleteFile(inpath & HH_P_Files(filecount))
            If Not status Then
                update_status("Error deleting old file " & inpath & HH_P_Files(filecount))
                ps = False
            End If
            status = RapiDeleteFile(inpath & HH_CO_Files(filecount))
            If Not status Then
                update_status("Error deleting old file " & inpath & HH_P_Files(filecount))
                ps = False
            End If
        Next
        delete_CE_products = ps
    End Function
    ''' <summary>
    ''' flag.txt in the device's outlet folder marks counts not yet retrieved; retrieve_files
    ''' removes it. If it is present the user must confirm, and the flag is deleted so the warning
    ''' does not repeat.
    ''' </summary>
    Private Function check_flag_file() As Short


        FileIn = home_path & outletdir & "flag.txt"



        If RapiFileExists(FileIn) Then

            If MsgBoxResult.Yes = MsgBox("The data for this outlet might not have been retrieved from CalsaVex" + Chr(13) + Chr(13) + "Are you sure you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Send Products") Then
                check_flag_file = True
                delete_flag_file()
            Else
                check_flag_file = False
                update_status("Sending Cancelled")
            End If
        Else
            check_flag_file = True
        End If

    End Function
    ''' <summary>
    ''' Always returns True (-1); a failed delete is only reported in the status box.
    ''' </summary>
    Private Function delete_flag_file() As Short

        Dim status As Short
        status = True

        If Not RapiDeleteFile(home_path & outletdir & "flag.txt") Then
            update_status("Error deleting old file " & home_path & "flag.txt")
        End If
        delete_flag_file = status
    End Function

    Private Sub TidyButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TidyButton.Click
        On Error GoTo L1


        Dim warning_txt As String = "This removes all client data from CalsaVex, INCLUDING BACKUPS." & Chr(13) & "Only use this option if you are sure all counts have been read into StockManager" & Chr(13) _
                                    & "Are you sure you want to continue?"
        ' tidying enables the Esc check in Main_KeyDown while RapiTidyData runs, and canceltidy is
        ' reset so an earlier cancel does not carry over.
        If MsgBox(warning_txt, MsgBoxStyle.YesNo, "Tidy CalsaVex Data") = MsgBoxResult.Yes Then
            tidying = True
            canceltidy = False

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            add_to_audit_trail("Tidy Products")
            connect_to_calsavex()
            If (RapiIsConnected()) Then
                update_status("Connected to CalsaVex " & hh_num & Chr(13) & Chr(10))

                OutletLabel.Visible = True
                OutProgress.Visible = True

                RapiTidyData()
                If canceltidy Then
                    update_status("Tidy cancelled ")
                    add_to_audit_trail("Tidy Products failed")
                Else
                    update_status("Tidy finished ")
                    add_to_audit_trail("Tidy Products successful")
                End If

            Else
                update_status("CalsaVex Device is not connected " + Chr(13) + Chr(10))
                MsgBox("Device is not connected. Please connect first.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Tidy")

            End If

        End If
' Both the normal path and the error handler end here, so the progress controls, cursor and
' tidying flag are always reset.
Recover:
        OutletLabel.Visible = False
        OutProgress.Visible = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        tidying = False
        OutProgress.Text = ""
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume Recover
        Resume Next
    End Sub
    ''' <summary>
    ''' Checks that Prepare Data was run recently, using the products1 file in the transfer folder.
    ''' If that file is missing it returns True without asking. It returns False only when the user
    ''' answers No.
    ''' </summary>
    Private Function check_file_dates() As Boolean
        On Error GoTo L1
        check_file_dates = True
        Dim filedate As Date

        'make sure the prepare data has been done
        If file_exists(HomeDir & "\hhcomms\" & outletdir & hh_prefix + "_products1.txt") Then
            filedate = FileDateTime(HomeDir & "\hhcomms\" & outletdir & hh_prefix + "_products1.txt")
            ' DateDiff by Day counts day boundaries crossed. A file from Monday checked on
            ' Thursday gives 3 and triggers the warning; checked on Wednesday it gives 2 and
            ' passes.
            If DateDiff(DateInterval.Day, filedate, Now) > 2 Then
                If MsgBox("Files in the transfer folder are old" & Chr(13) & Chr(13) & "Did you do a 'Prepare Data'?" & Chr(13) & Chr(13) & "Continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Send Products") = MsgBoxResult.No Then
                    check_file_dates = False
                End If
            End If
        End If
Recover:
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume Recover
        Resume Next
    End Function
    ''' <summary>
    ''' Builds the file-name tables for the current mode and handheld number. The clearing loop
    ''' empties slots 0 to Z_Max_Bars; every slot a loop reads above that is then set explicitly
    ''' below.
    ''' </summary>
    Private Sub set_product_files(ByRef hh_num1 As Short)
        Dim filecount As Short

        For filecount = 0 To Z_Max_Bars
            HH_P_Files(filecount) = ""
            HH_CO_Files(filecount) = ""
            PC_Q_Files(filecount) = ""
            HH_Q_Files(filecount) = ""
            HH_Q_BU_Files(filecount) = ""
        Next filecount

        ' Food mode uses fixed slots: 1 for products and counts, 2 for config, 3 for sections and
        ' audit, and 4 for change. This matches send_files and retrieve_files, since Z_Max_Bars is
        ' 1.
        If doing_food Then
            HH_P_Files(1) = "hf_products1.txt"
            HH_Q_Files(1) = "hf_count1.txt"
            HH_Q_BU_Files(1) = "hf_count1b.txt"
            PC_Q_Files(1) = "hf" & CStr(hh_num1) & "_count1.txt"

            HH_P_Files(2) = "hf_config.txt" 'for colours
            HH_P_Files(3) = "hf_sections.txt"
            HH_Q_Files(2) = "hf_config.txt"
            HH_Q_Files(3) = "hf_audit.txt"
            HH_Q_Files(4) = "hf_change.txt"

            PC_Q_Files(2) = "hf_config.txt"
            PC_Q_Files(3) = "hf" & CStr(hh_num1) & "_audit.txt"
            PC_Q_Files(4) = "hf" & CStr(hh_num1) & "_change.txt"


            DownloadFiles(1) = "ralratra.exe"
            DownloadFiles(2) = "CalsaVex Food.lnk"
            DownloadFiles(3) = "hf_auth.txt"
            DownloadFiles(4) = "hf_auth" & CStr(hh_num1) & ".txt"

            DownloadFiles(5) = "datalogic.datacapture.dll"
            DownloadFiles(6) = "datalogic.device2005.dll"
            DownloadFiles(7) = "datalogic.pdc.dll"
        Else
            ' Liquor mode fills one slot per bar, 0 to 30. Handheld 3, bar 5, gives
            ' hh_products5.txt and hh_count5.txt on the device and hh3_count5.txt on the PC.
            For filecount = 0 To Z_Max_Bars
                HH_P_Files(filecount) = "hh_products" & CStr(filecount) & ".txt"
                HH_CO_Files(filecount) = "hh_count_order" & CStr(filecount) & ".txt"

                PC_Q_Files(filecount) = "hh" & CStr(hh_num1) & "_count" & CStr(filecount) & ".txt"
                HH_Q_Files(filecount) = "hh_count" & CStr(filecount) & ".txt"
                HH_Q_BU_Files(filecount) = "hh_count" & CStr(filecount) & "b.txt"
            Next filecount
            HH_P_Files(Z_Max_Bars + 1) = "hh_config.txt"
            HH_P_Files(Z_Max_Bars + 2) = "hh_sections.txt"
            HH_P_Files(Z_Max_Bars + 3) = "hh_subsections.txt"

            HH_CO_Files(Z_Max_Bars + 1) = "hh_count_order31.txt"
            HH_CO_Files(Z_Max_Bars + 2) = "hh_count_order32.txt"
            HH_CO_Files(Z_Max_Bars + 3) = "hh_count_order33.txt"

            ' Slot Z_Max_Bars + 1 (config) is named here, but retrieve_files skips that slot.
            HH_Q_Files(Z_Max_Bars + 1) = "hh_config.txt"
            HH_Q_Files(Z_Max_Bars + 2) = "hh_audit.txt"
            HH_Q_Files(Z_Max_Bars + 3) = "hh_change.txt"
            HH_Q_Files(Z_Max_Bars + 4) = "hh_money.txt"

            PC_Q_Files(Z_Max_Bars + 1) = "hh_config.txt"
            PC_Q_Files(Z_Max_Bars + 2) = "hh" & CStr(hh_num1) & "_audit.txt"
            PC_Q_Files(Z_Max_Bars + 3) = "hh" & CStr(hh_num1) & "_change.txt"
            PC_Q_Files(Z_Max_Bars + 4) = "hh" & CStr(hh_num1) & "_money1.txt"

            DownloadFiles(1) = "calsavex.exe"
            DownloadFiles(2) = "CalsaVex Liquor.lnk"
            DownloadFiles(3) = "hh_auth.txt"
            DownloadFiles(4) = "hh_auth" & CStr(hh_num1) & ".txt"

            DownloadFiles(5) = "datalogic.datacapture.dll"
            DownloadFiles(6) = "datalogic.device2005.dll"
            DownloadFiles(7) = "datalogic.pdc.dll"
        End If

    End Sub

    Private Sub QuitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuitButton.Click
        Close()
    End Sub
    ''' <summary>
    ''' Keeps the latest status line in view by moving the caret to the end and scrolling to it on
    ''' every change.
    ''' </summary>
    Private Sub StatusText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusText.TextChanged
        StatusText.SelectionStart = StatusText.Text.Length
        StatusText.ScrollToCaret()
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
