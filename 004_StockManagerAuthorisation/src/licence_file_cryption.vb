Option Explicit On

Module licence_file_cryption
    ''' <summary>
    ''' Holds the character positions of each field in the licence line. Row 1 is the client ID, row
    ''' 2 the user ID, row 3 the licences, row 4 the expiry and row 5 the hardware ID; the column is
    ''' the character index within the field. Only rows 1 to 5 and columns 1 to 20 are filled.
    ''' </summary>
    Private char_pos(8, 20) As Integer

    ''' <summary>
    ''' Reads the licence file and decodes only its first line with decrypt, returning the fields
    ''' through the ByRef arguments. True means the file existed and decoding finished. A missing
    ''' file or a failed decode returns False with no message, while an error in this function shows
    ''' its message.
    ''' </summary>
    Public Function decrypt_licence_file(ByVal filename As String, ByRef ClientID As Long, ByRef UserID As Long, ByRef licences As String, ByRef expiry_date As Date, ByRef HWID As Long) As Boolean

        On Error GoTo Err_Handler

        Dim File_Text As System.IO.TextReader

        If My.Computer.FileSystem.FileExists(filename) Then  'holds the Client ID, User ID and the licences granted, as well as the expiry date
            File_Text = My.Computer.FileSystem.OpenTextFileReader(filename)
            Dim all_file_text As String = File_Text.ReadToEnd()
            File_Text.Close()
            ' Splitting on CR+LF puts only the text before the first line break into element 0.
            Dim split_array As String() = Split(all_file_text, ControlChars.NewLine)
            If split_array.Length > 0 Then
                If decrypt(split_array(0), ClientID, UserID, licences, expiry_date, HWID) Then
                    decrypt_licence_file = True
                Else
                    GoTo Exit_Function           'if no match then EXIT !!!
                End If
            Else
                GoTo Exit_Function           'if no match then EXIT !!!
            End If
        Else
            GoTo Exit_Function           'if no file present then EXIT !!!
        End If

Exit_Function:

        Exit Function

Err_Handler:

        If Not IsNothing(File_Text) Then File_Text.Close()
        MsgBox(Err.Description)
        Resume Exit_Function

        Resume Next

    End Function

    Private Function decrypt(ByVal this_line As String, ByRef C_ID As Long, ByRef U_ID As Long, ByRef licences As String, ByRef E_Date As Date, ByRef hw_ID As Long) As String

        On Error GoTo Err_Handler

        ' The table is filled on every call, so the positions are in place before any lookup.
        set_pos()

        Dim i As Integer

        Dim n_val As Integer
        Dim this_str As String
        Dim this_char As String

        'get the Client ID
        n_val = Asc(Mid(this_line, 2, 1))

        ' The second character sets the shift applied to every field character. Codes below 65
        ' ("A") are raised by 26, and the shift is that code minus 65. For example, a second
        ' character "D" gives shift 3, so a "4" in a field decodes to "1".
        If n_val < 65 Then
            n_val = n_val + 26
        End If

        Dim o_val As Integer  'hold the offset for decryption

        o_val = n_val - 65
        Dim temp_str As String = ""

        ' Each field character is the shifted character at its table position. The line must reach
        ' position 67, otherwise Mid returns an empty string and Asc raises an error.
        For i = 1 To 4
            this_char = Mid(this_line, char_pos(1, i), 1)
            n_val = Asc(this_char) - o_val
            temp_str = temp_str & Chr(n_val)
        Next i

        C_ID = CLng(temp_str)

        'get the User ID
        temp_str = ""

        For i = 1 To 4
            n_val = Asc(Mid(this_line, char_pos(2, i), 1)) - o_val
            temp_str = temp_str & Chr(n_val)
        Next i

        U_ID = CLng(temp_str)

        'get the licences
        temp_str = ""

        ' Twenty licence positions are read, and any character that decodes to "X" is dropped.
        ' This means X acts as filler, and the licence string can come back shorter than 20
        ' characters.
        For i = 1 To 20
            n_val = Asc(Mid(this_line, char_pos(3, i), 1)) - o_val
            this_str = CStr(Chr(n_val))
            If this_str <> "X" Then
                temp_str = temp_str & Chr(n_val)
            End If
        Next i

        licences = temp_str

        'get the expiry date
        temp_str = ""

        For i = 1 To 6
            n_val = Asc(Mid(this_line, char_pos(4, i), 1)) - o_val
            temp_str = temp_str & Chr(n_val)
        Next i

        ' The six decoded characters are joined as three dash-separated pairs and parsed with
        ' DateValue, so the current culture decides which pair is the day, month or year.
        temp_str = Left(temp_str, 2) & "-" & Mid(temp_str, 3, 2) & "-" & Microsoft.VisualBasic.Right(temp_str, 2)

        E_Date = DateValue(temp_str)

        'get the hwID
        temp_str = ""

        For i = 1 To 8
            n_val = Asc(Mid(this_line, char_pos(5, i), 1)) - o_val
            temp_str = temp_str & Chr(n_val)
        Next i

        ' If a later step fails, the fields already decoded stay in their ByRef arguments.
        hw_ID = CLng(temp_str)

        ' Returns the text "True", which the If in decrypt_licence_file converts to Boolean.
        decrypt = CStr(True)

Exit_Function:

        Exit Function

Err_Handler:

        ' Errors jump straight to the exit without a message, leaving the return value empty.
        GoTo Exit_Function

        MsgBox(Err.Description)
        Resume Exit_Function

        Resume Next

    End Function

    ''' <summary>
    ''' Fills the position table; decrypt does not use its return value.
    ''' </summary>
    Private Function set_pos()

        char_pos(1, 1) = 5
        char_pos(1, 2) = 25
        char_pos(1, 3) = 45
        char_pos(1, 4) = 65

        char_pos(2, 1) = 7
        char_pos(2, 2) = 27
        char_pos(2, 3) = 47
        char_pos(2, 4) = 67

        char_pos(3, 1) = 4
        char_pos(3, 2) = 6
        char_pos(3, 3) = 12
        char_pos(3, 4) = 14
        char_pos(3, 5) = 16
        char_pos(3, 6) = 22
        char_pos(3, 7) = 24
        char_pos(3, 8) = 26
        char_pos(3, 9) = 32
        char_pos(3, 10) = 34
        char_pos(3, 11) = 36
        char_pos(3, 12) = 42
        char_pos(3, 13) = 44
        char_pos(3, 14) = 46
        char_pos(3, 15) = 52
        char_pos(3, 16) = 54
        char_pos(3, 17) = 56
        char_pos(3, 18) = 62
        char_pos(3, 19) = 64
        char_pos(3, 20) = 66

        char_pos(4, 1) = 9
        char_pos(4, 2) = 19
        char_pos(4, 3) = 29
        char_pos(4, 4) = 39
        char_pos(4, 5) = 49
        char_pos(4, 6) = 59

        char_pos(5, 1) = 3
        char_pos(5, 2) = 13
        char_pos(5, 3) = 18
        char_pos(5, 4) = 23
        char_pos(5, 5) = 38
        char_pos(5, 6) = 43
        char_pos(5, 7) = 48
        char_pos(5, 8) = 63

        set_pos = True

    End Function

End Module
