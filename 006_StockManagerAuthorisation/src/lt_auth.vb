''' <summary>
''' Reads a fixed-layout byte file and recovers a company name from it, gated by a check string.
''' Bytes at even offsets 2 to 40 hold 20 encoded check values, and bytes at even offsets 44 to 102
''' hold 30 encoded name values. get_checkstring derives four keys from a customer number and
''' decodes the check values. Only when the result matches the expected text does get_company_name
''' subtract key_1 and the position constant from the name values to build the name.
''' </summary>
Module lt_auth
    Public Function get_company_name(ByRef companyname As String) As Boolean
        'function reads the license file and look's for a  checkstring matching the customer number
        'it returns the company name 

        Dim lv_filename As String
        Dim name_output As String
        Dim dummy_string As String
        Dim checkstring_dec(30) As Integer
        Dim checkstring_enc(20) As Integer
        Dim customer_number As Long
        Dim key_1 As Integer
        Dim key_2 As Integer
        Dim key_3 As Integer
        Dim key_4 As Integer
        Dim position_constant As Integer
        Dim chararray() As Byte

        ' ReadAllBytes replaces this array, so the file itself must hold at least 103 bytes or
        ' indexing throws out of this function.
        ReDim chararray(136)
        If My.Computer.FileSystem.FileExists(lt_auth_file) Then
            lv_filename = "C:\Stocks8\ltauth.txt"
            chararray = My.Computer.FileSystem.ReadAllBytes(lv_filename)
            For position_counter As Integer = 1 To 20
                ' Only even offsets are read; the odd bytes in between are ignored.
                checkstring_enc(position_counter) = chararray(position_counter * 2)
            Next
            For position_counter As Integer = 1 To 30
                checkstring_dec(position_counter) = chararray(position_counter * 2 + 42)
            Next
            position_constant = 6
            customer_number = 21160455
            ' The keys come back through ByRef, and key_1 is reused below to decode the name.
            dummy_string = get_checkstring(customer_number, checkstring_enc, key_1, key_2, key_3, key_4)
            name_output = ""
            If dummy_string = "abcdefghij1234567890" Then
                name_output = ""
                ' Only the first 20 of the 30 name values are decoded, and RTrim then removes
                ' trailing spaces.
                For i As Integer = 1 To 20
                    Dim lv_check_char As String
                    ' A value below key_1 + 6 makes Chr receive a negative number and throw.
                    lv_check_char = Chr(checkstring_dec(i) - key_1 - position_constant)
                    name_output &= lv_check_char
                Next
                companyname = RTrim(name_output)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Decodes 20 check values into text, using a different key for each group of five, and returns
    ''' the keys derived from the customer number.
    ''' </summary>
    Private Function get_checkstring(ByVal NCustomerNumber As Long, ByVal checkstrg() As Integer, ByRef key1 As Integer, _
                                     ByRef key2 As Integer, ByRef key3 As Integer, ByRef key4 As Integer) As String
        Dim nChar As String
        Dim checksum1 As String
        Dim i As Integer
        Dim position_constant As Integer
        position_constant = 6

        ' The keys pair digits from the right. For example, 12345678 gives key1 = 8 + 10*7 = 78,
        ' key2 = 56, key3 = 34 and key4 = 12. A number with fewer than eight digits makes Mid
        ' return "", which Val turns into 0.
        key1 = CInt((Val(Microsoft.VisualBasic.Right(CStr(NCustomerNumber), 1))) + (10 * (Val(Mid(CStr(NCustomerNumber), 7, 1)))))
        key2 = CInt((Val(Mid(CStr(NCustomerNumber), 6, 1))) + (10 * (Val(Mid(CStr(NCustomerNumber), 5, 1)))))
        key3 = CInt((Val(Mid(CStr(NCustomerNumber), 4, 1))) + (10 * (Val(Mid(CStr(NCustomerNumber), 3, 1)))))
        key4 = CInt((Val(Mid(CStr(NCustomerNumber), 2, 1))) + (10 * (Val(Mid(CStr(NCustomerNumber), 1, 1)))))
        checksum1 = ""
        For i = 1 To 5
            ' A value that would decode below zero is skipped rather than raising, so the result
            ' can be shorter than 20 characters and then fails the caller's comparison.
            If (checkstrg(i) - key1 - position_constant) >= 0 Then
                nChar = Chr(checkstrg(i) - key1 - position_constant)
                checksum1 = checksum1 & nChar
            End If
        Next i

        For i = 6 To 10
            If (checkstrg(i) - key2 - position_constant) >= 0 Then
                nChar = Chr(checkstrg(i) - key2 - position_constant)
                checksum1 = checksum1 & nChar
            End If
        Next i

        For i = 11 To 15
            If (checkstrg(i) - key3 - position_constant) >= 0 Then
                nChar = Chr(checkstrg(i) - key3 - position_constant)
                checksum1 = checksum1 & nChar
            End If
        Next i

        For i = 16 To 20
            If (checkstrg(i) - key4 - position_constant) >= 0 Then
                nChar = Chr(checkstrg(i) - key4 - position_constant)
                checksum1 = checksum1 & nChar
            End If
        Next i
        Return checksum1
    End Function
End Module
