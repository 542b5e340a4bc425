' Stand-in for the members of My.Computer.FileSystem that the programs call. Visual Basic's
' run-time library for Mono fails with IndexOutOfRangeException in CopyFile, DeleteFile,
' RenameFile, GetFiles, GetFileInfo and OpenTextFileReader on Windows paths (it splits them in
' managed code); those go to System.IO here, where the drive stand-in (stubs/windrive) maps the
' path. The members that work under Mono are handed on to the run-time library.
Namespace My
    Partial Friend Class MyComputer
        Private ReadOnly windowsFileSystem As New WindowsFileSystem(MyBase.FileSystem)

        Public Shadows ReadOnly Property FileSystem As WindowsFileSystem
            Get
                Return windowsFileSystem
            End Get
        End Property
    End Class

    Friend Class WindowsFileSystem
        Private ReadOnly proxy As Global.Microsoft.VisualBasic.MyServices.FileSystemProxy

        Public Sub New(proxy As Global.Microsoft.VisualBasic.MyServices.FileSystemProxy)
            Me.proxy = proxy
        End Sub

        Public Function FileExists(file As String) As Boolean
            Return proxy.FileExists(file)
        End Function

        Public Function DirectoryExists(directory As String) As Boolean
            Return proxy.DirectoryExists(directory)
        End Function

        Public Sub CreateDirectory(directory As String)
            proxy.CreateDirectory(directory)
        End Sub

        Public Sub DeleteDirectory(directory As String, onDirectoryNotEmpty As FileIO.DeleteDirectoryOption)
            proxy.DeleteDirectory(directory, onDirectoryNotEmpty)
        End Sub

        Public Function ReadAllBytes(file As String) As Byte()
            Return proxy.ReadAllBytes(file)
        End Function

        Public Function OpenTextFileWriter(file As String, append As Boolean, encoding As System.Text.Encoding) As System.IO.StreamWriter
            Return proxy.OpenTextFileWriter(file, append, encoding)
        End Function

        Public Function OpenTextFileReader(file As String) As System.IO.StreamReader
            Return New System.IO.StreamReader(file, System.Text.Encoding.UTF8, True)
        End Function

        ''' <summary>Copies without overwriting, as the run-time library's CopyFile does.</summary>
        Public Sub CopyFile(sourceFileName As String, destinationFileName As String)
            System.IO.File.Copy(sourceFileName, destinationFileName, False)
        End Sub

        Public Sub DeleteFile(file As String)
            If Not System.IO.File.Exists(file) Then Throw New System.IO.FileNotFoundException("Could not find file.", file)
            System.IO.File.Delete(file)
        End Sub

        ''' <summary>Gives the file newName in its own folder.</summary>
        Public Sub RenameFile(file As String, newName As String)
            System.IO.File.Move(file, file.Substring(0, file.LastIndexOfAny({"\"c, "/"c}) + 1) & newName)
        End Sub

        Public Function GetFileInfo(file As String) As System.IO.FileInfo
            Return New System.IO.FileInfo(file)
        End Function

        Public Function GetFiles(directory As String) As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(System.IO.Directory.GetFiles(directory))
        End Function
    End Class
End Namespace
