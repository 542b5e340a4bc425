''' <summary>
''' Lists the outlet backups found under backup\liquor and restores either one outlet or all of
''' them. On load, get_outlets scans the subfolders, keeping those whose folder-name number matches
''' the ID in their hh_config.txt, and stores them in the shared Outlets array from slot 1.
''' create_index then sorts a private index of those slots by outlet ID, and load_outlets fills the
''' list box in that order, so list row k maps to Outlets(p_index(k + 1)). The Restore button passes
''' 0 (all outlets) or the chosen ID to FileCommon.restore_files_from_autobackup.
''' </summary>
Public Class Restore

    ''' <summary>
    ''' p_index is 1-based and slot 0 is unused; list_count is the number of valid entries, clamped
    ''' to at most 50 by get_outlets.
    ''' </summary>
    Dim p_index(51) As Integer
    Dim list_count As Integer

    Private Sub Restore_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If

    End Sub

    Private Sub Outlets_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Showing the form and pumping messages lets it paint before the folder scan, which may be
        ' slow.
        Me.Show()
        Application.DoEvents()

        selected_outlet_id = 0

        ' get_outlets returns False when the folder can't be read or holds no matching outlet,
        ' leaving the list empty.
        If get_outlets("backup\liquor") = True Then

            create_index()
            load_outlets()

        End If

    End Sub

    Private Sub remove_outlets()
        On Error GoTo PROC_ERR

        Dim i As Integer
        ' The loop bound is read once at the start, and each pass removes the current first row
        ' until none are left.
        For i = 1 To Outlet_List.Items.Count
            Outlet_List.Items.RemoveAt(0)
        Next

PROC_EXIT:
        Exit Sub

PROC_ERR:
        MsgBox(Err.Description)
        Resume PROC_EXIT
        Resume Next
    End Sub

    Private Sub create_index()
        On Error GoTo PROC_ERR

        Dim i, j, t As Integer
        For i = 1 To list_count
            p_index(i) = i
        Next
        ' This is a bubble sort that swaps indices, not structures. For example, if Outlets(1..3)
        ' have IDs 7, 3, 5, the first pass turns p_index 1,2,3 into 2,1,3 and then into 2,3,1,
        ' which gives IDs 3, 5, 7.
        For i = 1 To list_count
            For j = 1 To list_count - 1
                If Outlets(p_index(j)).Outlet_ID > Outlets(p_index(j + 1)).Outlet_ID Then
                    t = p_index(j + 1)
                    p_index(j + 1) = p_index(j)
                    p_index(j) = t
                End If
            Next
        Next

PROC_EXIT:
        Exit Sub

PROC_ERR:
        MsgBox(Err.Description)
        Resume PROC_EXIT
        Resume Next
    End Sub

    Private Function load_outlets() As Boolean
        On Error GoTo PROC_ERR

        remove_outlets()

        Outlet_List.BeginUpdate()

        Dim i As Integer
        Dim item_to_add As String

        For i = 1 To list_count
            ' Each row is the ID, three spaces, then the name.
            item_to_add = Outlets(p_index(i)).Outlet_ID & "   " & Outlets(p_index(i)).Outlet_Name
            Outlet_List.Items.Add(item_to_add)
        Next

        Outlet_List.EndUpdate()

        ' The first row is selected only when rows exist, because setting SelectedIndex to 0 on an
        ' empty list raises an error.
        If list_count > 0 Then
            Outlet_List.Focus()
            Outlet_List.SelectedIndex = 0
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        MsgBox(Err.Description)
        Resume PROC_EXIT
        Resume Next

    End Function

    Private Function get_outlets(ByVal this_path As String) As Boolean
        Dim subdirs() As String
        Dim sd As String
        Dim test_id As Long
        Dim result As Boolean
        Dim existing_outlet_name As String
        Dim existing_outlet_id As Long
        Dim cfgfile As String


        Try
            subdirs = System.IO.Directory.GetDirectories(this_path)
        Catch ex As Exception
            result = False
            Return result
        End Try

        existing_outlet_name = ""
        list_count = 0

        For Each sd In subdirs
            If outlet_directory(sd, test_id) = True Then
                cfgfile = sd & "\hh_config.txt"
                ' Only the name and ID are used; these dates exist only to fill the ByRef
                ' arguments.
                Dim dummyLastCountAbsent As Date = Nothing
                Dim dummyLastCountPresent As Date = Nothing
                If Read_Config_File_Topline(cfgfile, existing_outlet_name, existing_outlet_id, dummyLastCountAbsent, dummyLastCountPresent) = True Then
                    ' A folder is listed only when the number in its name equals the ID inside its
                    ' config file.
                    If test_id = existing_outlet_id Then
                        list_count = list_count + 1
                        ' Counting continues past 50 so the warning below can detect overflow, but
                        ' only the first 50 matches are stored.
                        If list_count < 51 Then
                            Outlets(list_count).Outlet_Name = existing_outlet_name
                            Outlets(list_count).Outlet_ID = existing_outlet_id
                        End If
                    End If
                End If
            End If
        Next

        If list_count > 0 Then
            result = True
            If list_count > 50 Then
                MsgBox("There are more than " & 50 & " outlets in the backup." & vbCrLf & vbCrLf & "Only the first " & 50 & " will be shown", MsgBoxStyle.Exclamation, "Restore")
                list_count = 50
            End If
        End If

        Return result

    End Function

    Private Function outlet_directory(ByVal dirpath As String, ByRef outid As Long) As Boolean
        Dim i As Integer
        Dim istr As String
        ' InStr searches the whole lowercased path for the first "out" and returns its 1-based
        ' position. For "backup\liquor\out12" it finds 15, and Right takes 19 - 15 - 2 = 2
        ' characters, giving "12". IsNumeric rejects an empty or non-numeric tail.
        i = InStr(LCase(dirpath), "out")
        If i <> 0 Then
            istr = Microsoft.VisualBasic.Right(dirpath, Len(dirpath) - i - 2)
            If IsNumeric(istr) Then
                outid = Val(istr)
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub RestoreButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreButton.Click

        On Error GoTo PROC_ERR

        ' An indeterminate state counts as checked here.
        If RestoreAll.CheckState <> CheckState.Unchecked Then
            If (MsgBox("This will restore data for ALL outlets", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "CalsaVex")) = MsgBoxResult.Yes Then
                If IO.Directory.Exists("backup\liquor") = True Then
                    ' After a successful restore of all outlets the form closes; if the restore
                    ' fails it stays open.
                    If FileCommon.restore_files_from_autobackup(0) Then
                        MsgBox("Outlets restored", MsgBoxStyle.Information, "Restore")
                        Close()
                    End If
                Else
                    GoTo PROC_EXIT
                End If
            Else
                GoTo PROC_EXIT
            End If
        Else
            If Outlet_List.SelectedIndex < 0 Then GoTo PROC_EXIT
            ' SelectedIndex is 0-based while p_index is 1-based, hence the + 1.
            selected_outlet_id = Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID
            If (MsgBox(vbCrLf & vbCrLf & "Restore outlet " & selected_outlet_id & vbCrLf & Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_Name & vbCrLf & vbCrLf & "Do you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Restore")) = MsgBoxResult.Yes Then
                If IO.Directory.Exists("backup\liquor") = True Then
                    If FileCommon.restore_files_from_autobackup(selected_outlet_id) Then
                        MsgBox("Outlet restored", MsgBoxStyle.Information, "Restore")
                        ' The form stays open after a single-outlet restore; only this ID records
                        ' that it succeeded.
                        restoredOutletID = selected_outlet_id
                    Else
                        GoTo PROC_EXIT
                    End If
                Else
                    GoTo PROC_EXIT
                End If
            Else
                GoTo PROC_EXIT
            End If
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        MsgBox(Err.Description)
        Resume PROC_EXIT
        Resume Next
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Close()
    End Sub


End Class
