Imports WinSCP
Imports System.IO
''' <summary>
''' Moves files over the shared WinSCP session in Publics.ftp_session and uses it to find and fetch
''' program releases. Releases live under /Auto_Install/&lt;BitVersion&gt;/&lt;MajorVersion&gt;,
''' with one subdirectory per build name. CheckStockManagerVersion compares those build names with
''' Publics.MinorVersion, and DownloadPrograms copies one build's files into C:\Stocks8\sm_update
''' through ftp_getfile. The session must already be open, since none of these functions opens or
''' closes it. Exceptions are caught inside each function and come back as a False or unchanged
''' result.
''' </summary>
Module FTP_functions
    Public Function ftp_sendfile(ByVal server_filename As String, ByVal local_filename As String) As Boolean

        Dim transfer_options As New TransferOptions
        ' Binary mode copies bytes unchanged, so program files get no line-ending conversion.
        transfer_options.TransferMode = TransferMode.Binary

        Try
            Dim transferResult As TransferOperationResult
            ' The False argument is WinSCP's remove flag, so the local file is kept after upload.
            transferResult = Publics.ftp_session.PutFiles(local_filename, server_filename, False, transfer_options)
            ' Check throws if any transfer failed, which sends control to the Catch and returns
            ' False.
            transferResult.Check()
            Return transferResult.IsSuccess
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ftp_getfile(ByVal server_filename As String, ByVal local_filename As String) As Boolean
        Dim transfer_options As New TransferOptions
        transfer_options.TransferMode = TransferMode.Binary

        Try
            Dim transferResult As TransferOperationResult
            ' The False remove flag leaves the server copy in place after download.
            transferResult = Publics.ftp_session.GetFiles(server_filename, local_filename, False, transfer_options)
            transferResult.Check()
            Return transferResult.IsSuccess
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function CheckStockManagerVersion() As Boolean
        Dim DirInfo As RemoteDirectoryInfo
        Dim mm_bldstr As String
        Dim new_release_available As Boolean = False
        Try
            DirInfo = ftp_session.ListDirectory("/Auto_Install/" & Publics.BitVersion & "/" & Publics.MajorVersion)

            If DirInfo.Files.Count > 0 Then
                For i As Integer = 0 To DirInfo.Files.Count - 1
                    mm_bldstr = DirInfo.Files.Item(i).Name
                    ' This is a string comparison, not a numeric one, so a build named "10" counts
                    ' as older than "9".
                    If mm_bldstr > Publics.MinorVersion Then
                        new_release_available = True
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        ' An exception partway through the listing returns whatever the flag held at that point.
        Return new_release_available
    End Function
    Public Function DownloadPrograms() As Boolean
        Dim download_ok As Boolean = False
        Dim DirInfo As RemoteDirectoryInfo
        Dim dummy_string As String
        Dim mm_bldstr As String = ""
        Dim files_found As Short
        ' The local staging folder, which is rebuilt from scratch on every download.
        Const dirname As String = "C:\Stocks8\sm_update"
        Dim mm_dirname As String
        Try
            files_found = 0
            DirInfo = ftp_session.ListDirectory("/Auto_Install/" & Publics.BitVersion & "/" & Publics.MajorVersion)

            If DirInfo.Files.Count > 0 Then
                For i As Integer = 0 To DirInfo.Files.Count - 1
                    mm_dirname = DirInfo.Files.Item(i).Name.Trim
                    ' Entries whose names start with a dot (such as "." and "..") are not counted
                    ' as releases.
                    If Not mm_dirname.StartsWith(".") Then
                        files_found += CShort(1)
                    End If

                    ' This uses >= rather than the > in CheckStockManagerVersion, so the current
                    ' build also qualifies for download.
                    If mm_dirname >= Publics.MinorVersion.Trim And Not mm_dirname.StartsWith(".") Then
                        mm_bldstr = mm_dirname
                    End If
                Next
                ' files_found counts every non-dot entry, old builds included, so exactly one
                ' release may sit on the server. For example, entries ".", "..", "5" proceed,
                ' while "4", "5" stop here.
                If files_found > 1 Then
                    Main.update_status("There are multiple releases on the server")
                    Return False
                End If
            End If

            If mm_bldstr = "" Then
                Main.update_status("Couldn't find an update to install")
                Return False
            End If
            ' Deleting the folder first stops files left from an earlier download from passing the
            ' existence check below.
            If Directory.Exists(dirname) Then Directory.Delete(dirname, True)
            Directory.CreateDirectory(dirname)
            DirInfo = ftp_session.ListDirectory("/Auto_Install/" & Publics.BitVersion & "/" & Publics.MajorVersion & "/" & mm_bldstr)
            If DirInfo.Files.Count > 0 Then
                For i As Integer = 0 To DirInfo.Files.Count - 1
                    dummy_string = DirInfo.Files.Item(i).Name.Trim
                    If Not dummy_string.StartsWith(".") Then
                        Main.update_status("Fetching " & dummy_string)

                        ' The result of ftp_getfile is ignored here; success is judged afterwards
                        ' by which files exist locally.
                        ftp_getfile(DirInfo.Files.Item(i).FullName, dirname & "\" & dummy_string)
                    End If
                Next
                ' Set as soon as the build listing has files; the loop below clears it if any name
                ' in programs is missing.
                download_ok = True
            End If
            Main.update_status("")
            For i As Integer = 0 To programs.Length - 1
                If Not My.Computer.FileSystem.FileExists(dirname & "\" & programs(i)) Then
                    Main.update_status("Failed to download " & programs(i))
                    download_ok = False
                End If
            Next
        Catch ex As Exception

        End Try
        ' This also runs after a swallowed exception, with download_ok holding whatever it had
        ' reached.
        If Not download_ok Then
            Main.update_status("There was a problem downloading the update.")
        End If
        Return download_ok
    End Function
End Module
