Option Explicit On
Option Strict On

Imports System.IO.File
Imports System.Math

''' <summary>
''' Reads and writes each bar's closing counts, with a backup copy per bar.
''' </summary>
Module CountFile

    'checks for count file

    Public Function Read_Count_File(ByVal barnum As Integer, ByVal startagain As Boolean) As Boolean


        'loads the closing counts from the count file into the products array
        Dim Count_Stream As System.IO.StreamReader
        Dim prod_line As String
        Dim bc As String
        Dim ic As Integer
        Dim uc As Integer
        Dim counts_found As Integer
        Dim load_counts As Boolean

        On Error GoTo ErrorTrap

        ' Stays True unless an error occurs.
        Read_Count_File = True
        'pass the current countfile in
        Count_File = home_path & outlet_dir & "\hh_count" & barnum & ".txt"
        Backup_File = home_path & outlet_dir & "\hh_count" & barnum & "b.txt"

        ' Both files are deleted and load_counts stays False, so no counts are loaded.
        If startagain Then
            If System.IO.File.Exists(Count_File) Then
                Delete(Count_File)
            End If
            If System.IO.File.Exists(Backup_File) Then
                Delete(Backup_File)
            End If
        Else
            counts_found = CountFile.check_count_files(Count_File, Backup_File)
            Select Case counts_found
                Case 2
                    MsgBox("No Count file. Restoring from backup." & vbLf _
                      & "You should check the count is OK", MsgBoxStyle.OkOnly, "CalsaVex")
                    ' Status 2 means the count file is absent, so Copy has no existing target to
                    ' fail on.
                    Copy(Backup_File, Count_File)
                ' The mismatch only warns; the count file is still loaded below.
                Case 3
                    MsgBox("Count file and Backup file out of synch." & vbLf _
                      & "Call Welvenex Technology NOW!", MsgBoxStyle.OkOnly, "CalsaVex")
            End Select
            ' Any existing count file is loaded whatever the status. Status 5 leaves load_counts
            ' False.
            If System.IO.File.Exists(Count_File) Then
                If counts_found = 1 Or counts_found = 4 Then
                    load_counts = True
                Else
                    load_counts = True
                End If
            End If
        End If

        If load_counts Then
            Count_Stream = System.IO.File.OpenText(Count_File)
            Dim fileline As Integer = 1
            While Count_Stream.Peek() >= 0
                'Get the next parameters from the count file...
                prod_line = Count_Stream.ReadLine()
                startpos = 1
                bc = get_parameter(prod_line, True, False)
                ' Val gives 0 for non-numeric text, so a bad field loads as a zero count.
                ic = CInt(Val(get_parameter(prod_line, False, False)))
                uc = CInt(Val(get_parameter(prod_line, False, True)))

                prod_index = FindProducts.FindProduct(bc)

                ' An index of 0 means the code was not found. That line is reported and skipped,
                ' and reading continues.
                If Not prod_index = 0 Then

                    'Note FindProduct is used when a scan occurs
                    'so the index stored in the count file is NOT used

                    products(prod_index).CloseItems = ic
                    products(prod_index).CloseUnits = uc
                    products(prod_index).Live = True
                Else
                    MsgBox("Product " & bc & " in count file" & vbLf _
                        & "but not found in products file.", MsgBoxStyle.OkOnly, "CalsaVex")
                End If
            End While
            Count_Stream.Close()
            AuditTrailFile.write_AuditTrail_File("Old Count file read")
        Else
            If System.IO.File.Exists(Count_File) Then
                Delete(Count_File)
                AuditTrailFile.write_AuditTrail_File("Old Count file deleted")
            End If
        End If

Finish:
        Exit Function
ErrorTrap:
        MsgBox(Err.Description)
        Read_Count_File = False
        close_quietly(Count_Stream)
        Resume Finish
        Resume Next
    End Function

    'if the count file is ok this removes any products with zero stock level
    'then writes the count file.

    Public Function Write_Count_File(ByVal barnum As Integer) As Integer
        Dim Write_Count As Integer
        On Error GoTo ErrorTrap

        Dim Count_Stream As System.IO.StreamWriter

        Dim i As Integer
        ' Upper-case names refer to the same files as the lower-case names read above, since
        ' Windows file names ignore case.
        Count_File = home_path & outlet_dir & "\HH_Count" & barnum & ".TXT"

        If System.IO.File.Exists(Count_File) Then
            Delete(Count_File)
        End If
        Count_Stream = System.IO.File.CreateText(Count_File)
        For i = 1 To num_products
            ' Only products with a nonzero item or unit count are written. Products not in the
            ' file are left unchanged when it is read back.
            If Not (products(i).CloseItems = 0) Or Not (products(i).CloseUnits = 0) Then
                Count_Stream.WriteLine(Chr(34) & products(i).Code & Chr(34) & "," _
                                & CStr(products(i).CloseItems) & "," _
                                & CStr(products(i).CloseUnits))
                Write_Count = Write_Count + 1
            End If
        Next
        Count_Stream.Close()

        Write_Count_File = Write_Count
        Backup_File = home_path & outlet_dir & "\HH_Count" & barnum & "b.TXT"

        ' Copy does not overwrite, so the old backup is removed first.
        If System.IO.File.Exists(Backup_File) Then
            Delete(Backup_File)
        End If

        ' Switches to a separate handler because the count file is already complete at this point.
        On Error GoTo ErrorTrap1
        ' File.Copy keeps the source's last write time, so a finished pair compares equal (status
        ' 4) in check_count_files.
        Copy(Count_File, Backup_File)

Finish:
        Exit Function
ErrorTrap:
        MsgBox(Err.Description)
        close_quietly(Count_Stream)
        MsgBox("Error writing the count file. You should restore the count from the backup when you next run the program.")
        Resume Finish
        Resume Next
ErrorTrap1:
        MsgBox(Err.Description)
        MsgBox("Error while backing up the count fileCheck the count when you restart.")
        Resume Finish
        Resume Next
    End Function
    Private Sub close_quietly(ByVal s As System.IDisposable)
        If s Is Nothing Then Exit Sub
        Try
            s.Dispose()
        Catch
        End Try
    End Sub
    Public Function check_count_files(ByVal qfile As String, ByVal bfile As String) As Integer

        'Returns 1 if Backup does not exist and Q file does exist
        'Returns 2 if Backup does exist and Q file does not exist
        'Returns 3 if both exist and they are not the same age
        'Returns 4 if both exist and they  are the same age.
        'Returns 5 if neither exists

        On Error GoTo ErrorTrap
        ' Stays 0 only if an error occurs before a status is set.
        check_count_files = 0  'File status unknown

        'Check  the Backup file first
        If System.IO.File.Exists(bfile) Then
            'Does the q file exist?

            If System.IO.File.Exists(qfile) Then
                ' The times must match exactly. Any later write to either file gives status 3.
                If GetLastWriteTime(bfile) = GetLastWriteTime(qfile) Then
                    check_count_files = 4

                Else
                    check_count_files = 3
                End If
            Else
                check_count_files = 2
            End If

        Else
            'Does the q file exist?

            If System.IO.File.Exists(qfile) Then
                check_count_files = 1
            Else
                check_count_files = 5

            End If
        End If

Finish:
        Exit Function

ErrorTrap:
        MsgBox(Err.Description)
        Resume Finish
        Resume Next
    End Function


End Module
