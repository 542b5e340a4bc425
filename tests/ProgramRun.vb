Imports System.IO

''' <summary>
''' A program of the suite run as its user starts it, with its own command line, through the Harness
''' (tests/Harness), under the tests' display and Windows drive.
''' </summary>
Public Class ProgramRun
    Public ReadOnly ExitCode As Integer
    Public ReadOnly Output As String

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))

    ''' <summary>
    ''' Runs program (a path under the repository, or a full path) with args; answers are Yes, No,
    ''' OK... for its message boxes; clicks (control names) are clicked once its window is shown,
    ''' after which it is stopped ("" for none: stopped once it is shown).
    ''' </summary>
    Public Sub New(program As String, args As String, Optional answers As String = "", Optional seconds As Integer = 20, Optional clicks As String = Nothing)
        ' The harness runs from the program's folder, so that the program finds what stands beside it.
        Dim harness = Path.Combine(Path.GetDirectoryName(Path.Combine(Root, program)), "Harness.exe")
        File.Copy(Path.Combine(Root, "tests/Harness/bin/Debug/net48/Harness.exe"), harness, True)
        Dim info As New ProcessStartInfo("mono", """" & harness & """ " & args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("HARNESS_PROGRAM") = Path.Combine(Root, program)
        info.EnvironmentVariables("HARNESS_ANSWERS") = answers
        info.EnvironmentVariables("HARNESS_SECONDS") = CStr(seconds)
        If clicks IsNot Nothing Then info.EnvironmentVariables("HARNESS_CLICKS") = If(clicks = "", ",", clicks)
        Using p = Process.Start(info)
            Output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ExitCode = p.ExitCode
        End Using
    End Sub

    ''' <summary>A copy of the program's folder whose config edit has rewritten; returns the copy's program.</summary>
    Public Shared Function CopyWithConfig(program As String, edit As Func(Of String, String)) As String
        Dim source = Path.GetDirectoryName(Path.Combine(Root, program))
        Dim target = Path.Combine(Path.GetTempPath(), "suite-copy-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(target)
        For Each f In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        Dim copy = Path.Combine(target, Path.GetFileName(program))
        File.WriteAllText(copy & ".config", edit(File.ReadAllText(copy & ".config")))
        Return copy
    End Function

    ''' <summary>The program ended by itself (its window closed).</summary>
    Public ReadOnly Property Ended As Boolean
        Get
            Return ExitCode = 0 AndAlso Output.Contains("ENDED")
        End Get
    End Property

    ''' <summary>The text the window's control of that name showed at the end.</summary>
    Public Function Text(control As String) As String
        Dim line = Output.Split({vbLf}, StringSplitOptions.None).FirstOrDefault(Function(l) l.StartsWith("TEXT " & control & ": "))
        Return If(line Is Nothing, Nothing, line.Substring(control.Length + 7).Replace("|", vbCrLf))
    End Function

    Public ReadOnly Property Messages As String()
        Get
            Return Output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("MSGBOX: ")).Select(Function(l) l.Substring(8)).ToArray()
        End Get
    End Property
End Class
