''' <summary>
''' Appends one-line change records to the file named by Changes_File, each tagged ADDBCODE, ADDPRO,
''' CHGWT, CHGSP or CHGLOC followed by comma-separated fields. Each writer opens the file in append
''' mode, writes one line, flushes and closes, so the record is on disk when the call returns. On an
''' error, each writer shows the error text in a message box and returns without telling the caller.
''' read_Changes_File reads ADDBCODE records back and copies their first four barcodes onto the
''' matching entries in Products, looked up by product code.
''' </summary>
Module ChangesFile
    ''' <summary>
    ''' The record is ADDBCODE, the product code, then six barcode and factor pairs in that order.
    ''' read_Changes_File depends on each factor following its barcode.
    ''' </summary>
    Public Sub write_Changes_File_BC(ByVal prodindex As Integer)
        On Error GoTo write_Changes_File_BC_error

        ' File.AppendText creates the file when it does not exist, so the first record needs no
        ' separate setup.
        Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(Changes_File)
        sw.WriteLine("ADDBCODE," & Products(prodindex).Code & "," & _
                         Products(prodindex).Barcode1 & "," & Products(prodindex).BCFactor1 & "," & _
                         Products(prodindex).Barcode2 & "," & Products(prodindex).BCFactor2 & "," & _
                         Products(prodindex).Barcode3 & "," & Products(prodindex).BCFactor3 & "," & _
                         Products(prodindex).Barcode4 & "," & Products(prodindex).BCFactor4 & "," & _
                         Products(prodindex).Barcode5 & "," & Products(prodindex).BCFactor5 & "," & _
                         Products(prodindex).Barcode6 & "," & Products(prodindex).BCFactor6)
        sw.Flush()
        sw.Close()
write_Changes_File_BC_exit:
        Exit Sub
write_Changes_File_BC_error:
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        Resume write_Changes_File_BC_exit
        Resume Next
    End Sub

    ''' <summary>
    ''' Code, description, size description and size number are wrapped in double quotes, while
    ''' section and subsection are not. A fixed 0.00 field comes before the price. With
    ''' TriState.False the price has no thousands separator, so 1234.5 is written as 1234.50.
    ''' </summary>
    Public Sub write_Changes_File_AP(ByVal prodcode As String, ByVal proddesc As String, _
                                     ByVal section As String, ByVal subsection As String, _
                                     ByVal sizedesc As String, ByVal sizenumber As Integer, _
                                     ByVal sellprice As Single, ByVal sizecode As Single)
        On Error GoTo write_Changes_File_AP_error

        Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(Changes_File)
        sw.WriteLine("ADDPRO," & Chr(34) & prodcode & Chr(34) & "," & Chr(34) & proddesc & Chr(34) & "," & section & "," & _
                      subsection & "," & Chr(34) & sizedesc & Chr(34) & "," & Chr(34) & sizenumber & Chr(34) & "," & _
                      FormatNumber(0, 2) & "," & FormatNumber(sellprice, 2, , , TriState.False) & "," & sizecode)
        sw.Flush()
        sw.Close()
write_Changes_File_AP_exit:
        Exit Sub
write_Changes_File_AP_error:
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        Resume write_Changes_File_AP_exit
        Resume Next
    End Sub

    'CHGWT,290030041434,10,20,21
    Public Sub write_Changes_File_WT(ByVal prodcode As String, _
                 ByVal minwt As Integer, ByVal maxwt As Integer, ByVal opticwt As Integer)
        On Error GoTo write_Changes_File_WT_error

        Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(Changes_File)
        ' The three weights are written as plain integers in the order minimum, maximum, optic.
        sw.WriteLine("CHGWT," & prodcode & "," & minwt & "," & maxwt & "," & opticwt)
        sw.Flush()
        sw.Close()
write_Changes_File_WT_exit:
        Exit Sub
write_Changes_File_WT_error:
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        Resume write_Changes_File_WT_exit
        Resume Next
    End Sub

    'CHGSP, prodcode, barnum, newsp
    Public Sub write_Changes_File_SP(ByVal prodcode As String, ByVal barnum As Integer, _
                                     ByVal newsp As Single)
        On Error GoTo write_Changes_File_SP_error

        Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(Changes_File)
        ' The price is written with two decimals and no thousands separator, so 3.5 becomes 3.50.
        sw.WriteLine("CHGSP," & prodcode & "," & barnum & "," & FormatNumber(newsp, 2, , , TriState.False))
        sw.Flush()
        sw.Close()
write_Changes_File_SP_exit:
        Exit Sub
write_Changes_File_SP_error:
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        Resume write_Changes_File_SP_exit
        Resume Next
    End Sub

    'CHGLOC, prodbarnumber, loc_num, "newlocationname"
    Public Sub write_Changes_File_AL(ByVal barnumber As Integer, ByVal loc_num As Integer, _
                                     ByVal newLocationName As String)
        On Error GoTo write_Changes_File_AL_error

        Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(Changes_File)
        ' This record quotes its own tag and separates fields with a comma and a space. Bar 2,
        ' location 5 and name Cellar give "CHGLOC", 2, 5, "Cellar".
        sw.WriteLine(Chr(34) & "CHGLOC" & Chr(34) & ", " & barnumber & ", " & loc_num & ", " & Chr(34) & _
                      newLocationName & Chr(34))
        sw.Flush()
        sw.Close()
write_Changes_File_AL_exit:
        Exit Sub
write_Changes_File_AL_error:
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        Resume write_Changes_File_AL_exit
        Resume Next
    End Sub

    Public Function check_Changes_File() As Boolean
        Return True
        On Error GoTo check_Changes_File_error
        Dim ableToContinue As Boolean = True

        If System.IO.File.Exists(Changes_File) Then
            If MsgBox("Add to existing changes file?", MsgBoxStyle.YesNo, "CalsaVex") = MsgBoxResult.Yes Then
                read_Changes_File()
            Else
                System.IO.File.Delete(Changes_File)
            End If

        End If

check_Changes_File_exit:
        Return ableToContinue

check_Changes_File_error:
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        ableToContinue = False
        Resume check_Changes_File_exit
        Resume Next


    End Function

    ''' <summary>
    ''' Each ADDBCODE line is parsed by finding commas in pairs and taking the text between them.
    ''' The parse stops quietly when an expected comma is missing. The function returns -1 after a
    ''' complete read and 0 after an error, because the return value is set only on the normal path.
    ''' </summary>
    Public Function read_Changes_File() As Integer

        Dim Barcode1 As String
        Dim Barcode2 As String
        Dim Barcode3 As String
        Dim Barcode4 As String
        Dim sr As System.IO.StreamReader = Nothing

        On Error GoTo read_Changes_File_error


        If System.IO.File.Exists(Changes_File) Then

            sr = System.IO.File.OpenText(Changes_File)

            ' Peek returns -1 at end of stream, so the loop reads every line, including blank
            ' ones.
            Do While (sr.Peek() >= 0)

                Dim myline As String = sr.ReadLine()

                ' A line is recognised only when the tag starts at the first character.
                If Mid(myline, 1, 8) = "ADDBCODE" Then
                    Dim first_comma As Integer
                    Dim second_comma As Integer
                    Dim prodcode As String
                    Dim prodindex As Integer

                    first_comma = InStr(1, myline, ",")
                    If first_comma <> 0 Then
                        second_comma = InStr(first_comma + 1, myline, ",")
                        If second_comma <> 0 Then
                            ' Each field lies between two commas. For ,ABC, with the first comma
                            ' at 1 and the next at 5, Mid(line, 2, 3) gives ABC.
                            prodcode = Trim(Mid(myline, first_comma + 1, second_comma - first_comma - 1))
                            first_comma = second_comma
                            second_comma = InStr(first_comma + 1, myline, ",")
                            If second_comma <> 0 Then
                                Barcode1 = Trim(Mid(myline, first_comma + 1, second_comma - first_comma - 1))
                                ' Each barcode is followed by its factor field, which is skipped.
                                first_comma = InStr(second_comma + 1, myline, ",")
                                second_comma = InStr(first_comma + 1, myline, ",")
                                If first_comma <> 0 AndAlso second_comma <> 0 Then
                                    Barcode2 = Trim(Mid(myline, first_comma + 1, second_comma - first_comma - 1))
                                    first_comma = InStr(second_comma + 1, myline, ",")
                                    second_comma = InStr(first_comma + 1, myline, ",")
                                    If first_comma <> 0 AndAlso second_comma <> 0 Then
                                        Barcode3 = Trim(Mid(myline, first_comma + 1, second_comma - first_comma - 1))
                                        first_comma = InStr(second_comma + 1, myline, ",")
                                        second_comma = InStr(first_comma + 1, myline, ",")
                                        ' In records from write_Changes_File_BC, the fourth
                                        ' barcode is followed by its factor and two more pairs, so
                                        ' its closing comma is always present.
                                        If first_comma <> 0 AndAlso second_comma <> 0 Then Barcode4 = Trim(Mid(myline, first_comma + 1, second_comma - first_comma - 1)) Else Barcode4 = ""
                                        ' A result of 0 is treated as no match, and that product
                                        ' is left unchanged. Barcodes five and six in the record
                                        ' are never read.
                                        prodindex = FindProduct(prodcode)
                                        If prodindex <> 0 Then
                                            Products(prodindex).Barcode1 = CLng(Barcode1)
                                            Products(prodindex).Barcode2 = CLng(Barcode2)
                                            Products(prodindex).Barcode3 = CLng(Barcode3)
                                            Products(prodindex).Barcode4 = CLng(Barcode4)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Loop

            sr.Close()

        End If

        read_Changes_File = -1

read_Changes_File_exit:
        Exit Function

read_Changes_File_error:
        ' The reader is closed here too, so the file is not held open after a read fails partway
        ' through.
        If sr IsNot Nothing Then sr.Close()
        Dim msgstring As String
        msgstring = Err.Description
        MsgBox(msgstring)
        Resume read_Changes_File_exit
        Resume Next
    End Function

End Module
