''' <summary>Where the drive stand-in (stubs/windrive) puts a Windows path, for programs outside Mono.</summary>
Public Module Drive
    Public Function Linux(path As String) As String
        Return Environment.GetEnvironmentVariable("WINDRIVE_ROOT") & "/c/" & path.Substring(3).Replace("\", "/")
    End Function
End Module
