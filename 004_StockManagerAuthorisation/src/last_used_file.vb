Option Explicit On

Module Last_Used_File

    ''' <summary>
    ''' Encodes the serial number and date with last_used_encrypt, then writes the result as the
    ''' only line of lastused.txt under HomeDir. Returns True only when encoding succeeded and the
    ''' line was written. If encoding fails, the existing file is left untouched and the result is
    ''' False. Any runtime error shows its message and also returns False.
    ''' </summary>
    Public Function write_last_used_date(ByVal serialno As Integer, ByVal expirydate As Date) As Boolean

        On Error GoTo Err_Handler

        Dim this_str As String = ""

        ' Trim(Str(...)) removes the leading space that Str puts before a positive number, so the
        ' first character is the serial's first digit. The encoder parses the short-date text back
        ' with DateValue.
        If last_used_encrypt(Trim(Str(serialno)), Format(expirydate, "Short Date"), this_str) Then
            If My.Computer.FileSystem.FileExists(HomeDir & "\lastused.txt") Then
                ' Deleting the file first means Append mode starts from an empty file, so the file
                ' only ever holds the newest encoded line.
                Kill(HomeDir & "\lastused.txt")
            End If

            FileOpen(1, HomeDir & "\lastused.txt", OpenMode.Append)
            PrintLine(1, this_str)
            write_last_used_date = True
        End If

Exit_Function:

        ' FileClose with no arguments closes every file opened with FileOpen, including file
        ' number 1, on both the success and the error path.
        FileClose()
        Exit Function

Err_Handler:

        MsgBox(Err.Description)
        Resume Exit_Function

        Resume Next

    End Function

    ''' <summary>
    ''' Turns a serial and a date into a 23-character digit string. Only the first, second and last
    ''' characters of the serial are read, so it expects a three-digit serial. Random filler digits
    ''' sit at positions 2, 4, 7, 9, 11, 14, 16, 18, 21 and 23, and last_used_decrypt skips them by
    ''' reading fixed positions only.
    ''' </summary>
    Private Function last_used_encrypt(ByVal serialnostr As String, ByVal datestr As String, ByRef lastusedstr As String) As Boolean

        On Error GoTo Err_Handler

        Dim day_num As Integer
        Dim mon_num As Integer
        Dim year_num As Integer

        Dim int_val As Integer
        Dim r_int_val As Integer
        Dim c_int_val As Integer
        Dim temp_int_val As Integer

        int_val = CInt(Left(serialnostr, 1))
        r_int_val = CInt(Mid(serialnostr, 2, 1))
        c_int_val = CInt(Microsoft.VisualBasic.Right(serialnostr, 1))

        ' Each serial digit is chained onto the one before it, and all three are then tripled;
        ' serial 123 gives 3, 9 and 18 before the random offset.
        r_int_val = r_int_val + int_val
        c_int_val = c_int_val + r_int_val

        int_val = int_val * 3
        r_int_val = r_int_val * 3
        c_int_val = c_int_val * 3

        Randomize()
        ' One random digit from 0 to 9 is added to all three values and becomes the first output
        ' character, so decrypt can subtract it. With offset 4 the example gives 7, 13 and 22. The
        ' largest possible values, 36, 63 and 90, still fit their two-digit slots.
        temp_int_val = CInt(Int(10 * Rnd()))
        int_val = int_val + temp_int_val
        r_int_val = r_int_val + temp_int_val
        c_int_val = c_int_val + temp_int_val

        day_num = Microsoft.VisualBasic.Day(DateValue(datestr))
        mon_num = Month(DateValue(datestr))
        year_num = CInt(Microsoft.VisualBasic.Right(Trim(Str(Year(DateValue(datestr)))), 2))

        ' Day, month and two-digit year are scaled by 2, 6 and 3, and then each has its two digits
        ' swapped. For example, day 15 becomes 30 and then 3, month 3 becomes 18 and then 81, and
        ' year 24 becomes 72 and then 27.
        day_num = day_num * 2
        mon_num = mon_num * 6
        year_num = year_num * 3

        Dim this_int As Integer
        Dim this_month_num As Integer
        Dim this_year_num As Integer

        this_int = CInt(Val(Left(Trim(Format(day_num, "00")), 1)) + Val(Microsoft.VisualBasic.Right(Trim(Format(day_num, "00")), 1)) * 10)
        this_month_num = CInt(Val(Left(Trim(Format(mon_num, "00")), 1)) + Val(Microsoft.VisualBasic.Right(Trim(Format(mon_num, "00")), 1)) * 10)
        this_year_num = CInt(Val(Left(Trim(Format(year_num, "00")), 1)) + Val(Microsoft.VisualBasic.Right(Trim(Format(year_num, "00")), 1)) * 10)

        ' The chaining and the later additions are reduced mod 100 so each value stays two digits;
        ' decrypt undoes them in reverse order. Continuing the example: month 81+3=84, year
        ' 27+84=111 wraps to 11, then 3+7=10, 84+13=97 and 11+22=33.
        this_month_num = this_month_num + this_int
        If this_month_num >= 100 Then
            this_month_num = this_month_num Mod 100
        End If

        this_year_num = this_year_num + this_month_num
        If this_year_num >= 100 Then
            this_year_num = this_year_num Mod 100
        End If

        this_int = this_int + int_val
        If this_int >= 100 Then
            this_int = this_int Mod 100
        End If

        this_month_num = this_month_num + r_int_val
        If this_month_num >= 100 Then
            this_month_num = this_month_num Mod 100
        End If

        this_year_num = this_year_num + c_int_val
        If this_year_num >= 100 Then
            this_year_num = this_year_num Mod 100
        End If

        'Build output string
        lastusedstr = CStr(temp_int_val) & CStr(Int(10 * Rnd())) & Left(Format(this_int, "00"), 1) & CStr(Int(10 * Rnd())) & _
            Format(int_val, "00") & CStr(Int(10 * Rnd())) & Microsoft.VisualBasic.Right(Format(this_int, "00"), 1) & CStr(Int(10 * Rnd())) & _
            Left(Format(this_month_num, "00"), 1) & CStr(Int(10 * Rnd())) & Format(r_int_val, "00") & CStr(Int(10 * Rnd())) & _
            Microsoft.VisualBasic.Right(Format(this_month_num, "00"), 1) & CStr(Int(10 * Rnd())) & Left(Format(this_year_num, "00"), 1) & _
            CStr(Int(10 * Rnd())) & Format(c_int_val, "00") & CStr(Int(10 * Rnd())) & Microsoft.VisualBasic.Right(Format(this_year_num, "00"), 1) & CStr(Int(10 * Rnd()))

        ' This is reached only when every conversion succeeded. An error, such as a non-digit in
        ' the serial, shows a message and leaves the result False and lastusedstr unchanged.
        last_used_encrypt = True

Exit_Function:

        Exit Function

Err_Handler:

        MsgBox(Err.Description)
        Resume Exit_Function

        Resume Next

    End Function

    ''' <summary>
    ''' Reads all of lastused.txt and decodes it with last_used_decrypt. True means the file
    ''' existed, was not empty and decoded without error; a missing file shows a message and returns
    ''' False.
    ''' </summary>
    Public Function read_last_used_date(ByVal serialno As Integer, ByVal expirydate As Date) As Boolean

        On Error GoTo Err_Handler

        Dim serialstr As String = ""
        Dim datestr As String = ""

        If My.Computer.FileSystem.FileExists(HomeDir & "\lastused.txt") Then
            Dim reader As System.IO.TextReader = My.Computer.FileSystem.OpenTextFileReader(HomeDir & "\lastused.txt")
            Dim date_file_text As String = reader.ReadToEnd()
            reader.Close()

            If date_file_text <> "" Then
                ' The trailing line break written by PrintLine does no harm, because the decoder
                ' reads only fixed character positions.
                If last_used_decrypt(serialstr, datestr, date_file_text) Then
                    serialno = CInt(serialstr)
                    expirydate = DateValue(datestr)
                    read_last_used_date = True
                End If
            End If
        Else
            MsgBox("Last Used file not found")
        End If

Exit_Function:

        Exit Function

Err_Handler:

        MsgBox(Err.Description)
        Resume Exit_Function

        Resume Next

    End Function

    ''' <summary>
    ''' Reverses last_used_encrypt by reading fixed positions of the 23-character string. The offset
    ''' is at 1, the serial values at 5, 12 and 19, and the tens and ones digits of the date values
    ''' at 3 and 8, 10 and 15, and 17 and 22.
    ''' </summary>
    Private Function last_used_decrypt(ByRef serialnostr As String, ByRef datestr As String, ByVal authstr As String) As Boolean

        On Error GoTo Err_Handler

        Dim day_num As Integer
        Dim mon_num As Integer
        Dim year_num As Integer

        Dim int_val As Integer
        Dim r_int_val As Integer
        Dim c_int_val As Integer
        Dim temp_int_val As Integer

        temp_int_val = CInt(Val(Left(authstr, 1)))
        int_val = CInt(Val(Mid(authstr, 5, 2)))
        r_int_val = CInt(Val(Mid(authstr, 12, 2)))
        c_int_val = CInt(Val(Mid(authstr, 19, 2)))

        Dim this_int As Integer
        Dim this_month_num As Integer
        Dim this_year_num As Integer

        this_int = CInt(Val(Mid(authstr, 3, 1)) * 10 + Val(Mid(authstr, 8, 1)))
        this_month_num = CInt(Val(Mid(authstr, 10, 1)) * 10 + Val(Mid(authstr, 15, 1)))
        this_year_num = CInt(Val(Mid(authstr, 17, 1)) * 10 + Val(Mid(authstr, 22, 1)))

        ' The mod-100 additions are undone in the opposite order to encoding: the serial values
        ' are subtracted first, then the chained values, adding 100 whenever a result goes
        ' negative. From 10, 97 and 33 with 7, 13 and 22, this recovers 3, 81 and 27.
        this_int = this_int - int_val
        If this_int < 0 Then
            this_int = 100 + this_int
        End If

        this_month_num = this_month_num - r_int_val
        If this_month_num < 0 Then
            this_month_num = 100 + this_month_num
        End If

        this_year_num = this_year_num - c_int_val
        If this_year_num < 0 Then
            this_year_num = 100 + this_year_num
        End If

        this_year_num = this_year_num - this_month_num
        If this_year_num < 0 Then
            this_year_num = 100 + this_year_num
        End If

        this_month_num = this_month_num - this_int
        If this_month_num < 0 Then
            this_month_num = 100 + this_month_num
        End If

        ' Swapping the digits back and dividing gives 3 to 30 to 15, 81 to 18 to 3, and 27 to 72
        ' to 24.
        day_num = CInt(Val(Left(Trim(Format(this_int, "00")), 1)) + Val(Microsoft.VisualBasic.Right(Trim(Format(this_int, "00")), 1)) * 10)
        mon_num = CInt(Val(Left(Trim(Format(this_month_num, "00")), 1)) + Val(Microsoft.VisualBasic.Right(Trim(Format(this_month_num, "00")), 1)) * 10)
        year_num = CInt(Val(Left(Trim(Format(this_year_num, "00")), 1)) + Val(Microsoft.VisualBasic.Right(Trim(Format(this_year_num, "00")), 1)) * 10)

        day_num = CInt(day_num / 2)
        mon_num = CInt(mon_num / 6)
        year_num = CInt(year_num / 3)

        ' Removing offset 4 from 7, 13 and 22 and then un-chaining leaves 3, 6 and 9; dividing by
        ' 3 gives the digits 1, 2 and 3.
        c_int_val = c_int_val - temp_int_val    'get the last digit
        r_int_val = r_int_val - temp_int_val    'get the sec digit
        int_val = int_val - temp_int_val       'get the first digit

        c_int_val = c_int_val - r_int_val       'now the next digit
        r_int_val = r_int_val - int_val         'now the next digit

        int_val = CInt(int_val / 3)
        r_int_val = CInt(r_int_val / 3)
        c_int_val = CInt(c_int_val / 3)

        ' Rebuilds a three-digit number from the digits, so the example decodes to "123".
        serialnostr = CStr(int_val * 100 + r_int_val * 10 + c_int_val)

        ' The date comes back as day, two-digit month and two-digit year separated by dashes,
        ' which read_last_used_date parses with DateValue.
        datestr = CStr(day_num) & "-" & Format(mon_num, "00") & "-" & Format(year_num, "00")

        last_used_decrypt = True

Exit_Function:

        Exit Function

Err_Handler:

        MsgBox(Err.Description)
        Resume Exit_Function

        Resume Next

    End Function

End Module
