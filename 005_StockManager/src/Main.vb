' Moves files between a local folder and an SFTP server folder, choosing send, receive or delete
' from the command line. Main_Load copies the arguments into the shared fields in Publics, then
' calls Login, which sets logged_in. Only when logged_in is True does it run the transfer that
' those same fields describe. On success, each transfer appends "OK" to a flag file and closes the
' form. send_file also appends timing figures to a log file.
Imports WinSCP
Imports System.Security.Cryptography
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Diagnostics

Partial Friend Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True by Login on each path where connecting fails.
    ''' </summary>
    Public error_found As Boolean
    ''' <summary>
    ''' Milliseconds since 1970. The differences give phase durations in the send log; for example
    ''' ms1 = 1000 and ms2 = 3500 is logged as "Login 2500".
    ''' </summary>
    Public ms1 As Long 'Start of Login
    Public ms2 As Long 'Start of folder check
    Public ms3 As Long 'Start of send file
    Public ms4 As Long 'End of  send file


    ''' <summary>
    ''' Restores a process's main window if it is minimised, then gives it the foreground.
    ''' </summary>
    Public Class WindowHelper
        Private Declare Function SetForegroundWindow Lib "User32.dll" (ByVal handle As IntPtr) As Boolean
        Private Declare Function ShowWindow Lib "User32.dll" (ByVal handle As IntPtr, ByVal nCmdShow As Integer) As Boolean
        Private Declare Function IsIconic Lib "User32.dll" (ByVal handle As IntPtr) As Boolean
        Private Const SW_RESTORE As Integer = 9

        Public Shared Sub BringProcessToFront(ByVal process As Process)
            Dim handle As IntPtr = process.MainWindowHandle
            ' IsIconic is True for a minimised window, so it is restored with SW_RESTORE before
            ' focus is set.
            If IsIconic(handle) Then
                ShowWindow(handle, SW_RESTORE)
            End If
            SetForegroundWindow(handle)
        End Sub
    End Class

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim commands() As String
        Dim msg As String
        Dim i As Integer
        ' Any run-time error jumps to error_handler, which shows the message with the argument
        ' dump.
        On Error GoTo error_handler
        ' Lets the form paint before the blocking network work below starts.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(100)
        BringToFront()

        'sends or receives files
        ms1 = (Date.Now - #1/1/1970#).TotalMilliseconds
        ' Element 0 is the program path, so nine elements means eight arguments: command, address,
        ' port, username, password, server folder, local folder and file name.
        commands = Environment.GetCommandLineArgs
        ' Builds the count plus one argument per line, shown when arguments are invalid or an
        ' error occurs.
        msg = CStr(commands.Length) & vbCrLf
        For i = 0 To commands.Length - 1
            msg = msg & commands(i) & vbCrLf
        Next i
        If commands.Length = 9 Then
            FTP_Address = commands(2)
            FTP_Port = commands(3)
            FTP_Username = commands(4)
            FTP_Password = commands(5)
            ' The host fingerprint comes from application settings, not from the arguments.
            FTP_FingerPrint = My.Settings.FTP_FingerPrint
            home_path_server = commands(6)
            wait_cursor(True)
            Login()
            If logged_in Then
                update_status("Connected 2")
                If commands(1) = "send" Then
                    PC_path_name = commands(7)
                    PC_file_name = commands(8)
                    send_file()
                ElseIf commands(1) = "receive" Then
                    PC_path_name = commands(7)
                    PC_file_name = commands(8)
                    receive_file()
                ElseIf commands(1) = "delete" Then
                    ' Delete needs only the server folder, so arguments 7 and 8 are not read.
                    delete_files()
                Else
                    MsgBox("Invalid command argument", , "FTP")
                End If


            Else
                Me.BringToFront()
            End If
        Else
            ' With the wrong argument count, fixed values are loaded and all three operations run
            ' in sequence.
            MsgBox("Invalid arguments", , "Send File")
            MsgBox(msg)

            'TEST IT 
            FTP_Address = "sftp.test-server.example"
            FTP_Port = "22"
            FTP_Username = "testuser"
            FTP_Password = "<password>"
            FTP_FingerPrint = "ssh-ed25519 255 1gx2w8Rtv3wCgi7Jh8myf/KVd72cRQbow03UP8P095Q="
            home_path_server = "/remote/demo/stocks"
            PC_path_name = "C:\stocks8\linksend\out1"
            PC_file_name = "outlet1_22_07_20_12_49.zip"
            ' This overwrites the previous assignment, so only this name is used.
            PC_file_name = "audit1-1.mdb"
            Login()
            If logged_in = True Then
                send_file()
                receive_file()
                delete_files()
            Else
                GoTo end_it
            End If

        End If
end_it:
        Exit Sub
error_handler:
        MsgBox(Err.Description & vbCrLf & msg)
        Resume end_it
        Resume Next
    End Sub

    Private Function send_file() As Boolean
        On Error GoTo error_handler
        wait_cursor(True)
        ' Does nothing unless the local file exists. The remote path is the server folder, "/" and
        ' the same file name.
        If My.Computer.FileSystem.FileExists(PC_path_name & "\" & PC_file_name) Then
            ms2 = (Date.Now - #1/1/1970#).TotalMilliseconds
            ' Taken straight after ms2, so "Folder check" logs close to zero.
            ms3 = (Date.Now - #1/1/1970#).TotalMilliseconds

            update_status("Sending file - " & PC_path_name & "\" & PC_file_name)
            If FTP_functions.ftp_sendfile(home_path_server & "/" & PC_file_name, PC_path_name & "\" & PC_file_name) Then
                ms4 = (Date.Now - #1/1/1970#).TotalMilliseconds


                ' Appends four lines per successful send. File number 1 is closed before
                ' create_flag_file reopens that number.
                FileOpen(1, "C:\Stocks8\rl_ftp_log.txt", OpenMode.Append)
                PrintLine(1, PC_path_name)
                PrintLine(1, "Login " & Format(ms2 - ms1, "0"))
                PrintLine(1, "Folder check " & Format(ms3 - ms2, "0"))
                PrintLine(1, "Send file " & Format(ms4 - ms3, "0"))
                PrintLine(1, "-----------------")
                FileClose()

                create_flag_file()
                Close()
            End If

        End If
end_it:
        wait_cursor(False)
        Exit Function
error_handler:
        MsgBox(Err.Description)
        Resume end_it
        Resume Next
    End Function
    ''' <summary>
    ''' Here PC_file_name is used as an identifier prefix rather than a full name. With PC_file_name
    ''' "3", the name "audit3-1.mdb" (first 7 characters "audit3-") and "outlet3_22.zip" match, but
    ''' "outlet31.zip" does not.
    ''' </summary>
    Private Function receive_file() As Boolean
        Dim i, j As Integer
        Dim dir_list() As String
        Dim file_list(50) As String
        On Error GoTo error_handler
        wait_cursor(True)
        update_status("Receiving file list")

        dir_list = FTP_functions.ftp_dir(home_path_server & "/")
        Dim file_count As Integer
        Dim failed As Boolean
        If dir_list.Length > 0 Then
            file_count = 0
            For i = 0 To dir_list.Length - 1
                ' "audit" has 5 characters and "outlet" 6, so the lengths are 6 and 7 plus the
                ' identifier, which covers the separator character.
                If Strings.Left(dir_list(i), 6 + PC_file_name.Length) = "audit" & PC_file_name & "-" Or _
                Strings.Left(dir_list(i), 7 + PC_file_name.Length) = "outlet" & PC_file_name & "." Or _
                Strings.Left(dir_list(i), 7 + PC_file_name.Length) = "outlet" & PC_file_name & "_" Then
                    file_list(file_count) = dir_list(i)
                    file_count = file_count + 1

                End If
            Next i
            ' failed becomes True when there are no matches or any download returns False. A
            ' single failure still lets the remaining files download.
            If file_count > 0 Then
                For j = 0 To file_count - 1
                    update_status("Receiving file - " & PC_path_name & "\" & file_list(j))
                    If FTP_functions.ftp_getfile(home_path_server & "/" & file_list(j), PC_path_name & "\" & file_list(j)) = False Then
                        failed = True
                    End If
                Next j

            Else
                failed = True
            End If

        Else
            failed = True
        End If
end_it:
        ' Reached both normally and from error_handler. The flag is written only when nothing
        ' failed, but the form closes either way.
        If failed = False Then
            create_flag_file()
        End If
        wait_cursor(False)
        Close()
        Exit Function
error_handler:
        MsgBox(Err.Description)
        failed = True
        Resume end_it
        Resume Next
    End Function
    Private Function delete_files() As Boolean
        On Error GoTo error_handler
        wait_cursor(True)
        ' Removes the whole server folder. The status line and flag appear only after that returns
        ' True.
        If FTP_functions.ftp_deletefolder(home_path_server) Then
            update_status("Deleting folder - " & home_path_server)
            create_flag_file()
            Close()

        End If
end_it:
        wait_cursor(False)
        Exit Function
error_handler:
        MsgBox(Err.Description)
        Resume end_it
        Resume Next
    End Function
    ''' <summary>
    ''' Appends another "OK" line on each call, so repeated runs grow the file.
    ''' </summary>
    Private Function create_flag_file() As Boolean

        FileOpen(1, "C:\Stocks8\rl_ftp_flag.txt", OpenMode.Append)
        PrintLine(1, "OK")
        FileClose()
        Return True

    End Function
    Public Sub update_status(ByRef newstring As String)
        ' Refresh forces an immediate repaint, because the work runs on the UI thread without
        ' pumping messages.
        StatusText.AppendText(newstring & vbCrLf)
        StatusText.Refresh()
    End Sub
    Private Sub QuitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuitButton.Click

        Close()
    End Sub
    Public Sub wait_cursor(ByVal _on As Boolean)
        If _on Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If


    End Sub
    ''' <summary>
    ''' Requires a network, then up to three pings with a 2-second timeout each. Listing the server
    ''' folder is the final check. Each failure path sets logged_in False and error_found True.
    ''' </summary>
    Private Sub Login()

        wait_cursor(True)
        StatusText.Clear()
        System.Windows.Forms.Application.DoEvents()
        If My.Computer.Network.IsAvailable Then            ' connected to internet
            update_status("Connecting to FTP Server ...")
            Dim reply As IPStatus
            Try
                Dim ping As New Ping
                reply = ping.Send(FTP_Address, 2000).Status
                If reply <> IPStatus.Success Then reply = ping.Send(FTP_Address, 2000).Status
                If reply <> IPStatus.Success Then reply = ping.Send(FTP_Address, 2000).Status
            Catch ex As PingException
                ' A ping exception, such as an unresolvable host name, is treated the same as no
                ' reply.
                reply = IPStatus.DestinationNetworkUnreachable
            End Try
            If reply = IPStatus.Success Then
                Dim their_list As String() = FTP_functions.ftp_dir(home_path_server)
                ' Only Nothing counts as failure; an empty listing is still "Connected".
                If their_list Is Nothing Then
                    logged_in = False
                    error_found = True
                    update_status("FTP Server folder not found.")

                Else
                    update_status("Connected")
                    logged_in = True
                End If
            Else
                logged_in = False
                error_found = True
                update_status("FTP Address unreachable.")
            End If

        Else
            logged_in = False
            error_found = True
            update_status("You are not connected to the internet")
        End If
    End Sub
End Class
