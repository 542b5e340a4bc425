' Stand-in for Visual Basic's Kill and Dir, in the forms the programs call them. The run-time
' library splits a path in managed code, so both fail under Mono on Windows paths; these hand the
' path whole to System.IO, where the drive stand-in (stubs/windrive) maps it. Compiled into each
' program that calls them, so that the calls in the files stay as they are.
Module WinFileSystem
    Public Sub Kill(ByVal PathName As String)
        If Not System.IO.File.Exists(PathName) Then Throw New System.IO.FileNotFoundException("File not found.", PathName)
        System.IO.File.Delete(PathName)
    End Sub

    ''' <summary>The name of the file at PathName (hidden or not), or "" when there is none.</summary>
    Public Function Dir(ByVal PathName As String, ByVal Attributes As FileAttribute) As String
        If Not System.IO.File.Exists(PathName) Then Return ""
        Return PathName.Substring(PathName.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function
End Module
