''' <summary>
''' Lists the outlets that have backups under the backup\food folder and lets the user restore one
''' of them, or all of them, from the automatic backup. On load, get_outlets scans the folder,
''' create_index orders the entries by outlet ID, and load_outlets fills the list box in that order,
''' so these three must run in that sequence. The Outlets array and list_count hold the scan result,
''' and p_index maps each list row to its array slot. After a restore, the same sequence runs again
''' to refresh the list.
''' </summary>
Public Class Restore

    ''' <summary>
    ''' p_index(x) holds the Outlets slot shown at list row x-1, and only slots 1 to list_count are
    ''' used.
    ''' </summary>
    Dim p_index(30) As Integer                  'Sort index into the outlets list
    Dim list_count As Integer                   'Current number of outlets in the restore
    Private Sub Outlets_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Showing the form and pumping messages first lets it paint before the directory scan
        ' runs.
        Me.Show()

        System.Windows.Forms.Application.DoEvents()
        selected_outlet_id = 0
        If get_outlets("backup\food") = True Then
            create_index()
            load_outlets()
        End If

    End Sub

    Private Sub remove_outlets()

        On Error GoTo Error_Handler
        ' Count is read once when the loop starts, so removing item 0 that many times empties the
        ' list.
        For x As Integer = 1 To Outlet_List.Items.Count
            Outlet_List.Items.RemoveAt(0)

        Next
Error_Out:
        Exit Sub

Error_Handler:
        MsgBox(Err.Description())
        Resume Error_Out
        Resume Next


    End Sub
    Private Sub create_index()

        ' creates an index for use by the sort routine

        On Error GoTo Error_Handler
        Dim x As Integer                     'Index pointer
        Dim y As Integer                     'Currenty read record pointer
        Dim z As Integer                     'Work variable to hold values

        ' Starts from the identity order, such as 1,2,3.
        For x = 1 To list_count
            p_index(x) = x
        Next

        ' Bubble sorts the index entries by ascending Outlet_ID and never reorders the Outlets
        ' array itself. With IDs 7,3,5 in slots 1 to 3, the index ends as 2,3,1.
        For x = 1 To list_count
            For y = 1 To list_count - 1
                If Outlets(p_index(y)).Outlet_ID > Outlets(p_index(y + 1)).Outlet_ID Then
                    z = p_index(y + 1)
                    p_index(y + 1) = p_index(y)
                    p_index(y) = z
                End If
            Next
        Next
Error_Out:
        Exit Sub

Error_Handler:
        MsgBox(Err.Description())
        Resume Error_Out
        Resume Next
    End Sub
    Private Function load_outlets() As Boolean
        Dim x As Integer
        Dim outlet_text As String

        On Error GoTo Error_Handler
        remove_outlets()

        Outlet_List.BeginUpdate()
        For x = 1 To list_count
            ' Each row is the ID, three spaces, then the name, such as "12   Bar".
            outlet_text = CStr(Outlets(p_index(x)).Outlet_ID) & "   " & Outlets(p_index(x)).Outlet_Name
            Outlet_List.Items.Add(outlet_text)
        Next
        Outlet_List.EndUpdate()

        If list_count > 0 Then
            Outlet_List.Focus()
            Outlet_List.SelectedIndex = 0
        End If
Error_Out:
        Exit Function

Error_Handler:

        MsgBox(Err.Description())
        Resume Error_Out
        Resume Next

    End Function
    Private Function get_outlets(ByVal this_path As String) As Boolean

        Dim outletDirs() As String


        Try

            ' If the folder cannot be listed, the function returns False and leaves list_count as
            ' it was.
            outletDirs = System.IO.Directory.GetDirectories(this_path)
        Catch e As Exception
            get_outlets = False
            Exit Function
        End Try

        Dim OUTdir As String

        Dim win As String = ""
        Dim outid As Long
        Dim conf_id As Long
        Dim conf_path As String

        list_count = 0
        For Each OUTdir In outletDirs
            If outlet_directory(OUTdir, outid) Then
                conf_path = OUTdir & "\hf_config.txt"

                If Read_Config_File_Topline(conf_path, win, conf_id, System.DateTime.MinValue, System.DateTime.MinValue) Then
                    ' A folder counts only when the number in its name matches the ID on the first
                    ' line of its hf_config.txt.
                    If outid = conf_id Then
                        list_count = list_count + 1
                        Outlets(list_count).Outlet_Name = win
                        Outlets(list_count).Outlet_ID = conf_id
                    End If
                End If
            End If
        Next

        If list_count > 0 Then
            get_outlets = True
        End If
    End Function
    Private Function outlet_directory(ByVal dirpath As String, ByRef outid As Long) As Boolean

        Dim win As String
        Dim pos As Integer

        ' InStr is 1-based, and Len - pos - 2 keeps everything after "out". For
        ' "backup\food\out12", pos is 13 and the length is 17, so the last 2 characters, "12", are
        ' taken.
        pos = InStr(LCase(dirpath), "out")
        If pos Then

            win = Microsoft.VisualBasic.Right(dirpath, Len(dirpath) - pos - 2)
            ' A non-numeric suffix leaves the function returning its default, False.
            If IsNumeric(win) Then
                outid = Val(win)
                outlet_directory = True

            End If
        End If

    End Function
    Private Sub RestoreButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreButton.Click
        ' List rows are 0-based while p_index is 1-based, so row 0 maps through p_index(1).
        ' Ticking RestoreAll passes 0 in place of an ID.
        If Outlet_List.SelectedIndex < 0 And Not RestoreAll.Checked Then Exit Sub
        'restore the chosen outlet, or all of them when RestoreAll is ticked
        FileCommon.restore_files_from_autobackup(If(RestoreAll.Checked, 0, Outlets(p_index(Outlet_List.SelectedIndex + 1)).Outlet_ID))

        ' A failed scan would keep the old count, so it is zeroed here so that the index and list
        ' rebuild empty.
        If get_outlets("backup\food") = False Then list_count = 0
        create_index()
        load_outlets()
        'explicity set the selected_outlet_id to zero, before closing this form
        'this routine gets called from the outlet screen... that form then
        'checks for a suddenly selected outlet ID Changing from zero to non zero
        'and subsequent procedures are carried out automatically
        selected_outlet_id = 0
        'explicitly clear any from-outlets selection
        Outlet_List.SelectedIndex = -1
        Exit Sub

        MsgBox(Err.Description())
        Resume Error_Out
        Resume Next
Error_Out:
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
