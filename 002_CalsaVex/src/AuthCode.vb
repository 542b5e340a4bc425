''' <summary>
''' Checks an authorisation file against the device's unique ID and, when it matches, decodes the
''' customer name from it. The last eight characters of the ID are turned into a digit string and
''' split into four two-digit offsets. These offsets, plus a fixed 6, are subtracted from bytes read
''' from the file. The first 20 decoded bytes must spell a fixed check string before the name is
''' stored in customername. The function returns False, after a message, when the file is missing,
''' the check fails or an error is trapped, and True otherwise.
''' </summary>
Module AuthCode

    Public Function Read_BinaryAuth_File(ByVal unique_ID As String) As Boolean

        Dim plainotext As String
        Dim plaintext As Integer
        Dim direction, locOffset, secondchar As Integer
        Dim nOffset As Integer
        Dim checktext As String

        Dim tempString As String
        nOffset = 0

        Dim lArray() As Byte = New Byte(4) {}
        Dim nArray() As Byte = New Byte(30) {}
        Dim uArray() As Byte = New Byte(10) {}
        Dim pArray() As Byte = New Byte(20) {}
        On Error GoTo err_Read_BinaryAuth_File
        ' Starts as True; each failure path below sets it False.
        Read_BinaryAuth_File = True
        ' The path under \Windows\CalsaVex is preferred. Otherwise the \liquor path is used, and
        ' its existence is checked later.
        If IO.File.Exists("\Windows\CalsaVex\hh_auth.txt") Then
            Auth_File = "\Windows\CalsaVex\hh_auth.txt"
        Else
            Auth_File = "\liquor\hh_auth.txt"
        End If
        If IO.File.Exists("\Windows\CalsaVex\hh_auth.txt") Then

        End If

        Dim plainotextSM As String = ""
        plainotext = Right(unique_ID, 8)

        ' Digits are copied as they are. Any other character becomes Asc of its upper case minus
        ' 65, after lowering the code by 10 at most twice. Example: "M" is 77, lowered to 67,
        ' giving "2", and "Z" gives "5", so a letter adds one digit.
        For nOffset = 1 To 8
            tempString = Mid(plainotext, nOffset, 1)
            If Not IsNumeric(tempString) Then
                secondchar = Asc(UCase(tempString))
                If secondchar - 65 >= 10 Then
                    secondchar = secondchar - 10
                    If secondchar - 65 >= 10 Then
                        secondchar = secondchar - 10
                    End If
                End If
                plainotextSM = plainotextSM & secondchar - 65
            Else
                plainotextSM = plainotextSM & tempString
            End If
        Next nOffset

        If IO.File.Exists(Auth_File) Then
            plainotext = plainotextSM
            ' Example: a digit string "12345678" gives locOffset 78, secondchar 56, direction 34
            ' and plaintext 12. A pair past the end of the string gives 0 through Val.
            locOffset = Val(Mid(plainotext, 7, 2))
            secondchar = Val(Mid(plainotext, 5, 2))
            direction = Val(Mid(plainotext, 3, 2))
            plaintext = Val(Mid(plainotext, 1, 2))

            Dim ststring As Integer = 6
            Dim u_count As Integer = 4
            Dim n_count As Integer = 30
            Dim up_count As Integer = 10
            Dim p_count As Integer = 20
            Dim binArray() As Byte
            Dim objectReader As System.IO.BinaryReader


            Dim fs As System.IO.FileStream
            ' Reads at most the first 136 bytes. A shorter file makes a later array index fail,
            ' and the error handler then returns False.
            fs = New System.IO.FileStream(Auth_File, System.IO.FileMode.Open)
            objectReader = New System.IO.BinaryReader(fs)
            binArray = objectReader.ReadBytes(136)
            fs.Close()
            objectReader.Close()

            ' Only even positions carry data: pArray takes bytes 2–40, nArray 44–102, uArray
            ' 106–124 and lArray 128–134. Index 0 of each array is left unused.
            For nOffset = 1 To 20
                pArray(nOffset) = binArray(nOffset * 2)  ' 40
            Next
            For nOffset = 1 To 30
                nArray(nOffset) = binArray(42 + nOffset * 2) '102
            Next
            For nOffset = 1 To 10
                uArray(nOffset) = binArray(104 + nOffset * 2)  '124
            Next
            For nOffset = 1 To 4
                lArray(nOffset) = binArray(126 + nOffset * 2)  '134
            Next

            checktext = ""
            For nOffset = 1 To 5
                ' The 20 check bytes form four blocks of five, each shifted by its own offset plus
                ' 6. A byte that would decode below zero is dropped. Example: with locOffset 78,
                ' byte 181 decodes to 181-78-6 = 97, "a".
                If Not (pArray(nOffset) - locOffset - ststring) < 0 Then
                    tempString = Chr(pArray(nOffset) - locOffset - ststring)
                    checktext = checktext & tempString
                End If
            Next nOffset

            ' next 5 characters are offset by 2nd number
            For nOffset = 6 To 10
                If Not (pArray(nOffset) - secondchar - ststring) < 0 Then
                    tempString = Chr(pArray(nOffset) - secondchar - ststring)
                    checktext = checktext & tempString
                End If
            Next nOffset

            ' next 5 characters are offset by 3rd number
            For nOffset = 11 To 15
                If Not (pArray(nOffset) - direction - ststring) < 0 Then
                    tempString = Chr(pArray(nOffset) - direction - ststring)
                    checktext = checktext & tempString
                End If
            Next nOffset

            ' next 5 characters are offset by 4th number
            For nOffset = 16 To 20
                If Not (pArray(nOffset) - plaintext - ststring) < 0 Then
                    tempString = Chr(pArray(nOffset) - plaintext - ststring)
                    checktext = checktext & tempString
                End If
            Next nOffset
            ' The decoded text must equal the fixed string exactly, so a dropped or mis-shifted
            ' byte fails the check.
            If checktext = "abcdefghij1234567890" Then
                customername = ""
                Dim nStr As String = ""

                ' The 30-byte name is decoded with the first offset plus 6, and RTrim then drops
                ' its trailing spaces.
                For nOffset = 1 To n_count
                    tempString = Chr(nArray(nOffset) - locOffset - ststring)
                    nStr = nStr & tempString
                Next
                customername = RTrim(nStr)

                Dim upStr As Object = ""
                Dim uStr As String = ""
                ' The ten bytes of uArray use the second offset, and the four of lArray use only
                ' the fixed 6. Each result is trimmed, and the four-character value is read with
                ' Val.
                For nOffset = 1 To up_count
                    tempString = Chr(uArray(nOffset) - secondchar - ststring)
                    uStr = uStr & tempString
                Next
                uStr = RTrim(uStr)
                upStr = uStr
                Dim thisVal As Integer = 0
                Dim val_as_string As String = ""

                For nOffset = 1 To u_count
                    tempString = Chr(lArray(nOffset) - ststring)
                    val_as_string = val_as_string & tempString
                Next

                val_as_string = RTrim(val_as_string)
                thisVal = Val(val_as_string)

            Else
                MsgBox("Invalid authorisation file." & vbCrLf & vbCrLf & plainotextSM & vbCrLf & vbCrLf & "Call Welvenex Technology", MsgBoxStyle.Exclamation, "CalsaVex")
                Read_BinaryAuth_File = False
            End If
        Else
            MsgBox("Authorisation file not found" & vbCrLf & vbCrLf & "ID " & plainotextSM & vbCrLf & vbCrLf & "Call Welvenex Technology", MsgBoxStyle.Exclamation, "CalsaVex")
            Read_BinaryAuth_File = False
        End If

exit_line:
        Exit Function

err_Read_BinaryAuth_File:
        Read_BinaryAuth_File = False
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Function


End Module
