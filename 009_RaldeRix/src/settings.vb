''' <summary>
''' Reads the home directory from the first line of link.txt in the default folder and stores it in
''' HomeDir, falling back to the default folder when the line is empty or the path is missing.
''' </summary>
Module settings
    Public Function get_settings() As Short
        'get settings from text files
        On Error GoTo error_handler
        Dim line_text As String

        'get application-wide operating parameters
        FileClose()
        Const ptrfiles As String = "C:\Stocks8\link.txt"
        ' Without link.txt, HomeDir keeps whatever value it already held.
        If file_exists(ptrfiles) Then
            'get pointer to local text files
            FileOpen(1, "C:\Stocks8\link.txt", OpenMode.Input)
            line_text = LineInput(1)
            line_text = Trim(line_text)
            FileClose()
            If IsDBNull(line_text) Or line_text = "" Then line_text = "C:\Stocks8"
            If path_exists(line_text) Then
                If line_text <> "C:\Stocks8" Then
                    MsgBox("Network path set to  " & vbCr & vbCr & line_text, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, productname)
                    HomeDir = line_text
                Else
                    HomeDir = "C:\Stocks8"
                End If
            Else
                'ensure path goes to default local directory
                MsgBox("Network path not found  " & vbCr & vbCr & line_text & vbCr & vbCr & "defaulting to C:\Stocks8", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, productname)
                HomeDir = "C:\Stocks8"
            End If
        End If

Get_out:
        FileClose()
        Exit Function

error_handler:
        MsgBox(Err.Description)
        ' After showing the error text, jumps to Get_out so the file is closed and the function
        ' ends.
        Resume Get_out
        Resume Next
    End Function

End Module
