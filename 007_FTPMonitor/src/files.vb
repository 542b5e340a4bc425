''' <summary>
''' Checks whether a file or folder exists and returns a Short, where True becomes -1 and failure 0.
''' Errors 53 and 76 stay silent, and any other error shows a message.
''' </summary>
Module files
    Public Function file_exists(ByRef fname As String) As Short
        On Error GoTo errhandler
        If Dir(fname, FileAttribute.Hidden) <> "" Then
            file_exists = True
        End If
OuttaHere:
        Exit Function
errhandler:
        If Err.Number <> 53 And Err.Number <> 76 Then
            MsgBox(Err.Description)
        End If
        Resume OuttaHere
        Resume Next
    End Function

    Public Function path_exists(ByRef pname As String) As Short
        On Error GoTo errhandler
        ' Tests the folder by creating and deleting a scratch file, so a folder that exists but
        ' cannot be written to also returns 0.
        FileOpen(1, pname & "\1234.1234", OpenMode.Output)
        FileClose(1)
        Kill(pname & "\1234.1234")

        path_exists = True
OuttaHere:
        Exit Function
errhandler:
        If Err.Number <> 76 And Err.Number <> 53 Then
            MsgBox(Err.Description)
        End If
        Resume OuttaHere
        Resume Next
    End Function

End Module
