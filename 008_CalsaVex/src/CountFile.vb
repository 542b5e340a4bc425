' Keeps the stock count on disk as a count file plus a backup copy under the outlet's folder, one
' quoted product code, item count and unit count per line. Write_Count_File writes every product
' with a nonzero count and then copies the file to the backup; Read_Count_File calls
' check_count_files to compare the pair before loading counts back into Products. Because the
' backup is made with File.Copy, which keeps the source's last write time, equal times on both
' files are taken to mean the pair is in step.
Option Strict Off
Option Explicit On
Module CountFile
	
	''' <summary>
	''' With startagain set, both files are deleted and nothing is loaded. Otherwise a missing count
	''' file is restored from the backup, an out-of-step pair only raises a warning, and any count
	''' file present is then read. Returns False only when an error occurs.
	''' </summary>
	Public Function Read_Count_File(ByVal barnum As Integer, ByVal startagain As Boolean) As Boolean
		On Error GoTo err_Read_Count_File
		
		Dim f As System.IO.StreamReader
		Dim string1 As String
		Dim str_len As Integer
		Dim endpos As Integer
		Dim csfile As Integer
		Dim what_to_do As Integer
		
		Read_Count_File = True
		
		Count_File = "\food" & outlet_dir & "\hf_count1.txt"
		Backup_File = "\food" & outlet_dir & "\hf_count1b.txt"
		
		If startagain = True Then
			If System.IO.File.Exists(Count_File) Then
				System.IO.File.Delete(Count_File)
			End If
			
			If System.IO.File.Exists(Backup_File) Then
				System.IO.File.Delete(Backup_File)
			End If
		Else
			what_to_do = check_count_files(Count_File, Backup_File)
			
			If what_to_do = 2 Then
				MsgBox("No Count file. Restoring from backup." & vbLf & "You should check the count is OK",  , "CalsaVex Food")
				' The copy carries the backup's last write time, so the restored pair compares
				' equal on the next check.
				System.IO.File.Copy(Backup_File, Count_File)
			ElseIf what_to_do = 3 Then 
				MsgBox("Count file and Backup file out of synch." & vbLf & "Call Welvenex Technology NOW!",  , "CalsaVex Food")
			End If
			
			If System.IO.File.Exists(Count_File) Then
				' Whatever code was returned, an existing count file is read; csfile stays 0 only
				' when no count file exists.
				If what_to_do = 1 Or what_to_do = 4 Then
					csfile = -1 ' read the file
				Else
					csfile = -1
				End If
			End If
		End If
		
		If csfile Then
			f = System.IO.File.OpenText(Count_File)
			endpos = 1
			
			While f.Peek >= 0
                string1 = f.ReadLine
                startpos = 1
                Dim prodcode As String
                prodcode = get_parameter(string1, True, False)
                Dim items As Integer
                ' Val turns a non-numeric field into 0 instead of raising, so a damaged count
                ' reads as zero.
                items = CInt(Val(get_parameter(string1, False, False)))
                Dim units As Integer
                units = CInt(Val(get_parameter(string1, False, True)))
                prod_index = FindProduct(prodcode)
                ' Counts for unknown codes are reported and dropped while the rest of the file is
                ' still read.
                If prod_index Then
                Products(prod_index).CloseItems = items
                Products(prod_index).CloseUnits = units
                Products(prod_index).Live = True
            Else
                MsgBox("Product " & prodcode & " in count file" & vbLf & "but not found in products file.", , "CalsaVex Food")
            End If
			
			End While
			f.Close()
            write_AuditTrail_File("Old Count file read")
        ElseIf System.IO.File.Exists(Count_File) Then
			System.IO.File.Delete(Count_File)
            write_AuditTrail_File("Old Count file deleted")
		End If
		
Fin_Read_Count_File: 
		Exit Function
		
err_Read_Count_File: 
		' f is still Nothing if the error came before the file was opened, which close_quietly
		' allows for.
		close_quietly(f)
		MsgBox(Err.Description)
		Read_Count_File = False
		Resume Fin_Read_Count_File
		Resume Next
	End Function
	
	''' <summary>
	''' The count file is recreated from scratch on each call, so it holds only the current nonzero
	''' counts.
	''' </summary>
	Public Function Write_Count_File(ByVal barnum As Integer) As Integer
		On Error GoTo err_Write_Count_File
		
		Dim f As System.IO.StreamWriter
		Dim i, items_counted As Integer
		
		Count_File = "\food" & outlet_dir & "\hf_Count1.txt"
		If System.IO.File.Exists(Count_File) Then
			System.IO.File.Delete(Count_File)
		End If
		
		f = System.IO.File.CreateText(Count_File)
		
		For i = 1 To num_products
			' only write out products with returns
			If ((Products(i).CloseItems <> 0) Or (Products(i).CloseUnits <> 0)) Then
            f.WriteLine("""" & Products(i).Code & """," & CStr(Products(i).CloseItems) & "," & CStr(Products(i).CloseUnits))
            items_counted = items_counted + 1
	    End If
		Next 
		
		f.Close()
		
		' The old backup is removed first because File.Copy without overwrite fails when the
		' target already exists.
		Backup_File = "\food" & outlet_dir & "\hf_Count1b.txt"
		If System.IO.File.Exists(Backup_File) Then
			System.IO.File.Delete(Backup_File)
		End If
		
		' A separate handler so a failed copy is reported as a backup problem, the count file
		' itself having been written.
		On Error GoTo err_Write_Count_File_2
		System.IO.File.Copy(Count_File, Backup_File)
Fin_Write_Count_File: 
		Exit Function
		
err_Write_Count_File: 
		close_quietly(f)
		MsgBox(Err.Description)
		MsgBox("Error writing the count file. You should restore the count from the backup when you next run the program.")
		Resume Fin_Write_Count_File
		Resume Next
		
err_Write_Count_File_2: 
		MsgBox(Err.Description)
		MsgBox("Error while backing up the count fileCheck the count when you restart.")
        Resume Fin_Write_Count_File
        Resume Next
    End Function

    ''' <summary>
    ''' Returns 0 if an error occurs before a code is assigned.
    ''' </summary>
    Public Function check_count_files(ByVal qfile As String, ByVal bfile As String) As Integer
        On Error GoTo err_check_count_files


        ' 1 means there is Q but no B file - so read Q
        ' 2 means there is B but no Q file - so copy B to Q
        ' 3 means synch error message
        ' 4 means Q and B files OK
        ' 5 means counting OK (no files)

        check_count_files = 0

        If System.IO.File.Exists(bfile) Then
            If System.IO.File.Exists(qfile) Then
                ' Times are compared exactly, so they match only when one file was produced from
                ' the other by File.Copy, as Write_Count_File and the restore step do; any later
                ' rewrite of one file gives code 3.
                If System.IO.File.GetLastWriteTime(bfile) = System.IO.File.GetLastWriteTime(qfile) Then
                    check_count_files = 4
                Else
                    check_count_files = 3
                End If
            Else
                check_count_files = 2
            End If
        Else
            If System.IO.File.Exists(qfile) Then
                check_count_files = 1
            Else
                check_count_files = 5
            End If
        End If

Fin_check_count_files:
        Exit Function

err_check_count_files:
        MsgBox(Err.Description)
        Resume Fin_check_count_files
        Resume Next

    End Function

    ''' <summary>
    ''' Disposes a reader or writer while ignoring errors, for error handlers where the stream may
    ''' be unopened or already closed.
    ''' </summary>
    Private Sub close_quietly(ByVal s As System.IDisposable)
        If s Is Nothing Then Exit Sub
        Try
            s.Dispose()
        Catch
        End Try
    End Sub

End Module
