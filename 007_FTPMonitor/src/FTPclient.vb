Imports System.Net
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Utilities.FTP
    ''' <summary>An FTP account at "host:port", listed through FtpWebRequest as the rest of the monitor does.</summary>
    Public Class FTPclient
        Private ReadOnly hostname As String
        Private ReadOnly username As String
        Private ReadOnly password As String

        Public Sub New(hostname As String, username As String, password As String)
            Me.hostname = hostname
            Me.username = username
            Me.password = password
        End Sub

        ''' <summary>The files and folders of folder, with their dates (LIST of a Unix or an IIS server).</summary>
        Public Function ListDirectoryDetail(folder As String) As FTPdirectory
            Dim request As FtpWebRequest = WebRequest.Create("FTP://" & hostname & folder)
            request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            request.Credentials = New NetworkCredential(username, password)
            Dim result As New FTPdirectory
            Using response = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
                Dim line = reader.ReadLine()
                Do Until line Is Nothing
                    Dim entry = FTPfileInfo.Parse(line, folder)
                    If entry IsNot Nothing Then result.Add(entry)
                    line = reader.ReadLine()
                Loop
            End Using
            Return result
        End Function
    End Class

    Public Class FTPdirectory
        Inherits List(Of FTPfileInfo)

        Public Function GetFiles() As FTPdirectory
            Dim files As New FTPdirectory
            files.AddRange(Me.Where(Function(f) Not f.IsDirectory))
            Return files
        End Function

        Public Function GetDirectories() As FTPdirectory
            Dim folders As New FTPdirectory
            folders.AddRange(Me.Where(Function(f) f.IsDirectory))
            Return folders
        End Function
    End Class

    Public Class FTPfileInfo
        Public ReadOnly FullName As String
        Public ReadOnly NameOnly As String
        Public ReadOnly FileDateTime As Date
        Friend ReadOnly IsDirectory As Boolean

        ' drwxr-xr-x 2 ftp ftp 4096 Dec 15 15:42 name   /   -rw-r--r-- 1 ftp ftp 12 Mar  1  2025 name
        Private Shared ReadOnly unixLine As New Regex("^([d-])\S{9}\s+\d+\s+\S+\s+\S+\s+\d+\s+(\w{3}\s+\d{1,2}\s+(?:\d{1,2}:\d{2}|\d{4}))\s(.+)$")
        ' 12-15-26  03:42PM       <DIR>          name   /   12-15-26  03:42PM            12 name
        Private Shared ReadOnly iisLine As New Regex("^(\d{2}-\d{2}-\d{2,4}\s+\d{1,2}:\d{2}[AP]M)\s+(<DIR>|\d+)\s+(.+)$")

        Private Sub New(folder As String, name As String, stamped As Date, isDirectory As Boolean)
            FullName = folder & "/" & name
            NameOnly = name
            FileDateTime = stamped
            Me.IsDirectory = isDirectory
        End Sub

        Friend Shared Function Parse(line As String, folder As String) As FTPfileInfo
            Dim m = unixLine.Match(line)
            If m.Success Then
                Dim text = Regex.Replace(m.Groups(2).Value, "\s+", " ")
                Dim stamped As Date
                If text.Contains(":") Then
                    ' no year: the last such date that is not in the future
                    stamped = Date.ParseExact(text & " " & Now.Year, "MMM d HH:mm yyyy", CultureInfo.InvariantCulture)
                    If stamped > Now.AddDays(1) Then stamped = stamped.AddYears(-1)
                Else
                    stamped = Date.ParseExact(text, "MMM d yyyy", CultureInfo.InvariantCulture)
                End If
                Return New FTPfileInfo(folder, m.Groups(3).Value, stamped, m.Groups(1).Value = "d")
            End If
            m = iisLine.Match(line)
            If m.Success Then
                Dim stamped = Date.ParseExact(Regex.Replace(m.Groups(1).Value, "\s+", " "), {"MM-dd-yy hh:mmtt", "MM-dd-yyyy hh:mmtt"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
                Return New FTPfileInfo(folder, m.Groups(3).Value, stamped, m.Groups(2).Value = "<DIR>")
            End If
            Return Nothing
        End Function
    End Class
End Namespace
