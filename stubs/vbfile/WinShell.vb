' Stand-in for Visual Basic's Shell, in the form smlaunch calls it. The run-time library for Mono
' takes the whole command line for the program's file name, so a program started with arguments is
' "not found"; here the program is the first word (or the quoted part) and the rest its arguments.
' As Shell does, it returns 0 when it waited for the program to end, else the program's process id.
' The program runs in its own folder: Mono looks for a program's assemblies in the folder of its
' path, and takes a Windows path's "\" for part of a file name, so it would look in the caller's.
Module WinShell
    Public Function Shell(PathName As String, Optional Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional Wait As Boolean = False, Optional Timeout As Integer = -1) As Integer
        Dim line = PathName.Trim
        Dim split = If(line.StartsWith(""""), line.IndexOf(""""c, 1) + 1, line.IndexOf(" "c))
        If split <= 0 Then split = line.Length
        Dim program = line.Substring(0, split).Trim(""""c)
        Dim info As New ProcessStartInfo(program, line.Substring(split).Trim) With {.UseShellExecute = False,
            .WorkingDirectory = program.Substring(0, Math.Max(program.LastIndexOfAny({"\"c, "/"c}), 0))}
        Dim started = Process.Start(info)
        If Wait AndAlso started.WaitForExit(Timeout) Then Return 0
        Return started.Id
    End Function
End Module
