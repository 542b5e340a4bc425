''' <summary>
''' Existence checks that return True (-1) or 0. file_exists asks Dir with hidden files included,
''' while path_exists tests a folder by creating and then deleting a scratch file in it, so a folder
''' without write access reports 0.
''' </summary>
Module files

    Public Function file_exists(ByRef fname As String) As Short
        'returns true if the file exists

        On Error GoTo nogo

        If Dir(fname, vbHidden) <> "" Then
            file_exists = True
        End If

nogofix:
        Exit Function

nogo:
        ' Errors 53 and 76 (file or path not found) simply mean "no" and stay silent; any other
        ' error is shown.
        If Err.Number <> 53 And Err.Number <> 76 Then MsgBox(Err.Description)
        Resume nogofix
        Resume Next
    End Function

    Public Function path_exists(ByRef pname As String) As Short

        On Error GoTo nogo

        ' This uses file number 1, the same number add_to_audit_trail opens.
        FileOpen(1, pname & "\1234.1234", OpenMode.Output)
        FileClose(1)
        Kill(pname & "\1234.1234")
        path_exists = True

nogofix:
        Exit Function

nogo:
        If Err.Number <> 76 And Err.Number <> 53 Then MsgBox(Err.Description)
        Resume nogofix
        Resume Next
    End Function

End Module
