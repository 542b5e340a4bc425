' Acts as a helper that is started with a client ID, user ID and hardware ID. It opens a WinSCP
' SFTP session, downloads that client's licence file, checks its IDs, uploads a one-line log and
' replaces the local licence file. A client ID of zero switches it to downloading program updates
' instead. Results reach the caller in two ways: messages appended to the status box, and a single
' number written to C:\Stocks8\ftp_status.txt. Main_Shown drives the whole sequence, and every
' download or upload step runs only after Login has returned True.
Option Strict Off
Option Explicit On
Imports WinSCP
Friend Class Main
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' IDs as received on the command line; authorise copies them into the current_ fields before
	''' any licence work.
	''' </summary>
	Dim sm_client_ID As Long
	Dim sm_user_ID As Long
	Dim sm_hw_ID As Long
	
	
	''' <summary>
	''' Working copies of the IDs that the licence download, the comparison and the log file all
	''' use.
	''' </summary>
	Dim current_Client_ID As Long
	Dim current_User_ID As Long
	Dim current_HW_ID As Long
	
	''' <summary>
	''' Values read back from the downloaded licence file, which compare_details_new checks against
	''' the current_ IDs.
	''' </summary>
	Dim new_Client_ID As Long
	Dim new_User_ID As Long
	Dim new_Expiry_Date As Date
    Dim new_Licence_Types As String
	Dim new_HW_ID As Long
	
    Dim current_licence_file As String
    Dim new_licence_file As String
	Dim temp_log_file As String
	Dim temp_log_filename As String
	Dim server_licence_file As String
	
	Dim company_name As String
	
	''' <summary>
	''' True when the caller asked for a hidden run; update_status brings the form back once
	''' error_found is set.
	''' </summary>
	Dim running_quiet As Boolean
	''' <summary>
	''' Set by any failing step and never cleared during a run, so in quiet mode every message after
	''' the first error is shown.
	''' </summary>
	Public error_found As Boolean
	
	Dim doing_audit_trail As Boolean

    ''' <summary>
    ''' Thin User32 wrappers for raising another process's main window.
    ''' </summary>
    Public Class WindowHelper

        <System.Runtime.InteropServices.DllImport("User32.dll")>
        Private Shared Function SetForegroundWindow(ByVal handle As IntPtr) As Boolean
        End Function

        <System.Runtime.InteropServices.DllImport("User32.dll")>
        Private Shared Function ShowWindow(ByVal handle As IntPtr, ByVal nCmdShow As Integer) As Boolean
        End Function

        <System.Runtime.InteropServices.DllImport("User32.dll")>
        Private Shared Function IsIconic(ByVal handle As IntPtr) As Boolean
        End Function

        Private Const SW_RESTORE As Integer = 9

        ''' <summary>
        ''' A minimised window is restored first (SW_RESTORE), because bringing an iconic window to
        ''' the foreground would leave it minimised.
        ''' </summary>
        Public Shared Sub BringProcessToFront(ByVal process As Process)
            Dim handle As IntPtr = process.MainWindowHandle
            If IsIconic(handle) Then
                ShowWindow(handle, SW_RESTORE)
            End If

            SetForegroundWindow(handle)
        End Sub
    End Class


    Private Sub Main_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Its work runs once a start: Mono raises Shown again each time the hidden form is shown.
        RemoveHandler Me.Shown, AddressOf Main_Shown
        On Error GoTo ERROR_HANDLER
        ' Lets the form paint before the blocking network work below starts.
        Application.DoEvents()

        Dim s As String

        running_quiet = False

        ' Removes the previous run's status code so the caller cannot read a stale result if this
        ' run ends before writing a new one.
        If My.Computer.FileSystem.FileExists("C:\Stocks8\ftp_status.txt") Then
            Kill("C:\Stocks8\ftp_status.txt")
        End If


        ' Read arguments from link program
        Dim args() As String = Environment.GetCommandLineArgs
        ' Six entries means the executable path plus five arguments: client, user, hardware, quiet
        ' flag and audit flag, in that order.
        If args.Length = 6 Then
            sm_client_ID = args(1)
            sm_user_ID = args(2)
            sm_hw_ID = args(3)
            ' With Option Strict Off the argument string is converted for the comparison, so "1"
            ' turns on quiet mode and any other number leaves it off.
            If args(4) = 1 Then
                running_quiet = True
                Me.Hide()
            End If
            If args(5) = 1 Then
                doing_audit_trail = True
            End If
        Else
            ' With the wrong argument count the run goes on with these fixed IDs but flags an
            ' error, so the status box reports the problem.
            sm_client_ID = 1234
            sm_user_ID = 1003
            sm_hw_ID = 751
            doing_audit_trail = False

            error_found = True
            s = "Incorrect number of arguments passed into link program."
            update_status(s)
        End If

        smversion.readSMVersion()


        local_licence_file = "C:\Stocks8\licence.txt"
        current_licence_file = "C:\Stocks8\licence.txt"
        lt_auth_file = "C:\Stocks8\ltauth.txt"
        audit_trail_file = "C:\Stocks8\stockmanager_authorisation.log"

        Me.Text = "StockManager Authorisation 11.1e"

        ' No 'sm_client_ID' - we're going to do a manual update
        If sm_client_ID = 0 Then
            ' Manual-update mode hides the authorisation controls and moves the status box up to
            ' take their space.
            Me.AuthButton.Visible = False
            Me.Text = "StockManager Update 11.1e"
            Me.Picture1.Visible = False
            Me.Label1.Visible = False

            Me.StatusText.Top = 20
            Me.StatusText.Height = Me.StatusText.Height + 50

            wait_cursor(True)

            If Login() = True Then
                If FTP_functions.DownloadPrograms = True Then
                    ' Writes 7 when DownloadPrograms succeeds and 8 when it fails; the form stays
                    ' open until the user clicks Exit.
                    create_status_file(7)
                    s = "Click Exit to continue"
                    update_status(s)
                Else
                    create_status_file(8)
                    s = "Click Exit to continue"
                    update_status(s)
                End If
            End If

        Else
            ' Without a company name nothing is sent, because create_log_file puts that name into
            ' the uploaded log line.
            If lt_auth.get_company_name(company_name) = True Then
                wait_cursor(True)

                If Login() = True Then

                    authorise()

                    ' When an audit trail is requested, the version check and status 6 depend on
                    ' the audit upload succeeding; otherwise the version check runs straight away.
                    If doing_audit_trail = True Then
                        If send_audit_trail_file() = True Then
                            If FTP_functions.CheckStockManagerVersion() = True Then
                                ' Create status file for Stockmanager to read
                                create_status_file(6)
                            End If
                        End If
                    Else
                        If FTP_functions.CheckStockManagerVersion() = True Then
                            ' Create status file for Stockmanager to read
                            create_status_file(6)
                        End If
                    End If

                    ftp_Session.Close()

                End If

                ' In authorisation mode the form closes itself whether or not the steps succeeded;
                ' failures are reported only through the status file and the status text.
                Me.Close()

            Else
                ' Can't get company name from stockman_auth.txt or ltauth.txt so
                ' write an error status file, and quit now.
                create_status_file(5)

                error_found = True
                s = "Cannot read StockManager company name."
                update_status(s)
            End If
        End If

EXIT_SUB:
        wait_cursor(False)

        Exit Sub

ERROR_HANDLER:
        ' Any unexpected runtime error is shown in a message box, then control goes to EXIT_SUB so
        ' the cursor is reset.
        MsgBox(Err.Description)
        Resume EXIT_SUB
        Resume Next

    End Sub

	Private Sub Main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim X As Integer
		X = 1
				
	End Sub
	
	
	''' <summary>
	''' Creates a fresh session on each call and returns True only when it is open. It writes status
	''' 1 when no network is available and status 2 when the connection throws or does not end up
	''' open, and in both cases it also adds a line to the audit trail.
	''' </summary>
	Private Function Login() As Boolean
		Dim text As String
		StatusText.Clear()

		Dim Result As Boolean
		Application.DoEvents()
		
        ftp_Session = New winscp.Session

        If My.Computer.Network.IsAvailable Then

            Dim sessionOptions As New SessionOptions
            With sessionOptions
                .Protocol = winscp.Protocol.Sftp
                .HostName = "sftp.licence-server.example"
                .PortNumber = "22"
                .UserName = "licence_user"
                .Password = "SFTP_PASSWORD_PLACEHOLDER"
                .SshHostKeyFingerprint = "SSH_HOST_KEY_FINGERPRINT_PLACEHOLDER"
            End With

            ' Connect
            Try
                text = "Connecting..."
                update_status(text)

                ' Open throws on authentication or host-key failure, which the Catch turns into
                ' the same failure path as an unopened session.
                ftp_Session.Open(sessionOptions)

            Catch e As Exception
                error_found = True
                create_status_file(2)
                text = "Connection failed"
                update_status(text)
                text = "Couldn't contact licence server"
                Add_to_audit_trail(text)

                Return False
            End Try

            If ftp_Session.Opened = True Then
                text = "Connected"
                update_status(text)
            Else
                error_found = True
                create_status_file(2)
                text = "Connection failed"
                update_status(text)
                text = "Couldn't contact licence server"
                Add_to_audit_trail(text)
                Return False
            End If
        Else
            error_found = True
            create_status_file(1)
            text = "No internet connection"
            update_status(text)
            text = "No internet connection"
            Add_to_audit_trail(text)
            Return False
        End If

        Result = ftp_Session.Opened

        Return Result

	End Function

	''' <summary>
	''' Uploads C:\Stocks8\audit_trail_temp.txt into the client_user folder under a name made of the
	''' three IDs and a timestamp to the minute. The local file is deleted whether the upload
	''' succeeds or fails. When the file is missing, or the upload fails, status 3 is written and
	''' the function returns False.
	''' </summary>
	Private Function send_audit_trail_file() As Boolean
		Dim ror_dir As String
		Dim ProcessInfo As System.Diagnostics.ProcessStartInfo
		Dim Process As System.Diagnostics.Process

		On Error GoTo ERROR_HANDLER

        wait_cursor(True)

		ror_dir = "/clickandbuilds/WelvenexTechnology/clients/" & sm_client_ID & "_" & sm_user_ID
		Dim client_user As String = sm_client_ID & "_" & sm_user_ID
		Dim local_wtf_filename As String = "C:\Stocks8\audit_trail_temp.txt"
		Dim ftp_filename As String
        Dim text As String

		' Send any WTF file
        If My.Computer.FileSystem.FileExists(local_wtf_filename) = True Then
            ' The minute-level timestamp gives each run its own remote name, though two uploads
            ' within the same minute would get the same name.
            ftp_filename = ror_dir & "/" & sm_client_ID & "_" & sm_user_ID & "_" & sm_hw_ID & "_audit_trail_" & Format(Now, "yyyy_MM_dd_HH_mm") & ".txt"
            If FTP_functions.ftp_sendfile(ftp_filename, local_wtf_filename) = True Then
                text = "WTF success  " & sm_client_ID & "," & sm_user_ID & "," & sm_hw_ID
                Add_to_audit_trail(text)
                text = "WTF sent"
                update_status(text)
                Kill(local_wtf_filename)

                send_audit_trail_file = True
                Exit Function
            Else
                text = "WTF failed"
                update_status(text)
                text = "WTF failed " & sm_client_ID & "," & sm_user_ID & "," & sm_hw_ID
                Add_to_audit_trail(text)
                ' Create status file for Stockmanager to read
                create_status_file(3)

                Kill(local_wtf_filename)

                send_audit_trail_file = False
                Exit Function

            End If
        Else
            text = "WTF - couldn't find temp file " & sm_client_ID & "," & sm_user_ID & "," & sm_hw_ID
            Add_to_audit_trail(text)
            ' Create status file for Stockmanager to read
            create_status_file(3)
            Exit Function
        End If

EXIT_FUNCTION:
        wait_cursor(False)

        Exit Function

ERROR_HANDLER:
        MsgBox(Err.Description)
        Resume EXIT_FUNCTION
        Resume Next

	End Function

    ''' <summary>
    ''' Runs the licence steps as a chain in which each step runs only when the one before it
    ''' returned True; the first failure sets error_found and reports which step stopped. If any of
    ''' the three IDs is zero the whole chain is skipped without a message. The result of
    ''' update_licence_file is not checked.
    ''' </summary>
    Private Sub authorise()
        Dim text As String

		current_Client_ID = sm_client_ID
		current_User_ID = sm_user_ID
		current_HW_ID = sm_hw_ID
		
        If current_Client_ID <> 0 And current_User_ID <> 0 And current_HW_ID <> 0 Then
            If get_new_licence_file() = True Then
                If read_new_licence_file() = True Then
                    If compare_details_new() = True Then
                        If create_log_file() = True Then
                            If send_log_file() = True Then
                                If update_licence_file() = True Then
                                End If
                            Else
                                error_found = True
                                text = "Cannot send log file."
                                update_status(text)
                            End If
                        Else
                            error_found = True
                            text = "Cannot create log file."
                            update_status(text)
                        End If
                    Else
                        error_found = True
                        text = "New details don't compare."
                        update_status(text)
                    End If
                Else
                    error_found = True
                    text = "Cannot read new licence file."
                    update_status(text)
                End If
            Else
                error_found = True
                text = "Cannot receive new licence file."
                update_status(text)
            End If
        End If
    End Sub

	''' <summary>
	''' Builds the remote name as client_user_hardware_auth.txt inside the client_user folder and
	''' downloads it to new_licence.txt. Any old copy is deleted first, so a failed download cannot
	''' leave an earlier file for read_new_licence_file to pick up. Status 3 is written on failure.
	''' </summary>
	Private Function get_new_licence_file() As Boolean
		Dim ror_dir As String
		Dim text As String
		
		get_new_licence_file = False
		
		On Error GoTo ERROR_HANDLER
        wait_cursor(True)

		ror_dir = "/clickandbuilds/WelvenexTechnology/clients/" & current_Client_ID & "_" & current_User_ID & "/"
		Dim client_user As String = current_Client_ID & "_" & current_User_ID
		
		server_licence_file = current_Client_ID & "_" & current_User_ID & "_" & current_HW_ID & "_auth.txt"
		new_licence_file = "C:\Stocks8\new_licence.txt"
		
		If My.Computer.FileSystem.FileExists(new_licence_file) = True Then
			Kill(new_licence_file)
		End If
		
		' Download licence file from runonrails host
        If FTP_functions.ftp_getfile(ror_dir & server_licence_file, new_licence_file) = True Then
			text = "Received licence file"
			update_status(text)
			get_new_licence_file = True
		Else
			text = "Couldn't retrieve licence file"
			update_status(text)
			' Create status file for Stockmanager to read
            create_status_file(3)
		End If
		
EXIT_FUNCTION: 
        wait_cursor(False)

		Exit Function
		
ERROR_HANDLER: 
		MsgBox(Err.Description)
		Resume EXIT_FUNCTION
		Resume Next
		
	End Function
	
	''' <summary>
	''' Returns False (the default) when the downloaded file is missing or cannot be decrypted; no
	''' status message is written in either case.
	''' </summary>
	Private Function read_new_licence_file() As Boolean
		Dim result As Boolean
		Dim text As String
		
		If My.Computer.FileSystem.FileExists(new_licence_file) = True Then
			
			If licence_file_cryption.decrypt_licence_file(new_licence_file, new_Client_ID, new_User_ID, new_Licence_Types, new_Expiry_Date, new_HW_ID) = True Then
                text = "Read licence file"
                update_status(text)
				read_new_licence_file = True
			Else
			End If
		Else
		End If
	End Function
	
	''' <summary>
	''' Only the client and user IDs are checked, the client first; the hardware ID just appears in
	''' the success message. A mismatch leaves the return value at its default of False.
	''' </summary>
	Private Function compare_details_new() As Boolean
		Dim text As String
			If current_Client_ID <> new_Client_ID Then
                text = "New Client ID does not match " & current_Client_ID & " " & new_Client_ID
                update_status(text)
			ElseIf current_User_ID <> new_User_ID Then
                text = "New User ID does not match " & current_User_ID & " " & new_User_ID
                update_status(text)
            Else
                text = "New details match OK " & new_Client_ID & " " & new_User_ID & " " & new_HW_ID
                update_status(text)
                compare_details_new = True
            End If
	End Function
	
	''' <summary>
	''' Writes one line, client,user,hardware,company,timestamp, to a uniquely named file in
	''' C:\Stocks8, which send_log_file then uploads and deletes. The file name and its full path
	''' are kept in fields because send_log_file needs both.
	''' </summary>
	Private Function create_log_file() As Boolean
		Dim line As String
		Dim SMgr_home As String
		Dim text As String
		Dim result As Boolean
		
		On Error GoTo ERROR_HANDLER
		
		temp_log_filename = current_Client_ID & "_" & current_User_ID & "_log_" & Format(Now, "yyyy_MM_dd_HH_mm_ss") & ".txt"
		temp_log_file = "C:\Stocks8\" & temp_log_filename
		
		If My.Computer.FileSystem.FileExists(temp_log_file) = True Then
			Kill(temp_log_file)
		End If
		
		' File number 1 is also used by create_status_file; FileClose with no argument at
		' EXIT_FUNCTION closes every open file, including on the error path.
		FileOpen(1, temp_log_file, OpenMode.Append)
		
		line = current_Client_ID & "," & current_User_ID & "," & current_HW_ID & "," & company_name & "," & Format(Now, "yyyy_MM_dd_HH_mm_ss")
		PrintLine(1, line)
		text = "Log file created"
		update_status(text)
		
		create_log_file = True
		
EXIT_FUNCTION: 
		FileClose()
        wait_cursor(False)
		Exit Function
		
ERROR_HANDLER: 
		MsgBox(Err.Description)
		Resume EXIT_FUNCTION
		Resume Next
		
	End Function
	
	''' <summary>
	''' When the log file does not exist, both If blocks are skipped and the function returns False
	''' without writing a status code; after an upload attempt the file is deleted either way.
	''' </summary>
	Private Function send_log_file() As Boolean
		Dim ftp_filename As String
		Dim client_user As String
		Dim ror_dir As String
		Dim text As String
		
		On Error GoTo ERROR_HANDLER
        wait_cursor(True)

		ror_dir = "/clickandbuilds/WelvenexTechnology/clients/" & current_Client_ID & "_" & current_User_ID & "/"
		
		If My.Computer.FileSystem.FileExists(temp_log_file) = True Then
            If FTP_functions.ftp_sendfile(ror_dir & "/" & temp_log_filename, temp_log_file) = True Then
                text = "Send Log file success " & current_Client_ID & "," & current_User_ID
                Add_to_audit_trail(text)

                Kill(temp_log_file)

                text = "Log file sent"
                update_status(text)

                send_log_file = True
                Exit Function
            Else
                text = "Send Log file failed " & current_Client_ID & "," & current_User_ID
                Add_to_audit_trail(text)

                Kill(temp_log_file)

                text = "Log file send failed"
                update_status(text)

                send_log_file = False

                ' Create status file for Stockmanager to read
                create_status_file(3)
                Exit Function
            End If
		End If
		
EXIT_FUNCTION: 
        wait_cursor(False)
		
		Exit Function
ERROR_HANDLER: 
		MsgBox(Err.Description)
		Resume EXIT_FUNCTION
		Resume Next
		
	End Function
	
	''' <summary>
	''' Deletes licence.txt first, because RenameFile fails when the target name already exists.
	''' new_licence.txt is then renamed in place; since both files are in C:\Stocks8, the result is
	''' current_licence_file. If the new file has gone, the old licence has already been deleted and
	''' the function returns False.
	''' </summary>
	Private Function update_licence_file() As Boolean
		Dim ror_dir As String

        If My.Computer.FileSystem.FileExists(current_licence_file) = True Then
            Kill(current_licence_file)
        End If

        If My.Computer.FileSystem.FileExists(new_licence_file) = True Then
            My.Computer.FileSystem.RenameFile(new_licence_file, "licence.txt")
            update_licence_file = True
        Else

        End If

	End Function

    ''' <summary>
    ''' Appends each message on its own line, and in quiet mode shows the hidden form as soon as
    ''' error_found has been set.
    ''' </summary>
    Public Sub update_status(ByRef newstring As String)
        If running_quiet = True Then
            If error_found = True Then
                Me.Show()
            End If
        End If
            StatusText.AppendText(newstring & vbCrLf)
    End Sub

    ''' <summary>
    ''' Only changes the cursor shape; the long network calls run on the UI thread, so the form
    ''' itself does not respond while they run.
    ''' </summary>
    Public Sub wait_cursor(ByVal _on As Boolean)
        If _on = True Then
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        End If
    End Sub

    ' Create status file that Stockmanager reads to tell it it has to do something
    Private Function create_status_file(ByVal status As Integer) As Boolean
        FileOpen(1, "C:\Stocks8\ftp_status.txt", OpenMode.Output)
        PrintLine(1, status)
        FileClose()
    End Function

    Private Sub QuitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuitButton.Click
        ' Quit upgrade program
        Me.Close()
    End Sub
End Class
