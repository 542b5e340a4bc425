' Moves stock data between this PC and handheld devices through an FTP or SFTP server, for one
' outlet in either food or liquor mode. On startup, Main_Renamed_Shown reads the command line into
' the shared mode, prefix, outlet and home-folder fields, loads the default server settings and
' logs in, and Login then enables the buttons through set_button_status. Send uploads prepared
' files from HomeDir\hhcomms\outN\ into a per-outlet folder under to_handheld. Retrieve downloads
' each numbered handheld folder under from_handheld/outN, renames the files with the handheld
' number and copies them into HomeDir\outN\hhcomms. set_product_files must fill the file-name
' arrays before a send, and every operation reports through update_status and the audit trail,
' with errors passed to checkSessionError.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading
Imports System.Data
Imports System.ComponentModel

''' <summary>
''' Single form holding all link state; the button handlers only work once Login has set logged_in,
''' because set_button_status keeps Send, Retrieve and Tidy disabled until then.
''' </summary>
Friend Class Main
	Inherits System.Windows.Forms.Form
    ' Class to bring another instance of this program to the front if the program is run again
    Class WindowHelper
        ''' <summary>
        ''' Win32 calls used only by BringProcessToFront to surface another running copy's window.
        ''' </summary>
        Private Declare Function SetForegroundWindow Lib "User32.dll" (ByVal handle As IntPtr) As Boolean
        Private Declare Function ShowWindow Lib "User32.dll" (ByVal handle As IntPtr, ByVal nCmdShow As Integer) As Boolean
        Private Declare Function IsIconic Lib "User32.dll" (ByVal handle As IntPtr) As Boolean

        ''' <summary>
        ''' Standard ShowWindow command that restores a minimized window to its previous size and
        ''' position.
        ''' </summary>
        Private Const SW_RESTORE = 9

        ''' <summary>
        ''' Uses the process's main window handle; a minimized window is restored first, because
        ''' bringing a minimized window forward would leave it on the taskbar.
        ''' </summary>
        Shared Sub BringProcessToFront(ByVal process As Process)
            Dim handle As IntPtr = process.MainWindowHandle
            If IsIconic(handle) Then
                ShowWindow(handle, SW_RESTORE)
            End If
            SetForegroundWindow(handle)
        End Sub
    End Class

    Dim loginThread As Threading.Thread

    ' File names
    Private FileIn, FileOut As String
    ''' <summary>
    ''' Shared working paths: send_files sets inpath, retrieve_files sets outpath, and
    ''' check_count_files also sets inpath; copy_files_to_outlet declares its own locals with the
    ''' same names.
    ''' </summary>
    Private inpath, outpath As String
    ''' <summary>
    ''' Local folder name with a trailing backslash, so file names are appended straight after it;
    ''' for OutletID 7 this is "out7\" and a file path becomes HomeDir\hhcomms\out7\hh_config.txt.
    ''' </summary>
    Private outletdir_PC As String
    ''' <summary>
    ''' Server folder name under to_handheld, built from the outlet id and name with commas and
    ''' spaces turned into underscores.
    ''' </summary>
    Private outletdir_AN As String
    Private home_path_AN As String
    ''' <summary>
    ''' Indexes 0 to 30 hold product file names, 31 the config file, 32 sections and 33 subsections;
    ''' HH_CO_Files uses only 0 to 30 for count-order files.
    ''' </summary>
    Private HH_P_Files(38) As String ' These are the outgoing files
    Private HH_CO_Files(38) As String  ' These are the incoming files
    ''' <summary>
    ''' Count file names: the PC_Q entries carry the handheld number (hh4_count3.txt), the HH_Q
    ''' entries do not (hh_count3.txt); set_product_files fills indexes 0 to 34.
    ''' </summary>
    Private PC_Q_Files(35), HH_Q_Files(35), HH_Q_BU_Files(35) As String
    ''' <summary>
    ''' Only entries 1 to 3 are filled, by set_product_files.
    ''' </summary>
    Private DownloadFiles(12) As String

    ''' <summary>
    ''' Reset by Send and Retrieve; retrieve_files adds one for each downloaded file found on disk
    ''' afterwards.
    ''' </summary>
    Private filescopied As Short

    ''' <summary>
    ''' Set while a tidy is running so Main_KeyDown can turn an Esc press into canceltidy.
    ''' </summary>
    Private tidying As Boolean
    Private canceltidy As Boolean

    ''' <summary>
    ''' Handheld number as text; retrieve_files sets it from each server folder name before calling
    ''' set_product_files, and a later Send reuses whatever value is left.
    ''' </summary>
    Private hh_num As String

    Public ftp_string As String
    Private link_failure As Boolean
    Private incorrect_username As Boolean
    Private ftpResponse As Integer
    ''' <summary>
    ''' Toggled by clicking Picture1; when on, send_files echoes each product file name to the
    ''' status box.
    ''' </summary>
    Private debugging As Boolean
    Private starting As Boolean
    Private previous_ftp_path As String
    Private previous_ftp_string As String

    Private Sub Main_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer-dividing KeyData by &H10000 moves the modifier bits down to the old mask, giving
        ' 1 for Shift, 2 for Control and 4 for Alt.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If tidying Then
            ' Key code 27 is Escape, and it only matters while a tidy is running.
            If KeyCode = 27 Then
                canceltidy = True
            End If
        End If
    End Sub

    Private Sub Main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        add_to_audit_trail("Launch")
    End Sub
	
	Private Sub Main_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        add_to_audit_trail("Quit")
	End Sub
	
	''' <summary>
	''' Sets the three action buttons from the login state, the local transfer folder and what is on
	''' the server. Send needs the outlet folder and its config file locally, Retrieve needs at
	''' least one numerically named handheld entry under from_handheld/outN, and Tidy only needs a
	''' login.
	''' </summary>
	Private Sub set_button_status()
        Dim FTP_path, testfile As String
        Dim firstLastDir() As String

		wait_cursor(True)
		
		If logged_in Then
			SendButton.Enabled = True
			
			' Check if we have any files to send
			testfile = HomeDir & "\hhcomms\" & outletdir_PC
            ' Both the folder test and the config-file test show the same prompt, so a missing
            ' folder and an empty folder look alike to the user.
            If Not path_exists(testfile) Then
                MsgBox("No files to send. Have you done a 'Prepare Data' in StockManager?")
                SendButton.Enabled = False
            Else
                testfile = HomeDir & "\hhcomms\" & outletdir_PC & "\" & hh_prefix & "_config.txt"
                If Not file_exists(testfile) Then
                    MsgBox("No files to send. Have you done a 'Prepare Data' in StockManager?")
                    SendButton.Enabled = False
                End If
            End If

			' Check for data to retrieve
            If FTP_StartFolder.EndsWith("/") Then
                ' Strips one trailing slash from the shared start folder itself, so later joins do
                ' not produce "//"; "/data/" becomes "/data", and the path below becomes
                ' "/data/liquor/from_handheld/out7".
                FTP_StartFolder = FTP_StartFolder.Substring(0, FTP_StartFolder.LastIndexOf("/"))
            End If

            FTP_path = FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID
            ' This early return restores the cursor itself because it skips the final
            ' wait_cursor(False).
            If Not ftp_Folder_Exists(FTP_path) Then
                RetrieveButton.Enabled = False
                wait_cursor(False)
                Exit Sub
            End If

            firstLastDir = ftp_dir(FTP_path)
            ' if there are no directories disable Retrieve button
            If firstLastDir Is Nothing Then
                RetrieveButton.Enabled = False
            Else
                Dim dirs As String = ""
                ' Create a sorted list
                Dim dirslist As New SortedList
                Dim item As String
                For Each item In firstLastDir
                    If Val(item) > 0 Then
                        dirslist.Add(Val(item), Val(item))
                    End If
                Next
                For i = 0 To dirslist.Count - 1
                    ' For entries "10", "2" and "abc" this builds "2   10   ", which is then shown
                    ' with the uploaded-data prefix.
                    dirs = dirs & (dirslist.GetByIndex(i)) & "   "
                Next
                If dirs.Length > 0 Then
                    dirs = "The following handhelds have uploaded data : " & dirs
                    update_status(dirs)
                    RetrieveButton.Enabled = True
                Else
                    RetrieveButton.Enabled = False
                    testfile = "No files to retrieve for this outlet"
                    update_status(testfile)
                End If
            End If
            TidyButton.Enabled = True
        Else
			SendButton.Enabled = False
			RetrieveButton.Enabled = False
			TidyButton.Enabled = False
		End If
		wait_cursor(False)
	End Sub
	
	
	
	''' <summary>
	''' Plain setters whose signatures match the callback delegates declared at the end of the
	''' class.
	''' </summary>
	Private Sub RetrieveEnable(ByVal enable As Boolean)
		RetrieveButton.Enabled = enable
	End Sub
	
	Private Sub SendEnable(ByVal enable As Boolean)
		SendButton.Enabled = enable
	End Sub
	
	Private Sub FTPSetupButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPSetupButton.Click
        ' The form is hidden while the modal setup dialog is open; afterwards the defaults are
        ' reloaded and a full reconnect runs, so changed settings take effect at once.
        Me.Hide()
		FTPSetup.ShowDialog()

        Me.Show()
        FTP_settings.get_default_settings()
        LoginButton_Click(LoginButton, New System.EventArgs())
	End Sub

    ''' <summary>
    ''' Runs the same reconnect as the Login button.
    ''' </summary>
    Private Sub Image1_Click(eventSender As Object, eventArgs As EventArgs) Handles Image1.Click
        LoginButton_Click(LoginButton, New EventArgs)
    End Sub

    ''' <summary>
    ''' Any open connection is closed and all three buttons are disabled before Login runs, so a
    ''' failed login leaves nothing enabled. Any error raised in Login or set_button_status lands in
    ''' Login_fail.
    ''' </summary>
    Private Sub LoginButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LoginButton.Click
        On Error GoTo Login_fail
        disconnect()
        ' Until this login succeeds, Send, Retrieve and Tidy are off.
        logged_in = False
        set_button_status()
        Me.Login()
Login_ended:
        wait_cursor(False)
        Exit Sub
Login_fail:
        ' Error number 5 is handled as a failed connection, which also clears FTP_Connected; every
        ' other error only shows its message and the status label.
        If Err.Number = 5 Then
            MsgBox(Err.Description)
            update_status("Cannot connect to server. Check your network connection and server details.")
            FTP_Connected = False
            StatusLabel.Text = "Not connected"
        Else
            MsgBox(Err.Description)
            StatusLabel.Text = "Not connected"
        End If
        Resume Login_ended
        Resume Next

    End Sub
    Private Sub Picture1_Click(eventSender As Object, eventArgs As EventArgs) Handles Picture1.Click
        debugging = Not debugging
    End Sub
    
	''' <summary>
	''' Send order: the age check can cancel, the file-name arrays are filled, then files are
	''' uploaded and checked on the server.
	''' </summary>
	Private Sub SendButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SendButton.Click

		On Error GoTo Send_err
		
		Dim do_send, files_okay As Boolean
		
        do_send = True
        filescopied = 0

        add_to_audit_trail("Send Products")

        files_okay = True ' Assume the files are okay until proved otherwise

		If Not check_file_dates() Then GoTo sb_exit
		        
        ' The product file names do not depend on hh_num, so a send works even before any retrieve
        ' has set it.
        set_product_files(hh_num)

        ' Or, unlike OrElse, evaluates both sides, so the server check runs even when send_files
        ' already reported a failure.
        If Not send_files() Or Not check_files_sent() Then
            add_to_audit_trail(vbCrLf & "******** Failed to send files ********")
            update_status(vbCrLf & "******** Failed to send files ********")
        Else
            add_to_audit_trail(vbCrLf & "All files sent to FTP Server ")
            update_status(vbCrLf & "All files sent to FTP Server ")
        End If
sb_exit: 
		Exit Sub
		
Send_err: 
        ' Error 53 is skipped with Resume Next, so a missing local file does not stop the send;
        ' any other error ends it after a message.
        If Err.Number = 53 Then ' File not found
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume sb_exit
	End Sub

	Private Sub RetrieveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RetrieveButton.Click
		
		On Error GoTo Send_err
		
		Dim resp As MsgBoxResult
		
		resp = MsgBox("This will overwrite the any previous count data for this outlet." & vbCr & vbCr & "Do you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Retrieve Count")
		
        ' Anything but Yes leaves before the audit trail or local files are touched.
        If resp <> MsgBoxResult.Yes Then GoTo rb_exit

        filescopied = 0

        add_to_audit_trail("Retrieve Count")
        update_status("***************************")
        update_status("Connected to FTP server " & FTP_Servername & vbCrLf)
        retrieve_files()
		
rb_exit: 
		Exit Sub
		
Send_err: 
        If Err.Number = 53 Then ' File not found
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume rb_exit
    End Sub

	''' <summary>
	''' Uploads the prepared files and returns True only if every required file was found and each
	''' product file uploaded. It builds the server folder chain one level at a time, replaces the
	''' outlet's to_handheld folder, then sends product and count-order files by index.
	''' </summary>
	Private Function send_files() As Boolean
		
        Dim send_ok As Boolean
        Dim x, filescopied As Short
        Dim i As String
        Dim FilesToClear() As String
		Dim m, n As Integer
		
        send_ok = True ' Assume send is successful until proved otherwise
		
		On Error GoTo send_err
			
		update_status("Sending ... ")
		wait_cursor(True)
				
		filescopied = -1
		
        ' The start folder is never created here; without it nothing is sent and False is returned
        ' at once.
        If ftp_Folder_Exists(FTP_StartFolder) Then
        Else
            update_status("Couldn't locate FTP start folder")
            send_ok = False
            MsgBox("No files were sent", MsgBoxStyle.Exclamation, "Send Products")
            add_to_audit_trail("Send products failed, no start folder")
            Return False
        End If

        ' Each level is created only if missing, parent first, so the chain works on an empty
        ' server.
        If Not ftp_Folder_Exists(FTP_StartFolder & F_or_L_Folder) Then ftp_createfolder(FTP_StartFolder & F_or_L_Folder)

        If Not ftp_Folder_Exists(FTP_StartFolder & F_or_L_Folder & "/from_handheld") Then ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld")

        If Not ftp_Folder_Exists(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID) Then ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID)

        If Not ftp_Folder_Exists(FTP_StartFolder & F_or_L_Folder & "/to_handheld") Then ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld")

        ' Find last files to delete
        FilesToClear = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld", "out" & OutletID & "_*")
        ' The underscore in the pattern limits matches to this outlet: for OutletID 7, "out7_*"
        ' matches "out7_Main_Bar" but not "out70_Cellar". Deleting every match also clears a
        ' folder left under an earlier outlet name.
        For Each i In FilesToClear
            ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & i)
        Next i
		
        ' Create new directory to hold the files
        ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN)
		
		inpath = HomeDir & "\hhcomms\" & outletdir_PC
		
        ' Last product index to send: food stops at 32 (products 0 to 30, config, sections),
        ' liquor goes to 33 to add subsections.
        If doing_food Then
            n = 32
        Else
            n = 33
        End If
        For m = 0 To n
            If file_exists(inpath & HH_P_Files(m)) Then
                FileIn = inpath & HH_P_Files(m)
                FileOut = HH_P_Files(m)
                If debugging Then
                    update_status(HH_P_Files(m))
                End If
                ' The first upload failure ends the loop, so later files, including their
                ' count-order files, are not sent.
                If Not ftp_sendfile(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN & "/" & FileOut, FileIn) Then
                    update_status("Failed to send " & FileOut)
                    send_ok = False
                    Exit For
                End If
            Else
                ' File not found
                If m = 1 Then
                    update_status("Products file not found ")
                    send_ok = False
                Else
                    If m = 31 Then
                        update_status("Configuration file not found ")
                        send_ok = False
                    Else
                        If m = 32 Then
                            update_status("Sections file not found ")
                            send_ok = False
                        Else
                            If m = 33 Then
                                If Not doing_food Then
                                    update_status("Subsections file not found ")
                                    send_ok = False
                                End If
                            End If

                        End If
                    End If
                End If

            End If

            ' Count-order files exist only for indexes 0 to 30; their upload result is not
            ' checked.
            If Not (m > 30) Then
                If file_exists(inpath & HH_CO_Files(m)) Then
                    FileIn = inpath & HH_CO_Files(m)
                    FileOut = HH_CO_Files(m)
                    ftp_sendfile(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN & "/" & FileOut, FileIn)
                End If
            End If

        Next m
		
        If send_ok Then
            add_to_audit_trail("Send products successful")
            ' if we have previously unsent items, delete them from hhcomms
            If file_exists(HomeDir & "\hhcomms\" & outletdir_PC & "\" & notsent_filename) Then
                Kill(HomeDir & "\hhcomms\" & outletdir_PC & "\" & notsent_filename)
            End If
        Else
            MsgBox("Not all files were sent", MsgBoxStyle.Exclamation, "Send Products")
            add_to_audit_trail("Send products failed")
        End If

send_exit:
		wait_cursor(False)
        Return send_ok


	' Errors are logged, checked for a lost session and turned into a False result; send_exit
	' restores the cursor.
	send_err: 
        add_to_audit_trail("Send error : " & Err.Description)
        StatusLabel.Text = "Operation failed"
        checkSessionError(Err.Description)
        send_ok = False
        Resume send_exit
        Resume Next
    End Function
			
	''' <summary>
	''' Clears old local count files, then downloads each numerically named handheld folder from
	''' from_handheld/outN into the local transfer folder, renaming files with the handheld number.
	''' Files are copied into the outlet folder only when no handheld failed and at least one folder
	''' was listed.
	''' </summary>
	Private Sub retrieve_files()
		
		Dim retrieve_failed As Short
		Dim Count_filesfound As Short
		Dim def_outlet, n, m As Short
		Dim FTP_path As String
		Dim firstLastDirs() As String
		Dim firstLastFiles() As String
		Dim file_ok As Boolean
			
		On Error GoTo retrieve_err
		
		wait_cursor(True)
		
		Count_filesfound = -1
		def_outlet = 0
		
		' Old files for handhelds 1 to 50 are removed first, so every count file present
		' afterwards came from this retrieve.
		delete_pc_quantities()
		
		outpath = HomeDir & "\hhcomms\"
		If Not path_exists(outpath & outletdir_PC) Then MkDir(outpath & outletdir_PC)
                
        FTP_path = FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID
        firstLastDirs = ftp_dir(FTP_path)
        If firstLastDirs Is Nothing Then
			update_status("No files to retrieve")
			add_to_audit_trail("Retrieve failed - no files found on server")
            Exit Sub
        Else
            If firstLastDirs.Length > 0 Then
                For Each hh_dir As String In firstLastDirs
                    hh_dir = hh_dir.Trim()
                    ' Non-numeric entries, such as stray files, are ignored.
                    If IsNumeric(hh_dir) Then
                        Dim failed_before As Short = retrieve_failed
                        retrieve_failed = 0
                        hh_num = Val(hh_dir)
                        ' Refills the name arrays for this handheld's number before its files are
                        ' handled.
                        set_product_files(hh_num)
						update_status("Retrieving data for handheld " & hh_num & "... ")
                        firstLastFiles = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID & "/" & hh_num)
                        For Each item As String In firstLastFiles
                            ' Every whitespace character, such as a tab, becomes a plain space so
                            ' Trim below removes it; Replace swaps one character for one, so the
                            ' length the loop is bounded by stays the same.
                            For t As Integer = 0 To item.Length - 1
                                If Char.IsWhiteSpace(item.Chars(t)) Then
                                    item = item.Replace(item.Chars(t), " "c)
                                End If
                            Next
                            item = Trim(item)
                            ' Keeps only plain file names that begin with the mode prefix ("hh" or
                            ' "hf"); names with slashes, invalid file-name characters, "." or
                            ' "..", and empty names are dropped.
                            If (Not (item.Contains("/") Or item.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Or item = "." Or item = ".." Or item = "")) And (Strings.Left(item, 2) = hh_prefix) Then
                                ' Puts the handheld number after the prefix: "hh_count3.txt" for
                                ' handheld 4 becomes HomeDir\hhcomms\out7\hh4_count3.txt.
                                FileOut = outpath & outletdir_PC & item.Replace(hh_prefix & "_", hh_prefix & hh_num & "_") ' Replace hh number
                                file_ok = True
                                ' Downloaded "_audit1" and "_change1" files are stored without the
                                ' 1, so "hh_audit1.txt" ends up as "hh4_audit.txt".
                                If FileOut.Contains("_audit1.txt") Then
                                    FileOut = FileOut.Replace("_audit1.txt", "_audit.txt")
                                End If
                                If FileOut.Contains("_change1.txt") Then
                                    FileOut = FileOut.Replace("_change1.txt", "_change.txt")
                                End If
                                ' File.Delete does not raise an error when the file is absent;
                                ' deleting first means file_exists below reflects only this
                                ' download.
                                System.IO.File.Delete(FileOut)
                                If ftp_getfile(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID & "/" & hh_num & "/" & item, FileOut) Then

                                Else
                                    update_status("Failed to retrieve " & item)
                                    add_to_audit_trail("Failed to retrieve " & item & " for handheld " & hh_num)
                                    retrieve_failed = -1
                                End If
                                If file_exists(FileOut) Then
                                    filescopied = filescopied + 1
                                    If Count_filesfound > 0 And Count_filesfound <= 30 Then
                                        def_outlet = def_outlet + 1
                                    End If
                                Else
                                    If Err.Number = 33 Then
                                        ' Can't retrieve files - possibly logged out
                                        update_status("Can't retrieve the count")
                                        MsgBox("Can't retrieve the count. Reconnect to the FTP server and try again.")
                                    Else
                                        update_status("Error retrieving file " & FileIn)
                                    End If
                                    Count_filesfound = 34
                                    retrieve_failed = -1
                                End If

                            End If
                        Next
                        Dim audit_ok As Short

                        ' Check we have retrieved an audit trail for this handheld
                        audit_ok = file_exists(outpath & outletdir_PC & hh_prefix & hh_dir & "_audit1.txt")
                        If Not (audit_ok Or file_exists(outpath & outletdir_PC & hh_prefix & hh_dir & "_audit.txt")) Then
                            retrieve_failed = -1
                            add_to_audit_trail("Failed to retrieve audit trail for hh " & hh_dir)
                        End If
                        ' Check we have retrieved a count file for this handheld
                        If Not file_exists(outpath & outletdir_PC & hh_prefix & hh_dir & "_count1.txt") Then
                            retrieve_failed = -1
                            add_to_audit_trail("Failed to retrieve count file for hh " & hh_dir)
                        End If
                        ' retrieve_failed holds 0 or -1, so Not turns it into a usable boolean. It
                        ' is this handheld's; an earlier handheld's failure is kept after the log.
                        If Not retrieve_failed Then add_to_audit_trail("Retrieved count for hh " & hh_dir)
                        retrieve_failed = retrieve_failed Or failed_before
                    End If
                Next
            Else
                ' A listing with no entries counts as a failure, so nothing is copied to the
                ' outlet.
                retrieve_failed = -1
            End If
        End If

        If retrieve_failed <> 0 Then
            update_status("Some files may not have downloaded. Please retry.")
        Else
            ' Copy Count files to Outlet
            If copy_files_to_outlet() Then
                update_status("All files copied to StockManager")
                MsgBox("You should now use " & vbCr & vbCr & "Read Stocks in StockManager", MsgBoxStyle.Information, "Retrieve Count")
                add_to_audit_trail("Files retrieved successfully")
                update_status("All files retrieved. Now use ""Read Stocks"" in StockManager.")
            End If
        End If
	
retrieve_exit: 
		wait_cursor(False)
		
		Exit Sub
		
' Errors are logged, checked for a lost session and end the retrieve without copying anything to
' the outlet.
retrieve_err: 
        add_to_audit_trail("Retrieve error : " & Err.Description)
        StatusLabel.Text = "Operation failed"
        checkSessionError(Err.Description)
		Resume retrieve_exit
		Resume Next
	End Sub

	''' <summary>
	''' Returns -1 after copying every file in HomeDir\hhcomms\outN into HomeDir\outN\hhcomms,
	''' overwriting existing copies, and 0 if an error other than 53 stops it.
	''' </summary>
	Private Function copy_files_to_outlet() As Short
		
		Dim fname, inpath, outpath, tmpstring As String
		Dim m As Short
		
		On Error GoTo copy_err

        m = 0

        ' MkDir creates only the last level, so HomeDir\outN must already exist.
        If Not path_exists(HomeDir & "\out" & OutletID & "\hhcomms") Then MkDir(HomeDir & "\out" & OutletID & "\hhcomms")

        For Each foundFile As String In My.Computer.FileSystem.GetFiles(HomeDir & "\hhcomms\out" & OutletID)
            inpath = "hhcomms\out" & OutletID
            outpath = "out" & OutletID & "\hhcomms"
            ' The whole path is lowercased so the folder swap matches regardless of case. With
            ' HomeDir C:\Stock and outlet 7, "c:\stock\hhcomms\out7\hh4_count1.txt" maps to
            ' "c:\stock\out7\hhcomms\hh4_count1.txt".
            foundFile = foundFile.ToLower
            fname = foundFile
            fname = fname.Replace(inpath.ToLower, outpath.ToLower)
            If System.IO.File.Exists(fname) Then System.IO.File.Delete(fname)
            System.IO.File.Copy(foundFile, fname)
        Next

        m = -1

copy_files_exit:
        copy_files_to_outlet = m

		Exit Function
		
copy_err: 
		If Err.Number = 53 Then Resume Next
		MsgBox(Err.Description)
		Resume copy_files_exit
    End Function

	' Checks for any existing qty files which will be overwritten, lets the user know if there are
	Private Function check_count_files(ByRef outpath As String) As Short
		
		Dim i, j, sent_count, PCcount, found_count As Short
		Dim resp As MsgBoxResult
		Dim message As String
		Dim fileerr As Boolean
		
		On Error GoTo chk_qty_files_err
		
		check_count_files = 0
		' FileClose with no arguments closes every file opened with the VB file functions, both
		' before the scan and on exit.
		FileClose()
		message = "The following files have already been retrieved " & vbCr & vbCr & "They will be overwritten" & vbCr & vbCr & " Bars "
		
		inpath = HomeDir & "\hhcomms\"
		
		For i = 0 To 34
			FileIn = inpath & outletdir_PC & PC_Q_Files(i)
			If file_exists(FileIn) Then
				If i <> 31 Then   ' For free format, config file is not sent
					sent_count = -1
				End If
				FileOut = outpath & PC_Q_Files(i)
				If file_exists(FileOut) Then
					If i <> 31 Then   ' For free format, config file is not sent
						PCcount = -1
					End If
                    If i < 31 Then   ' 31 is config, 32 is audit trail, 33 is change
                        found_count = -1
                        message = message & " " & i
					End If
					' For free format, handle Audit, status and Change files differently
					If i = 31 Then
						If Not found_count Then
							message = message & " - None" & vbCr
						End If
                    Else
                        If i = 32 Then
                            message = message & " Audit Trail " & vbCr
                        Else
                            If i = 33 Then
                                message = message & " Changes " & vbCr
                            Else
                                If i = 34 Then
                                    message = message & " and Money " & vbCr
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next i
		
		message = message & vbCr & vbCr
		resp = MsgBoxResult.Ok
		' Both flags are -1 or 0, so the bitwise And is True only when both are set; otherwise
		' resp stays Ok and the function returns -1 without asking.
		If sent_count And PCcount Then
			resp = MsgBox(message & "Do you want to continue?", MsgBoxStyle.OkCancel, "Retrieve Count - CalsaVex " & hh_num)
		End If
		If resp = MsgBoxResult.Ok Then
			check_count_files = -1
		End If
		
chk_qty_files_exit: 
		FileClose()
		Exit Function
		
chk_qty_files_err: 
		If Err.Number = 53 Then Resume Next
		Resume chk_qty_files_exit
	End Function

	''' <summary>
	''' For handheld numbers 1 to 50 it tries to delete the audit, change, money1, config and count0
	''' to count30 files in the local transfer folder, which is 35 names per handheld.
	''' </summary>
	Private Sub delete_pc_quantities()
		
		Dim i, j As Short
				
		On Error GoTo del_qty_file_err
		
		update_status("Removing old files ...")
		
		For j = 1 To 50
			Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & j & "_audit.txt")
			Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & j & "_change.txt")
            Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & j & "_money1.txt")
            Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & j & "_config.txt")
            For i = 0 To 30
                Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & j & "_count" & i & ".txt")
			Next 
			
		Next j
		
del_qty_file_exit: 
		Exit Sub
		
del_qty_file_err: 
		' Kill raises error 53 for a missing file; resuming at the next statement skips it. Any
		' other error shows a message and stops the remaining deletions.
		If Err.Number = 53 Then
            Resume Next
        Else
            MsgBox(Err.Description)
            Resume del_qty_file_exit
        End If
		
	End Sub
            	
    ' Checks that the expected files are on the server
    Private Function check_files_sent() As Boolean
		
		Dim FTP_path As String
		
        On Error GoTo chk_send_err
		
		FTP_path = FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN
		check_files_sent = False
		If ftp_File_Exists(FTP_path) Then
            If ftp_File_Exists(FTP_path, hh_prefix & "_products1.txt") Then
                If ftp_File_Exists(FTP_path, hh_prefix & "_config.txt") Then
                    If ftp_File_Exists(FTP_path, hh_prefix & "_sections.txt") Then
                        If doing_food Then
                            check_files_sent = True
                        Else
                            If ftp_File_Exists(FTP_path, hh_prefix & "_subsections.txt") Then
                                check_files_sent = True
                            Else
                                GoTo chk_send_exit
                            End If
                        End If
                    Else
                        GoTo chk_send_exit
                    End If
                Else
                    GoTo chk_send_exit
                End If
            Else
                GoTo chk_send_exit
            End If
        Else
            GoTo chk_send_exit
        End If
		
chk_send_exit: 
		Exit Function
		
' Errors are logged and checked for a lost session, and the function returns False.
chk_send_err: 
        Dim newstr As String
        newstr = (Err.Description)
        add_to_audit_trail(newstr)
        Err.Description = newstr
        Me.StatusLabel.Text = "Operation failed"
        checkSessionError(Err.Description)
		Resume chk_send_exit
        Resume Next
	End Function

    ''' <summary>
    ''' Yes deletes the whole from_handheld and to_handheld trees for the current mode only (food or
    ''' liquor), No deletes just this outlet's folder in each, and Cancel goes straight to
    ''' exit_tidy.
    ''' </summary>
    Private Sub TidyButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TidyButton.Click
        Dim FileIn, FileOut As String
        Dim dirs As String
        Dim FilesToDelete(2000) As String
		
        On Error GoTo clear_err_files
		
        Dim response As MsgBoxResult
		
		dirs = "Would you like to remove data for ALL OUTLETS from the FTP server?" & vbCrLf & vbCrLf & "Select YES to tidy all outlets" & vbCrLf & "Select NO to tidy only the current outlet" & vbCrLf & "Select CANCEL to quit"
        response = MsgBox(dirs, MsgBoxStyle.YesNoCancel, "Tidy FTP Data")
		
		If response = MsgBoxResult.Yes Then ' Tidy data for all outlets
			tidying = True
            canceltidy = False
            wait_cursor(True)
			add_to_audit_trail("Tidy ALL Outlets from FTP " & FTP_Servername)
            update_status("***************************")
            update_status("Deleting all outlet data ...")
            OutletLabel.Visible = True
            OutProgress.Visible = True
			
            Dim deletedsomething As Boolean = False
            Dim firstLastDirs() As String
            firstLastDirs = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld")
            ' Each tree is deleted only when its listing has entries, so deletedsomething tells
            ' the user whether anything was removed.
            If firstLastDirs.Length > 0 Then
                ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld")
                deletedsomething = True
            End If
            firstLastDirs = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld")
            If firstLastDirs.Length > 0 Then
                ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld")
                deletedsomething = True
            End If
            If deletedsomething Then
                update_status("Tidy complete")
            Else
                update_status("No data to delete")
            End If

            wait_cursor(False)

        ElseIf response = MsgBoxResult.No Then ' Tidy data for just this outlet
            tidying = True
            canceltidy = False
            wait_cursor(True)
            add_to_audit_trail("Tidy outlet " & OutletID & " from FTP " & FTP_Servername)
            update_status("***************************")
            update_status("Deleting outlet data ...")
            OutletLabel.Visible = True
            OutProgress.Visible = True

            Dim deletedsomething As Boolean = False
            Dim firstLastDirs() As String
			
            firstLastDirs = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld")
            If firstLastDirs.Length > 0 Then
                ' The outlet's upload folder is listed only after the parent listing shows
                ' content.
                firstLastDirs = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID)
                If firstLastDirs.Length > 0 Then
                    ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID)
                    deletedsomething = True
                End If
            End If

          
			
            firstLastDirs = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld/")
            If firstLastDirs.Length > 0 Then
                ' The outlet's send folder uses the outletdir_AN name, the same one send_files
                ' creates.
                firstLastDirs = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN)
                If firstLastDirs.Length > 0 Then
                    ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN)
                    deletedsomething = True
                End If
            End If

            If deletedsomething Then
                update_status("Tidy complete")
            Else
                update_status("No data to delete")
            End If

            wait_cursor(False)
        End If

' Every path, including Cancel and the error handler, ends here, so the progress controls are
' hidden and tidying is cleared.
exit_tidy:
        OutletLabel.Visible = False
        OutProgress.Visible = False
        wait_cursor(False)
        tidying = False
        OutProgress.Text = ""
        Exit Sub
' Errors are logged and checked for a lost session before the common exit.
clear_err_files:
        Dim newstr As String
        newstr = (Err.Description)
        add_to_audit_trail(newstr)
        Err.Description = newstr
        checkSessionError(Err.Description)
        StatusLabel.Text = "Operation failed"
        Resume exit_tidy
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns False only when products1 exists locally, is more than two days old and the user
    ''' answers No. A missing file or a file dated today both return True, while a file from ten
    ''' days ago gives 10 &gt; 2 and triggers the prompt.
    ''' </summary>
    Private Function check_file_dates() As Boolean
        ' Check if files in the transfer folder are up to date
        Dim file_date As Date
        Dim resp As MsgBoxResult

        On Error GoTo fd_err
        check_file_dates = True ' assume they are until proved otherwise
        If file_exists(HomeDir & "\hhcomms\" & outletdir_PC & hh_prefix & "_products1.txt") Then
            file_date = FileDateTime(HomeDir & "\hhcomms\" & outletdir_PC & hh_prefix & "_products1.txt")
            If DateDiff(DateInterval.Day, file_date, Now) > 2 Then
                resp = MsgBox("Files in the transfer folder are old" & vbCr & vbCr & "Did you do a 'Prepare Data'?" & vbCr & vbCr & "Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Send Products")
                If resp = MsgBoxResult.No Then
                    check_file_dates = False
                    Exit Function
                End If
            End If
        End If
fd_exit: 
        Exit Function
fd_err: 
        MsgBox(Err.Description)
        Resume fd_exit
        Resume Next
    End Function

    ''' <summary>
    ''' Fills the file-name arrays for one handheld number. Indexes 0 to 30 get numbered names, for
    ''' example hh_num 4 and j 3 give "hh_products3.txt", "hh_count_order3.txt" and
    ''' "hh4_count3.txt". Indexes 31 to 34 hold the config, sections, subsections, audit, change and
    ''' money names.
    ''' </summary>
    Private Sub set_product_files(ByRef hh_num As Short)
        Dim j As Short
        ' Initialise file list for data checking
        On Error GoTo spf_err
        For j = 0 To 30
            HH_P_Files(j) = hh_prefix & "_products" & j & ".txt"
            HH_CO_Files(j) = hh_prefix & "_count_order" & j & ".txt"
            PC_Q_Files(j) = hh_prefix & hh_num & "_count" & j & ".txt"
            HH_Q_Files(j) = hh_prefix & "_count" & j & ".txt"
            HH_Q_BU_Files(j) = hh_prefix & hh_num & "_count" & j & "b.txt"
            HH_Q_Files(j) = hh_prefix & "_count" & j & ".txt"
            HH_Q_BU_Files(j) = hh_prefix & "_count" & j & "b.txt"
        Next j

        ' These indexes must stay in step with the checks in send_files and check_count_files,
        ' which test 31, 32 and 33 by number.
        HH_P_Files(31) = hh_prefix & "_config.txt"
        HH_P_Files(32) = hh_prefix & "_sections.txt"
        HH_P_Files(33) = hh_prefix & "_subsections.txt"

        HH_Q_Files(31) = hh_prefix & "_config.txt"
        HH_Q_Files(32) = hh_prefix & "_audit.txt"
        HH_Q_Files(33) = hh_prefix & "_change.txt"
        HH_Q_Files(34) = hh_prefix & "_money.txt"

        PC_Q_Files(31) = hh_prefix & "_config.txt"
        PC_Q_Files(32) = hh_prefix & hh_num & "_audit1.txt"
        PC_Q_Files(33) = hh_prefix & hh_num & "_change1.txt"
        PC_Q_Files(34) = hh_prefix & hh_num & "_money1.txt"

        DownloadFiles(1) = hh_prefix & "_auth.txt"
        DownloadFiles(2) = hh_prefix & "_auth" & hh_num & ".txt"
        If doing_food Then
            ' The package file name in entry 3 depends on the mode.
            DownloadFiles(3) = "ralratra.apk"
        Else
            DownloadFiles(3) = "calsavex.apk"
        End If
spf_exit:
        Exit Sub
spf_err:
        MsgBox(Err.Description)
        Resume spf_exit
        Resume Next
    End Sub
	
    ''' <summary>
    ''' Appends one line and then processes pending window messages, so the text appears during long
    ''' synchronous FTP loops.
    ''' </summary>
    Public Sub update_status(ByRef newstring As String)
        StatusText.AppendText(newstring & vbCrLf)
        Application.DoEvents()
    End Sub
	
    Private Sub QuitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuitButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the cursor for the whole application rather than this form only.
    ''' </summary>
    Public Sub wait_cursor(ByVal _on As Boolean)
        If _on Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Sets logged_in by trying to list the start folder. Settings are checked first: the built-in
    ''' hosted entry needs a start folder other than empty or "/", and any other server needs an
    ''' address. It always finishes with set_button_status unless no default server is set.
    ''' </summary>
    Public Sub Login()
        Dim this_status As String
        Dim rs As DataTable

        wait_cursor(True)
        StatusText.Clear()
        If Not defaultSet Then
            this_status = "No default server is set. Click ""FTP Setup"" to set a default server or add new settings."
            update_status(this_status)
            Exit Sub
        End If

        If My.Computer.Network.IsAvailable Then
            Application.DoEvents()

            ' The first test applies to the built-in hosted entry only, the second to every other
            ' server.
            If (FTP_Servername = "Welvenex Hosted" And (FTP_StartFolder = "" Or FTP_StartFolder = "/")) OrElse (FTP_Address = "" And FTP_Servername <> "Welvenex Hosted") Then
                this_status = "No default server is set. Click ""FTP Setup"" to set a default server or add new settings."
                update_status(this_status)
                logged_in = False
            Else
                this_status = "Connecting to " & FTP_Servername & "..."
                update_status(this_status)

                ' For the hosted entry these fixed values replace whatever the saved settings
                ' held, including SSH on port 22 with host-key checking and no passive mode.
                If FTP_Servername = "Welvenex Hosted" Then
                    FTP_Address = "sftp.hosted-data.example"
                    FTP_Port = 22
                    FTP_Password = "<FTP_PASSWORD>"
                    FTP_FingerPrint = "<SSH_HOST_KEY_FINGERPRINT>"
                    FTP_PassiveMode = False
                    FTP_Username = "<FTP_USERNAME>"
                End If

                If FTP_Address <> "" Then
                    Dim ftpDirectory() As String = ftp_dir(FTP_StartFolder)

                    ' A listing that comes back as Nothing is treated as a failed login.
                    If ftpDirectory Is Nothing Then
                        logged_in = False
                    Else
                        logged_in = True
                        add_to_audit_trail("Successful login to " & FTP_Servername)
                    End If
                Else
                    this_status = "Invalid FTP address"
                    update_status(this_status)
                End If
            End If
        Else
            this_status = "You are not connected to a network"
            update_status(this_status)
            logged_in = False
            add_to_audit_trail("Login attempt failed due to no network connection")
        End If
        If logged_in Then
            ' A successful login clears the lost-session flag, so checkSessionError starts
            ' counting again.
            sessionError = False
            update_status("Connected")
        End If
        set_button_status()
        wait_cursor(False)

    End Sub

    ''' <summary>
    ''' Startup: blocks a second copy, reads the command line and runs the first login. Arguments
    ''' are mode (F or L), outlet id, outlet name and home folder; args(0) is the program path, so
    ''' fewer than five entries is an error.
    ''' </summary>
    Private Sub Main_Renamed_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        On Error GoTo ex_err
        Application.DoEvents()
        Thread.Sleep(100)
        debugging = False
        starting = True

        CheckIfRunning()

        Dim args() As String = System.Environment.GetCommandLineArgs()
        If args.Length < 5 Then
            MsgBox("Incorrect number of arguments passed into link program." & vbCrLf)
            Application.Exit()
            Exit Sub
        End If

        ' The mode letter is case-sensitive and sets the file prefix, server subfolder and
        ' not-sent file name used by every later operation.
        If args(1) = "F" Then
            doing_food = True
            hh_prefix = "hf"
            F_or_L_Folder = "/food"
            notsent_filename = "food_not_sent.txt"
            Me.Text = "FTP Link - Food"
        ElseIf args(1) = "L" Then
            doing_food = False
            hh_prefix = "hh"
            F_or_L_Folder = "/liquor"
            notsent_filename = "not_sent.txt"
            Me.Text = "FTP Link - Liquor"
        Else
            MsgBox("Link program called with incorrect paramaters.")
            Application.Exit()
            Exit Sub
        End If

        ' Val keeps only the leading number, so "7x" gives 7 and text without a leading number
        ' gives 0.
        outid.Text = Val(Trim(args(2)))
        OutName.Text = args(3)

        OutletName = OutName.Text
        OutletID = Val(outid.Text)
        ' For L 7 "Main Bar, East" this gives "out7\" locally and "out7_Main_Bar__East" on the
        ' server; the comma and the space each become an underscore.
        outletdir_PC = "out" & OutletID & "\"
        outletdir_AN = "out" & OutletID & "_" & OutletName
        outletdir_AN = outletdir_AN.Replace(",", "_")
        outletdir_AN = outletdir_AN.Replace(" ", "_")
        If doing_food Then
            home_path_AN = "android/data/drabevo.ralratra/files"
        Else
            home_path_AN = "android/data/drabevo.calsavex/files"
        End If

        HomeDir = args(4)
        If Not path_exists(HomeDir) Then
            MsgBox("Cannot find home folder " & HomeDir)
            Application.Exit()
            Exit Sub
        End If

        ' Both WinSCP files must sit beside the program, or it exits before any connection is
        ' tried.
        If File.Exists(Application.StartupPath & "\WinSCP.exe") And File.Exists(Application.StartupPath & "\WinSCPnet.dll") Then
        Else
            MsgBox("WinSCP isn't correctly installed. Please contact Welvenex Technology.")
            Application.Exit()
            Exit Sub
        End If

        get_default_settings()

        ' Settings are loaded first because Login reads the server fields they fill.
        LoginButton_Click(Me, New EventArgs)

ex_exit:
        Exit Sub
ex_err:
        MsgBox(Err.Description)
        Resume ex_exit
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the audit trail with whatever program Windows associates with its file type.
    ''' </summary>
    Private Sub ViewLogButton_Click(sender As Object, e As EventArgs) Handles ViewLogButton.Click
        Dim AuditTrailFile As String
        AuditTrailFile = HomeDir & audit_trail_file
        If File.Exists(AuditTrailFile) Then
            Process.Start(AuditTrailFile)
        Else
            MsgBox("Audit trail not found")
        End If
    End Sub

    ''' <summary>
    ''' Looks for other processes named FTP_Link in the same Windows session. For each one the user
    ''' either kills it and carries on, or brings it to the front and exits this copy.
    ''' </summary>
    Private Sub CheckIfRunning()
        Dim aProcess() As Process = System.Diagnostics.Process.GetProcessesByName("FTP_Link")
        If aProcess.Length > 0 Then
            For Each proc In aProcess
                If proc.Id <> Process.GetCurrentProcess.Id _
                And (proc.SessionId = Process.GetCurrentProcess.SessionId) Then
                    Dim result As MsgBoxResult = MsgBox("You are already running the link program. Click OK to stop the other process and continue, or cancel to exit", vbOKCancel, "Link program warning")
                    If result = MsgBoxResult.Ok Then
                        proc.Kill()
                    Else
                        WindowHelper.BringProcessToFront(proc)
                        Application.Exit()
                    End If
                End If
            Next
        Else

        End If
    End Sub

    Private Sub Main_Renamed_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    End Sub

    ''' <summary>
    ''' Only messages containing "session" count. The first such error just sets sessionError; a
    ''' second one before a successful login clears the flag shows the reconnect advice. Two failed
    ''' sends in a row therefore give the advice on the second.
    ''' </summary>
    Public Sub checkSessionError(ByVal msg As String)
        If msg.ToLower().Contains("session") Then
            If sessionError Then
                update_status("You may have lost connection to the FTP server. Check you are connected to the internet then click the robot icon to reconnect.")
            Else
                sessionError = True
            End If
        End If
    End Sub

    Public Delegate Sub RetrieveEnabledCallBack(ByVal enable As Boolean)
    Public Delegate Sub SendEnabledCallBack(ByVal enable As Boolean)
    Public Delegate Sub UpdateStatusCallback(ByVal text As String)

End Class
