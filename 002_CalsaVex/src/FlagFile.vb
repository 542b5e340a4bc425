' Creates the flag file with the line Audit Start if it does not exist, and leaves an existing
' file as it is.
Imports System.IO
Module FlagFile
    Function create_flag_file() As Boolean
        Dim flagfilewriter As StreamWriter
        On Error GoTo err_handler
        ' Returns True whether or not the file had to be made, and False only after an error,
        ' whose message is shown.
        create_flag_file = True
        If Not File.Exists(flag_file) Then
            flagfilewriter = File.CreateText(flag_file)
            flagfilewriter.WriteLine("Audit Start")
            flagfilewriter.Close()
        End If
exit_handler:
        Exit Function
err_handler:
        MsgBox(Err.Description)
        create_flag_file = False
        Resume exit_handler
        Resume Next
    End Function
End Module
