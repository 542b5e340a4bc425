Imports WinSCP


Module FTP_functions
    Private _session As Session
    Private _so As SessionOptions


    Public Sub disconnect()
        If Not (_session Is Nothing) Then
            If _session.Opened = True Then
                _session.Close()
                _session.Dispose()
                _session = Nothing
            End If
        End If
    End Sub

    Private Sub connect()
        Dim so = setupSessionOptions()
        If _so Is Nothing Then
            _so = so
        End If

        If so.HostName <> _so.HostName Or
            so.Password <> _so.Password Or
            so.PortNumber <> _so.PortNumber Or
            so.FtpMode <> _so.FtpMode Or
            so.SshHostKeyFingerprint <> _so.SshHostKeyFingerprint Or
            so.Protocol <> _so.Protocol Then
            disconnect()
        End If
        _so = so


        If _session Is Nothing Then
            _session = New Session
            _session.ReconnectTimeInMilliseconds = 5000
        End If

        If _session.Opened Then Return

        'open session
        _session.Open(so)

    End Sub


    Public Function ftp_File_Exists(ByRef path_name As String, ByRef file_name As String) As Boolean
        '
        'is file on FTP server
        '
        Main.StatusLabel.Text = "Checking server..."
        ftp_File_Exists = _session.FileExists(path_name & "/" & file_name)
        Main.StatusLabel.Text = "Ready"
    End Function

    Public Function ftp_File_Exists(ByRef file_name As String) As Boolean
        '
        'is file on FTP server
        '
        Main.StatusLabel.Text = "Checking server..."
        ftp_File_Exists = _session.FileExists(file_name)
        Main.StatusLabel.Text = "Ready"
    End Function

    Public Function ftp_Folder_Exists(ByRef folder_path As String, ByRef sub_folder_name As String) As Boolean
        '
        'does folder exist in parent folder on FTP server
        '
        Return ftp_File_Exists(folder_path, sub_folder_name)

    End Function
    Public Function ftp_Folder_Exists(ByRef folder_path As String) As Boolean
        '
        'does folder exist on FTP server
        '
        Return ftp_File_Exists(folder_path)

    End Function

    Public Function ftp_dir(folder As String) As String()
        Main.StatusLabel.Text = "Checking server..."
        Dim sl As New List(Of String)
        connect()

        Dim dirinfo As RemoteDirectoryInfo
        Dim fileinfo As RemoteFileInfo

        If ftp_Folder_Exists(folder) Then

            ' Read the folder first
            dirinfo = _session.ListDirectory(folder)

            'enumerate folders and files
            For Each fileinfo In dirinfo.Files()
                sl.Add(fileinfo.Name)
            Next
            Main.StatusLabel.Text = "Ready"

        End If
        Return sl.ToArray()
    End Function

    Public Function ftp_dir(folder As String, mask As String) As String()
        Dim sl As New List(Of String)
        '
        'get list of filenames
        '
        Main.StatusLabel.Text = "Checking server..."
        connect()

        'enumerate files
        For Each fileinfo In _session.EnumerateRemoteFiles(folder, mask, EnumerationOptions.MatchDirectories)
            sl.Add(fileinfo.Name)
        Next

        Main.StatusLabel.Text = "Ready"
        'done
        Return sl.ToArray()

    End Function

    Public Function ftp_dir_detail(folder As String) As RemoteFileInfo()

        Main.StatusLabel.Text = "Retrieving data..."
        Dim fil As New List(Of RemoteFileInfo)
        '
        connect()

        '
        ' Read the folder first
        Dim dirinfo As RemoteDirectoryInfo = _session.ListDirectory(folder)
        Dim fileinfo As RemoteFileInfo

        'enumerate folders and files
        For Each fileinfo In dirinfo.Files()
            fil.Add(fileinfo)
        Next

        Main.StatusLabel.Text = "Ready"
        'done
        Return fil.ToArray()

    End Function

    Public Function ftp_sendfile(server_filename As String, local_filename As String) As Boolean
        '
        'send a file
        '
        Main.StatusLabel.Text = "Sending data..."


        connect()

        Dim transferOptions = New TransferOptions
        transferOptions.TransferMode = TransferMode.Binary
        Dim uploaded As TransferOperationResult
        uploaded = _session.PutFiles(local_filename, server_filename, False, transferOptions)
        uploaded.Check()


        Main.StatusLabel.Text = "Ready"
        Return True

    End Function
    Public Function ftp_getfile(server_filename As String, local_filename As String) As Boolean
        '
        'get a file , trap errors
        '
        Main.StatusLabel.Text = "Retrieving data..."
        connect()
        Dim transferOptions = New TransferOptions
        transferOptions.TransferMode = TransferMode.Binary
        Try
            Dim downloaded As TransferOperationResult
            downloaded = _session.GetFiles(server_filename, local_filename, False, transferOptions)
            downloaded.Check()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            MessageBox.Show("Error receiving file - you should try this again.")
            Main.StatusLabel.Text = "Ready"
            Return False
        End Try

        Main.StatusLabel.Text = "Ready"
        Return True

    End Function

    Public Function ftp_createfolder(ByVal folder As String) As Boolean

        Main.StatusLabel.Text = "Sending data..."
        connect()
        _session.CreateDirectory(folder)
        Main.StatusLabel.Text = "Ready"
    End Function

    Public Function ftp_deletefolder(ByVal foldername As String) As Boolean

        Main.StatusLabel.Text = "Deleting data..."
        connect()
        _session.RemoveFiles(foldername)
        Main.StatusLabel.Text = "Ready"
        Return True
    End Function


    Private Function setupSessionOptions() As SessionOptions

        Dim so As New SessionOptions()


        With so
            If FTP_FingerPrint = "" Then
                .Protocol = Protocol.Ftp
                If FTP_PassiveMode Then
                    .FtpMode = FtpMode.Passive
                Else
                    .FtpMode = FtpMode.Active
                End If
            Else
                .Protocol = Protocol.Sftp
                .SshHostKeyFingerprint = FTP_FingerPrint
            End If
            .HostName = FTP_Address
            .UserName = FTP_Username
            .PortNumber = FTP_Port
            .Password = FTP_Password
            .TimeoutInMilliseconds = 10000

        End With
        Return so
    End Function


    Public Function testSettings(pServerName As String,
                                 pAddress As String,
                                 pPort As String,
                                 pUsername As String,
                                 pPassword As String,
                                 pFingerprint As String,
                                 pStartFolder As String,
                                 pPassive As Boolean)

        Dim so As New SessionOptions()


        If pServerName = "Welvenex Hosted" Then
            pAddress = "sftp.hosted.example"
            pPort = 22
            pUsername = "hosted_user"
            pPassword = "<PASSWORD>"
            pFingerprint = "<SSH_HOST_KEY_FINGERPRINT>"
        End If


        If Not IsNumeric(pPort) Then
            MsgBox("Port must be a positive number")
            Return False
        End If

        With so
            If pFingerprint = "" Then
                .Protocol = Protocol.Ftp
                If pPassive Then
                    .FtpMode = FtpMode.Passive
                Else
                    .FtpMode = FtpMode.Active
                End If
            Else
                .Protocol = Protocol.Sftp
                .SshHostKeyFingerprint = pFingerprint
            End If
            .HostName = pAddress
            .UserName = pUsername
            .PortNumber = pPort
            .Password = pPassword
            .TimeoutInMilliseconds = 10000

        End With

        Dim sess As New Session

        'test OK

        Try
            sess.Open(so)
        Catch ex As Exception
            MsgBox("Address, Port, Username or Password is incorrect")
            Return False
        End Try

        Try
            Dim dirinfo As RemoteDirectoryInfo = sess.ListDirectory(pStartFolder)
        Catch ex As Exception
            MsgBox("Start folder is incorrect")
            Return False

        End Try

        Return True

    End Function


End Module
