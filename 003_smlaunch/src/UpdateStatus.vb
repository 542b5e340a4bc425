Module UpdateStatus
    ''' <summary>
    ''' The code that ftp_authorise left in ftp_status.txt (0 when there is none).
    ''' </summary>
    Private Function readFTPStatus() As Integer
        Try
            If My.Computer.FileSystem.FileExists(ftp_status_file) Then
                Return CInt(Val(System.IO.File.ReadAllText(ftp_status_file).Trim))
            End If
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ' 6: ftp_authorise found a newer release on the server
    Public Function isDownloadAvailable() As Boolean
        Return readFTPStatus() = 6
    End Function

    ' 7: ftp_authorise downloaded the release into sm_update
    Public Function isDownloadComplete() As Boolean
        Return readFTPStatus() = 7
    End Function

    Public Sub deleteFTPStatusFile()
        If My.Computer.FileSystem.FileExists(ftp_status_file) Then
            My.Computer.FileSystem.DeleteFile(ftp_status_file)
        End If
    End Sub
End Module
