''' <summary>
''' Lists the backup folders under the fixed \backup\food\backups path, grouped by outlet, and lets
''' the user restore, remove or wipe them. On load, get_backups walks the outlet folders and their
''' backup subfolders and fills the 1-based Backups array, keeping the entry count in the shared
''' list_count. load_backups then copies those entries into Backup_List. Each outlet adds a header
''' entry with no file_name, followed by its backup entries, and ToString shows the two kinds
''' differently. Remove and the error paths call Backups_Load again to rebuild the list, while a
''' successful restore or clear closes the form.
''' </summary>
Public Class BackupsForm

    ''' <summary>
    ''' Number of filled entries in Backups, counted from index 1, and the upper bound load_backups
    ''' loops to.
    ''' </summary>
    Public Shared list_count As Integer
    Private Class Backup_Data
        Public Outlet_Name As String
        Public Outlet_ID As String
        Public backup_type As Char
        Public backup_date As String
        Public backup_letter As Char
        Public file_name As String

        ''' <summary>
        ''' An empty file_name marks an outlet header row such as "12 Main Bar", and any other row
        ''' is an indented backup line such as "   S 0412 B".
        ''' </summary>
        Public Overloads Overrides Function ToString() As String
            If file_name = "" Then
                Return Outlet_ID & " " & Outlet_Name
            End If
            Return "   " & backup_type & " " & backup_date & " " & backup_letter
        End Function
    End Class

    Private Sub BackupsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()

        End If
    End Sub


    Private Sub Backups_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Shows the form and pumps messages first, so the window is drawn before the possibly slow
        ' directory scan runs.
        Me.Show()
        Application.DoEvents()

        If get_backups("\backup\food\backups") Then
            load_backups()
        Else
            ' The list is still rebuilt when nothing is found, so that a zero list_count leaves
            ' Backup_List empty.
            load_backups()
            MsgBox("There are no backups available", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CalsaVex Food")
        End If

    End Sub
    ''' <summary>
    ''' Index 0 is never filled, because entries are written from index 1 up to list_count.
    ''' </summary>
    Dim Backups() As Backup_Data
    Private Sub remove_backups()
        On Error GoTo ErrHand
        ' The count is read once when the loop starts, so removing item 0 that many times empties
        ' the list.
        For index As Integer = 1 To Backup_List.Items.Count
            Backup_List.Items.RemoveAt(0)
        Next
ExitHere:
        Exit Sub
ErrHand:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Sub

    Private Function load_backups() As Boolean
        On Error GoTo ErrHand
        remove_backups()
        Backup_List.BeginUpdate()
        ' Entries are added in array order, so each header stays directly above its own backups.
        For index As Integer = 1 To list_count
            Dim this_backup As Backup_Data = Backups(index)
            Backup_List.Items.Add(Backups(index))
            this_backup = Nothing
        Next
        Backup_List.EndUpdate()
        If list_count > 0 Then
            Backup_List.Focus()
            ' Selects the first entry, which is an outlet header, whenever anything was loaded.
            Backup_List.SelectedIndex = 0
        End If
ExitHere:
        Exit Function
ErrHand:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Function
    Function get_backups(ByVal this_path As String) As Boolean
        Dim dirs() As String
        Dim tempdirs() As String
        Dim s_name As String
        Dim s_id As Long
        Dim temp_id As Long
        Dim storenumber As Long
        If Not System.IO.Directory.Exists(this_path) Then
            Return False
        End If
        dirs = System.IO.Directory.GetDirectories(this_path)

        s_name = ""
        ' The count is reset only after the root folder is known to exist.
        list_count = 0
        s_id = 0
        For Each file As String In dirs
            ' Only folders whose name contains "out" followed by a number are treated as outlets,
            ' and temp_id receives that number.
            If Not outlet_directory(file, temp_id) Then
                GoTo SkipOutlet
            End If
            tempdirs = System.IO.Directory.GetDirectories(file)
            For Each file2 As String In tempdirs
                ' The full path is split, so it must hold exactly two underscores in total, which
                ' then give the date and letter fields.
                If file2.Split("_").Length <> 3 Then
                    GoTo SkipIt
                End If
                ' A folder counts as a user backup if its name contains USER and as a system
                ' backup if it contains SYS, and each kind is listed only while its checkbox is
                ' ticked.
                If (UserCheckBox.Checked And file2.ToUpper.IndexOf("USER") > -1) Or _
                    (SystemCheckBox.Checked And file2.ToUpper.IndexOf("SYS") > -1) Then
                    If Not ConfigFile.Read_Config_File_Topline(file2 & "\hf_config.txt", s_name, storenumber, Nothing, Nothing) Then GoTo SkipIt
                    ' The store number in the backup's config must match the number in the outlet
                    ' folder name, or the backup is skipped.
                    If temp_id <> storenumber Then GoTo SkipIt
                    list_count += 1
                    ReDim Preserve Backups(list_count)
                    Backups(list_count) = New Backup_Data
                    ' s_id holds the outlet whose header was last written, so the next backup of
                    ' the same outlet gets only a backup row.
                    If s_id = storenumber Then
                        With Backups(list_count)
                            .Outlet_Name = s_name
                            .Outlet_ID = storenumber
                            .file_name = file2
                            If file2.ToUpper.IndexOf("USER") > -1 Then
                                .backup_type = "U"
                            ElseIf file2.ToUpper.IndexOf("SYS") > -1 Then
                                .backup_type = "S"
                            End If
                            .backup_date = file2.Split("_")(1)
                            .backup_letter = file2.Split("_")(2)
                        End With
                        GoTo SkipIt
                    End If
                    ' For a new outlet, the slot just allocated becomes the header row, and a
                    ' second slot is then allocated for the backup itself.
                    s_id = storenumber
                    With Backups(list_count)
                        .Outlet_Name = s_name
                        .Outlet_ID = storenumber
                    End With
                    list_count += 1
                    ReDim Preserve Backups(list_count)
                    Backups(list_count) = New Backup_Data
                    With Backups(list_count)
                        .Outlet_Name = s_name
                        .Outlet_ID = storenumber
                        .file_name = file2
                        If file2.ToUpper.IndexOf("USER") > -1 Then
                            .backup_type = "U"
                        ElseIf file2.ToUpper.IndexOf("SYS") > -1 Then
                            .backup_type = "S"
                        End If
                        .backup_date = file2.Split("_")(1)
                        .backup_letter = file2.Split("_")(2)
                    End With
                End If
SkipIt:
            Next
SkipOutlet:
        Next
        ' The function returns True only if at least one entry was collected, and otherwise keeps
        ' its default of False.
        If list_count > 0 Then get_backups = True
        Exit Function
ErrHand2:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
ExitHere:
        Exit Function
    End Function

    Private Function outlet_directory(ByVal dirpath As String, ByRef outid As Long) As Boolean
        Dim testID As String
        Dim index As Integer

        ' InStr is 1-based and finds the first "out". For "\backup\food\backups\out12" it returns
        ' 22, and Right takes 26-22-2 = 2 characters, giving "12".
        index = InStr(LCase(dirpath), "out")
        If index Then
            testID = Microsoft.VisualBasic.Right(dirpath, Len(dirpath) - index - 2)
            ' A folder whose remaining text is not numeric is not an outlet, and in that case
            ' outid is left unchanged.
            If IsNumeric(testID) Then
                outid = Val(testID)
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        previous_import_outlet = ""
        ' Adding 1 maps the zero-based list index onto the 1-based Outlets lookup.
        selected_outlet_id = Outlets(Backup_List.SelectedIndex + 1).Outlet_ID
        Me.Close()
    End Sub

    Private Sub Outlet_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Backup_List.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Header and backup rows both carry Outlet_ID, so Enter selects the outlet whichever
            ' row kind is highlighted.
            If Backup_List.SelectedIndex >= 0 Then selected_outlet_id = CType(Backup_List.SelectedItem, Backup_Data).Outlet_ID
            Me.Close()
        End If
    End Sub

    Private Sub SelectButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            selected_outlet_id = Outlets(Backup_List.SelectedIndex + 1).Outlet_ID
            Me.Close()
        End If
    End Sub

    Private Sub RestoreButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreButton.Click


        Dim reply As MsgBoxResult
        Dim this_backup As Backup_Data
        On Error GoTo ErrHand
        If Backup_List.SelectedIndex < 0 Then
            MsgBox("Please select a backup to restore")
            Exit Sub
        End If
        this_backup = CType(Backup_List.SelectedItem, Backup_Data)
        ' Header rows have no folder to restore, so the user must pick one of the indented backup
        ' rows.
        If this_backup.file_name = "" Then
            MsgBox("Please select a backup for this outlet")
            Exit Sub
        End If
        ' Confirmation is asked only when the backup belongs to the outlet currently loaded, and
        ' reloadOutlet then flags that the live data changed.
        If outlet_id > 0 Then
            If this_backup.Outlet_ID = outlet_id Then
                reply = MsgBox("This will overwrite the current data for " & vbCrLf & vbCrLf & _
                    this_backup.Outlet_Name & vbCrLf & vbCrLf & "Continue?", MsgBoxStyle.YesNo, _
                    "Restore backup")
                If reply = MsgBoxResult.No Then Exit Sub
                reloadOutlet = True
            End If
        End If
        restore_backup(this_backup.file_name)
        If this_backup.Outlet_ID = outlet_id Then
            selected_outlet_id = this_backup.Outlet_ID
        End If
        MsgBox("Backup restored")
        Me.Close()
        Exit Sub
ExitHere:
        ' This is reached only from the error handler, and it rebuilds the list after a failed
        ' restore.
        Backups_Load(Nothing, Nothing)
        Exit Sub
ErrHand:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Sub
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click

        Dim this_backup As Backup_Data
        On Error GoTo ErrHand
        If Backup_List.SelectedIndex < 0 Then
            MsgBox("Please select a backup to remove")
            Exit Sub
        End If
        this_backup = CType(Backup_List.SelectedItem, Backup_Data)
        If this_backup.file_name = "" Then
            MsgBox("Please select a backup to remove")
            Exit Sub
        End If
        If IO.Directory.Exists(this_backup.file_name) Then
            deleteFolder(this_backup.file_name)
        End If
' Success also falls through to this label, so the list is rebuilt whether or not the delete
' worked.
ExitHere:
        Backups_Load(Nothing, Nothing)
        Exit Sub
ErrHand:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        Dim answer As Microsoft.VisualBasic.MsgBoxResult

        On Error GoTo ErrHand
        answer = MsgBox("This will clear ALL data from the backup " & vbCrLf & vbCrLf & _
            "Are you sure you want to continue?", CType(MsgBoxStyle.YesNo + _
            MsgBoxStyle.Question, MsgBoxStyle), "CalsaVex Food")
        If answer <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Deletes the whole backup root, including every outlet, and then closes the form instead
        ' of refreshing the list.
        deleteFolder("\backup\food\backups")
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.Close()
ExitHere:
        Exit Sub
ErrHand:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
