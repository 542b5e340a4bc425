' Lists the outlets found as numbered out folders under \food, lets the user pick one, and offers
' restore, backup, clear and remove actions on them. get_outlets scans the folders into the shared
' Outlets array and list_count, create_index sorts p_index by outlet ID, and load_outlets fills
' the list box in that order, so list position n maps to Outlets(p_index(n + 1)). Each action that
' changes the folders reruns those three steps in that order. The chosen outlet leaves the form
' through the shared selected_outlet_id.
Imports System.IO

Public Class OutletsForm

    ''' <summary>
    ''' Number of outlets stored by the last scan, capped at 29; only slots 1 to list_count of
    ''' Outlets and p_index hold current data.
    ''' </summary>
    Public Shared list_count As Integer
    ''' <summary>
    ''' 1-based sort index: p_index(n) is the Outlets slot shown at list position n - 1, and slot 0
    ''' is not used.
    ''' </summary>
    Public Shared p_index(30) As Integer
    Private Sub OutletsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim this_file As String
        Dim eanted_start_date As Date
        Dim eanted_end_date As Date
        Dim this_outlet As Integer
        Dim tmp_str As String = ""
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        ' F1 reads the selected outlet's config top line and shows its period dates; nothing is
        ' shown when that read returns False.
        If e.KeyCode = Keys.F1 Then
            this_outlet = CInt(Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID)
            this_file = "\food/out" + CStr(this_outlet) + "/hf_config.txt"
            If ConfigFile.Read_Config_File_Topline(this_file, tmp_str, this_outlet, eanted_start_date, eanted_end_date) Then
                MsgBox("Period start date : " + eanted_start_date.ToString("dd/MM/yyyy") + vbCrLf + _
                       "Period end date : " + eanted_end_date.ToString("dd/MM/yyyy"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Info")
            End If
        End If
    End Sub


    Private Sub Outlets_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Showing the form and pumping messages first lets it paint before the folder scan runs.
        Me.Show()
        Application.DoEvents()
        selected_outlet_id = 0 ' dont remove_Outlet_Folder
        If get_outlets("\food") Then
            create_index()
            load_outlets()
        Else
            ' With no outlets in the live tree, outlets found in the auto-backup tree are all
            ' restored and rescanned; the list is loaded only when the restore returns True.
            If get_outlets("backup\food") Then
                MsgBox("Power off detected, restoring all outlets")
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                If FileCommon.restore_files_from_autobackup(0) Then
                    get_outlets("\food")
                    create_index()
                    load_outlets()
                End If
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Else
                MsgBox("There are no outlets loaded" + vbCrLf + vbCrLf + _
                       "You should load them from the PC", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "CalsaVex Food")
            End If
        End If
    End Sub

    Private Sub remove_outlets()
        On Error GoTo panic
        Dim i As Integer
        ' The loop bound is read once before any removal, so removing item 0 that many times
        ' empties the list.
        For i = 1 To Outlet_List.Items.Count
            Outlet_List.Items.RemoveAt(0)
        Next
        Exit Sub
panic:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Bubble sort of p_index by ascending Outlet_ID; Outlets itself stays in scan order. Example:
    ''' IDs 5, 2, 9 in slots 1 to 3 give p_index 2, 1, 3, so the list shows 2, 5, 9.
    ''' </summary>
    Sub create_index()
        On Error GoTo panic
        Dim i As Integer
        Dim j As Integer
        Dim tmp As Integer
        For i = 1 To list_count
            p_index(i) = i
        Next
        For i = 1 To list_count
            For j = 1 To list_count - 1
                If Outlets(p_index(j)).Outlet_ID > Outlets(p_index(j + 1)).Outlet_ID Then
                    tmp = p_index(j + 1)
                    p_index(j + 1) = p_index(j)
                    p_index(j) = tmp
                End If
            Next
        Next
        Exit Sub
panic:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Function load_outlets() As Boolean
        Dim i As Integer
        Dim one_outlet As String
        Dim selectedIndex As Integer = 0
        On Error GoTo panic

        ' The list is emptied first so a reload after restore or remove does not append to the old
        ' rows.
        remove_outlets()

        Outlet_List.BeginUpdate()

        For i = 1 To list_count
            one_outlet = CStr(Outlets(p_index(i)).Outlet_ID) & "   " & Outlets(p_index(i)).Outlet_Name
            Outlet_List.Items.Add(one_outlet)

            ' Preselection prefers the outlet just restored, then the current outlet; if neither
            ' matches, selectedIndex stays 0 and the first row is selected.
            If restoredOutletID <> 0 Then
                If Outlets(p_index(i)).Outlet_ID = restoredOutletID Then
                    selectedIndex = Outlet_List.Items.Count - 1
                End If

            ElseIf outlet_id <> 0 Then
                If Outlets(p_index(i)).Outlet_ID = outlet_id Then
                    selectedIndex = Outlet_List.Items.Count - 1
                End If
            End If
        Next

        ' Cleared so that a later reload falls back to the current outlet.
        restoredOutletID = 0
        Outlet_List.EndUpdate()
        If list_count > 0 Then
            Outlet_List.Focus()
            Outlet_List.SelectedIndex = selectedIndex
        End If
        Exit Function
panic:
        ' Error 5 is passed over silently, other errors are shown, and Resume Next carries on with
        ' the following statement.
        If Err.Number <> 5 Then ' invalid procedure call
            MsgBox(Err.Description)
        End If
        Resume Next
    End Function
    ''' <summary>
    ''' A folder counts only when its name ends in a number and its hf_config.txt top line reads
    ''' back the same outlet ID; returns False when the path is missing or nothing matched.
    ''' </summary>
    Function get_outlets(ByVal this_path As String) As Boolean
        Dim outlet_name As String
        Dim outlet_id As Long
        Dim file_outlet_id As Long

        If Not Directory.Exists(this_path) Then
            Return False
        End If

        On Error GoTo panic
        Dim dirs As String() = Directory.GetDirectories(this_path)
        outlet_name = ""
        list_count = 0
        For Each dir As String In dirs
            If outlet_directory(dir, outlet_id) Then
                If ConfigFile.Read_Config_File_Topline(dir + "\hf_config.txt", outlet_name, file_outlet_id, Nothing, Nothing) Then
                    If outlet_id = file_outlet_id Then
                        list_count = list_count + 1
                        ' Slots 1 to 29 are filled but counting continues, so the check below can
                        ' see the overflow. Example: 31 matching folders fill 29 slots, list_count
                        ' reaches 31, the warning shows and list_count is cut to 29.
                        If list_count < 30 Then
                            Outlets(list_count).Outlet_Name = outlet_name
                            Outlets(list_count).Outlet_ID = file_outlet_id
                        End If
                    End If
                End If
            End If
        Next
        If list_count > 0 Then
            get_outlets = True
            If list_count > 29 Then
                MsgBox("There are more than " + CStr(29) + " outlets loaded." + vbCrLf + vbCrLf + "Only the first " + CStr(29) + " will be shown", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Restore")
                list_count = 29
            End If
        End If
        Exit Function
panic:
        MsgBox(Err.Description)
        Resume Next
    End Function
    Private Function outlet_directory(ByVal dirpath As String, ByRef outid As Long) As Boolean
        Dim outlet_str As String
        Dim out_pos As Integer
        ' Takes the text after the first "out", ignoring case. Example: \food\out12 has length 11
        ' and "out" at position 7, so Right keeps 11 - 7 - 2 = 2 characters, "12", and outid
        ' becomes 12. Without a numeric tail the function returns False.
        out_pos = InStr(LCase(dirpath), "out")
        If out_pos <> 0 Then
            outlet_str = Microsoft.VisualBasic.Right(dirpath, Len(dirpath) - out_pos - 2)
            If IsNumeric(outlet_str) Then
                outid = Val(outlet_str)
                Return True
            End If
        End If
    End Function
    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectButton.Click
        ' The selected row maps to its Outlets slot through p_index; this path also clears
        ' previous_import_outlet, which the Return key paths below leave unchanged.
        selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID
        previous_import_outlet = ""
        FileCommon.Tidy_Backups(selected_outlet_id)
        Me.Close()
    End Sub

    Private Sub Outlet_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Outlet_List.KeyDown
        If e.KeyCode = Keys.Return Then
            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID
            FileCommon.Tidy_Backups(selected_outlet_id)
            Me.Close()
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub SelectButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SelectButton.KeyDown
        If e.KeyCode = Keys.Return Then
            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID
            FileCommon.Tidy_Backups(selected_outlet_id)
            Me.Close()
        End If
    End Sub

    Private Sub RestoreButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreButton.Click
        On Error GoTo panic
        Dim RestoreForm As Restore
        RestoreForm = New Restore
        RestoreForm.ShowDialog()
        RestoreForm.Dispose()
        RestoreForm = Nothing
        ' The restore dialog may change the folders, so the scan, sort and list load are rerun in
        ' that order.
        get_outlets("\food")
        create_index()
        load_outlets()
        selected_outlet_id = 0  ' dont remove_Outlet_Folder
        Outlet_List.SelectedIndex = -1
        Exit Sub
panic:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        On Error GoTo panic
        If Outlet_List.SelectedIndex < 0 Then
            MsgBox("Please select an outlet to remove")
        Else
            ' The ID is set before the confirmation because remove_Outlet_Folder reads
            ' selected_outlet_id for its folder names.
            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID
            If MsgBox("Are you sure you want to remove ALL data, including backups, for " + vbCrLf + _
                      Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_Name, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CalsaVex Food") = MsgBoxResult.Yes Then
                If remove_Outlet_Folder() Then
                    ' If the removed outlet was the current one, outlet_id is zeroed so the reload
                    ' does not try to preselect it.
                    If selected_outlet_id = outlet_id Then
                        outlet_id = 0
                    End If
                    get_outlets("\food")
                    create_index()
                    load_outlets()
                End If
            End If
        End If
        selected_outlet_id = 0  ' dont remove_Outlet_Folder
        Outlet_List.SelectedIndex = -1
        Exit Sub
panic:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Deletes the live folder, the auto-backup copy and the user backups of selected_outlet_id,
    ''' each only if it exists. An error shows a message and Resume Next moves to the following
    ''' step, so the function still reaches Return True.
    ''' </summary>
    Private Function remove_Outlet_Folder() As Boolean
        On Error GoTo panic
        Dim this_dir As String
        this_dir = "\food\out" + CStr(selected_outlet_id)
        If Directory.Exists(this_dir) Then
            deleteFolder(this_dir)
        End If
        this_dir = "\backup\food\out" + CStr(selected_outlet_id)
        If Directory.Exists(this_dir) Then
            deleteFolder(this_dir)
        End If
        this_dir = "\backup\food\backups\out" + CStr(selected_outlet_id) ' users backups
        If Directory.Exists(this_dir) Then
            deleteFolder(this_dir)
        End If
        Return True
panic:
        MsgBox(Err.Description)
        Resume Next
    End Function
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        On Error GoTo panic
        selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID
        If MsgBox("This will clear the count and audit trail for " & vbCrLf & vbCrLf & Outlet_List.SelectedItem & vbCrLf & vbCrLf & "Are you sure you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CalsaVex Food") = MsgBoxResult.Yes Then
            ' An S backup of the outlet is taken before anything is cleared.
            FileCommon.copy_files_to_backup(selected_outlet_id, "S"c, True)
            ' if not current set the outlet variables
            If selected_outlet_id <> outlet_id Then
                ' For an outlet other than the current one, the shared outlet settings are saved,
                ' pointed at the selected outlet's folder and audit files with Bar_ID 1 for the
                ' clear_count call, then put back, leaving the current outlet's settings as they
                ' were.
                Dim b_id As Integer = Bar_ID
                Dim tmp_outlet_id As Long = outlet_id
                Dim tmp_outlet_dir As String = outlet_dir
                Dim tmp_Audit_Trail_File As String = Audit_Trail_File
                Dim tmp_Tech_Audit_Trail_File As String = Tech_Audit_Trail_File

                Bar_ID = 1
                outlet_id = selected_outlet_id
                outlet_dir = "\out" + CStr(outlet_id)
                Audit_Trail_File = "\food" + outlet_dir + "\hf_audit.txt"
                Tech_Audit_Trail_File = "\food" + outlet_dir + "\hf_tech_audit.txt"
                FileCommon.clear_count(selected_outlet_id)
                Bar_ID = b_id
                outlet_id = tmp_outlet_id
                outlet_dir = tmp_outlet_dir
                Audit_Trail_File = tmp_Audit_Trail_File
                Tech_Audit_Trail_File = tmp_Tech_Audit_Trail_File
            Else
                ' For the current outlet the shared settings already fit, so only reloadOutlet is
                ' set before clearing.
                reloadOutlet = True
                FileCommon.clear_count(selected_outlet_id)
            End If
        End If
        ' Reset so the form does not leave this outlet selected for the caller.
        selected_outlet_id = 0
        Exit Sub
panic:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub BackupsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewRestoreButton.Click
        Dim form As BackupsForm = New BackupsForm()
        ' As after the restore dialog, the outlets are rescanned once the backups dialog closes.
        form.ShowDialog()
        form.Dispose()
        get_outlets("\food")
        create_index()
        load_outlets()
        selected_outlet_id = 0  ' dont remove_Outlet_Folder
    End Sub

    Private Sub BackupButton_Click(sender As Object, e As EventArgs) Handles BackupButton.Click
        Dim out_id As Integer = CInt(Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID)

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' A U backup is made of the selected outlet; the cursor is reset whatever the result.
        If FileCommon.copy_files_to_backup(Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID, "U"c, True) Then
            MsgBox("User backup created")
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
End Class
