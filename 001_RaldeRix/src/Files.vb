' Tests whether a file or folder exists, returning True (-1) or 0 and staying silent on the
' not-found errors 53 and 76.
Option Explicit On
Module files

    'Used by more routines to check whether file exists
    Public Function file_exists(ByRef fname As String) As Short
        On Error GoTo err_file_exists
        ' The Hidden flag lets hidden files count as present.
        If Dir(fname, FileAttribute.Hidden) <> "" Then
            file_exists = True
        End If
exit_file_exists:
        Exit Function
err_file_exists:
        If Err.Number <> 53 And Err.Number <> 76 Then
            MsgBox(Err.Description)
        End If
        Resume exit_file_exists
        Resume Next
    End Function

    Public Function path_exists(ByRef pname As String) As Short
        On Error GoTo err_path_exists
        ' A folder counts only if a probe file can be created there and then deleted.
        FileOpen(1, pname & "\1234.1234", OpenMode.Output)
        FileClose(1)

        Kill(pname & "\1234.1234")

        path_exists = True
exit_path_exists:
        Exit Function
err_path_exists:
        If Err.Number <> 76 And Err.Number <> 53 Then
            MsgBox(Err.Description)
        End If
        Resume exit_path_exists
        Resume Next
    End Function
End Module
