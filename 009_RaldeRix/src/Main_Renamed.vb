' Moves stock-count data between this PC's handheld transfer folders and an FTP server for one
' outlet, whose mode (food or liquor), id, name and home folder come from the command line when
' the form is first shown. Logging in lists the FTP start folder to set logged_in, and
' set_button_status then enables Send and Retrieve from the local transfer folder and the server
' listing. Send uses set_product_files to build the name tables, clears and rebuilds the outlet's
' to_handheld folder, uploads the files, and checks that config and section files arrived.
' Retrieve clears old local count files, downloads each numbered handheld folder under
' from_handheld/outN into hhcomms\outN with the handheld number added to each name, checks every
' handheld's audit and count1 file, and copies the set into outN\hhcomms. Tidy deletes server
' folders for all outlets or only this one, and each action writes to the audit trail.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Friend Class Main_Renamed
	Inherits System.Windows.Forms.Form
	
	
	'*******************************************************
	Dim loginThread As Thread
    ''' <summary>
    ''' These signatures match RetrieveEnable, SendEnable and UpdateStatus, so those methods can be
    ''' wrapped in these delegate types and passed to Control.Invoke from another thread.
    ''' </summary>
    Delegate Sub RetrieveEnabledCallBack(ByVal enable As Boolean)
    Delegate Sub SendEnabledCallBack(ByVal enable As Boolean)
    Delegate Sub UpdateStatusCallback(ByVal text As String)
    ''' <summary>
    ''' Current local source and destination of a transfer, shared by send_files, retrieve_files and
    ''' check_count_files; in send_files FileOut is a bare file name, in retrieve_files it is a full
    ''' local path.
    ''' </summary>
    Dim FileIn As String
	Dim FileOut As String

	''' <summary>
	''' Both are set on each use: send_files and check_count_files set inpath, and retrieve_files
	''' sets outpath, each to the HomeDir\hhcomms\ root.
	''' </summary>
	Dim inpath As String
	Dim outpath As String
	''' <summary>
	''' outletdir_PC is "outN\" with a trailing backslash so a file name can be appended directly;
	''' outletdir_AN is "outN_Name" with commas and spaces replaced by underscores and names the
	''' outlet's folder under to_handheld on the server.
	''' </summary>
	Dim outletdir_PC As String
	Dim outletdir_AN As String
	Dim home_path_AN As String

    ''' <summary>
    ''' A bound of 38 declares 39 slots, 0 to 38; set_product_files fills 0 to 33 (products 0-30,
    ''' config, sections, subsections), and send_files reads 0 to 32 or 0 to 33.
    ''' </summary>
    Dim HH_P_Files(38) As String   '/- up to 38 files going up
	''' <summary>
	''' Only indexes 0 to 30 are filled, one count order per product file, and send_files reads them
	''' only for those indexes.
	''' </summary>
	Dim HH_CO_Files(38) As String  '/- also have the count order file for barcode counting
    ''' <summary>
    ''' Local names that include the handheld number: 0-30 are counts, 31 config, 32 audit, 33
    ''' change, 34 money; check_count_files walks all 35.
    ''' </summary>
    Dim PC_Q_Files(35) As String 'up to 35 files going up
	''' <summary>
	''' The same files as the handheld names them, with no handheld number.
	''' </summary>
	Dim HH_Q_Files(35) As String 'up to 35 files going up
	Dim HH_Q_BU_Files(35) As String
	''' <summary>
	''' set_product_files fills only indexes 1 to 3.
	''' </summary>
	Dim DownloadFiles(12) As String
	''' <summary>
	''' Reset to 0 at the start of each send and retrieve, and incremented once for each file that
	''' is present locally after download.
	''' </summary>
	Dim filescopied As Short

    ''' <summary>
    ''' tidying is true only while TidyButton_Click runs, and Main_KeyDown sets canceltidy only in
    ''' that window.
    ''' </summary>
    Dim tidying, canceltidy As Boolean
	''' <summary>
	''' Handheld number as digits, e.g. "7"; set per folder during retrieve and also passed to
	''' set_product_files when sending.
	''' </summary>
	Dim hh_num As String
	Public ftp_string As String
	Dim link_failure, incorrect_username As Boolean
	Dim ftpResponse As Integer
	''' <summary>
	''' Toggled by clicking Picture1; when true, send_files writes each product file name to the
	''' status box.
	''' </summary>
	Dim debugging As Boolean
	Dim starting As Boolean

	Dim previous_ftp_path As String
	Dim previous_ftp_string As String

    Private Sub Main_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing by &H10000 moves the modifier flags into the low bits: Shift+Esc gives KeyData
        ' &H1001B, which becomes 1 (Control gives 2, Alt 4).
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' If tidying then ESC key cancels
        If tidying Then
            If KeyCode = System.Windows.Forms.Keys.Escape Then
                canceltidy = True
            End If
        End If
    End Sub
	
	Private Sub Main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim msg As String
		' audit the launch
		msg = "Launch"
		' Pairs with the "Quit" entry written in Main_FormClosed, so each run is bracketed in the
		' audit trail.
		add_to_audit_trail(msg)

	End Sub
	
	Private Sub Main_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Dim msg As String
		' audit the close
		msg = "Quit"
        add_to_audit_trail(msg)
		
	End Sub
	
	''' <summary>
	''' Send is enabled only when the outN transfer folder and its config file both exist. Retrieve
	''' is enabled only when the server's from_handheld/outN listing has an entry whose leading
	''' number is above zero, and those numbers are reported as the handhelds that have uploaded.
	''' </summary>
	Private Sub set_button_status()
        'this is intended to be called if the FTP settings have changed...
        'see if files are present in transfer folder
        Dim subdir() As String
		
		Dim this As String
        Dim txt As String
        Dim outlist As String
        Dim path As String
		' When not logged in, both buttons are disabled whatever the local or server state.
		If logged_in Then
			SendButton.Enabled = True
            path = HomeDir & "\hhcomms\" & outletdir_PC
			' Send needs both the outlet transfer folder and its config file. Retrieve is set
			' separately from the server listing.
			If Not path_exists(path) Then
				MsgBox("No files to send. Have you done a 'Prepare Data' in CalsaVex?")
				SendButton.Enabled = False
			Else
                path = HomeDir & "\hhcomms\" & outletdir_PC & "\" & hh_prefix & "_config.txt"
                If Not file_exists(path) Then
                    MsgBox("No files to send. Have you done a 'Prepare Data' in CalsaVex?")
                    SendButton.Enabled = False
                End If
			End If
            'check for old files for the outlet we are in
            subdir = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID, False)
			'this outlet has no files to download
			If subdir Is Nothing Then
				RetrieveButton.Enabled = False
			Else
                ' Val drops non-numeric entries (Val(".") is 0) and normalises numeric ones:
                ' entries "03" and "5" build "3 5 ".
                outlist = ""
				For Each this In subdir
					If Val(this) > 0 Then
                        outlist = outlist & CStr(Val(this)) & " "
					End If
				Next this
				If outlist.Length > 0 Then
                    txt = "The following handhelds have uploaded data : " & outlist
                    update_status(txt)
                    RetrieveButton.Enabled = True
                Else
                    RetrieveButton.Enabled = False
					update_status("No files to retrieve for this outlet")
				End If
            End If

		Else
			SendButton.Enabled = False
			RetrieveButton.Enabled = False
		End If
	End Sub
	
	Private Sub RetrieveEnable(ByVal enable As Boolean)
		RetrieveButton.Enabled = enable
	End Sub
	
	Private Sub SendEnable(ByVal enable As Boolean)
		SendButton.Enabled = enable
	End Sub
	
	Private Sub FTPSetupButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPSetupButton.Click
		Me.Hide()
		' The main form stays hidden until the modal settings dialog closes.
		FTPSetup.ShowDialog()
		Me.Show()
		' Lets the main form repaint before a possibly slow re-login.
		System.Windows.Forms.Application.DoEvents()
		'on return redisplay main screen and reset the button flags as settings may have changed
		If settings_changed Then
			get_default_settings()
            ' Logging in again re-runs set_button_status, so the buttons reflect the new settings.
            LoginButton_Click(Me, New System.EventArgs())
        End If
	End Sub
	
	Private Sub Image1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image1.Click
        ' Clicking the image is another way to log in.
        LoginButton_Click(LoginButton, New System.EventArgs())
    End Sub
	
	Private Sub LoginButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LoginButton.Click
		' Any error jumps to L1 and resumes at L0, so the wait cursor is always reset.
		On Error GoTo L1
		
		wait_cursor(True)
		
		'check network
        Login()
		
L0: 
		wait_cursor(False)
		Exit Sub
		
L1: 
		' Error 5 during login is reported as a failure to reach the server and clears
		' FTP_Connected; any other error shows its own description.
		If Err.Number = 5 Then
			update_status("Cannot connect to server. Check your network connection and server address.")
			FTP_Connected = False
		Else
			MsgBox(Err.Description)
		End If
		Resume L0
		Resume Next
	
	End Sub
	
	Private Sub Picture1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.Click
        debugging = Not debugging
    End Sub
	
	Private Sub SendButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SendButton.Click
		Dim txt As String
		Dim subdir As String
		Dim csv_out As String
		
		On Error GoTo L1
		' MsgBoxStyle values are combined with Or into one style for a Yes/No question box.
		If MsgBox("This will overwrite ALL DATA (including previous counts) on the FTP server for this outlet." & vbCr & vbCr & "Do you want to continue?", CShort(MsgBoxStyle.YesNo Or MsgBoxStyle.Question), "Send Product") = MsgBoxResult.Yes Then
			filescopied = 0
			subdir = "Send Products"
			add_to_audit_trail(subdir)
			' if files are more than 2 days old then check with operator
			If check_file_dates() Then
				update_status("***************************")
				update_status("Connected to FTP Server " & Publics.FTP_Address & vbCrLf)
                ' The product and count-order names that send_files uses carry no handheld number,
                ' so hh_num only affects the other tables built here.
                set_product_files(CShort(hh_num))
				send_files()
				'check that the files arrived on the server
				If check_files_sent() Then
				Else
					update_status("******** Failed to send files ********")
				End If
			Else
				subdir = "Invalid FTP"
				add_to_audit_trail(subdir)
			End If
		End If
		
L0: 
		Exit Sub
		
L1: 
		' Error 53 (file not found) resumes at the next statement; any other error is shown and
		' ends the click.
		If Err.Number = 53 Then
			Resume Next
		End If
        MsgBox(Err.Description)
        Resume L0

    End Sub
	
	Private Sub RetrieveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RetrieveButton.Click
		On Error GoTo L1
		Dim txt As String
		Dim subdir As String
		If MsgBox("This will overwrite the any previous count data for this outlet." & vbCr & vbCr & "Do you want to continue?", CShort(MsgBoxStyle.YesNo Or MsgBoxStyle.Question), "Retrieve Count") = MsgBoxResult.Yes Then
			
			filescopied = 0
			subdir = "Retrieve Count"
			add_to_audit_trail(subdir)
			update_status("***************************")
			update_status("Connected to FTP server " & Publics.FTP_Address & vbCrLf)
			' All confirmation, per-handheld checks and copying to the outlet folder happen inside
			' retrieve_files.
			retrieve_files()
		End If
L0: 
		Exit Sub
		
L1: 
		If Err.Number = 53 Then
			Resume Next
		End If
        MsgBox(Err.Description)
        Resume L0

    End Sub

    ''' <summary>
    ''' Replaces the outlet's to_handheld folder on the server with the current transfer folder
    ''' contents, sets res to -1 when a required file is missing or an upload fails, and logs the
    ''' outcome.
    ''' </summary>
    Private Sub send_files()
        'write the files from the transfer folder to the FTP server
        ' if a previos group has uploaded counts, those files are overwritten

        On Error GoTo L1
        Dim this As String
        Dim res, last_hh As Short
        Dim temp As Short

        update_status("Sending ... ")
        wait_cursor(True)
        res = 0
        last_hh = -1

        ' The old to_handheld/outN_Name folder is deleted first so that no file from an earlier
        ' send is left beside the new set.
        ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN, False)

        ' Folders are created one level at a time, parent before child; from_handheld/outN is
        ' created as well so handhelds have an upload folder.
        ftp_createfolder(FTP_StartFolder, False)
        ftp_createfolder(FTP_StartFolder & F_or_L_Folder, False)
        ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld", False)
        ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID, False)
        ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld", False)
        ftp_createfolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN, False)

        inpath = HomeDir & "\hhcomms\" & outletdir_PC
        Dim counter As Integer
        ' Food mode loops to 32 and so never sends the subsections file (index 33); liquor loops
        ' to 33.
        If doing_food Then
            counter = 32
        Else
            counter = 33
        End If
        For temp = 0 To counter
            'first send product file - check exists because QC file does not contain products
            this = inpath & HH_P_Files(temp)
            ' Product files 0 and 2 to 30 are optional and skipped silently; a missing products1,
            ' config (31), sections (32) or, for liquor, subsections (33) sets res to -1, but the
            ' loop goes on.
            If file_exists(this) <> 0 Then
                FileIn = inpath & HH_P_Files(temp)
                FileOut = HH_P_Files(temp)
                If debugging Then update_status(HH_P_Files(temp))
                ' A failed upload stops the loop at once, so later files are not sent.
                If Not (ftp_sendfile(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN & "/" & FileOut, FileIn)) Then
                    update_status("Failed to send " & FileOut)
                    res = -1
                    Exit For
                End If
            Else
                If temp = 1 Then
                    update_status("Products file not found ")
                    res = -1
                ElseIf temp = 31 Then
                    update_status("Configuration file not found ")
                    res = -1
                ElseIf temp = 32 Then
                    update_status("Sections file not found ")
                    res = -1
                ElseIf temp = 33 Then
                    If Not doing_food Then
                        update_status("Subsections file not found ")
                        res = -1
                    End If
                End If
            End If
            ' Count-order files exist only for indexes 0 to 30; they are sent when present, and
            ' their upload result is not checked.
            If temp <= 30 Then
                'send count order
                this = inpath & HH_CO_Files(temp)
                If file_exists(this) <> 0 Then
                    FileIn = inpath & HH_CO_Files(temp)
                    FileOut = HH_CO_Files(temp)
                    ftp_sendfile(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN & "/" & FileOut, FileIn)
                End If
            End If
        Next temp

        ' res is a Short holding 0 or -1; Not 0 is -1 (true) and Not -1 is 0, so this branch runs
        ' only when nothing failed.
        If Not res Then
            update_status(vbCrLf & "All files sent to FTP Server ")
            add_to_audit_trail("Send products successful")

            'remove residual files if they are present
            'this used to be the mechanism for stopping hhs seeing old files
            this = HomeDir & "\hhcomms\" & outletdir_PC & "\" & notsent_filename
            ' On success the local not-sent marker file is removed and the button states are
            ' recalculated.
            If file_exists(this) Then Kill(HomeDir & "\hhcomms\" & outletdir_PC & "\" & notsent_filename)
            set_button_status()
        Else
            MsgBox("Not all files were sent", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Send Products")
            add_to_audit_trail("Send products failed")

        End If

L0: 
        wait_cursor(False)
        Exit Sub

L1: 
        MsgBox(Err.Description)
        Resume L0
        Resume Next

    End Sub
	
	''' <summary>
	''' Downloads every numbered handheld folder for this outlet into hhcomms\outN, checks each
	''' handheld's audit and count1 files, and copies everything into outN\hhcomms only when res
	''' stays 0.
	''' </summary>
	Private Sub retrieve_files()
		'read the files from the apps to be recognised by stock manager
		'down load from folder specific to each outlet

        On Error GoTo L1
        wait_cursor(True)
		Dim subdir() As String
		Dim last_hh As Short
        Dim outdir As String
        Dim temps As String
		Dim res As Short
		Dim temp As Short = -1
		Dim nostocktext As Short = 0
        Dim this As String
        Dim thisfile As String
        Dim i As Integer
        ' Old count, audit, change, money and config files are deleted first, so the checks below
        ' can only find files downloaded in this run.
        delete_pc_quantities() 'make sure we dont find any previous files
		
		outpath = HomeDir & "\hhcomms\"
		
		' first make sure the outlet directory folder exists
        If Not path_exists(outpath & outletdir_PC) Then MkDir(outpath & outletdir_PC)
		
        outdir = FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID
		
		subdir = ftp_dir(outdir, True) 'get list of hht folders held for this outlet on the from_handheld folder
		
		If subdir Is Nothing Then 'no files to retrieve
			
			update_status("No files to retrieve")
            add_to_audit_trail("Retrieve failed - no files found on server")

			
			Exit Sub 'dont do anything
		End If
		
		' At least handheld folder (out1..out30) exists...
		If subdir.Length() > 2 Then
            'there is a directory corresponding to each hh
            For Each this In subdir
                this = this.Trim()
                ' Only numeric names are treated as handheld folders; Val turns "07" into hh_num
                ' "7".
                If IsNumeric(this) Then
                    hh_num = CStr(Val(this))
                    set_product_files(hh_num)
                    update_status("Retrieving data for handheld " & hh_num & "... ")

                    Dim subsubdir() As String
                    subsubdir = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID & "/" & hh_num, True)
                    'get list of hh files to retrieve for this outlet

                    For Each thisfile In subsubdir
                        ' Every whitespace character (tab, etc.) is turned into a space so Trim
                        ' can strip it; Replace keeps the length, so the index stays valid.
                        For i = 0 To thisfile.Length - 1
                            If Char.IsWhiteSpace(thisfile.Chars(i)) Then thisfile = thisfile.Replace(thisfile.Chars(i), " "c)
                        Next
                        thisfile = Trim(thisfile)
                        ' Skips listing entries containing "/" as well as ".", ".." and blanks, so
                        ' only plain file names are downloaded.
                        If (thisfile.Contains("/") Or thisfile = "." Or thisfile = ".." Or thisfile = "") = False Then
                            If Strings.Left(thisfile, 2) = hh_prefix Then 'put the file in the right folder (outlet) on the PC
                                ' Inserts the handheld number after the prefix: liquor, hh_num 3,
                                ' "hh_count1.txt" is saved as hhcomms\out4\hh3_count1.txt for
                                ' outlet 4.
                                FileOut = outpath & outletdir_PC & thisfile.Replace(hh_prefix & "_", hh_prefix & hh_num & "_")
                                ' delete result sets if they are present
                                If doing_food Then
                                    If FileOut.Contains("_audit1.txt") Then FileOut = FileOut.Replace("_audit.txt", "_audit.txt")
                                    If FileOut.Contains("_change1.txt") Then FileOut = FileOut.Replace("_change.txt", "_change.txt")
                                Else
                                    ' In liquor mode audit and change files gain a "1", e.g.
                                    ' hh3_audit.txt becomes hh3_audit1.txt, matching the names in
                                    ' PC_Q_Files.
                                    If FileOut.Contains("_audit.txt") Then FileOut = FileOut.Replace("_audit.txt", "_audit1.txt")
                                    If FileOut.Contains("_change.txt") Then FileOut = FileOut.Replace("_change.txt", "_change1.txt")
                                End If
                                ' Any existing local copy is removed before download; File.Delete
                                ' does not raise an error when the file is absent.
                                System.IO.File.Delete(FileOut)
                                If Not (ftp_getfile(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID & "/" & hh_num & "/" & thisfile, FileOut)) Then
                                    update_status("Failed to retrieve " & thisfile)
                                    add_to_audit_trail("Failed to retrieve " & thisfile & " for handheld " & hh_num)
                                    res = -1
                                End If
                                ' Success is judged by the local file being present afterwards,
                                ' whatever ftp_getfile returned.
                                If file_exists(FileOut) Then
                                    filescopied += 1
                                    If temp > 0 And temp <= 30 Then nostocktext += 1
                                Else
                                    If Err.Number = 33 Then
                                        update_status("Can't retrieve the count")
                                        MsgBox("Can't retrieve the count. Reconnect to the FTP server and try again.")
                                    Else
                                        update_status("Error retrieving file " & FileIn)
                                    End If
                                    temp = 34
                                    res = -1 ' skip audit trail unless there are files
                                End If
                            End If
                        End If
                    Next thisfile
                    ' Each handheld must deliver both its audit (audit1, or audit as food keeps it)
                    ' and count1 files, or the whole retrieve is treated as failed.
                    outdir = outpath & outletdir_PC & hh_prefix & this & "_audit1.txt"
                    If Not (file_exists(outdir) Or file_exists(outdir.Replace("_audit1.txt", "_audit.txt"))) Then
                        res = -1
                        add_to_audit_trail("Failed to retrieve audit trail for hh " & this)
                    End If
                    outdir = outpath & outletdir_PC & hh_prefix & this & "_count1.txt" ' if no stock then we have nowhere to record receipts
                    If Not file_exists(outdir) Then
                        res = -1
                        add_to_audit_trail("Failed to retrieve count file for hh " & this)
                    End If
                    ' res is never reset between handhelds, so after one failure later handhelds
                    ' get no "Retrieved count" entry either.
                    If Not res Then
                        add_to_audit_trail("Retrieved count for hh " & this)
                    End If


                End If
            Next this
        Else
            ' no directories found
            res = -1
        End If


        ' res is -1 after any failure, which is true in an If, so nothing is copied to the outlet
        ' folder.
        If res Then
            update_status("Some files may not have downloaded. Please retry.")
        Else
            ' now copy these files to the appropriate sub directory
            If copy_files_to_outlet() Then
                update_status("All files copied to StockManager")
                MsgBox("You should now use " & vbCr & vbCr & "Read Stocks in StockManager", MsgBoxStyle.Information, "Retrieve Count")
                add_to_audit_trail("Files retrieved successfully")
                update_status("All files retrieved. Now use ""Read Stocks"" in StockManager.")
            End If
        End If


L0: 
        wait_cursor(False)
        Exit Sub

L1: 
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Sub
	
	
	''' <summary>
	''' Returns -1 when the copy loop finishes and 0 when an error other than 53 ends it; error 53
	''' resumes at the next statement, so one missing file does not stop the loop.
	''' </summary>
	Private Function copy_files_to_outlet() As Short
        'the count programs want the data in an outlet subfolder
        'all the files should be sitting in hhcomms/outlet{n}
		'any existing files in the outlet subfolder should have been deleted before
        Dim f1, f2

        On Error GoTo L1
        Dim RetVal, norefresh, doingquantities As Short
        Dim temps As String
        doingquantities = -1
        copy_files_to_outlet = 0

        Dim sourceDirectory As String
        Dim destinationDirectory As String
        Dim this As String
        ' Only the last folder level is created here, so HomeDir\outN must already exist.
        If Not path_exists(HomeDir & "\out" & OutletID & "\hhcomms") Then MkDir(HomeDir & "\out" & OutletID & "\hhcomms")
		
        ' Every file in hhcomms\outN is copied to outN\hhcomms by swapping the two path segments.
        ' For example, "...\hhcomms\out4\hh3_count1.txt" becomes
        ' "...\out4\hhcomms\hh3_count1.txt". String.Replace is case-sensitive, so the segment must
        ' match the casing in the found path.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(HomeDir & "\hhcomms\out" & OutletID)
            this = foundFile
            destinationDirectory = "hhcomms\out" & OutletID
            sourceDirectory = "out" & OutletID & "\hhcomms"
            this = this.Replace(destinationDirectory, sourceDirectory)

            ' File.Copy without overwrite raises an error when the target exists, so any old copy
            ' is deleted first.
            If System.IO.File.Exists(this) = True Then System.IO.File.Delete(this)
            System.IO.File.Copy(foundFile, this)
        Next

        copy_files_to_outlet = -1
L0: 
        Exit Function

L1: 
        If Err.Number = 53 Then
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume L0
        Exit Function

    End Function
	
	''' <summary>
	''' Lists which retrieved files already exist in the given outpath and asks before overwriting.
	''' Returns -1 when there is nothing to overwrite or the user picks OK, else 0. The parameter
	''' hides the outpath field.
	''' </summary>
	Private Function check_count_files(ByRef outpath As String) As Short
		' see if files have already been retrieved from this outlet.
		On Error GoTo L1
		Dim temp As Short
        Dim PC_Quant_File As String
		Dim OUT_Quant_File As String
		Dim msg As String
		check_count_files = 0
		
		' FileClose with no arguments closes every file opened with FileOpen, both before the
		' check and on exit through L0.
		FileClose()
		
		msg = "The following files have already been retrieved " & vbCr & vbCr & "They will be overwritten" & vbCr & vbCr & " Bars "
		
		Dim res As Short
		Dim overwriting, overwriting_stock, overwriting_config As Boolean
		inpath = HomeDir & "\hhcomms\"
		Dim i As Short
		
		' first work out what is in there already and what is to be overwritten
		For i = 0 To 34
			FileIn = inpath & outletdir_PC & PC_Q_Files(i)
            If file_exists(FileIn) <> 0 Then
                If i <> 31 Then overwriting = True
                FileOut = outpath & PC_Q_Files(i)
                If file_exists(FileOut) <> 0 Then
                    If i <> 31 Then overwriting_stock = True
                    If i <= 30 Then
                        overwriting_config = True
                        msg = msg & " " & CStr(i)
                    End If
                    If i = 31 Then
                        If Not overwriting_config Then msg = msg & " - None" & vbCr
                    ElseIf i = 32 Then
                        msg = msg & " Audit Trail " & vbCr
                    ElseIf i = 33 Then
                        msg = msg & " Changes " & vbCr
                    ElseIf i = 34 Then
                        msg = msg & " and Money " & vbCr
                    End If
                End If
            End If
		Next
		msg = msg & vbCr & vbCr
		' Starting at vbOK (1) means no prompt counts as permission to continue.
		res = vbOK
		
        ' Asks only when a retrieved non-config file also exists at the destination.
        If overwriting And overwriting_stock Then res = MsgBox(msg & "Do you want to continue?", MsgBoxStyle.OkCancel, "Retrieve Count - CalsaVex " & hh_num)

        If res = 1 Then
            check_count_files = -1
        End If
        
L0: 
        FileClose()
        Exit Function
        
L1: 
        If Err.Number = 53 Then
        End If
        Resume L0

    End Function
	
	''' <summary>
	''' Deletes the per-handheld audit1, change1, money1, config and count0 to count30 files for
	''' handhelds 1 to 50, up to 1750 Kill calls.
	''' </summary>
	Private Sub delete_pc_quantities()
        ' 6/6/2014 - added support for 50 hht

        On Error GoTo L1
        Dim count As Short

        Dim fn As String
        Dim i As Short

        Dim hh As Short
		
        update_status("Removing old files ...")

        For hh = 1 To 50

            ' Kill raises error 53 for a missing file and the handler resumes at the next
            ' statement, so absent files are skipped; hh is concatenated as text, e.g.
            ' hh7_count3.txt.
            Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & hh & "_audit1.txt")
            Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & hh & "_change1.txt")
            Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & hh & "_money1.txt")
            Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & hh & "_config.txt")

            For count = 0 To 30
                Kill(HomeDir & "\HHComms\" & outletdir_PC & hh_prefix & hh & "_count" & count & ".txt")
            Next

        Next

L0:
		Exit Sub

L1: 
		If Err.Number = 53 Then
			Resume Next
		End If
        MsgBox(Err.Description)
        Resume L0

    End Sub
	
	''' <summary>
	''' True only when the outlet folder, config file, sections file and, in liquor mode,
	''' subsections file are all listed on the server; a missing file or any error leaves it False.
	''' </summary>
	Private Function check_files_sent() As Boolean
        ' check that the config and section files are on the FTP server
        On Error GoTo L1
        Dim lookfor, folder_found, config_found, section_found As Boolean

        Dim subdir As String
        subdir = FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN
        check_files_sent = False

        If Android_Outlet_Folder_Exists(subdir) Then
            If Android_Outlet_File_Exists(subdir, hh_prefix & "_config.txt") Then
                If Android_Outlet_File_Exists(subdir, hh_prefix & "_sections.txt") Then
                    If doing_food Then
                        check_files_sent = True
                    Else
                        If Android_Outlet_File_Exists(subdir, hh_prefix & "_subsections.txt") Then
                            check_files_sent = True
                        End If
                    End If
                End If
            End If
        End If

L0: 
        Exit Function

L1: 
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function
	
	Private Sub TidyButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TidyButton.Click
		' Any error jumps to L1, which shows it and resumes at L0, so the progress controls are
		' hidden and tidying is cleared on every exit path.
		Dim _list(2000) As String
		On Error GoTo L1
		Dim res As String
		
		res = "Would you like to remove data for ALL OUTLETS from the FTP server?" & vbCrLf & vbCrLf & "Select YES to tidy all outlets" & vbCrLf & "Select NO to tidy only the current outlet" & vbCrLf & "Select CANCEL to quit"
        ' Yes clears data for all outlets, No only the current outlet, Cancel does nothing beyond
        ' the cleanup at L0.
        Select Case MsgBox(res, MsgBoxStyle.YesNoCancel, "Tidy FTP Data")
            Case MsgBoxResult.Yes
                tidying = True
                canceltidy = False

                wait_cursor(True)
                res = "Tidy ALL Outlets from FTP " & Publics.FTP_Address
                add_to_audit_trail(res)

                update_status("***************************")
                update_status("Deleting all outlet data ...")
                OutletLabel.Visible = True
                OutProgress.Visible = True

                Dim outlets() As String
                Dim result, files_tidied As Boolean
                files_tidied = False
                outlets = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld", True) 'get list of outlet folders in the from_handheld folder
                ' Whole from_handheld and to_handheld trees are deleted only when their listing
                ' has entries; files_tidied records whether either deletion ran.
                If outlets.Length > 0 Then
                    ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld", True)
                    files_tidied = True
                End If
                outlets = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld", True) 'get list of outlet folders in the to_handheld folder
                If outlets.Length > 0 Then
                    ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld", True)
                    files_tidied = True
                End If

                If files_tidied Then
                    update_status("Tidy complete")
                Else
                    update_status("No data to delete")
                End If
                wait_cursor(False)
            Case MsgBoxResult.No
                tidying = True
                canceltidy = False

                wait_cursor(True)
                res = "Tidy outlet " & OutletID & " from FTP " & Publics.FTP_Address
                add_to_audit_trail(res)


                update_status("***************************")
                update_status("Deleting outlet data ...")
                OutletLabel.Visible = True
                OutProgress.Visible = True


                Dim outlets2() As String
                Dim found As Boolean
                Dim result, files_tidied2 As Boolean
                files_tidied2 = False

                outlets2 = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld", True) 'get list of folders held in the from_handheld folder
                ' The parent listing is checked before the outlet's own folder is listed and
                ' deleted.
                If outlets2.Length > 0 Then 'if folder is not empty
                outlets2 = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID, True) 'get list of folders held for this outlet on the from_handheld folder
                    If outlets2.Length > 0 Then
                        ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/from_handheld/out" & OutletID, True)
                        files_tidied2 = True
                    End If
                End If

                outlets2 = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld/", True) 'get list of folders held in the to_handheld folder
                If outlets2.Length > 0 Then
                    ' Removes the folder that send_files fills, named outN_Name rather than outN.
                    outlets2 = ftp_dir(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN, True) 'get list of files held for this outlet on the to_handheld folder
                    If outlets2.Length > 0 Then
                        ftp_deletefolder(FTP_StartFolder & F_or_L_Folder & "/to_handheld/" & outletdir_AN, True)
                        files_tidied2 = True
                    End If
                End If


                If files_tidied2 Then
                    update_status("Tidy complete")
                Else
                    update_status("No data to delete")
                End If
        End Select

        wait_cursor(False)
		
L0: 
		OutletLabel.Visible = False
		OutProgress.Visible = False
		wait_cursor(False)
		tidying = False
		OutProgress.Text = ""
		Exit Sub

L1: 
		MsgBox(Err.Description)
		Resume L0
		Resume Next
	End Sub
	
	''' <summary>
	''' Returns True unless the transfer folder's products1 file is more than two days old and the
	''' operator answers No; a missing file also returns True.
	''' </summary>
	Private Function check_file_dates() As Boolean
        ' see if the product files in the transfer folder are old
        On Error GoTo L1
        Dim check_file As String
        Dim file_date As Date
		
        check_file_dates = True

        check_file = HomeDir & "\hhcomms\" & outletdir_PC & hh_prefix & "_products1.txt"

        ' check the date and time (firstfile)
        If file_exists(check_file) Then
            file_date = FileDateTime(HomeDir & "\hhcomms\" & outletdir_PC & hh_prefix & "_products1.txt")
            ' A file written four days ago gives 4 and triggers the prompt; one written an hour
            ' ago gives 0.
            If DateDiff(DateInterval.Day, file_date, Now) > 2 Then
                If MsgBox("Files in the transfer folder are old" & vbCr & vbCr & "Did you do a 'Prepare Data'?" & vbCr & vbCr & "Continue?", CShort(MsgBoxStyle.YesNo Or MsgBoxStyle.Question), "Send Products") = MsgBoxResult.No Then
                    check_file_dates = False
                    Exit Function
                End If
            End If
        End If

L0: 
        Exit Function

L1: 
        MsgBox(Err.Description)
        Resume L0
        Resume Next

    End Function
	
	
	''' <summary>
	''' Fills every file-name table from hh_prefix and the handheld number; with prefix "hh" and
	''' number 3, HH_P_Files(5) is hh_products5.txt, PC_Q_Files(5) is hh3_count5.txt and
	''' DownloadFiles(2) is hh_auth3.txt.
	''' </summary>
	Private Sub set_product_files(ByRef hh_num As Short)
        'a new product set also means new count, audit, change and summary history files
        On Error GoTo L1
        Dim count As Short
        For count = 0 To 30
            ' hh1_product0.txt hh1_product1.txt etc
			HH_P_Files(count) = hh_prefix & "_products" & count & ".txt"
			HH_CO_Files(count) = hh_prefix & "_count_order" & count & ".txt"
			
            PC_Q_Files(count) = hh_prefix & hh_num & "_count" & count & ".txt"

            HH_Q_Files(count) = hh_prefix & "_count" & count & ".txt"
            ' hh backup files
            HH_Q_BU_Files(count) = hh_prefix & hh_num & "_count" & count & "b.txt"
			
			' These repeat the assignments above, so HH_Q_BU_Files ends as hh_count5b.txt with no
			' handheld number.
			HH_Q_Files(count) = hh_prefix & "_count" & count & ".txt"
			HH_Q_BU_Files(count) = hh_prefix & "_count" & count & "b.txt"
		Next count
        'QC option has been removed 13/5/22
		' there is also the config file
		HH_P_Files(31) = hh_prefix & "_config.txt"
        HH_P_Files(32) = hh_prefix & "_sections.txt"
        HH_P_Files(33) = hh_prefix & "_subsections.txt"
        HH_Q_Files(31) = hh_prefix & "_config.txt"
		HH_Q_Files(32) = hh_prefix & "_audit.txt"
		HH_Q_Files(33) = hh_prefix & "_change.txt"
        HH_Q_Files(34) = hh_prefix & "_money.txt"

		
		
		' Config keeps the unnumbered name, while audit, change and money get the number and a
		' trailing 1 to match the renames in retrieve_files.
		PC_Q_Files(31) = hh_prefix & "_config.txt"
        PC_Q_Files(32) = hh_prefix & hh_num & "_audit1.txt"
        PC_Q_Files(33) = hh_prefix & hh_num & "_change1.txt"
        PC_Q_Files(34) = hh_prefix & hh_num & "_money1.txt"
		
		DownloadFiles(1) = hh_prefix & "_auth.txt"
		
		DownloadFiles(2) = hh_prefix & "_auth" & hh_num & ".txt"
        ' The package file name depends on food or liquor mode.
        If doing_food Then
            DownloadFiles(3) = "ralratra.apk"
        Else
            DownloadFiles(3) = "calsavex.apk"
        End If

L0: 
		Exit Sub
		
L1: 
		MsgBox(Err.Description)
        Resume L0
        Resume Next

    End Sub

    ''' <summary>
    ''' True only when the listing has more than two entries and one matches file_name exactly, case
    ''' included; otherwise the result stays False.
    ''' </summary>
    Private Function Android_Outlet_File_Exists(ByRef path_name As String, ByRef file_name As String) As Boolean
        Dim subdir() As String
        subdir = ftp_dir(path_name, False)
        If subdir Is Nothing Then
            Android_Outlet_File_Exists = False
        Else
            If subdir.Length() > 2 Then
                Dim this As String
                For Each this In subdir
                    If this = file_name Then 'do we have a config file for the right handheld1
                        Android_Outlet_File_Exists = True
                        Exit For
                    End If
                Next this
            Else
                Android_Outlet_File_Exists = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Any listing that is not Nothing counts as the folder existing, even an empty one.
    ''' </summary>
    Private Function Android_Outlet_Folder_Exists(ByRef folder_name As String) As Boolean
        Dim subdir() As String
        subdir = ftp_dir(folder_name, False)
        If subdir Is Nothing Then
            Android_Outlet_Folder_Exists = False
        Else
            Android_Outlet_Folder_Exists = True
        End If
    End Function

    ''' <summary>
    ''' Adds a line break after each message; UpdateStatus below appends the text as given.
    ''' </summary>
    Public Sub update_status(ByRef newstring As String)
        StatusText.AppendText(newstring & vbCrLf)
    End Sub
	
	Private Sub UpdateStatus(ByVal text As String)
		StatusText.AppendText(text)
	End Sub
	
	Private Sub QuitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuitButton.Click
        Me.Close()
    End Sub
	
    ''' <summary>
    ''' Cursor.Current changes the cursor only until the application next processes messages.
    ''' </summary>
    Public Sub wait_cursor(ByVal _on As Boolean)
        If _on Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
	
	''' <summary>
	''' Needs a network and a non-empty FTP address; a listing of the start folder with fewer than
	''' two entries is taken as a wrong folder. With an empty address, logged_in is left as it was,
	''' and set_button_status always runs at the end.
	''' </summary>
	Private Sub Login()
		'check that the folder is correct and if the FTP has changed then update the flags
		Dim subdir() As String
		Dim this As String
		
		If My.Computer.Network.IsAvailable Then
            StatusText.Clear()
			update_status("Connecting to " & Publics.FTP_Address & "...")
			If Publics.FTP_Address <> "" Then
                subdir = ftp_dir(Publics.FTP_StartFolder, True)
				If subdir Is Nothing Then
					logged_in = False
				ElseIf subdir.Length() < 2 Then
					update_status("Start folder is incorrect. Check your FTP settings and try again.")
					logged_in = False
                    add_to_audit_trail("Login to " & Publics.FTP_Address & " with empty start folder " & Publics.FTP_StartFolder)
                Else
					update_status("Connected")
					logged_in = True
                    add_to_audit_trail("Successful login to " & Publics.FTP_Address)

                End If
			End If
		Else
			update_status("You are not connected to a network")
			logged_in = False
			add_to_audit_trail("Login attempt failed due to no network connection")
		End If
		
		If Not logged_in Then
			update_status("Failed to log in to FTP server")
		End If
		set_button_status()

    End Sub
	
	Private Sub Main_Renamed_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        On Error GoTo L1
		
		' Lets the form paint before the argument checks and the login.
		System.Windows.Forms.Application.DoEvents()
		Thread.Sleep(100)
		debugging = False
        starting = True

        ' Expects args(1) "F" or "L", args(2) outlet id, args(3) outlet name, args(4) home folder;
        ' e.g. L 4 "Main Bar" C:\data gives liquor mode, outletdir_PC "out4\" and outletdir_AN
        ' "out4_Main_Bar".
        Dim args() As String = System.Environment.GetCommandLineArgs()

        If args.Length() < 5 Then
            MsgBox("Incorrect number of arguments passed into link program." & vbCrLf, MsgBoxStyle.OkOnly)
            Application.Exit()
        End If

        'args(0) is the program ie full path of link program
        If args(1) = "F" Then
            doing_food = True
            hh_prefix = "hf" 'the hh file in HomeDir\hhcomm\hh1\
            F_or_L_Folder = "/food"
            notsent_filename = "food_not_sent.txt"
            Me.Text = "FTP Link - Food"

        ElseIf args(1) = "L" Then
            doing_food = False
            hh_prefix = "hh" 'the hh file in HomeDir\hhcomm\hh1\
            F_or_L_Folder = "/liquor"
            notsent_filename = "not_sent.txt"
            Me.Text = "FTP Link - Liquor"

        Else
            MsgBox("Link program called with incorrect paramaters.", MsgBoxStyle.OkOnly)
            Application.Exit()
        End If

		' Val(Trim(...)) turns " 04" into 4, so the folders use out4, never out04.
		outid.Text = CStr(Val(Trim(args(2))))
        OutName.Text = args(3)
        Publics.OutletName = OutName.Text
		Publics.OutletID = CInt(Val(outid.Text))
		outletdir_PC = "out" & Publics.OutletID & "\"
        outletdir_AN = "out" & Publics.OutletID & "_" & Publics.OutletName

        outletdir_AN = outletdir_AN.Replace(",", "_")
        outletdir_AN = outletdir_AN.Replace(" ", "_")

        If doing_food Then
            home_path_AN = "android/data/drabevo.ralratra/files"
        Else
            home_path_AN = "android/data/drabevo.calsavex/files"
        End If

        'originally this was written as reading the files locally
        HomeDir = args(4)


        If Not path_exists(HomeDir) Then
            MsgBox("Cannot find home folder " & HomeDir)
            Application.Exit()
        End If

        ' Settings must be loaded after HomeDir is set, since the login below depends on
        ' FTP_Address.
        get_default_settings()
        'now check if the FTP program is set in the current 'outlet'
        ' only login if nec.

        If FTP_Address <> "" Then
            LoginButton_Click(Me, New System.EventArgs())
        End If

L0:
		Exit Sub
L1: 
		MsgBox(Err.Description)
		Resume L0
		Resume Next
        
    End Sub

    Private Sub ViewLogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLogButton.Click
        Dim filename As String = HomeDir & audit_trail_file
        If IO.File.Exists(filename) Then
            ' Opens the audit trail file in whatever program Windows associates with it.
            Process.Start(filename)
        Else
            MsgBox("Audit trail not found")
        End If
    End Sub
End Class
