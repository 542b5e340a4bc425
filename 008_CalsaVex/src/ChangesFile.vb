' Records product edits as comma-separated lines appended to the changes file, one record per
' call, each tagged with a record name such as ADDBCODE, ADDPRO, CHGWT, CHGSP or CHGLOC. Each
' writer opens the file for appending, writes one line and closes it, so records build up in call
' order across calls and sessions. read_Changes_File goes the other way: it scans the file and
' applies ADDBCODE records back to the in-memory Products array. Errors in any routine are shown
' in a message box and the routine returns without rethrowing.
Option Strict Off
Option Explicit On
Module ChangesFile
	
	''' <summary>
	''' Builds the ADDBCODE record from the product at prodindex: the code, then six barcode and
	''' factor pairs in order, as ADDBCODE,code,b1,f1,...,b6,f6, with no quoting, which is the
	''' layout read_Changes_File parses.
	''' </summary>
	Public Sub write_Changes_File_BC(ByVal prodindex As Integer)
		On Error GoTo err_write_Changes_File
		
		Dim f As System.IO.StreamWriter
		
		
        ' AppendText creates the file when it is missing and otherwise writes at its end, so
        ' earlier records are kept.
        f = System.IO.File.AppendText(Changes_File)
		f.WriteLine("ADDBCODE," & Products(prodindex).Code & "," & CStr(Products(prodindex).Barcode1) & "," & CStr(Products(prodindex).BCFactor1) & "," & CStr(Products(prodindex).Barcode2) & "," & CStr(Products(prodindex).BCFactor2) & "," & CStr(Products(prodindex).Barcode3) & "," & CStr(Products(prodindex).BCFactor3) & "," & CStr(Products(prodindex).Barcode4) & "," & CStr(Products(prodindex).BCFactor4) & "," & CStr(Products(prodindex).Barcode5) & "," & CStr(Products(prodindex).BCFactor5) & "," & CStr(Products(prodindex).Barcode6) & "," & CStr(Products(prodindex).BCFactor6))
        f.Flush()
		f.Close()
		
Fin_write_Changes_File: 
		Exit Sub
		
err_write_Changes_File: 
		MsgBox(Err.Description)
		Resume Fin_write_Changes_File
		Resume Next
		
	End Sub
	
	Public Sub write_Changes_File_AP(ByVal prodcode As String, ByVal proddesc As String, ByVal Section As Integer, ByVal sizedesc As String, ByVal sizenumber As Integer, ByVal costprice As String, ByVal sizecode As Single)
		On Error GoTo err_write_Changes_File
		
		Dim f As System.IO.StreamWriter
        f = System.IO.File.AppendText(Changes_File)
		' Text fields are wrapped in double quotes while section and cost are written bare, with a
		' literal 0 after the section and a quoted 0.00 after the cost; code AB1, section 3, size
		' number 2 and cost 1.20 give ADDPRO,"AB1","desc",3,0,"size","2",1.20, "0.00",sizecode.
		f.WriteLine("ADDPRO,""" & prodcode & """,""" & proddesc & """," & CStr(Section) & ",0,""" & sizedesc & """,""" & CStr(sizenumber) & """," & costprice & ", ""0.00""," & CStr(sizecode))
		f.Flush()
		f.Close()
Fin_write_Changes_File: 
		Exit Sub
		
err_write_Changes_File: 
		MsgBox(Err.Description)
		Resume Fin_write_Changes_File
		Resume Next
	End Sub
	
	Public Sub write_Changes_File_WT(ByVal prodcode As String, ByVal minwt As Integer, ByVal maxwt As Integer, ByVal opticwt As Integer)
		On Error GoTo err_write_Changes_File
		
		Dim f As System.IO.StreamWriter
        f = System.IO.File.AppendText(Changes_File)
		' Weights are written as plain integers in min, max, optic order after the unquoted
		' product code.
		f.WriteLine("CHGWT," & prodcode & "," & CStr(minwt) & "," & CStr(maxwt) & "," & CStr(opticwt))
		f.Flush()
		f.Close()
Fin_write_Changes_File: 
		Exit Sub
		
err_write_Changes_File: 
		MsgBox(Err.Description)
		Resume Fin_write_Changes_File
		Resume Next
	End Sub
	
	Public Sub write_Changes_File_SP(ByVal prodcode As String, ByVal barnum As Integer, ByVal newsp As Single)
		On Error GoTo err_write_Changes_File
		
		Dim f As System.IO.StreamWriter
		
        f = System.IO.File.AppendText(Changes_File)
		' Two decimals with grouping turned off, so a price of 1234.5 is written as 1234.50 with
		' no thousands separator that would add an extra comma-separated field.
		f.WriteLine("CHGSP," & prodcode & "," & CStr(barnum) & "," & FormatNumber(newsp, 2, , , TriState.False))
		f.Flush()
		f.Close()
		
Fin_write_Changes_File: 
		Exit Sub
		
err_write_Changes_File: 
		MsgBox(Err.Description)
		Resume Fin_write_Changes_File
		Resume Next
	End Sub
	
	Public Sub write_Changes_File_AL(ByVal barnumber As Integer, ByVal loc_num As Integer, ByVal newLocationName As String)
		On Error GoTo err_write_Changes_File
		
		Dim f As System.IO.StreamWriter
        f = System.IO.File.AppendText(Changes_File)
		' The record name and location name are quoted, the second field is always 0 and barnumber
		' does not appear in the line.
		f.WriteLine("""CHGLOC"",0, " & CStr(loc_num) & ", """ & newLocationName & """")
		f.Flush()
		f.Close()
Fin_write_Changes_File: 
		Exit Sub
		
err_write_Changes_File: 
		MsgBox(Err.Description)
		Resume Fin_write_Changes_File
		Resume Next
	End Sub
	
	Public Function check_Changes_File() As Boolean
        Return True
		On Error GoTo err_check_Changes_File
		
		Dim f As System.IO.StreamReader
		Dim inputstring As String
		Dim quote_pos As Integer
		Dim comma_pos As Integer
		Dim prodcode As String
		Dim value1, value2, value3, value4 As String
		Dim prodindex As Integer
		
		check_Changes_File = True

        If System.IO.File.Exists(Changes_File) Then
            If MsgBox("Add to existing changes file?", MsgBoxStyle.YesNo, "CalsaVex Food") = MsgBoxResult.Yes Then
                read_Changes_File()
            Else
                System.IO.File.Delete(Changes_File)
            End If
        End If

Fin_check_Changes_File: 
		Exit Function
		
err_check_Changes_File: 
		MsgBox(Err.Description)
		check_Changes_File = False
		Resume Fin_check_Changes_File
		Resume Next
	End Function
	
	''' <summary>
	''' Only ADDBCODE lines are parsed and only their first four barcodes are applied; factor fields
	''' and barcodes five and six are stepped over. Returns -1 after a full pass or when no file
	''' exists, and 0 when an error stops the scan.
	''' </summary>
	Public Function read_Changes_File() As Integer
		On Error GoTo err_read_Changes_File
		
		Dim f As System.IO.StreamReader
		Dim inputstring As String
		Dim quote_pos As Integer
		Dim comma_pos As Integer
		Dim prodcode As String
		Dim value1, value2, value3, value4 As String
		Dim prodindex As Integer
		
		
		
		If System.IO.File.Exists(Changes_File) Then
		f = System.IO.File.OpenText(Changes_File)
		
		While f.Peek >= 0
            inputstring = f.ReadLine
			
			' This only matches when the record name starts at the first character.
			If Mid(inputstring, 1, 8) = "ADDBCODE" Then
				comma_pos = InStr(1, inputstring, ",")
				If comma_pos Then
					quote_pos = InStr(comma_pos + 1, inputstring, ",")
					If quote_pos Then
						' This takes the text between two commas.
						' For X,12345, the commas are at 2 and 8, so Mid(s, 3, 5) gives 12345.
						prodcode = Trim(Mid(inputstring, comma_pos + 1, quote_pos - comma_pos - 1))
						comma_pos = quote_pos
						quote_pos = InStr(comma_pos + 1, inputstring, ",")
						If quote_pos Then
							value1 = Trim(Mid(inputstring, comma_pos + 1, quote_pos - comma_pos - 1))
							' From here each comma search first skips the factor field, so with
							' ADDBCODE,P1,111,1,222,2 the search after 111 lands on the comma
							' following 1 and the next field taken is 222.
							comma_pos = InStr(quote_pos + 1, inputstring, ",")
							quote_pos = InStr(comma_pos + 1, inputstring, ",")
							If quote_pos Then
								value2 = Trim(Mid(inputstring, comma_pos + 1, quote_pos - comma_pos - 1))
								comma_pos = InStr(quote_pos + 1, inputstring, ",")
								quote_pos = InStr(comma_pos + 1, inputstring, ",")
								If quote_pos Then
									value3 = Trim(Mid(inputstring, comma_pos + 1, quote_pos - comma_pos - 1))
									' The fourth barcode ends at the comma before its factor.
									comma_pos = InStr(quote_pos + 1, inputstring, ",")
									quote_pos = InStr(comma_pos + 1, inputstring, ",")
									value4 = Trim(Mid(inputstring, comma_pos + 1, quote_pos - comma_pos - 1))
									prodindex = FindProduct(prodcode)
									' A nonzero index from FindProduct is treated as found; lines
									' for unknown codes are skipped without a message.
									If prodindex Then
										' CLng raises an error for an empty or non-numeric field,
										' which sends control to the handler and ends the scan, so
										' later lines are not applied.
										Products(prodindex).Barcode1 = CLng(value1)
										Products(prodindex).Barcode2 = CLng(value2)
										Products(prodindex).Barcode3 = CLng(value3)
										Products(prodindex).Barcode4 = CLng(value4)
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		End While
		
		f.Close()
		End If
		read_Changes_File = -1
Fin_read_Changes_File: 
		Exit Function
		
err_read_Changes_File: 
		MsgBox(Err.Description)
		' f is still Nothing when the error comes before the file is opened, hence the check.
		If Not f Is Nothing Then f.Close()
		Resume Fin_read_Changes_File
		Resume Next
	End Function
	
	
End Module
