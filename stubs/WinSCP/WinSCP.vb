' Stand-in for WinSCP's .NET assembly (WinSCPnet.dll), which NuGet does not serve here: only the
' members that the suite calls. FTP goes through FluentFTP (passive or active), SFTP through SSH.NET
' with the server's host key checked against SshHostKeyFingerprint. Failures are exceptions.
Imports System.IO
Imports FluentFTP
Imports Renci.SshNet

Namespace WinSCP
    Public Enum Protocol
        Sftp = 0
        Scp = 1
        Ftp = 2
    End Enum

    Public Enum FtpMode
        Passive = 0
        Active = 1
    End Enum

    Public Enum TransferMode
        Binary = 0
        Ascii = 1
        Automatic = 2
    End Enum

    <Flags>
    Public Enum EnumerationOptions
        None = 0
        AllDirectories = 1
        MatchDirectories = 2
    End Enum

    Public Class SessionOptions
        Public Property Protocol As Protocol
        Public Property FtpMode As FtpMode
        Public Property HostName As String
        Public Property PortNumber As Integer
        Public Property UserName As String
        Public Property Password As String
        ''' <summary>"ssh-ed25519 255 base64-of-SHA-256", as WinSCP shows it.</summary>
        Public Property SshHostKeyFingerprint As String
        Public Property TimeoutInMilliseconds As Integer = 15000
    End Class

    Public Class TransferOptions
        Public Property TransferMode As TransferMode
    End Class

    Public Class TransferOperationResult
        Friend ReadOnly Failures As New List(Of Exception)

        Public ReadOnly Property IsSuccess As Boolean
            Get
                Return Failures.Count = 0
            End Get
        End Property

        ''' <summary>Throws the first failure of the operation, if any.</summary>
        Public Sub Check()
            If Not IsSuccess Then Throw Failures(0)
        End Sub
    End Class

    Public Class RemoteFileInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property FullName As String
        Friend ReadOnly IsDirectory As Boolean

        Friend Sub New(name As String, fullName As String, isDirectory As Boolean)
            Me.Name = name
            Me.FullName = fullName
            Me.IsDirectory = isDirectory
        End Sub
    End Class

    Public Class RemoteDirectoryInfo
        Public ReadOnly Property Files As ObjectModel.ReadOnlyCollection(Of RemoteFileInfo)

        Friend Sub New(files As List(Of RemoteFileInfo))
            Me.Files = files.AsReadOnly()
        End Sub
    End Class

    Public NotInheritable Class Session
        Implements IDisposable

        Private ftp As FtpClient
        Private sftp As SftpClient

        Public Property ReconnectTimeInMilliseconds As Integer

        Public ReadOnly Property Opened As Boolean
            Get
                Return (ftp IsNot Nothing AndAlso ftp.IsConnected) OrElse (sftp IsNot Nothing AndAlso sftp.IsConnected)
            End Get
        End Property

        Public Sub Open(options As SessionOptions)
            If Opened Then Throw New InvalidOperationException("Session is already opened")
            Dim timeout = If(options.TimeoutInMilliseconds > 0, options.TimeoutInMilliseconds, 15000)
            If options.Protocol = Protocol.Ftp Then
                Dim client As New FtpClient(options.HostName, options.UserName, options.Password, If(options.PortNumber > 0, options.PortNumber, 21))
                client.Config.DataConnectionType = If(options.FtpMode = FtpMode.Active, FtpDataConnectionType.PORT, FtpDataConnectionType.PASV)
                client.Config.ConnectTimeout = timeout
                client.Config.ReadTimeout = timeout
                client.Config.DataConnectionConnectTimeout = timeout
                client.Config.DataConnectionReadTimeout = timeout
                client.Connect()
                ftp = client
            Else
                Dim client As New SftpClient(options.HostName, If(options.PortNumber > 0, options.PortNumber, 22), options.UserName, options.Password)
                client.ConnectionInfo.Timeout = TimeSpan.FromMilliseconds(timeout)
                AddHandler client.HostKeyReceived, Sub(sender, e) e.CanTrust = FingerprintMatches(options.SshHostKeyFingerprint, e.HostKeyName, e.FingerPrintSHA256)
                Try
                    client.Connect()
                Catch
                    client.Dispose()
                    Throw
                End Try
                sftp = client
            End If
        End Sub

        ''' <summary>The key type is compared loosely (SSH.NET names rsa keys rsa-sha2-*), the SHA-256 exactly.</summary>
        Private Shared Function FingerprintMatches(expected As String, keyName As String, sha256 As String) As Boolean
            If String.IsNullOrEmpty(expected) Then Return False
            Dim parts = expected.Trim.Split(" "c)
            Dim hash = parts(parts.Length - 1)
            If hash.StartsWith("SHA256:") Then hash = hash.Substring(7)
            Return KeyFamily(parts(0)) = KeyFamily(keyName) AndAlso hash.TrimEnd("="c) = sha256.TrimEnd("="c)
        End Function

        Private Shared Function KeyFamily(name As String) As String
            For Each family In {"ed25519", "ed448", "ecdsa", "rsa", "dss"}
                If name.Contains(family) Then Return family
            Next
            Return name
        End Function

        Private Sub RequireOpened()
            If Not Opened Then Throw New InvalidOperationException("Session is not opened")
        End Sub

        Public Sub Close()
            If ftp IsNot Nothing Then ftp.Dispose()
            If sftp IsNot Nothing Then sftp.Dispose()
            ftp = Nothing
            sftp = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>True for a file or a folder.</summary>
        Public Function FileExists(path As String) As Boolean
            RequireOpened()
            If ftp IsNot Nothing Then Return ftp.DirectoryExists(path) OrElse ftp.FileExists(path)
            Return sftp.Exists(path)
        End Function

        Private Function List(path As String) As List(Of RemoteFileInfo)
            RequireOpened()
            Dim folder = path.TrimEnd("/"c) & "/"
            Dim result As New List(Of RemoteFileInfo)
            If ftp IsNot Nothing Then
                If Not ftp.DirectoryExists(path) Then Throw New IOException("Error listing directory '" & path & "'. No such file or directory.")
                For Each item In ftp.GetListing(path)
                    result.Add(New RemoteFileInfo(item.Name, folder & item.Name, item.Type = FtpObjectType.Directory))
                Next
            Else
                For Each item In sftp.ListDirectory(path)
                    If item.Name <> "." AndAlso item.Name <> ".." Then result.Add(New RemoteFileInfo(item.Name, folder & item.Name, item.IsDirectory))
                Next
            End If
            Return result
        End Function

        ''' <summary>The folder's files and folders, after the parent folder entry "..", as WinSCP lists them.</summary>
        Public Function ListDirectory(path As String) As RemoteDirectoryInfo
            Dim files = List(path)
            files.Insert(0, New RemoteFileInfo("..", path.TrimEnd("/"c) & "/..", True))
            Return New RemoteDirectoryInfo(files)
        End Function

        ''' <summary>The files of path whose names match mask (* and ?), and its folders too with MatchDirectories.</summary>
        Public Function EnumerateRemoteFiles(path As String, mask As String, options As EnumerationOptions) As IEnumerable(Of RemoteFileInfo)
            Return List(path).Where(Function(f) (Not f.IsDirectory OrElse options.HasFlag(EnumerationOptions.MatchDirectories)) AndAlso
                                        f.Name Like mask).ToList()
        End Function

        ''' <summary>Uploads localPath to remotePath (a folder when it ends with "/").</summary>
        Public Function PutFiles(localPath As String, remotePath As String, remove As Boolean, options As TransferOptions) As TransferOperationResult
            RequireOpened()
            Dim result As New TransferOperationResult
            Try
                If remotePath.EndsWith("/") Then remotePath &= localPath.Substring(localPath.LastIndexOfAny({"\"c, "/"c}) + 1)
                Using stream = File.OpenRead(localPath)
                    If ftp IsNot Nothing Then
                        If ftp.UploadStream(stream, remotePath, FtpRemoteExists.Overwrite) <> FtpStatus.Success Then Throw New IOException("Upload of '" & localPath & "' failed")
                    Else
                        sftp.UploadFile(stream, remotePath, True)
                    End If
                End Using
                If remove Then File.Delete(localPath)
            Catch ex As Exception
                result.Failures.Add(ex)
            End Try
            Return result
        End Function

        ''' <summary>Downloads remotePath to localPath (a folder when it ends with "\").</summary>
        Public Function GetFiles(remotePath As String, localPath As String, remove As Boolean, options As TransferOptions) As TransferOperationResult
            RequireOpened()
            Dim result As New TransferOperationResult
            Try
                If localPath.EndsWith("\") Then localPath &= remotePath.Substring(remotePath.LastIndexOf("/"c) + 1)
                If Not FileExists(remotePath) Then Throw New IOException("Can't get attributes of file '" & remotePath & "'. No such file or directory.")
                Using stream = File.Create(localPath)
                    If ftp IsNot Nothing Then
                        If Not ftp.DownloadStream(stream, remotePath) Then Throw New IOException("Download of '" & remotePath & "' failed")
                    Else
                        sftp.DownloadFile(remotePath, stream)
                    End If
                End Using
                If remove Then RemoveFiles(remotePath)
            Catch ex As Exception
                result.Failures.Add(ex)
            End Try
            Return result
        End Function

        Public Sub CreateDirectory(path As String)
            RequireOpened()
            If ftp IsNot Nothing Then
                If Not ftp.CreateDirectory(path) Then Throw New IOException("Can't create directory '" & path & "'")
            Else
                sftp.CreateDirectory(path)
            End If
        End Sub

        ''' <summary>Removes a file, or a folder with all it holds.</summary>
        Public Sub RemoveFiles(path As String)
            RequireOpened()
            If ftp IsNot Nothing Then
                If ftp.DirectoryExists(path) Then ftp.DeleteDirectory(path) Else ftp.DeleteFile(path)
            ElseIf sftp.Get(path).IsDirectory Then
                For Each item In List(path)
                    RemoveFiles(item.FullName)
                Next
                sftp.DeleteDirectory(path)
            Else
                sftp.DeleteFile(path)
            End If
        End Sub
    End Class
End Namespace
