''' <summary>
''' Copies each outlet's data files between the live folders under \food and a backup tree, restores
''' them, clears count files and prunes old dated snapshots. backup_outlet does the copying. A user
''' ("U") or system ("S") run copies the autobackup folder \backup\food\out&lt;id&gt; into a
''' lettered, dated snapshot under \backup\food\backups\out&lt;id&gt;, and any other type copies the
''' live folder \food\out&lt;id&gt; into that autobackup folder. Tidy_Backups later cuts the
''' snapshots down to the two newest dates, restore_autobackup copies folders under backup\food back
''' by dropping the leading "backup" from each path, and restore_backup rebuilds one outlet from a
''' chosen snapshot. Several routines point the shared Tech_Audit_Trail_File at an outlet folder
''' before calling write_TechAuditTrail_File, and get_parameter walks a line field by field through
''' the startpos variable kept outside the function.
''' </summary>
Module FileCommon

    ''' <summary>
    ''' Makes sure the relative backup\food folder exists and then returns whatever backup_outlet
    ''' reports; an error in either step is shown in a message box and ends the call.
    ''' </summary>
    Function copy_files_to_backup(ByVal outid As Long, ByVal backupType As Char, ByVal fullBackup As Boolean) As Boolean

        On Error GoTo errhead

        copy_files_to_backup = True

        IO.Directory.CreateDirectory("backup\food")

        copy_files_to_backup = backup_outlet(outid, backupType, fullBackup)

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : Resume errtail : Resume Next
    End Function

    ''' <summary>
    ''' Returns True only when files were copied; it returns False when the source folder is
    ''' missing, the config date can't be read, a snapshot would match the newest one, or an error
    ''' occurs, since the handler leaves the initial False in place.
    ''' </summary>
    Public Function backup_outlet(ByVal outid As Long, ByVal backupType As Char, ByVal fullBackup As Boolean) As Boolean
        Dim outdate As String
        Dim daycode As String
        Dim outdir As String
        Dim bkoutdir As String
        Dim bkpath As String
        Dim bkdir As String
        Dim thisfile As String
        Dim doCopy As Boolean
        Dim techFile As String
        Dim bkpathdate As Date
        Dim outfiles() As String
        Dim outputfolder As String

        backup_outlet = False

        ' Captured before the error handler is set, so the caller's audit trail target can be put
        ' back after the outlet entry is written further down.
        techFile = Tech_Audit_Trail_File         ' save existing value

        On Error GoTo errhead

        ' User and system runs snapshot the autobackup copy in \backup\food\out<id>, not the live
        ' data, into a new dated subfolder; every other type copies the live folder straight into
        ' that autobackup copy.
        If backupType = "U" Or backupType = "S" Then
            ' if user / system initiated backup then always take full backup (regardless of fullbackup setting)
            fullBackup = True

            outdir = "\backup\food\out" & outid
            bkoutdir = "\backup\food\backups\out" & outid
            If IO.Directory.Exists(outdir) = False Then Return False

            ' Snapshot folder names end in a letter; a is the floor, so the first snapshot of a
            ' date is named with _a.
            daycode = "a"

            If backupType = "U" Then
                bkpath = "\USER_"
            Else
                bkpath = "\SYS_"
            End If

            If IO.Directory.Exists(bkoutdir) = False Then
                IO.Directory.CreateDirectory(bkoutdir)
            End If
            ' get date from config file - not in key name (user may set clock back and get key names wrong
            If Read_Config_File_Topline(outdir & "\hf_config.txt", Nothing, 0, bkpathdate, Nothing) Then

                ' The folder date uses dd-MMM-yyyy, the same text Tidy_Backups later splits out
                ' and matches when pruning.
                outdate = bkpathdate.ToString("dd-MMM-yyyy")
            Else
                MsgBox("Error reading configuration file for outlet " & outid)
                Return False
            End If

            For Each bkdir In IO.Directory.GetDirectories(bkoutdir)

                ' A folder counts when its path holds both the USER_ or SYS_ prefix and the date,
                ' and its last character is read as its letter; with _a and _c present, daycode
                ' ends as c.
                If (bkdir.IndexOf(bkpath) <> -1 And bkdir.IndexOf(outdate) <> -1) Then     ' its a backup folder (daily is unlimited though)
                    If Asc(bkdir.Substring(bkdir.Length - 1, 1)) > Asc(daycode) Then
                        daycode = bkdir.Substring(bkdir.Length - 1, 1)
                    End If
                End If
            Next
            ' we are going to do a user or system backup
            ' first check whether existing backups would be different to this one
            ' Just compare file dates because if files connected to each other would differ -  TillTotalinout etc)
            doCopy = False
            Dim backupfilelist() As String
            Dim outfilelist() As String
            Dim i As Integer

            ' Only the newest letter for this date is compared; when no snapshot exists yet for
            ' the date, the check is skipped and the _a folder is created below.
            If IO.Directory.Exists(bkoutdir & bkpath & outdate & "_" & daycode) Then
                outfilelist = IO.Directory.GetFiles(outdir)
                backupfilelist = IO.Directory.GetFiles(bkoutdir & bkpath & outdate & "_" & daycode)
                ' first check number of files and also make sure not a user backup
                If backupfilelist.Length <> outfilelist.Length Or backupType = "U" Then
                    doCopy = True
                Else
                    ' do same number of files but need to check filenames and write dates all the same
                    For i = 0 To backupfilelist.Length - 1
                        ' Files are paired by their position in the two listings, so a match needs
                        ' both folders to list the same names in the same order.
                        If backupfilelist(i).ToLower.IndexOf("audit") = -1 Then
                            ' the audit files are being added to - so just ignore them
                            If backupfilelist(i).Split("\")(backupfilelist(i).Split("\").Length - 1) = outfilelist(i).Split("\")(outfilelist(i).Split("\").Length - 1) Then
                                ' Reached only when the file names agree; a different last-write
                                ' time means the source changed since that snapshot.
                                If IO.File.GetLastWriteTime(backupfilelist(i)) <> IO.File.GetLastWriteTime(outfilelist(i)) Then
                                    ' file dates different so do backup
                                    doCopy = True
                                    Exit For

                                End If
                            Else
                                doCopy = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' Nothing changed since the newest snapshot, so no folder is made and the caller
                ' gets False.
                If doCopy = False Then Return False

                ' Moves to the next letter, so c becomes d; once z is reached the letter stays z,
                ' and because fullBackup is True for these types, that folder is deleted and
                ' written again.
                If daycode <> "z" Then
                    daycode = Chr(Asc(daycode) + 1)
                End If
            End If
            bkoutdir = bkoutdir & bkpath & outdate & "_" & daycode
        Else
            ' Automatic and other non-U/S runs copy the live outlet folder into its single
            ' autobackup folder, which is replaced or updated in place each time.
            outdir = "\food\out" & outid
            bkoutdir = "\backup\food\out" & outid
        End If


        If IO.Directory.Exists(outdir) = False Then Return False

        ' A full backup clears the target first, so files removed from the source do not linger; a
        ' partial run keeps the earlier copy and refreshes only the files picked in the loop
        ' below.
        If fullBackup Then
            If IO.Directory.Exists(bkoutdir) Then
                IO.Directory.Delete(bkoutdir, True)
            End If
        End If
        IO.Directory.CreateDirectory(bkoutdir)

        ' The files are listed before the audit entry is written, so a tech audit file created by
        ' that write is not copied, while an existing one is copied with the new entry in it.
        outfiles = IO.Directory.GetFiles(outdir)

        ' Write backup to audit trail files 
        If backupType <> "A" Then               ' only write to audit trail if not autobackup
            ' The entry goes into the source folder so that it travels with the copy, and the
            ' saved target is put back straight after.
            Tech_Audit_Trail_File = outdir & "\hf_tech_audit.txt"
            If backupType = "U" Then
                write_TechAuditTrail_File("User backup")
            ElseIf backupType = "S" Then
                write_TechAuditTrail_File("System backup")
            End If
            Tech_Audit_Trail_File = techFile
        End If

        For Each thisfile In outfiles

            ' Removing the folder path leaves the file name with its leading separator, such as
            ' \hf_audit.txt, which is then appended to the target folder.
            outputfolder = thisfile.Replace(outdir, "")

            ' A partial run copies only audit trails and this bar's count files; with Bar_ID 2,
            ' hf_count2.txt and hf_count2b.txt are copied but hf_count3.txt is not.
            If fullBackup Or thisfile.ToLower.IndexOf("_audit.txt") > -1 Or thisfile.ToLower.IndexOf("hf_count" & Bar_ID & ".txt") > -1 Or thisfile.ToLower.IndexOf("hf_count" & Bar_ID & "b.txt") > -1 Then
                ' File.Copy without an overwrite flag fails when the target exists, hence the
                ' delete first.
                If IO.File.Exists(bkoutdir & "\" & outputfolder) Then
                    IO.File.Delete(bkoutdir & "\" & outputfolder)
                End If

                IO.File.Copy(thisfile, bkoutdir & "/" & outputfolder)
            End If

        Next

        Return True

errtail:
        Exit Function
errhead:
        MsgBox(Err.Description) : Resume errtail : Resume Next
    End Function


    ''' <summary>
    ''' Returns -1, the numeric value of True, when restore_autobackup finishes, and 0 otherwise,
    ''' including after an error inside it.
    ''' </summary>
    Public Function restore_files_from_autobackup(ByVal outid As Long) As Integer
        ' Overwrites any current data held for the specified outlet id

        On Error GoTo errhead

        IO.Directory.CreateDirectory("\food")                                   ' create food folder if it is not there

        ' 1. clear any existing data for the given outlet
        ' 2. restore data from backup folder 
        ' Don't restore config data here - this should only be done by user prompt
        If restore_autobackup(outid) Then
            restore_files_from_autobackup = -1
        End If

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : Resume errtail : Resume Next

    End Function


    ''' <summary>
    ''' With outid 0, every folder directly under backup\food except the backups tree is restored;
    ''' otherwise only the folder whose name ends in \out&lt;outid&gt; is restored.
    ''' </summary>
    Private Function restore_autobackup(ByVal outid As Long) As Boolean
        ' restores files from a folder called backup/food
        ' Call restore_files_from_backup(outid), if going to specify which id to restore else all are restored
        Dim donothing As Boolean
        Dim testid As Long
        Dim pos As Integer
        Dim thisfile, outfile As String

        Dim dirs() As String
        ' The folders are listed before On Error is set, so a missing backup\food folder raises to
        ' restore_files_from_autobackup, whose handler shows it.
        dirs = IO.Directory.GetDirectories("backup\food")
        On Error GoTo errhead

        Dim thisdir As String
        Dim backupfilelist() As String
        Dim technicalFile As String

        For Each thisdir In dirs

            ' donothing True means this folder is restored; each test below can only clear it.
            donothing = True

            If outid <> 0 Then
                pos = InStr(UCase(thisdir), "\OUT")
                If pos <> 0 Then
                    ' The id is the text after \OUT: for backup\food\out12, pos is 12 and the last
                    ' 17 - 15 = 2 characters give 12; a tail that is not a number makes CLng fail
                    ' and the handler ends the whole loop.
                    testid = CLng(Right(thisdir, Len(thisdir) - (pos + 3)))
                    If testid <> outid Then
                        donothing = False
                    End If
                Else
                    donothing = False
                End If
            Else
                ' don't try to restore backups within a backup
                If thisdir.IndexOf("backups") > -1 Then donothing = False
            End If

            If donothing = True Then

                backupfilelist = IO.Directory.GetFiles(thisdir)

                ' Dropping the first six characters, backup, turns backup\food\out12 into
                ' \food\out12, the live folder; the same cut maps each file path below.
                technicalFile = Right(thisdir, Len(thisdir) - 6)
                IO.Directory.CreateDirectory(technicalFile)

                For Each thisfile In backupfilelist
                    outfile = Right(thisfile, Len(thisfile) - 6)
                    ' Live files are overwritten one at a time; live files with no counterpart in
                    ' the backup stay in place.
                    If IO.File.Exists(outfile) Then
                        IO.File.Delete(outfile)
                    End If
                    IO.File.Copy(thisfile, outfile)
                Next

                ' write a tech audit trail file entry stating that autobackup was restored
                Tech_Audit_Trail_File = technicalFile & "\hf_tech_audit.txt"
                ' The shared Tech_Audit_Trail_File is left pointing at the last restored outlet's
                ' file.
                write_TechAuditTrail_File("Restored autobackup")

            End If

        Next

        ' Reached only when every folder was processed; an error jumps past this line and the
        ' function returns False.
        restore_autobackup = True

errtail:
        Exit Function
errhead:
        MsgBox(Err.Description) : Resume errtail : Resume Next
    End Function

    ''' <summary>
    ''' Deletes the files in each direct subfolder of backup\food, then the folder itself. The
    ''' dated backups folder, which holds subfolders, is left as it is.
    ''' </summary>
    Public Function remove_files_from_backup() As Integer
        Dim thisdir As String
        Dim backupfile As String
        Dim dirs() As String

        ' The folders are listed before On Error is set, so a missing backup\food folder raises to
        ' the caller rather than showing a message.
        dirs = IO.Directory.GetDirectories("backup\food")

        On Error GoTo errhead

        Dim backupfilelist() As String

        For Each thisdir In dirs

            ' don't clear the backups within a backup
            If thisdir.IndexOf("backups") > -1 Then Continue For
            backupfilelist = IO.Directory.GetFiles(thisdir)

            For Each backupfile In backupfilelist
                If IO.File.Exists(backupfile) Then
                    IO.File.Delete(backupfile)
                End If
            Next

            ' A delete without recursion only succeeds on an empty folder; a subfolder inside
            ' makes it fail, the handler shows the error and the remaining folders are not
            ' touched.
            IO.Directory.Delete(thisdir)

        Next

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : Resume errtail : Resume Next

    End Function

    ''' <summary>
    ''' Returns the next comma-separated field of thisline, reading from startpos and moving it past
    ''' the comma, so startpos must point at the field's first character on entry; lastonline takes
    ''' everything to the end of the line.
    ''' </summary>
    Public Function get_parameter(ByVal thisline As String, ByVal quotecheck As Boolean, ByVal lastonline As Boolean) As String
        Dim thispos As Integer

        On Error GoTo errhead

        If lastonline Then
            thispos = Len(thisline) + 1
        Else
            thispos = InStr(startpos, thisline, ",")
        End If

        Dim thisparameter As String
        thisparameter = ""

        ' A comma right at startpos is an empty field, so an empty string is returned and startpos
        ' steps past it; when no comma is found, thispos is 0, an empty string comes back and
        ' startpos does not move.
        If thispos = startpos Then
            startpos = thispos + 1
        ElseIf thispos <> 0 Then

            ' For a,"b",c with startpos 3, the next comma is at 6, so the three characters "b" are
            ' taken, quotecheck strips them to b and startpos becomes 7; a final call with
            ' lastonline then reads c.
            thisparameter = Mid(thisline, startpos, thispos - startpos)
            If quotecheck Then
                If Asc(Left(thisparameter, 1)) = 34 Then thisparameter = Right(thisparameter, Len(thisparameter) - 1)
                If Asc(Right(thisparameter, 1)) = 34 Then thisparameter = Left(thisparameter, Len(thisparameter) - 1)
            End If
            startpos = thispos + 1
        End If
        get_parameter = thisparameter

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : Resume errtail : Resume Next
    End Function

    ''' <summary>
    ''' Strips at most one double quote from each end, so "abc" and "abc both give abc; a lone quote
    ''' or empty input returns early because trimming it would leave nothing to index.
    ''' </summary>
    Function removeQuotes(ByVal instr As String) As String

        If instr = Chr(34) Or instr = "" Then
            Return ""
        End If

        If instr(0) = Chr(34) Then
            instr = instr.Substring(1)
        End If

        If instr(instr.Length - 1) = Chr(34) Then
            instr = instr.Substring(0, instr.Length - 1)

        End If

        Return instr

    End Function

    ''' <summary>
    ''' Replaces one outlet's live folder with the files in backup_path, taking the outlet id from
    ''' that backup's own hf_config.txt; with no error handler here, a failed copy or delete raises
    ''' to the caller.
    ''' </summary>
    Function restore_backup(ByVal backup_path As String) As Boolean
        Dim backup_folders As String
        Dim OutletID As Long
        Dim OutletFolder As String

        If IO.Directory.Exists(backup_path) Then
            ' get outlet id
            Dim atfile As String
            Dim temp_ddt As Date
            Dim temp_end As Date

            If Not Read_Config_File_Topline(backup_path & "\hf_config.txt", backup_folders, OutletID, temp_ddt, temp_end) Then
                MsgBox("Error reading configuration file in " & backup_path)
                Return False
            End If

            OutletFolder = "\food\out" & OutletID
            If IO.Directory.Exists(OutletFolder) Then
                ' The live folder is removed with its subfolders, and only the top-level files of
                ' backup_path are copied back into it.
                deleteFolder(OutletFolder)
            End If
            IO.Directory.CreateDirectory(OutletFolder)


            For Each atfile In IO.Directory.GetFiles(backup_path)

                IO.File.Copy(atfile, atfile.Replace(backup_path, OutletFolder))
            Next
            ' Points the shared outlet and audit globals at the restored outlet, so later writes,
            ' starting with the entry below, land in its folder.
            outlet_dir = "\out" & OutletID
            Audit_Trail_File = "\food" & outlet_dir & "\hf_audit.txt"
            Tech_Audit_Trail_File = "\food" & outlet_dir & "\hf_tech_audit.txt"
            write_TechAuditTrail_File("Backup restored from " & backup_path)
            restoredOutletID = OutletID

            OutletID = 0
            Return True
        Else
            MsgBox("Backup folder not found")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Deletes subfolders depth-first, then files, then the folder itself; On Error Resume Next
    ''' passes over any failure silently, so the folder can remain if something inside could not be
    ''' removed.
    ''' </summary>
    Sub deleteFolder(ByVal folderpath As String)
        Dim subdir As String
        On Error Resume Next

        If IO.Directory.Exists(folderpath) Then

            For Each subdir In IO.Directory.GetDirectories(folderpath)
                deleteFolder(subdir)
            Next

            For Each thisfile As String In IO.Directory.GetFiles(folderpath)
                If IO.File.Exists(thisfile) Then
                    IO.File.Delete(thisfile)
                End If
            Next

            IO.Directory.Delete(folderpath)

        End If

    End Sub

    ''' <summary>
    ''' Matching is done on the lowercased path, so hf_count1.txt and hf_audit.txt are deleted while
    ''' hf_count_order.txt and hf_tech_audit.txt stay. The entry goes to whatever file
    ''' Tech_Audit_Trail_File already names, and it is written even when the outlet folder is
    ''' missing.
    ''' </summary>
    Public Sub clear_count(ByVal outletid As String)
        Dim thisfile As String

        ' delete existing files in directory
        If IO.Directory.Exists("\food\out" & outletid) Then
            For Each thisfile In IO.Directory.GetFiles("\food\out" & outletid)
                thisfile = thisfile.ToLower


                If ((thisfile.IndexOf("count") > -1 Or thisfile.IndexOf("audit") > -1) AndAlso (thisfile.IndexOf("count_order") = -1 And thisfile.IndexOf("tech_audit") = -1)) Then
                    IO.File.Delete(thisfile)
                End If
            Next
        End If

        write_TechAuditTrail_File("Count cleared by user")

    End Sub

    ''' <summary>
    ''' Keeps the snapshots of the two newest distinct dates for the outlet and deletes every USER_
    ''' and SYS_ folder with an older date.
    ''' </summary>
    Public Sub Tidy_Backups(ByVal tidyoutletid As Long)
        On Error GoTo errhead

        Dim thisfolder As String
        Dim tD As Date
        Dim foldersbreakdown() As String
        Dim daycounter As Integer
        Dim backupfolder As String

        ' show wait curser
        Cursor.Current = Cursors.WaitCursor
        Dim backupdates As New SortedList(Of Date, Date)
        If IO.Directory.Exists("backup\food\backups\out" & tidyoutletid) Then
            For Each thisfolder In IO.Directory.GetDirectories("backup\food\backups\out" & tidyoutletid)
                ' A snapshot path such as ...\out3\SYS_<date>_b splits into three parts with the
                ' date in the middle; any other shape is ignored, and a date that fails to parse
                ' jumps to the handler.
                foldersbreakdown = thisfolder.Split("_")

                If foldersbreakdown.Length = 3 Then
                    tD = Convert.ToDateTime(foldersbreakdown(1))
                    If backupdates.ContainsKey(tD) = False Then
                        backupdates.Add(tD, tD)
                    End If
                End If
            Next

            ' The SortedList keeps dates oldest first, so walking from Count - 3 down to 0 deletes
            ' all but the last two; with five dates, indices 2, 1 and 0 go and 3 and 4 stay, and
            ' with two or fewer the loop does not run.
            For daycounter = backupdates.Count - 3 To 0 Step -1

                For Each backupfolder In IO.Directory.GetDirectories("backup\food\backups\out" & tidyoutletid)
                    ' The yyy pattern prints a four-digit year in full, so this text matches the
                    ' dd-MMM-yyyy part of the folder names.
                    If backupfolder.IndexOf(backupdates.Values.Item(daycounter).ToString("dd-MMM-yyy")) > -1 Then
                        deleteFolder(backupfolder)
                    End If
                Next

            Next

        End If


' Both the normal path and the handler end here, so the wait cursor is always reset.
errtail:
        Cursor.Current = Cursors.Default

        Exit Sub
errhead:
        MsgBox("Error tidying backups")
        Resume errtail

    End Sub

End Module
