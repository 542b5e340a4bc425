' Keeps a list of FTP server settings in a comma-delimited text file and runs FTP listing, upload,
' download, delete and folder operations against the server marked as default. get_server_details
' reads the file through the Jet text driver, first writing a one-row default file if it is
' missing or empty. get_default_settings copies the default row into the shared FTP_Address,
' FTP_Port, FTP_Username, FTP_Password and FTP_StartFolder values, and save_ftp_settings writes a
' table back out in the same row layout. Every FTP routine builds its URL from those shared
' values, so they must be set before any transfer is attempted. Most failures are caught and
' reported through Main.update_status and the audit trail rather than thrown, and a flagErrors
' argument lets callers silence the expected ones.
Imports System.IO
Imports System.Net

Module FTP_settings
    ''' <summary>
    ''' Used as the Jet table name in get_server_details, where the data source is the C:\Stocks8
    ''' folder and each text file in it acts as a table.
    ''' </summary>
    Dim settings_file_name As String = "ftp_server_settings.txt"

    ''' <summary>
    ''' Copies the row whose seventh column is "1" into the shared FTP values. If several rows are
    ''' flagged, each overwrites the last, so with flags 0,1,1 the third row's values are the ones
    ''' kept.
    ''' </summary>
    Public Sub get_default_settings()
        Dim dt As DataTable = get_server_details()

        If dt.Rows.Count > 0 Then

            For Each row As DataRow In dt.Rows
                ' Make sure settings are not null
                If IsDBNull(row("F1")) Then
                    ' DBNull cells become empty strings so that the ToString comparison and the
                    ' assignments below get text.
                    row("F1") = ""
                End If
                If IsDBNull(row("F2")) Then
                    row("F2") = ""
                End If
                ' The third and seventh columns are only blanked when Jet typed them as strings,
                ' since an empty string cannot be stored in a numeric column.
                If IsDBNull(row("F3")) AndAlso dt.Columns("F3").DataType Is GetType(String) Then
                    row("F3") = ""
                End If
                If IsDBNull(row("F4")) Then
                    row("F4") = ""
                End If
                If IsDBNull(row("F5")) Then
                    row("F5") = ""
                End If
                If IsDBNull(row("F6")) Then
                    row("F6") = ""
                End If
                If IsDBNull(row("F7")) AndAlso dt.Columns("F7").DataType Is GetType(String) Then
                    row("F7") = ""
                End If


                ' Comparing as text works whether Jet read the flag as a number or as a string.
                If row("F7").ToString() = "1" Then
                    FTP_Address = row("F2")
                    FTP_Port = row("F3").ToString()
                    FTP_Username = row("F4")
                    FTP_Password = row("F5")
                    FTP_StartFolder = row("F6")
                End If
            Next
        Else
            ' Reached when the file could not be read, since get_server_details writes a default
            ' row whenever the file is missing or empty.
            Main.update_status("Could not load default settings")
        End If

    End Sub

    ''' <summary>
    ''' Returns every settings row as a DataTable. Because the connection string uses HDR=No, Jet
    ''' names the columns F1 to F7 in file order, which is what the other routines index by.
    ''' </summary>
    Public Function get_server_details() As DataTable
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\Stocks8;Extended Properties=""text;HDR=No;FMT=Delimited"";"
        Dim dt As New DataTable

        On Error GoTo Whoa

        ' A missing or zero-length file is replaced by a single default row on port 21 flagged 1,
        ' so a first run always has one server to load.
        If files.file_exists("C:\Stocks8\" & settings_file_name) = False OrElse My.Computer.FileSystem.GetFileInfo("C:\Stocks8\" & settings_file_name).Length = 0 Then

            Dim outFile1 As StreamWriter
            ' Opened in append mode, which is harmless here because the file is either absent or
            ' empty.
            outFile1 = My.Computer.FileSystem.OpenTextFileWriter("C:\Stocks8\" & settings_file_name, True, System.Text.Encoding.ASCII)
            ' Strings are quoted while the port and the default flag are left bare, the same
            ' layout save_ftp_settings writes.
            outFile1.WriteLine("""localhost"",""127.0.0.1"",21,""FTP1"",""FTP1"",""/handheld"",1")
            outFile1.Close()

        End If

        ' Using block will ensure that adapter is disposed when complete.
        Using dataAdapter As New System.Data.OleDb.OleDbDataAdapter("select * from [" & settings_file_name & "]", connectionString)

            'Load DataTable with data returned from the query
            dataAdapter.Fill(dt)
        End Using

' Both error branches resume here, so the caller receives whatever rows were filled, or an empty
' table.
Finish:
        Return dt

Whoa:
        ' Error number 5 is reported as no servers being set up; any other error shows its own
        ' description.
        If Err.Number = 5 Then
            MsgBox("No servers have been set up")
            Resume Finish
        Else
            MsgBox(Err.Description)
            Resume Finish
        End If
    End Function

    ''' <summary>
    ''' Writes one line per row of dt, in the same quoted layout get_server_details reads, marking
    ''' only the row at index defaultidx with 1. For three rows and defaultidx 2 the flags written
    ''' are 0, 0, 1; an index outside the rows leaves every row 0.
    ''' </summary>
    Public Function save_ftp_settings(ByRef dt As DataTable, ByVal defaultidx As Integer) As Int16
        ' this routine saves the ftp settings to a file

        Dim settingsstring As String

        On Error GoTo Whoa
        ' First Delete the file as we will write it anew
        System.IO.File.Delete(ftpsettingsfile)
        Dim outFile1 As StreamWriter
        ' Because the file was just deleted, append mode starts from an empty file.
        outFile1 = My.Computer.FileSystem.OpenTextFileWriter(Publics.ftpsettingsfile, True, System.Text.Encoding.ASCII)


        Dim dr1 As DataRow

        For i As Integer = 0 To dt.Rows.Count - 1
            dr1 = dt.Rows(i)
            ' F3, the port, is written unquoted so that Jet can read it back as a number.
            settingsstring = """" & dr1("F1") & """,""" & dr1("F2") & """," & dr1("F3") & ",""" & dr1("F4") & """,""" & dr1("F5") & """,""" & dr1("F6") & ""","
            If i = defaultidx Then
                settingsstring = settingsstring & 1
            Else
                settingsstring = settingsstring & 0
            End If
            outFile1.WriteLine(settingsstring)
        Next

Finish:
        outFile1.Close()

        Exit Function

Whoa:
        MsgBox(Err.Description)
        Resume Finish
        Resume Next
    End Function


    ''' <summary>
    ''' Lists names in the folder on the current server, one entry per response line. Returns
    ''' Nothing only when flagErrors is set and the request fails for a reason other than a missing
    ''' or empty folder. With flagErrors off, any WebException gives back whatever was read, usually
    ''' an empty array.
    ''' </summary>
    Public Function ftp_dir(ByVal folder As String, ByVal flagErrors As Boolean) As String()
        Dim errorFlag As Boolean
        Dim retStr As String
        Dim retList As String()
        Dim ResultStr As String
        Dim ResultList As New List(Of String)()

        Dim server As String = "FTP://" & FTP_Address & ":" & FTP_Port & folder

        Dim request As FtpWebRequest = DirectCast(FtpWebRequest.Create(server), FtpWebRequest)

        'Set the method of request to Nlist
        request.Method = WebRequestMethods.Ftp.ListDirectory
        request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)

        Try
            ' assume all goes well and set flag
            errorFlag = False

            Dim response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
            Dim responseStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(responseStream)

            ResultStr = reader.ReadLine()
            While ResultStr IsNot Nothing
                ResultList.Add(ResultStr)
                ResultStr = reader.ReadLine()
            End While
            reader.Close()
            response.Close()

            ' Assign to array to return
            retList = ResultList.ToArray()
        Catch ex As WebException
            If flagErrors Then
                ' ex.Response is Nothing when no FTP reply arrived, such as when the host could
                ' not be reached, which the next checks treat as an address or port problem.
                Dim response As FtpWebResponse = DirectCast(ex.Response, FtpWebResponse)
                If response IsNot Nothing AndAlso response.StatusCode = FtpStatusCode.NotLoggedIn Then
                    Main.update_status("Incorrect username or password")
                    AuditTrail.add_to_audit_trail("Login to " & FTP_Address & " incorrect username or password")
                End If
                If response Is Nothing OrElse response.StatusCode = FtpStatusCode.Undefined Then
                    Main.update_status("The server address or port number is incorrect, or you may not have internet access.")
                    AuditTrail.add_to_audit_trail("Login to " & FTP_Address & " failed")
                End If

                ' custom error routine
                errorFlag = True
                retStr = ex.Message
                ' The server's "file unavailable" reply is taken to mean the folder is missing or
                ' empty, so an empty array is returned instead of Nothing.
                If response IsNot Nothing AndAlso response.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                    ' Just means folder does not exist or is empty
                    errorFlag = False
                End If
            End If
        End Try

        If errorFlag Then
            retList = Nothing
        Else
            ' Success :)
            retList = ResultList.ToArray()
        End If

        'Return the output list
        Return retList
    End Function

    ''' <summary>
    ''' Deletes one remote file, given as a path starting with "/". Returns True only if the server
    ''' replied without an exception; any failure is swallowed and reported only when flagErrors is
    ''' set.
    ''' </summary>
    Public Function ftp_deletefile(ByVal filename As String, ByVal flagErrors As Boolean) As Boolean
        Dim server As String
        Dim response As FtpWebResponse = Nothing
        Dim strStatus, strCode As String
        Dim request As FtpWebRequest = Nothing
        Dim retFlag As Boolean = False

        server = "FTP://" & FTP_Address & ":" & FTP_Port & filename
        Try
            ' build up Request
            request = DirectCast(FtpWebRequest.Create(server), FtpWebRequest)
            request.Method = WebRequestMethods.Ftp.DeleteFile
            request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)

            ' get response
            response = DirectCast(request.GetResponse(), FtpWebResponse)
            strStatus = response.StatusDescription
            strCode = Convert.ToString(response.StatusCode)

            ' close
            response.Close()
            retFlag = True

        Catch whoa As Exception
            If flagErrors Then
                Dim errMsg As String

                ' something went wrong. Copy error and inform user.
                errMsg = Convert.ToString(whoa)

                Main.update_status("Failed to delete file " & filename)
                AuditTrail.add_to_audit_trail("Failed to delete file " & filename)
            End If

        End Try

        ' return success
        ftp_deletefile = retFlag

    End Function

    ''' <summary>
    ''' Uploads local_filename to server_filename and returns True on success. The file is read
    ''' whole into memory, so its size sets ContentLength. Failures to read the local file and
    ''' failures of the transfer both end in the same "Failed to send" report, which is always shown
    ''' since there is no flagErrors.
    ''' </summary>
    Public Function ftp_sendfile(ByVal server_filename As String, ByVal local_filename As String) As Boolean
        Dim server As String
        Dim response As FtpWebResponse = Nothing
        Dim request As FtpWebRequest = Nothing
        Dim retFlag As Boolean = False

        server = "FTP://" & FTP_Address & ":" & FTP_Port & server_filename
        Try
            ' build up Request
            request = DirectCast(FtpWebRequest.Create(server), FtpWebRequest)
            request.Method = WebRequestMethods.Ftp.UploadFile
            request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)

            ' read file into a stream
            Dim fileContents As Byte() = File.ReadAllBytes(local_filename)
            ' ContentLength is the file size in bytes.
            request.ContentLength = fileContents.Length

            ' Stream stuff to the ftp
            Using requestStream As Stream = request.GetRequestStream()
                requestStream.Write(fileContents, 0, fileContents.Length)
                requestStream.Close()
            End Using

            ' get response
            response = DirectCast(request.GetResponse(), FtpWebResponse)
            response.Close()

            retFlag = True
        Catch whoa As Exception
            Dim errMsg As String

            ' something went wrong. Copy error and inform user.
            errMsg = Convert.ToString(whoa)

            Main.update_status("Failed to send file " & server_filename)
            AuditTrail.add_to_audit_trail("Failed to send file " & server_filename)

        End Try

        ' return success
        ftp_sendfile = retFlag

    End Function

    ''' <summary>
    ''' Downloads server_filename into local_filename using WebClient with the same credentials,
    ''' returning True on success and always reporting failures.
    ''' </summary>
    Public Function ftp_getfile(ByVal server_filename As String, ByVal local_filename As String) As Boolean
        Dim server As String
        Dim response As FtpWebResponse = Nothing
        Dim request As FtpWebRequest = Nothing
        Dim retFlag As Boolean = False

        server = "FTP://" & FTP_Address & ":" & FTP_Port & server_filename

        ' build up client in some humungous sack class which works
        Dim wClient As New WebClient

        Try
            ' Set our get client
            wClient.Credentials = New NetworkCredential(FTP_Username, FTP_Password)
            wClient.DownloadFile(server, local_filename)

            retFlag = True
        Catch whoa As Exception
            Dim errMsg As String

            ' something went wrong. Copy error and inform user.
            errMsg = Convert.ToString(whoa)

            Main.update_status("Failed to get file " & server_filename)
            AuditTrail.add_to_audit_trail("Failed to get file " & server_filename)

        End Try

        ' return success
        ftp_getfile = retFlag
    End Function

    ''' <summary>
    ''' Creates one remote folder and returns True if the server accepted it. Callers that only need
    ''' the folder to exist can pass flagErrors False so that a refusal stays silent.
    ''' </summary>
    Public Function ftp_createfolder(ByVal folder As String, ByVal flagErrors As Boolean) As Boolean
        Dim server As String
        Dim response As FtpWebResponse = Nothing
        Dim strStatus, strCode As String
        Dim request As FtpWebRequest = Nothing
        Dim retFlag As Boolean = False

        server = "FTP://" & FTP_Address & ":" & FTP_Port & folder

        Try
            ' build up Request
            request = DirectCast(FtpWebRequest.Create(server), FtpWebRequest)
            request.Method = WebRequestMethods.Ftp.MakeDirectory
            request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)

            ' get response
            response = DirectCast(request.GetResponse(), FtpWebResponse)
            strStatus = response.StatusDescription
            strCode = Convert.ToString(response.StatusCode)

            ' close
            response.Close()
            retFlag = True
        Catch whoa As Exception
            If flagErrors Then
                Dim errMsg As String

                ' something went wrong. Copy error and inform user.
                errMsg = Convert.ToString(whoa)

                Main.update_status("Failed to create folder " & folder)
                AuditTrail.add_to_audit_trail("Failed to create folder " & folder)
            End If
        End Try

        ' return success
        ftp_createfolder = retFlag
    End Function

    ''' <summary>
    ''' Removes a remote folder and its contents by recursion. Each listed entry is tried both as a
    ''' file and as a folder, with errors silenced, so whichever call does not match the entry's
    ''' type simply fails. Returns False without trying the removal when the listing comes back
    ''' Nothing, which only happens at the top level when flagErrors is True.
    ''' </summary>
    Public Function ftp_deletefolder(ByVal foldername As String, ByVal flagErrors As Boolean) As Boolean
        ' because the delete folder function can't delete a folder with files in it, we need to delete all the 
        ' file first and then finally delete the folder itself
        ' Step #1  - delete the files
        Dim server As String
        Dim response As FtpWebResponse = Nothing
        Dim strStatus, strCode As String
        Dim request As FtpWebRequest = Nothing
        Dim FTPFileList As String()
        Dim retFlag As Boolean = False

        ' Nested calls pass flagErrors False, and then ftp_dir never returns Nothing, so nested
        ' folders always reach the removal step.
        FTPFileList = ftp_dir(foldername, flagErrors)
        Dim FTPFileName As String
        If FTPFileList Is Nothing Then
            ' no files on the ftp
            Exit Function
        End If

        For Each FTPFileName In FTPFileList
            ' Skipping "." and ".." keeps the recursion from walking back into the same or the
            ' parent folder.
            If (FTPFileName = "." Or FTPFileName = ".." Or FTPFileName = "") = False Then
                ftp_deletefile(foldername & "/" & FTPFileName, False)
                ftp_deletefolder(foldername & "/" & FTPFileName, False)

            End If
        Next FTPFileName


        ' Step #2 - delete the folder
        retFlag = False
        server = "FTP://" & FTP_Address & ":" & FTP_Port & foldername
        Try
            ' build up Request
            request = DirectCast(FtpWebRequest.Create(server), FtpWebRequest)
            ' RemoveDirectory only succeeds once the folder is empty, which is why the entries are
            ' removed first.
            request.Method = WebRequestMethods.Ftp.RemoveDirectory
            request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)

            ' get response
            response = DirectCast(request.GetResponse(), FtpWebResponse)
            strStatus = response.StatusDescription
            strCode = Convert.ToString(response.StatusCode)
            ' close
            response.Close()
            retFlag = True
        Catch whoa As Exception
            If flagErrors Then
                Dim errMsg As String

                ' something went wrong. Copy error and inform user.
                errMsg = Convert.ToString(whoa)
                Main.update_status("Failed to delete folder " & foldername)
                AuditTrail.add_to_audit_trail("Failed to delete folder " & foldername)
            End If
            retFlag = False
        End Try


        ' return success
        ftp_deletefolder = retFlag
    End Function
End Module
