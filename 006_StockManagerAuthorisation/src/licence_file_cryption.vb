Imports System.IO
''' <summary>
''' Reads the first line of a licence text file and recovers a client ID, user ID, licence string,
''' expiry date and hardware ID from characters at fixed positions in that line. Every character is
''' shifted down by one offset taken from the line's second character. char_pos, refilled by set_pos
''' on each decode, lists the 1-based positions that belong to each field. decrypt_licence_file
''' handles the file and passes the line to decrypt, which returns its results through ByRef
''' parameters.
''' </summary>
Module licence_file_cryption
    ''' <summary>
    ''' Row 1 to 5 selects the field and the column is the character index within it. Rows use 4, 4,
    ''' 20, 6 and 8 columns, and row 0 and column 0 stay unused.
    ''' </summary>
    Dim char_pos(8, 20) As Integer

    Public Function decrypt_licence_file(ByVal filename As String, ByRef ClientID As Long, ByRef UserID As Long, ByRef licences As String, ByRef expiry_date As Date, ByRef HWID As Long) As Boolean
        'Function reads an (encrypted) licence file and calls decrypt() to decrypt data lines

        Dim tr As TextReader
        ' On any error, trap closes the reader, shows the message, and Resume Next continues after
        ' the failing statement.
        On Error GoTo trap
        If My.Computer.FileSystem.FileExists(filename) Then
            tr = My.Computer.FileSystem.OpenTextFileReader(filename)
            Dim full_file As String
            full_file = tr.ReadToEnd()
            tr.Close()
            ' Only the first CRLF-separated line is used, so a file without CRLF breaks is treated
            ' as one line.
            Dim the_lines() As String = Split(full_file, vbCrLf)
            If the_lines.Length > 0 Then
                If decrypt(the_lines(0), ClientID, UserID, licences, expiry_date, HWID) Then
                    Return True
                Else
                    ' Exit Function without an assignment returns the default False.
                    Exit Function
                End If
            Else
                Return False
            End If
        Else
            Exit Function
        End If
        Exit Function
trap:
        If Not IsNothing(tr) Then
            tr.Close()
        End If
        MsgBox(Err.Description)
        Resume Next
    End Function
    Private Function decrypt(ByVal this_line As String, ByRef C_ID As Long, ByRef U_ID As Long, ByRef licences As String, ByRef E_Date As Date, ByRef hw_ID As Long) As String
        'Function takes an (encrypted) data line and decrypts it

        set_pos()
        Dim j As Integer
        Dim full_string As String
        Dim subs_code As Integer
        Dim idname_as_string As String
        Dim id_as_int As Integer
        Dim my_design As Integer
        Dim this_char As String


        ' For example, a second character 'D' (68) gives an offset of 3, so a stored '4' (52)
        ' decodes to '1' (49). A second character below 'A' gets 26 added first, so '0' (48) gives
        ' an offset of 9.
        subs_code = Asc(Mid(this_line, 2, 1))

        If subs_code < 65 Then
            subs_code += 26
        End If
        my_design = subs_code - 65
        full_string = ""

        ' decrypt has no active error handler, so a failing Asc, Chr, CLng or DateValue raises
        ' into decrypt_licence_file's trap.
        For j = 1 To 4
            this_char = Mid(this_line, char_pos(1, j), 1)
            id_as_int = Asc(this_char) - my_design
            full_string = full_string & Chr(id_as_int)
        Next j
        C_ID = CLng(full_string)
        full_string = ""
        For j = 1 To 4
            id_as_int = Asc(Mid(this_line, char_pos(2, j), 1)) - my_design
            full_string = full_string & Chr(id_as_int)
        Next j
        U_ID = CLng(full_string)
        full_string = ""
        ' Decoded 'X' characters are dropped as filler, so licences can hold fewer than 20
        ' characters.
        For j = 1 To 20
            id_as_int = Asc(Mid(this_line, char_pos(3, j), 1)) - my_design
            If Chr(id_as_int) <> "X" Then
                full_string = full_string & Chr(id_as_int)
            End If
        Next j
        licences = full_string
        full_string = ""
        For j = 1 To 6
            id_as_int = Asc(Mid(this_line, char_pos(4, j), 1)) - my_design
            full_string = full_string & Chr(id_as_int)
        Next j
        ' The six characters become two-character groups joined by dashes, for example "311224"
        ' becomes "31-12-24". DateValue then parses that string under the current culture's date
        ' order.
        full_string = Microsoft.VisualBasic.Left(full_string, 2) & "-" & Mid(full_string, 3, 2) & "-" & Microsoft.VisualBasic.Right(full_string, 2)
        E_Date = DateValue(full_string)

        full_string = ""
        For j = 1 To 8
            id_as_int = Asc(Mid(this_line, char_pos(5, j), 1)) - my_design
            full_string = full_string & Chr(id_as_int)
        Next j
        ' The hardware ID comes from eight scattered positions and must decode to digits for CLng
        ' to succeed.
        hw_ID = CLng(full_string)
        decrypt = True
        Exit Function
encrypt_error:
        MsgBox(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' The highest position is 67, so a line shorter than 67 characters makes Mid return "" and Asc
    ''' fail.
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
