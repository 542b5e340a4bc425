''' <summary>
''' Keeps the audit trail as plain text lines. Each writing call opens the file for append, writes,
''' and closes it, so nothing stays open between calls. open_AuditTrail_File starts or continues the
''' file with a restart line, and close_AuditTrail_File adds an end line. write_AuditTrail_File
''' appends entries after checking that flag_file exists, and the insert_ helpers write through it
''' and then copy files to backup. get_audit_trail_counts reads the file back to mark, in
''' LocationCounts, which barcode and location pairs have count lines, using get_loc_num and
''' get_bar_num to parse change lines.
''' </summary>
Module AuditTrailFile

    Public Function open_AuditTrail_File(ByVal startagain As Boolean) As Boolean

        On Error GoTo err_open_AuditTrail_File

        Dim at_file As IO.StreamWriter


        ' With startagain True, an existing file is deleted and recreated empty. With False it is
        ' kept, so the restart line below is appended to the old trail. A missing file is always
        ' created.
        If IO.File.Exists(Audit_Trail_File) Then
            If startagain Then
                IO.File.Delete(Audit_Trail_File)
                at_file = IO.File.CreateText(Audit_Trail_File)
                at_file.Flush()
                at_file.Close()
            End If
        Else
            at_file = IO.File.CreateText(Audit_Trail_File)
            at_file.Flush()
            at_file.Close()
        End If

        ' Open AT file for appending
        at_file = IO.File.AppendText(Audit_Trail_File)
        ' The timestamp gives day, abbreviated month and 24-hour time, with no year.
        at_file.WriteLine("Audit Restart  " & Format(Now(), "d MMM H:mm"))

        at_file.Flush()
        at_file.Close()

        open_AuditTrail_File = True

exit_line:
        Exit Function

err_open_AuditTrail_File:

        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Function

    Public Function close_AuditTrail_File() As Boolean

        On Error GoTo err_close_AuditTrail_File

        Dim at_file As IO.StreamWriter

        ' Skips the end line when the audit file path is empty, but still returns True.
        If Audit_Trail_File <> "" Then

            ' Open AT file for appending
            at_file = IO.File.AppendText(Audit_Trail_File)
            at_file.WriteLine("Audit End  " & Format(Now(), "d MMM H:mm"))
            at_file.Flush()
            at_file.Close()
        End If
        close_AuditTrail_File = True

exit_line:
        Exit Function

err_close_AuditTrail_File:
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Function

    Public Function write_AuditTrail_File(ByVal audit_trail_entry As String) As Integer

        On Error GoTo err_write_AuditTrail_File

        Dim at_file As IO.StreamWriter

        ' A missing flag_file triggers a recovery check. If the audit file still exists, the flag
        ' is created and a note is logged before the requested entry; the nested call passes
        ' through this same check before appending the note.
        If Not IO.File.Exists(flag_file) Then
            If IO.File.Exists(Audit_Trail_File) Then
                create_flag_file()
                write_AuditTrail_File("Retrieve count while CalsaVex open detected")
            Else
                ' If the audit file is also gone, the outlet is backed up, its count and the
                ' changes file are removed, and a tech audit entry is written. The process is then
                ' killed, so nothing after Kill runs and the requested entry is never written.
                MsgBox("You may have performed a ""Send Products"" for this outlet whilst Calsavex is running. This has cleared the count. Calsavex will now exit.", MsgBoxStyle.Critical, "Error")
                MsgBox("If this was intended, re-open Calsavex to start a new count." & vbCrLf & vbCrLf & "Otherwise, restore the most recent system backup for the outlet to recover the count.", MsgBoxStyle.Critical, "Error")
                backup_outlet(outlet_id, "S"c, True)
                clear_count(outlet_id)
                IO.File.Delete(Changes_File)
                Dim currentProcess As Process = Process.GetCurrentProcess
                write_TechAuditTrail_File("Send products while CalsaVex open detected")
                currentProcess.Kill()
                Return 0
            End If
        End If

        ' The entry goes on as one new line at the end of the file.
        at_file = IO.File.AppendText(Audit_Trail_File)
        at_file.WriteLine(audit_trail_entry)
        at_file.Flush()
        at_file.Close()
        at_file = Nothing

exit_line:
        Exit Function

err_write_AuditTrail_File:
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Function

    Public Sub insert_audit_flag(ByVal comment As String)

        write_AuditTrail_File("Comment    " & comment)
        copy_files_to_backup(outlet_id, "A"c, False)

    End Sub

    Public Sub insert_count_flag()

        ' -1 means the counter is waiting to be reset: the reset line is written and the counter
        ' set to 0. Otherwise the current value is logged, e.g. 7 gives "Count Check 7".
        If Count_Since_Flag = -1 Then
            ' flag ready for next count
            write_AuditTrail_File("Count Check Reset")
            Count_Since_Flag = 0
        Else
            write_AuditTrail_File("Count Check " & Count_Since_Flag)
        End If

        copy_files_to_backup(outlet_id, "A"c, False)

    End Sub

    Public Sub get_audit_trail_counts()

        Dim l As Integer
        Dim cur_loc_num As Integer
        Dim cur_bar_num As Integer

        ' LocationCounts is indexed by barcode 0–30 and location 0–101. All entries are cleared
        ' before the rescan so marks from an earlier read do not survive.
        For cur_bar_num = 0 To 30
            For cur_loc_num = 0 To 101
                LocationCounts(cur_bar_num, cur_loc_num) = False
            Next
        Next

        ' Count lines before any change line are recorded against barcode 1, location 1.
        cur_loc_num = 1
        cur_bar_num = 1

        Using objReader As IO.TextReader = New IO.StreamReader(Audit_Trail_File)
            Dim line As String
            line = objReader.ReadLine()

            Do While Not line Is Nothing
                ' process counts
                If line.StartsWith("  ") Then
                    ' Each indented line marks the current pair as counted; repeated counts just
                    ' set True again.
                    LocationCounts(cur_bar_num, cur_loc_num) = True
                    ' if a location change
                ElseIf line.StartsWith("Change Loc") Then
                    cur_loc_num = get_loc_num(line)
                    ' if a barcode change
                ElseIf line.StartsWith("Change Bar") Then
                    ' A barcode change resets the location to 1, so location changes only apply
                    ' within the current barcode.
                    cur_bar_num = get_bar_num(line)
                    cur_loc_num = 1

                End If
                line = objReader.ReadLine()
            Loop

        End Using

    End Sub

    Public Function get_loc_num(ByVal line As String) As Integer

        Dim p As Integer
        Dim out As String
        Dim p2 As Integer

        ' Takes the trimmed text between the first and second hyphen, or everything after the
        ' first hyphen when there is no second. Example: "Change Loc - 12 - x" gives "12", and Val
        ' returns 12. Val stops at the first non-numeric character, so "12a" also gives 12.
        p = line.IndexOf("-")
        If Not p = -1 Then
            ' search for a second hyphen
            p2 = line.IndexOf("-", p + 1)
            If Not p2 = -1 Then
                ' if found there is an appended id which we ignore
                out = line.Substring(p + 1, p2 - p - 1).Trim()
            Else
                ' otherwise, just get locid
                out = line.Substring(p + 1).Trim()
            End If
        End If

        get_loc_num = Val(out)

    End Function

    Public Function get_bar_num(ByVal line As String) As Integer

        Dim p As Integer
        Dim out As String
        Dim p2 As Integer

        ' Same parsing as get_loc_num: "Change Bar - 3" has no second hyphen, so the trimmed "3"
        ' after the first hyphen gives 3.
        p = line.IndexOf("-")
        If Not p = -1 Then
            ' search for a second hyphen
            p2 = line.IndexOf("-", p + 1)
            If Not p2 = -1 Then
                ' if found there is an appended id which we ignore
                out = line.Substring(p + 1, p2 - p - 1).Trim()
            Else
                ' otherwise, just get barid
                out = line.Substring(p + 1).Trim()
            End If
        End If

        get_bar_num = Val(out)

    End Function


End Module
