Imports System.IO

''' <summary>The local FTP and SFTP test servers that tests/servers starts (one folder tree, user ftptest).</summary>
Public Module Server
    Public ReadOnly Root As String = Environment.GetEnvironmentVariable("SUITE_FTP_ROOT")
    Public ReadOnly User As String = Environment.GetEnvironmentVariable("SUITE_FTP_USER")
    Public ReadOnly Password As String = Environment.GetEnvironmentVariable("SUITE_FTP_PASSWORD")
    Public ReadOnly FtpPort As String = Environment.GetEnvironmentVariable("SUITE_FTP_PORT")
    Public ReadOnly SftpPort As String = Environment.GetEnvironmentVariable("SUITE_SFTP_PORT")
    Public ReadOnly Fingerprint As String = Environment.GetEnvironmentVariable("SUITE_SFTP_FINGERPRINT")

    ''' <summary>The server-side path of a remote path.</summary>
    Public Function Local(remote As String) As String
        Return Root & remote
    End Function

    ''' <summary>Writes a file on the server (its folders made), owned by the test user.</summary>
    Public Sub Put(remote As String, Optional text As String = "x")
        Directory.CreateDirectory(Path.GetDirectoryName(Local(remote)))
        File.WriteAllText(Local(remote), text)
        GiveToUser()
    End Sub

    Public Sub MakeFolder(remote As String)
        Directory.CreateDirectory(Local(remote))
        GiveToUser()
    End Sub

    ''' <summary>Empties the server's folder tree.</summary>
    Public Sub Clear()
        For Each d In Directory.GetDirectories(Root)
            Directory.Delete(d, True)
        Next
        For Each f In Directory.GetFiles(Root)
            File.Delete(f)
        Next
    End Sub

    Private Sub GiveToUser()
        For Each d In Directory.GetFileSystemEntries(Root)
            Process.Start("chown", "-R " & User & ": """ & d & """").WaitForExit()
        Next
    End Sub
End Module
