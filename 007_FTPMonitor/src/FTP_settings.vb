' Keeps the FTP server list in a comma-delimited text file under HomeDir, and wraps FtpWebRequest
' and WebClient calls that list, upload, download, create and delete on the current server.
' get_server_details reads that file through the Jet text driver, and first writes a single
' default row if the file is missing or empty. get_default_settings copies the flagged row into
' the shared FTP_ globals, and save_ftp_settings rewrites the whole file. Each FTP helper builds
' its URL and credentials from those globals, so they must be loaded before any transfer.
Imports System.Net
Imports System.IO
Imports System.IO.StreamReader
Imports System.Data.OleDb
Imports System.Text

Module FTP_settings
    ''' <summary>
    ''' Holds only the file name. Callers join it to HomeDir with a backslash, and the Jet query
    ''' uses it as the table name.
    ''' </summary>
    Dim settings_file_name As String = "ftp_server_settings.txt"
    Public Sub get_default_settings()
        Dim dt As DataTable = get_server_details()
        ' With HDR=No the text driver names the columns F1, F2 and so on, and F7 is the default
        ' flag. If several rows carry 1, the last one wins. If none do, the globals keep whatever
        ' they held before.
        If dt.Rows.Count > 0 Then
            Dim row As DataRow
            For Each row In dt.Rows
                If row("F7").ToString() = "1" Then
                    FTP_Servername = row("F1")
                    FTP_Address = row("F2")
                    ' The port goes into the globals as text, ready to be joined into the FTP URLs
                    ' below.
                    FTP_Port = row("F3").ToString()
                    FTP_Username = row("F4")
                    FTP_Password = row("F5")
                    FTP_StartFolder = row("F6")
                End If
            Next
        Else
            MsgBox("Could not load default settings")
        End If
    End Sub

    Public Function get_server_details() As DataTable
        ' The Data Source is the folder itself, and each text file in it acts as a table.
        ' FMT=Delimited reads comma-separated fields that may be wrapped in quotes.
        Dim ConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            HomeDir & ";Extended Properties=""text;HDR=No;FMT=Delimited"";"
        Dim dt As New DataTable

        On Error GoTo errorhandler

        'Create the file if it doesn't exist
        Dim myfilename As String
        Dim atextstreamwriter As System.IO.StreamWriter
        myfilename = HomeDir & "\" & settings_file_name

        ' A missing or zero-length file is seeded with one default server row flagged 1, so the
        ' query below finds at least one row and a default to pick.
        If Not files.file_exists(myfilename) OrElse My.Computer.FileSystem.GetFileInfo(HomeDir & "\" & settings_file_name).Length = 0 Then
            atextstreamwriter = My.Computer.FileSystem.OpenTextFileWriter(HomeDir & "\" & settings_file_name, True, System.Text.Encoding.ASCII)
            atextstreamwriter.WriteLine("""localhost"",""127.0.0.1"",21,""FTP1"",""FTP1"",""/handheld"",1")
            atextstreamwriter.Close()
        End If

        ' The brackets let the dotted file name stand as a table name. Fill opens and closes the
        ' connection itself.
        Dim dbAdapter As OleDbDataAdapter = New OleDbDataAdapter("select * from [" & settings_file_name & "]", ConnString)
        Using dbAdapter
            dbAdapter.Fill(dt)
        End Using
OuttaHere:
        get_server_details = dt
        Exit Function
errorhandler:
        ' Error 5 is reported as no servers being set up. Either way the function still returns
        ' dt, possibly empty, and get_default_settings then reports an empty table as well.
        If Err.Number = 5 Then
            MsgBox("No servers have been set up")
            Resume OuttaHere
        End If
        MsgBox(Err.Description)
        Resume OuttaHere

    End Function

    ''' <summary>
    ''' Rewrites the settings file from dt in row order, in the layout get_server_details reads
    ''' back. Only the row at defaultidx gets flag 1. For example, three rows with defaultidx 1 are
    ''' written with flags 0, 1, 0, and a defaultidx outside 0 to Count-1 leaves every row at 0.
    ''' </summary>
    Public Function save_ftp_settings(ByRef dt As DataTable, ByVal defaultidx As Integer) As Short
        Dim atextstreamwriter As System.IO.StreamWriter
        Dim idx As Integer
        Dim row As DataRow
        Dim m_str As String

        On Error GoTo errorhandler

        ' The old file is deleted first because the writer below opens in append mode. Without
        ' this step, the new rows would be added after the existing ones.
        File.Delete(HomeDir & "\" & settings_file_name)
        atextstreamwriter = _
            My.Computer.FileSystem.OpenTextFileWriter(HomeDir & "\" & settings_file_name, True, System.Text.Encoding.ASCII)
        For idx = 0 To dt.Rows.Count - 1
            row = dt.Rows(idx)
            ' F1, F2, F4, F5 and F6 are wrapped in quotes while the port F3 is written bare,
            ' matching the seeded default row.
            m_str = """" & row("F1") & """,""" & row("F2") & """," & row("F3") & ",""" & row("F4") & """,""" & row("F5") & """,""" & row("F6") & ""","
            If idx = defaultidx Then
                m_str = m_str & CInt(1)
            Else
                m_str = m_str & CInt(0)
            End If
            ' FTP_Link's key and passive mode, where its rows have them, are written back as it writes them.
            If dt.Columns.Contains("F9") Then m_str = m_str & ",""" & row("F8") & """,""" & row("F9") & """"
            atextstreamwriter.WriteLine(m_str)
        Next idx
OuttaHere:
        ' If the delete or the open failed, the writer is still Nothing and there is nothing to
        ' close.
        If atextstreamwriter IsNot Nothing Then atextstreamwriter.Close()
        Exit Function
errorhandler:
        MsgBox(Err.Description)
        Resume OuttaHere
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the bare names that NLST lists for the folder, or Nothing if the request raises a
    ''' WebException. Other exceptions, including any from WebRequest.Create, reach the caller.
    ''' </summary>
    Public Function ftp_dir(ByVal folder As String) As String()
        'Return a list of files in a folder (or just files in the root folder of the ftp site)
        Dim listDir As New List(Of String)
        Dim blHasError As Boolean = False
        'If the folder is just root then the url will just be
        'FTP://address:port
        Dim sURL As String = "FTP://" & FTP_Address & ":" & FTP_Port & folder
        Dim request As FtpWebRequest = System.Net.WebRequest.Create(sURL)
        Dim error_string As String
        'This time we use a slightly different method.
        'We will ask for the names only
        'If you need more details use "LIST" instead of "NLST"
        request.Method = "NLST"
        'Give the application some login details
        request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)
        Try
            Dim line As String
            Dim response As FtpWebResponse = request.GetResponse()
            Dim responseStream As Stream = response.GetResponseStream()
            Dim sReader As New StreamReader(responseStream)
            line = sReader.ReadLine
            ' The listing comes back one name per line, and ReadLine returns Nothing at the end of
            ' the stream.
            While Not line Is Nothing
                listDir.Add(line)
                line = sReader.ReadLine
            End While
            sReader.Close()
            response.Close()
            Return listDir.ToArray
        Catch ex As WebException
            blHasError = True
            error_string = ex.Message
        End Try
        If blHasError Then
            ftp_dir = Nothing
        Else
            ftp_dir = listDir.ToArray
        End If

    End Function

    ''' <summary>
    ''' Deletes one remote file. It returns True only when the server answers without an exception.
    ''' Any failure is swallowed and returns False without showing a message.
    ''' </summary>
    Public Function ftp_deletefile(ByVal filename As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sURL As String = "FTP://" & FTP_Address & ":" & FTP_Port & filename
        Dim Request As FtpWebRequest = Nothing
        Dim Response As FtpWebResponse = Nothing
        Dim RespCode As String
        Dim RespDescrp As String
        Dim oError As Exception
        Dim SendstrException As String

        Try
            Request = System.Net.WebRequest.Create(sURL)
            Request.Method = WebRequestMethods.Ftp.DeleteFile
            Request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)
            Response = CType(Request.GetResponse(), FtpWebResponse)

            RespDescrp = Response.StatusDescription
            RespCode = Convert.ToString(CType(Response.StatusCode, FtpStatusCode))

            Response.Close()
            bReturn = True
        Catch ex As Exception
            oError = ex

            SendstrException = Convert.ToString(oError)
        End Try
        ftp_deletefile = bReturn
    End Function

    ''' <summary>
    ''' Reads the whole local file into memory and sends it in a single write, after setting
    ''' ContentLength to its byte count. Any failure, including a missing local file, shows a
    ''' message box and returns False.
    ''' </summary>
    Public Function ftp_sendfile(ByVal server_filename As String, ByVal local_filename As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sURL As String = "FTP://" & FTP_Address & ":" & FTP_Port & server_filename
        Dim Request As FtpWebRequest = Nothing
        Dim Response As FtpWebResponse = Nothing
        Dim oError As Exception
        Dim SendstrException As String
        Dim fdata() As Byte
        Dim strm As Stream

        Try
            ' Get FTP reference
            Request = System.Net.WebRequest.Create(sURL)
            Request.Method = WebRequestMethods.Ftp.UploadFile

            ' UID/PWD
            Request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)


            ' Read file content
            fdata = File.ReadAllBytes(local_filename)


            ' The length is the file size in bytes.
            Request.ContentLength = fdata.Length
            ' Write Request
            strm = Request.GetRequestStream
            strm.Write(fdata, 0, fdata.Length)
            strm.Close()


            ' Send request and close connection
            Response = CType(Request.GetResponse(), FtpWebResponse)
            Response.Close()


            ' Return 
            bReturn = True
        Catch ex As Exception
            oError = ex
            SendstrException = Convert.ToString(oError)
            MessageBox.Show("Failed to send file ." & Environment.NewLine & SendstrException)
        End Try
        ftp_sendfile = bReturn

    End Function

    ''' <summary>
    ''' Downloads through WebClient rather than FtpWebRequest, using the same credentials.
    ''' DownloadFile creates or overwrites local_filename, and any failure shows a message and
    ''' returns False.
    ''' </summary>
    Public Function ftp_getfile(ByVal server_filename As String, ByVal local_filename As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sURL As String = "FTP://" & FTP_Address & ":" & FTP_Port & server_filename
        Dim Request As FtpWebRequest = Nothing
        Dim Response As FtpWebResponse = Nothing
        Dim oError As Exception
        Dim SendstrException As String
        Dim FTP_filedata As WebClient = New WebClient
        Try

            FTP_filedata.Credentials = New NetworkCredential(FTP_Username, FTP_Password)
            FTP_filedata.DownloadFile(sURL, local_filename)
            bReturn = True
        Catch ex As Exception
            oError = ex
            SendstrException = Convert.ToString(oError)
            MessageBox.Show("Failed to get file ." & Environment.NewLine & SendstrException)

        End Try
        ftp_getfile = bReturn

    End Function

    ''' <summary>
    ''' Returns False on any exception and reports nothing, so callers cannot tell why the folder
    ''' was not created.
    ''' </summary>
    Public Function ftp_createfolder(ByVal folder As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sURL As String = "FTP://" & FTP_Address & ":" & FTP_Port & folder
        Dim Request As FtpWebRequest = Nothing
        Dim Response As FtpWebResponse = Nothing
        Dim RespCode As String
        Dim RespDescrp As String
        Dim oError As Exception

        Try
            Request = System.Net.WebRequest.Create(sURL)
            Request.Method = WebRequestMethods.Ftp.MakeDirectory
            Request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)


            Response = CType(Request.GetResponse(), FtpWebResponse)


            RespDescrp = Response.StatusDescription
            RespCode = Convert.ToString(CType(Response.StatusCode, FtpStatusCode))

            Response.Close()
            bReturn = True
        Catch ex As Exception
            oError = ex

        End Try
        ftp_createfolder = bReturn
    End Function

    ''' <summary>
    ''' Removes a remote folder tree depth first: it lists the folder, clears each entry, then
    ''' removes the folder itself. If the listing fails, it returns False without trying the
    ''' removal.
    ''' </summary>
    Public Function ftp_deletefolder(ByVal foldername As String) As Boolean
        Dim folderstuff() As String
        folderstuff = ftp_dir(foldername)

        If folderstuff Is Nothing Then
            Exit Function
        End If
        Dim amember As String
        For Each amember In folderstuff
            ' An entry may be a file or a folder, so both are tried and both results are ignored.
            ' For example, entry "logs" under "/a" first tries to delete the file /a/logs, then
            ' calls ftp_deletefolder("/a/logs"). The dot entries are skipped so the folder and its
            ' parent are not recursed into.
            If Not (amember = "." Or amember = ".." Or amember = "") Then
                ftp_deletefile(foldername & "/" & amember)
                ftp_deletefolder(foldername & "/" & amember)
            End If
        Next

        'remove the folder
        Dim bReturn As Boolean = False
        Dim sURL As String = "FTP://" & FTP_Address & ":" & FTP_Port & foldername
        Dim Request As FtpWebRequest = Nothing
        Dim Response As FtpWebResponse = Nothing
        Dim RespCode As String
        Dim RespDescrp As String
        Dim oError As Exception

        Try
            Request = System.Net.WebRequest.Create(sURL)
            Request.Method = WebRequestMethods.Ftp.RemoveDirectory
            Request.Credentials = New NetworkCredential(FTP_Username, FTP_Password)

            Response = CType(Request.GetResponse(), FtpWebResponse)

            RespDescrp = Response.StatusDescription
            RespCode = Convert.ToString(CType(Response.StatusCode, FtpStatusCode))

            Response.Close()
            bReturn = True
        Catch ex As Exception
            oError = ex

        End Try
        ftp_deletefolder = bReturn
    End Function
End Module
