' Lists the outlets stored as numbered subfolders of \liquor and lets the user select, back up,
' clear, remove or restore one. get_outlets scans the folders into the shared Outlets array and
' sets list_count, create_index sorts p_index by outlet ID, and load_outlets fills the ListBox in
' that sorted order, so every refresh calls those three in that sequence. ListBox position n maps
' to Outlets(p_index(n + 1)) because both arrays are used from index 1. Selecting an outlet stores
' its ID in selected_outlet_id and closes the form.
#Region "Imports"

Imports System.IO

#End Region
Partial Public Class OutletsForm

#Region "Data"

    ''' <summary>
    ''' Number of valid outlets found by the last successful scan, capped at 50; it bounds every
    ''' loop over p_index.
    ''' </summary>
    Public Shared list_count As Integer
    ''' <summary>
    ''' Slots of Outlets in ascending outlet ID order, used from index 1 to list_count; index 0 is
    ''' never written by create_index.
    ''' </summary>
    Public Shared p_index(51) As Integer

#End Region
    ''' <summary>
    ''' Escape closes the form; F1 shows the period dates read from the highlighted outlet's config
    ''' file.
    ''' </summary>
    Private Sub OutletsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim cfgFile As String
        Dim p_end_date As Date
        Dim p_start_date As Date
        Dim message As String
        Dim selected_outletid As Integer
        Dim deb_description As String = ""

        If e.KeyCode.Equals(Keys.Escape) Then Me.Close()

        If e.KeyCode.Equals(Keys.F1) Then

            ' show start and end dates
            selected_outletid = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

            ' The config path is rebuilt from the outlet ID, so the folder must be named out
            ' followed by that ID.
            cfgFile = "\liquor/out" & selected_outletid & "/hh_config.txt"

            ' Read_Config_File_Topline fills the description, ID and dates through its arguments;
            ' a message appears only when it returns True, otherwise F1 does nothing.
            If Read_Config_File_Topline(cfgFile, deb_description, selected_outletid, p_start_date, p_end_date) = True Then


                message = "Period start date : " & p_start_date.ToString("dd/MM/yyyy") & vbCrLf & _
                          "Period end date : " & p_end_date.ToString("dd/MM/yyyy")

                MsgBox(message, MsgBoxStyle.Information, "Info")

            End If
        End If

    End Sub

    Private Sub Outlets_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Showing the form and pumping messages lets it paint before the folder scan, which may
        ' take a while.
        Me.Show()
        Application.DoEvents()

        selected_outlet_id = 0

        ' A fresh scan always runs on load, so the list reflects the folders on disk rather than
        ' any earlier state.
        If (get_outlets("\liquor")) Then

            create_index()

            load_outlets()

        Else
            ' try restoring from backup folder

            If get_outlets("backup\liquor") Then

                ' The live folder has no valid outlets but the backup copy does, so the live data
                ' is treated as lost and rebuilt from the automatic backup.
                MsgBox("Power off detected, restoring all outlets")

                Cursor.Current = Cursors.WaitCursor

                ' The list is reloaded only when the restore reports success; otherwise the
                ' ListBox stays empty.
                If restore_files_from_autobackup(0) Then

                    get_outlets("\liquor")

                    create_index()

                    load_outlets()

                End If

                Cursor.Current = Cursors.Default

            Else

                ' Neither the live nor the backup folder holds a valid outlet.
                MsgBox("There are no outlets loaded" + vbCrLf + _
                        vbCrLf + _
                       "You should load them from the PC or use the ""Restore"" function" _
                       , MsgBoxStyle.Exclamation, "CalsaVex")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Removes the first item once per item; the For bound is read once at loop start, so the
    ''' shrinking Count does not cut the loop short.
    ''' </summary>
    Private Sub remove_outlets()

        Dim cnt As Integer

        On Error GoTo Err_Routine

        For cnt = 1 To Outlet_List.Items.Count
            Outlet_List.Items.RemoveAt(0)
        Next

Prog_Exit:
        Exit Sub

Err_Routine:
        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Sub

    ''' <summary>
    ''' Bubble sort of p_index by Outlet_ID, leaving Outlets itself in scan order. Example: IDs 30,
    ''' 10, 20 in slots 1 to 3 start as p_index 1,2,3; the first pass swaps to 2,1,3 and then 2,3,1,
    ''' giving IDs 10, 20, 30.
    ''' </summary>
    Public Sub create_index()

        Dim temp_index As Integer
        Dim index As Integer
        Dim i As Integer

        On Error GoTo Err_Routine

        For index = 1 To list_count
            p_index(index) = index
        Next

        ' list_count full passes always suffice for a bubble sort; with zero or one outlet the
        ' inner loop never runs.
        For index = 1 To list_count

            For i = 1 To (list_count - 1)

                If Outlets(p_index(i)).Outlet_ID > Outlets(p_index(i + 1)).Outlet_ID Then

                    temp_index = p_index(i + 1)
                    p_index(i + 1) = p_index(i)
                    p_index(i) = temp_index

                End If

            Next
        Next

Prog_Exit:
        Exit Sub

Err_Routine:
        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Sub

    ''' <summary>
    ''' Rebuilds the ListBox from p_index and chooses which row to select; it relies on create_index
    ''' having run after the latest scan.
    ''' </summary>
    Private Function load_outlets() As Boolean

        Dim index As Integer  ' Loop counter
        Dim selected_index As Integer
        Dim outlet As String
        selected_index = 0

        On Error GoTo Err_Routine

        ' remove existing items from outlet ListBox
        remove_outlets()

        ' BeginUpdate suspends redrawing while items are added, and EndUpdate repaints once at the
        ' end.
        Outlet_List.BeginUpdate()

        For index = 1 To list_count

            ' Item text is the ID, three spaces and the name, for example "12   Main Bar".
            outlet = CStr(Outlets(p_index(index)).Outlet_ID) & "   " & Outlets(p_index(index)).Outlet_Name

            Outlet_List.Items.Add(outlet)

            ' A just-restored outlet takes priority for selection, then the current outlet_id;
            ' when neither matches, the first row is selected.
            If restoredOutletID <> 0 Then

                If Outlets(p_index(index)).Outlet_ID = restoredOutletID Then

                    selected_index = Outlet_List.Items.Count - 1

                End If


            Else

                If outlet_id <> 0 Then

                    If Outlets(p_index(index)).Outlet_ID = outlet_id Then

                        selected_index = Outlet_List.Items.Count - 1

                    End If

                End If

            End If

        Next

        ' restoredOutletID is consumed once so later refreshes fall back to the current outlet.
        restoredOutletID = 0

        Outlet_List.EndUpdate()

        ' Setting SelectedIndex on an empty list would fail, so selection is applied only when
        ' items exist.
        If list_count > 0 Then

            Outlet_List.Focus()

            Outlet_List.SelectedIndex = selected_index

        End If

Prog_Exit:
        Exit Function

Err_Routine:

        ' Error number 5 is ignored silently; any other error is shown before leaving.
        If Err.Number <> 5 Then
            MsgBox(Err.Description)
        End If

        Resume Prog_Exit
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True when at least one folder under this_path has a matching config file, filling
    ''' Outlets from slot 1 and setting list_count.
    ''' </summary>
    Public Function get_outlets(ByVal this_path As String) As Boolean

        Dim outlet_number As Long
        Dim config_file As String
        Dim start_date As Date
        Dim end_date As Date
        Dim deb_description As String

        Dim file_id As Long
        Dim list_item As String
        Dim list_of_outlets() As String

        On Error GoTo Err_Routine

        ' A missing folder returns False before list_count is reset, so the previous count is left
        ' unchanged.
        If Directory.Exists(this_path) = False Then

            get_outlets = False

            Exit Function

        End If

        list_of_outlets = Directory.GetDirectories(this_path)

        deb_description = ""

        list_count = 0

        For Each list_item In list_of_outlets

            ' outlet_directory rejects folders whose name part after "out" is not numeric and
            ' returns the number through outlet_number.
            If outlet_directory(list_item, outlet_number) Then

                config_file = list_item & "\hh_config.txt"

                If Read_Config_File_Topline(config_file, deb_description, file_id, start_date, end_date) = True Then

                    ' A folder counts only when its number agrees with the ID in its own config
                    ' file, e.g. out12 with ID 12.
                    If outlet_number = file_id Then

                        list_count = list_count + 1

                        ' Only the first 50 valid folders are stored, but the count keeps rising
                        ' so the warning below can detect the overflow.
                        If list_count < 51 Then

                            Outlets(list_count).Outlet_Name = deb_description
                            Outlets(list_count).Outlet_ID = file_id

                        End If

                    End If

                End If

            End If
        Next

        ' With no valid outlets the function result is never assigned and stays False.
        If list_count > 0 Then

            get_outlets = True

            If list_count > 50 Then

                MsgBox("There are more than " & 50 & " outlets loaded." + vbCrLf + _
                                vbCrLf + _
                               "Only the first " & 50 & " will be shown", MsgBoxStyle.Exclamation, "Restore")

                ' Clamping keeps later loops within the 50 stored entries.
                list_count = 50

            End If

        Else

            ' all outlets have invalid config files

        End If

Prog_Exit:
        Exit Function

Err_Routine:
        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True and the numeric suffix when the path contains "out" followed only by a number.
    ''' </summary>
    Private Function outlet_directory(ByVal dirpath As String, ByRef outid As Long) As Boolean

        Dim start As Integer
        Dim test_string As String

        '  ensure directory name matches required format - outxxxx ( xxxx must be numeric )

        start = InStr(LCase(dirpath), "out")

        If start = 0 Then
            outlet_directory = False
            Exit Function
        End If

        ' InStr is 1-based, so this keeps every character after "out". Example: "\liquor\out12"
        ' has length 13 with "out" at 9, and 13 - 9 - 2 = 2 keeps "12".
        test_string = Strings.Right(dirpath, Len(dirpath) - start - 2)

        If IsNumeric(test_string) Then
            outid = Val(test_string)
            outlet_directory = True
        Else
            outlet_directory = False
        End If

    End Function

    ''' <summary>
    ''' Clears previous_import_outlet, records the highlighted outlet, tidies its backups and
    ''' closes; the two Enter handlers below do the same.
    ''' </summary>
    Private Sub SelectButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectButton.Click

        previous_import_outlet = ""

        selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

        Tidy_Backups(selected_outlet_id)

        Me.Close()

    End Sub

    Private Sub Outlet_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Outlet_List.KeyDown

        If e.KeyCode.Equals(Keys.Enter) Then

            previous_import_outlet = ""

            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

            Tidy_Backups(selected_outlet_id)

            Me.Close()

        End If

    End Sub

    Private Sub SelectButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SelectButton.KeyDown

        If e.KeyCode.Equals(Keys.Enter) Then

            previous_import_outlet = ""

            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

            Tidy_Backups(selected_outlet_id)

            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' After the modal Restore dialog closes, the folders are rescanned, since the restore may have
    ''' added or replaced outlets.
    ''' </summary>
    Private Sub RestoreButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreButton.Click

        On Error GoTo Err_Routine

        Dim restoreForm As Restore

        restoreForm = New Restore

        restoreForm.ShowDialog()
        restoreForm.Dispose()

        ' refresh the list
        get_outlets("\liquor")

        create_index()

        load_outlets()

        ' The selection is cleared after the refresh, overriding the row chosen by load_outlets.
        selected_outlet_id = 0

        Outlet_List.SelectedIndex = -1

Prog_Exit:
        Exit Sub

Err_Routine:

        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Sub

    ''' <summary>
    ''' Deletes every folder for the highlighted outlet after confirmation and refreshes the list.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click

        On Error GoTo Err_Routine

        ' check user actually selected an outlet
        If Outlet_List.SelectedIndex < 0 Then

            MsgBox("Please select an outlet to remove")

        Else

            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

            If MsgBox("Are you sure you want to remove ALL data, including backups, for " & vbCrLf & _
                    Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_Name, _
                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, "CalsaVex") = MsgBoxResult.Yes Then

                ' remove files for current outlet

                If remove_Outlet_Folder() = True Then

                    ' Forgetting the current outlet stops load_outlets from trying to select an
                    ' outlet that no longer exists.
                    If selected_outlet_id = outlet_id Then
                        outlet_id = 0
                    End If

                    get_outlets("\liquor")

                    create_index()

                    load_outlets()

                End If

            End If

        End If

        ' Reached on every path without an error, so the selection is always cleared afterwards.
        selected_outlet_id = 0

        Outlet_List.SelectedIndex = -1

Prog_Exit:
        Exit Sub

Err_Routine:

        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Sub

    ''' <summary>
    ''' Deletes the live folder, its backup copy and its backups folder for selected_outlet_id,
    ''' skipping any that are absent; it returns True only when no error occurs.
    ''' </summary>
    Private Function remove_Outlet_Folder() As Boolean

        Dim file_dir As String

        On Error GoTo Err_Routine

        ' get folder path
        file_dir = "\liquor\out" & selected_outlet_id

        If Directory.Exists(file_dir) Then

            deleteFolder(file_dir)

        End If

        ' get folder path
        file_dir = "\backup\liquor\out" & selected_outlet_id

        If Directory.Exists(file_dir) Then

            deleteFolder(file_dir)

        End If

        ' get folder path
        file_dir = "\backup\liquor\backups\out" & selected_outlet_id

        If Directory.Exists(file_dir) Then

            deleteFolder(file_dir)

        End If

        remove_Outlet_Folder = True

Prog_Exit:
        Exit Function

Err_Routine:

        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Function

    ''' <summary>
    ''' Backs up the highlighted outlet, then clears its count and audit trail after confirmation.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        Dim audit As String

        On Error GoTo Err_Routine

        selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

        If MsgBox("This will clear the count and audit trail for " & vbCrLf & vbCrLf & _
                   Outlet_List.SelectedItem & vbCrLf & _
                   vbCrLf & "Are you sure you want to continue?", _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo, "CalsaVex") = MsgBoxResult.Yes Then

            ' The backup is taken before anything is cleared.
            copy_files_to_backup(selected_outlet_id, "S"c, True)

            If selected_outlet_id <> outlet_id Then
                ' change audit trail file to requested outlet

                Dim temp_bar_id As Integer
                ' clear_count works through the global outlet fields, so they are saved, pointed
                ' at the chosen outlet with Bar_ID 1, and restored afterwards.
                temp_bar_id = Bar_ID

                Dim save_current_oultet_details As Long
                save_current_oultet_details = outlet_id

                Dim temp_outlet_dir As String
                temp_outlet_dir = outlet_dir


                audit = Audit_Trail_File

                Dim temp_tech As String
                temp_tech = Tech_Audit_Trail_File

                Bar_ID = 1
                outlet_id = selected_outlet_id
                outlet_dir = "\out" & outlet_id
                Audit_Trail_File = "\liquor" & outlet_dir & "\hh_audit.txt"
                Tech_Audit_Trail_File = "\liquor" & outlet_dir & "\hh_tech_audit.txt"

                clear_count(CStr(selected_outlet_id))

                Bar_ID = temp_bar_id
                outlet_id = save_current_oultet_details
                outlet_dir = temp_outlet_dir
                Audit_Trail_File = audit
                Tech_Audit_Trail_File = temp_tech
            Else
                ' When the current outlet is cleared, reloadOutlet is set before the clear.
                reloadOutlet = True
                clear_count(CStr(selected_outlet_id))
            End If

        End If

Prog_Exit:
        ' Prog_Exit runs on both the normal and the error path, so selected_outlet_id is always
        ' reset.
        selected_outlet_id = 0
        Exit Sub

Err_Routine:

        MsgBox(Err.Description)
        Resume Prog_Exit
        Resume Next

    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After the BackupsForm dialog closes, the folders are rescanned and the list rebuilt.
    ''' </summary>
    Private Sub BackupsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewRestoreButton.Click

        Dim restoreForm As BackupsForm

        restoreForm = New BackupsForm

        restoreForm.ShowDialog()
        restoreForm.Dispose()

        ' refresh the list
        get_outlets("\liquor")

        create_index()

        load_outlets()

        selected_outlet_id = 0

    End Sub

    Private Sub BackupButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackupButton.Click

        Dim outid As Integer

        outid = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID

        Cursor.Current = Cursors.WaitCursor

        ' The confirmation appears only when copy_files_to_backup returns True.
        If copy_files_to_backup(Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID, "U"c, True) Then

            MsgBox("User backup created")

        End If

        Cursor.Current = Cursors.Default

    End Sub

End Class
