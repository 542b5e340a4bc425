' Backs up, restores and clears outlet data folders, and splits comma-separated config lines. Live
' outlet files sit in \liquor\out<id>. backup_outlet either copies them to the autobackup folder
' \backup\liquor\out<id>, or snapshots that autobackup into dated USER_ or SYS_ folders under
' backups\out<id>, taking the date from the top line of hh_config.txt. restore_autobackup and
' restore_backup copy files back into \liquor\out<id>, and remove_files_from_backup, Tidy_Backups
' and clear_count delete them. get_parameter reads fields in order from a shared startpos that
' each call advances, and several routines repoint the shared Tech_Audit_Trail_File global to log
' to an outlet's hh_tech_audit.txt, so the file it names afterwards depends on which routine ran
' last.
Imports System.IO
Module FileCommon
    ''' <summary>
    ''' Returns the field that starts at the shared startpos and moves startpos past its comma, so
    ''' repeated calls walk a line left to right once the caller has set startpos. With lastonline
    ''' the field runs to the end of the line. Example: for 12,"Beer",3 from startpos 1, the calls
    ''' give 12 (startpos 4), then Beer with quotecheck (startpos 11), then 3 with lastonline.
    ''' </summary>
    Function get_parameter(ByVal thisline As String, ByVal quotecheck As Boolean, ByVal lastonline As Boolean) As String
        Dim lencheck As Integer
        Dim tempparam As String = ""
        On Error GoTo err_handler
        If lastonline Then
            lencheck = Len(thisline) + 1
        Else
            lencheck = InStr(startpos, thisline, ",")
        End If

        ' A comma right at startpos is an empty field, so "" is returned and startpos just steps
        ' over the comma.
        If lencheck = startpos Then
            startpos = lencheck + 1
        Else
            ' With no comma left and lastonline False, lencheck is 0, so "" is returned and
            ' startpos stays where it is.
            If lencheck <> 0 Then
                tempparam = Mid(thisline, startpos, lencheck - startpos)
                If quotecheck Then
                    ' Asc 34 is the double quote, and one is stripped from each end when present.
                    If Asc(Left(tempparam, 1)) = 34 Then
                        tempparam = Right(tempparam, Len(tempparam) - 1)
                    End If

                    If Asc(Right(tempparam, 1)) = 34 Then
                        tempparam = Left(tempparam, Len(tempparam) - 1)
                    End If
                End If
                startpos = lencheck + 1
            End If
        End If
        get_parameter = tempparam
exit_handler:
        Exit Function
err_handler:
        ' The result is assigned only at the end, so after an error the message is shown and
        ' Nothing is returned.
        MsgBox(Err.Description)
        Resume exit_handler
        Resume Next
    End Function

    ''' <summary>
    ''' Strips at most one double quote from each end, so "abc" gives abc and a lone " gives an
    ''' empty string. The empty check runs before instr(0) is indexed, and VB's = treats Nothing as
    ''' equal to "", so Nothing also returns "".
    ''' </summary>
    Public Function removeQuotes(ByVal instr As String) As String
        If instr = """" Or instr = "" Then
            Return ""
        Else
            If instr(0) = """" Then instr = instr.Substring(1)
            If instr(instr.Length - 1) = """" Then instr = instr.Substring(0, instr.Length - 1)
            Return instr
        End If
    End Function

    ''' <summary>
    ''' Makes sure the relative backup\liquor folder exists, then returns backup_outlet's result. On
    ''' an error it shows the message and returns False.
    ''' </summary>
    Function copy_files_to_backup(ByVal outid As Long, ByVal backupType As Char, ByVal fullBackup As Boolean) As Boolean
        On Error GoTo L1

        Directory.CreateDirectory("backup\liquor")

        copy_files_to_backup = backup_outlet(outid, backupType, fullBackup)
        Exit Function
L0:
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function

    ''' <summary>
    ''' Copies one outlet's files and returns True when a copy was made. Types U and S snapshot the
    ''' autobackup folder into a dated, lettered folder. Any other type copies the live outlet into
    ''' the autobackup folder: all files when fullBackup is set, otherwise only audit and count
    ''' files.
    ''' </summary>
    Function backup_outlet(ByVal outid As Long, ByVal backupType As Char, ByVal fullBackup As Boolean) As Boolean
        Dim tmpTechAuditTrailFile As String
        Dim Out_Dir As String
        Dim backupDir As String
        Dim datestr As String
        Dim suffixstr As String
        Dim dirArray() As String
        Dim dayDir As String
        Dim fileName As String
        Dim config_string As String
        Dim topline_array As String
        Dim lastChangedAt As Date
        Dim filesBeforeBackup() As String
        Dim filesAfterBackup() As String
        Dim fileCount As Integer
        Dim fileChanged As Boolean
        Dim dateConfig As Date

        fileChanged = False
        ' The global is saved here so it can be put back after logging to this outlet's tech audit
        ' file below.
        tmpTechAuditTrailFile = Tech_Audit_Trail_File
        On Error GoTo L1

        If backupType = "U" Or backupType = "S" Then
            fullBackup = True

            ' Snapshots are taken from the autobackup copy, not the live outlet, and always
            ' replace their target folder in full.
            Out_Dir = "\backup\liquor\out" & outid
            backupDir = "\backup\liquor\backups\out" & outid

            If Not Directory.Exists(Out_Dir) Then
                backup_outlet = False
                Exit Function
            End If

            suffixstr = "a"

            If backupType = "U" Then
                datestr = "\USER_"
            Else
                datestr = "\SYS_"
            End If

            If Not Directory.Exists(backupDir) Then
                Directory.CreateDirectory(backupDir)
            End If

            config_string = Out_Dir & "\hh_config.txt"
            If Read_Config_File_Topline(config_string, topline_array, 0, dateConfig, lastChangedAt) Then
                dayDir = dateConfig.ToString("dd-MMM-yyyy")
            Else
                MsgBox("Error reading configuration file for outlet " & outid)
                backup_outlet = False
                Exit Function
            End If

            ' Finds the highest letter suffix among folders with this prefix and date. With none,
            ' suffixstr stays a. Example: folders ending _a and _c leave suffixstr as c.
            For Each dir As String In Directory.GetDirectories(backupDir)
                If Not dir.IndexOf(datestr) = -1 And Not dir.IndexOf(dayDir) = -1 Then
                    If Asc(dir.Substring(dir.Length - 1, 1)) > Asc(suffixstr) Then
                        suffixstr = dir.Substring(dir.Length - 1, 1)
                    End If
                End If
            Next
            fileChanged = False
            If Directory.Exists(backupDir & datestr & dayDir & "_" & suffixstr) Then
                filesBeforeBackup = Directory.GetFiles(Out_Dir)
                filesAfterBackup = Directory.GetFiles(backupDir & datestr & dayDir & "_" & suffixstr)

                ' A user backup always counts as changed. A system backup is made only when the
                ' file count differs or a compared file differs.
                If filesAfterBackup.Length <> filesBeforeBackup.Length Or backupType = "U" Then
                    fileChanged = True
                Else
                    ' Files are paired by position, so both listings must come back in the same
                    ' name order. A name mismatch or a different last-write time counts as a
                    ' change, and files with audit in their path are not compared.
                    For fileCount = 0 To filesAfterBackup.Length - 1
                        If filesAfterBackup(fileCount).ToLower.IndexOf("audit") = -1 Then
                            If filesAfterBackup(fileCount).Split("\")(filesAfterBackup(fileCount).Split("\").Length - 1) = _
                                filesBeforeBackup(fileCount).Split("\")(filesBeforeBackup(fileCount).Split("\").Length - 1) Then
                                If File.GetLastWriteTime(filesAfterBackup(fileCount)) <> _
                                    File.GetLastWriteTime(filesBeforeBackup(fileCount)) Then
                                    fileChanged = True
                                    Exit For
                                End If
                            Else
                                fileChanged = True
                                Exit For
                            End If
                        End If

                    Next
                End If
                ' Nothing changed since the latest snapshot of this date, so no new one is made
                ' and False is returned.
                If Not fileChanged Then
                    backup_outlet = False
                    Exit Function
                Else
                    ' Moves to the next letter, for example c becomes d. At z the letter stays, so
                    ' the z folder is deleted and rewritten by the full backup below.
                    If suffixstr <> "z" Then
                        suffixstr = Chr(Asc(suffixstr) + 1)
                    End If
                End If
            End If
            ' If the folder for suffixstr did not exist yet, as with the first snapshot of a date,
            ' that name is used without any comparison.
            backupDir = backupDir & datestr & dayDir & "_" & suffixstr
        Else
            ' Other types copy the live outlet into its autobackup folder.
            Out_Dir = "\liquor\out" & outid
            backupDir = "\backup\liquor\out" & outid
        End If

        If Not Directory.Exists(Out_Dir) Then
            backup_outlet = False
            Exit Function
        End If

        ' A full backup clears the target first, so files gone from the source are not kept.
        If fullBackup Then
            If Directory.Exists(backupDir) Then
                Directory.Delete(backupDir, True)
            End If
        End If

        Directory.CreateDirectory(backupDir)

        dirArray = Directory.GetFiles(Out_Dir)
        If Not backupType = "A" Then
            ' we don't want to update the existing (good) audit trail with this temporary type

            Tech_Audit_Trail_File = Out_Dir & "\hh_tech_audit.txt"
            ' The entry goes into the source folder's hh_tech_audit.txt after the file list was
            ' taken, so an existing file is copied with the new entry. Types other than U, S and A
            ' switch the global but log nothing.
            If backupType = "U" Then
                Call write_TechAuditTrail_File("User backup")
            Else
                If backupType = "S" Then
                    Call write_TechAuditTrail_File("System backup")
                End If
            End If
            Tech_Audit_Trail_File = tmpTechAuditTrailFile
        End If
        For Each foundFile As String In dirArray
            fileName = foundFile.Replace(Out_Dir, "")
            ' A partial backup copies only files whose lower-cased path contains _audit.txt,
            ' hh_count<Bar_ID>.txt or hh_count<Bar_ID>b.txt. Example: with Bar_ID 2, hh_count2.txt
            ' and hh_audit.txt are copied but hh_config.txt is not.
            If fullBackup Or foundFile.ToLower.IndexOf("_audit.txt") > -1 Or foundFile.ToLower.IndexOf("hh_count" & Bar_ID & ".txt") > -1 Or foundFile.ToLower.IndexOf("hh_count" & Bar_ID & "b.txt") > -1 Then
                ' File.Copy without overwrite throws when the target exists, so any old copy is
                ' deleted first.
                If File.Exists(backupDir & "\" & fileName) Then
                    File.Delete(backupDir & "\" & fileName)
                End If
                File.Copy(foundFile, backupDir & "/" & fileName)
            End If
        Next

        Return True
L0:
        Return False
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function

    ''' <summary>
    ''' Returns -1 when restore_autobackup succeeds and 0 otherwise, including after an error, whose
    ''' message is shown.
    ''' </summary>
    Function restore_files_from_autobackup(ByVal outid As Long) As Integer
        On Error GoTo L1

        Directory.CreateDirectory("\liquor")

        If restore_autobackup(outid) Then
            restore_files_from_autobackup = -1
        End If
L0:
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function

    ''' <summary>
    ''' Copies each autobackup folder under backup\liquor back to its live outlet folder, or only
    ''' out&lt;outid&gt; when outid is not 0, and logs each restore. Returns True after the loop
    ''' even when no folder matched. An error shows its message and returns False.
    ''' </summary>
    Private Function restore_autobackup(ByVal outid As Long) As Boolean
        Dim restoreok As Boolean
        Dim dirArray() As String
        Dim Out_Dir As String
        Dim fileArray() As String
        Dim file1 As String

        dirArray = Directory.GetDirectories("backup\liquor")

        Dim outno As Long
        Dim testpos As Integer
        On Error GoTo L1
        For Each dir As String In dirArray
            restoreok = True
            If Not outid = 0 Then
                ' Under Mono the folder's name follows a "/".
                testpos = InStr(UCase(dir.Replace("/", "\")), "\OUT")
                If testpos <> 0 Then
                    ' The outlet number is the text after \OUT. For backup\liquor\out12, testpos
                    ' is 14 and Right takes the last 19 - 17 = 2 characters, 12. Text that is not
                    ' a number raises an error to the handler.
                    outno = Right(dir, Len(dir) - (testpos + 3))
                    If Not outno = outid Then
                        restoreok = False
                    End If
                Else
                    restoreok = False
                End If
            End If
            ' The dated backups are never restored as an outlet.
            If dir.IndexOf("backups") > -1 Then
                restoreok = False
            End If
            If restoreok Then
                fileArray = Directory.GetFiles(dir)
                ' Dropping the first six characters, backup, turns backup\liquor\out12 into the
                ' live path \liquor\out12. Each file path is mapped the same way.
                Out_Dir = Right(dir, Len(dir) - 6)
                Directory.CreateDirectory(Out_Dir)
                For Each foundFile As String In fileArray
                    file1 = Right(foundFile, Len(foundFile) - 6)
                    If File.Exists(file1) Then
                        File.Delete(file1)
                    End If
                    File.Copy(foundFile, file1)
                Next
                ' The global is left pointing at the last restored outlet's file.
                Tech_Audit_Trail_File = Out_Dir & "\hh_tech_audit.txt"
                Call write_TechAuditTrail_File("Restored autobackup")
            End If
        Next
        restore_autobackup = True
L0:
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function

    ''' <summary>
    ''' Removes only files directly inside each folder, then the folder. The dated backups folder,
    ''' which holds subfolders, is left as it is.
    ''' </summary>
    Function remove_files_from_backup() As Integer
        Dim dirArray() As String
        Dim fileArray() As String
        ' This call comes before On Error, so a missing backup\liquor raises to the caller instead
        ' of showing a message.
        dirArray = Directory.GetDirectories("backup\liquor")
        On Error GoTo L1
        For Each dir As String In dirArray
            If dir.IndexOf("backups") > -1 Then Continue For
            fileArray = Directory.GetFiles(dir)
            For Each foundFile As String In fileArray
                If File.Exists(foundFile) Then
                    File.Delete(foundFile)
                End If
            Next
            ' Directory.Delete without recursion throws if a subfolder remains, and the handler
            ' then ends the whole loop.
            Directory.Delete(dir)
        Next
L0:
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function


    ''' <summary>
    ''' The outlet is taken from the backup's own config file, not from the folder name, and that
    ''' outlet's folder is replaced entirely. The outlet and audit trail globals are then pointed at
    ''' the restored outlet, unless another outlet is loaded.
    ''' </summary>
    Public Function restore_backup(ByVal backup_path As String) As Boolean
        Dim config_string As String
        Dim config_array As String
        Dim backuptime As Date
        Dim lastchangedtime As Date
        Dim outletid As Long
        Dim restoreOutlet As String
        Dim foundFile As String

        If Directory.Exists(backup_path) Then
            config_string = backup_path & "\hh_config.txt"


            ' The outlet number comes from the top line of the backup's hh_config.txt. A read
            ' failure stops here, before anything is deleted.
            If Not Read_Config_File_Topline(config_string, config_array, outletid, backuptime, lastchangedtime) Then
                MsgBox("Error reading configuration file")
                restore_backup = False
                Exit Function
            End If


            restoreOutlet = "\liquor\out" & outletid


            If Directory.Exists(restoreOutlet) Then
                deleteFolder(restoreOutlet)
            End If
            Directory.CreateDirectory(restoreOutlet)

            ' Only files directly in the backup folder are copied. Example: for outlet 7,
            ' backup_path\hh_config.txt becomes \liquor\out7\hh_config.txt.
            For Each foundFile In Directory.GetFiles(backup_path)
                File.Copy(foundFile, foundFile.Replace(backup_path, restoreOutlet))
            Next

            outlet_dir = "\out" & outletid

            Audit_Trail_File = "\liquor" & outlet_dir & "\hh_audit.txt"
            Tech_Audit_Trail_File = "\liquor" & outlet_dir & "\hh_tech_audit.txt"

            ' The entry goes to the restored outlet's file before the globals may be switched back
            ' below.
            Call write_TechAuditTrail_File("Backup restored from " & backup_path)
            ' Another outlet that is loaded goes on with its own files.
            If outlet_id <> 0 And outlet_id <> outletid Then
                outlet_dir = "\out" & outlet_id
                Audit_Trail_File = "\liquor" & outlet_dir & "\hh_audit.txt"
                Tech_Audit_Trail_File = "\liquor" & outlet_dir & "\hh_tech_audit.txt"
            End If

            restoredOutletID = outletid
            outletid = 0
            restore_backup = True

        Else
            MsgBox("Backup folder not found")
            restore_backup = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Deletes a folder tree depth first, so each folder is empty by the time Directory.Delete,
    ''' which does not recurse, removes it. On Error Resume Next skips any failed step, so a file
    ''' that can't be deleted leaves its folder and that folder's parents in place.
    ''' </summary>
    Sub deleteFolder(ByVal folderpath As String)
        Dim subFolder As String
        Dim foundFile As String
        On Error Resume Next

        If Directory.Exists(folderpath) Then
            For Each subFolder In Directory.GetDirectories(folderpath)
                deleteFolder(subFolder)
            Next

            For Each foundFile In Directory.GetFiles(folderpath)
                If File.Exists(foundFile) Then
                    File.Delete(foundFile)
                End If
            Next
            Directory.Delete(folderpath)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the outlet's count and audit files, matched on the lower-cased path, but keeps
    ''' count_order and tech_audit files. Example: hh_count3.txt and hh_audit.txt are deleted, while
    ''' hh_count_order.txt and hh_tech_audit.txt stay.
    ''' </summary>
    Sub clear_count(ByVal outletid As String)
        Dim filename As String
        If Directory.Exists("\liquor\out" & outletid) Then
            For Each filename In Directory.GetFiles("\liquor\out" & outletid)
                filename = filename.ToLower
                If filename.IndexOf("count") > -1 Or filename.IndexOf("audit") > -1 Then
                    If filename.IndexOf("count_order") = -1 And filename.IndexOf("tech_audit") = -1 Then
                        File.Delete(filename)
                    End If
                End If
            Next
        End If
        ' Logs to whatever file Tech_Audit_Trail_File names at the time, even when the outlet
        ' folder did not exist.
        Call write_TechAuditTrail_File("Count cleared by user")
    End Sub
    ''' <summary>
    ''' Keeps an outlet's snapshot folders for its two latest dates and deletes the older ones.
    ''' </summary>
    Sub Tidy_Backups(ByVal tidyoutletid As Long)
        Dim tmpSortedList As SortedList(Of Date, Date)
        Dim thisDateTime As Date
        Dim dateCount As Integer
        Dim backupArr() As String
        Dim backup As String
        Dim dirPath As String
        On Error GoTo L1
        Cursor.Current = Cursors.WaitCursor

        tmpSortedList = New SortedList(Of Date, Date)
        If Directory.Exists("backup\liquor\backups\out" & tidyoutletid) Then
            For Each backup In Directory.GetDirectories("backup\liquor\backups\out" & tidyoutletid)
                ' Only names that split into exactly three parts on _ are read, so
                ' ...\USER_<date>_a gives the date as the middle part. A date that can't be read
                ' jumps to the handler and stops the tidy.
                backupArr = backup.Split("_")
                If backupArr.Length = 3 Then
                    thisDateTime = Convert.ToDateTime(backupArr(1))
                    ' The SortedList holds distinct dates in ascending order.
                    If Not tmpSortedList.ContainsKey(thisDateTime) Then
                        tmpSortedList.Add(thisDateTime, thisDateTime)
                    End If
                End If
            Next

            ' Counting down from Count - 3 skips the two newest dates. Example: with 5 dates,
            ' indices 2, 1 and 0 are deleted and 3 and 4 are kept. With 2 or fewer dates the loop
            ' does not run.
            For dateCount = tmpSortedList.Count - 3 To 0 Step -1
                For Each dirPath In Directory.GetDirectories("backup\liquor\backups\out" & tidyoutletid)
                    ' The yyy format writes a four-digit year in full, so it matches names made
                    ' with dd-MMM-yyyy. USER and SYS folders of that date are both removed.
                    If dirPath.IndexOf(tmpSortedList.Values(dateCount).ToString("dd-MMM-yyy")) > -1 Then
                        deleteFolder(dirPath)
                    End If
                Next
            Next

        End If
L0:
        ' Both the normal and the error path reach this label, so the wait cursor is always reset.
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub
L1:
        MsgBox("Error tidying backups")
        Resume L0
    End Sub

End Module
