' Lists the saved outlet backups found under the backup root folder and lets the user restore,
' remove or clear them. get_backups walks the outlet folders and reads each backup's config top
' line. It fills the 1-based Backups array, counted by list_count, and adds an outlet header entry
' whenever the outlet ID changes. load_backups then copies that array into Backup_List. Restore
' and remove act on the selected entry's folder path, and header rows are refused because their
' file_name is empty.
Imports System.IO

Public Class BackupsForm
    ''' <summary>
    ''' Number of filled entries in Backups; entries run from index 1 to list_count and index 0 is
    ''' never used. It is shared, and every scan resets it.
    ''' </summary>
    Public Shared list_count As Integer

    ''' <summary>
    ''' One row of the list: either an outlet header (file_name empty) or a single backup folder
    ''' with its type, date part and letter taken from the folder name.
    ''' </summary>
    Private Class Backup_Data
        Public Outlet_Name As String
        Public Outlet_ID As String

        Public backup_type As Char
        Public backup_date As String
        Public backup_letter As Char

        Public file_name As String

        ''' <summary>
        ''' Header rows show the outlet ID and name; backup rows are indented and show type, date
        ''' and letter, e.g. "   U 123 B".
        ''' </summary>
        Public Overrides Function ToString() As String
            If file_name = "" Then
                Return Outlet_ID & " " & Outlet_Name
            Else
                Return "   " & backup_type & " " & backup_date & " " & backup_letter
            End If
        End Function

    End Class
    ''' <summary>
    ''' Grown one slot at a time with ReDim Preserve by get_backups.
    ''' </summary>
    Private Backups() As Backup_Data

    Private Sub BackupsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Showing the form and pumping messages first lets it appear on screen before the directory
    ''' scan runs.
    ''' </summary>
    Private Sub Backups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Show()
        Application.DoEvents()

        ' load_backups runs on both branches so an empty scan still clears any rows left from an
        ' earlier scan.
        If get_backups("\backup\liquor\backups") Then
            load_backups()
        Else
            load_backups()
            MsgBox("There are no backups available", MsgBoxStyle.Exclamation, "CalsaVex")
        End If

    End Sub

    Private Sub remove_backups()
        On Error GoTo ErrorHandler

        Dim i As Integer

        ' The upper bound is read once, so the loop runs once per original item and removing index
        ' 0 each time empties the list.
        For i = 1 To Me.Backup_List.Items.Count
            Me.Backup_List.Items.RemoveAt(0)
        Next

ExitHere:
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next

    End Sub

    Private Function load_backups() As Boolean
        Dim i As Integer
        On Error GoTo ErrorHandler

        remove_backups()

        ' BeginUpdate and EndUpdate suspend redrawing while the items are added one by one.
        Me.Backup_List.BeginUpdate()

        ' Starts at 1 because index 0 of Backups is never filled; with list_count 0 the loop body
        ' never runs.
        For i = 1 To list_count
            Me.Backup_List.Items.Add(Backups(i))
        Next i

        Me.Backup_List.EndUpdate()

        ' Selecting the first row lets Enter or the buttons act at once; with no entries nothing
        ' is selected and the buttons' SelectedIndex checks reject the action.
        If list_count > 0 Then
            Me.Backup_List.Focus()
            Me.Backup_List.SelectedIndex = 0
        End If

ExitHere:
        Exit Function

ErrorHandler:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True only when at least one entry was added; otherwise control reaches the end of
    ''' the function and it returns the default False.
    ''' </summary>
    Public Function get_backups(ByVal this_path As String) As Boolean
        Dim str_in As String
        Dim this_id As Long
        Dim outlet_id As Long
        Dim previous_outlet_id As Long
        Dim str_name As String

        str_name = ""

        If Not System.IO.Directory.Exists(this_path) Then
            list_count = 0
            Return False
        End If

        Dim mentities As String()
        mentities = System.IO.Directory.GetDirectories(this_path)

        str_name = ""
        list_count = 0

        previous_outlet_id = 0
        For Each str_in In mentities
            ' outlet_directory sets this_id to the numeric ID in the folder name; folders without
            ' one are skipped.
            If Me.outlet_directory(str_in, this_id) Then
                ' This is an outlet folder
                Dim mentities2 As String()
                mentities2 = System.IO.Directory.GetDirectories(str_in)
                For Each str_in2 As String In mentities2
                    ' The whole path is split, so a backup is accepted only when the full path has
                    ' exactly two underscores, e.g. "...\out12\USER_123_B" splits into
                    ' "...\out12\USER", "123" and "B".
                    If str_in2.Split("_"c).Length = 3 Then

                        ' And binds tighter than Or, so a folder passes when it contains USER with
                        ' the user box ticked, or SYS with the system box ticked.
                        If Me.UserCheckBox.Checked And str_in2.ToUpper.IndexOf("USER") > -1 Or Me.SystemCheckBox.Checked And str_in2.ToUpper.IndexOf("SYS") > -1 Then
                            ' Folders whose hh_config.txt top line cannot be read are skipped;
                            ' str_name and outlet_id come from that line.
                            If ConfigFile.Read_Config_File_Topline(str_in2 & "\hh_config.txt", str_name, outlet_id, Date.MinValue, Date.MinValue) Then
                                ' A backup is listed only when the ID in its config matches the ID
                                ' in its outlet folder name.
                                If this_id = outlet_id Then
                                    list_count = list_count + 1
                                    ReDim Preserve Backups(list_count)

                                    Backups(list_count) = New Backup_Data()
                                    ' Consecutive backups of the same outlet share one header; a
                                    ' new outlet ID first turns the current slot into a header and
                                    ' then adds the backup entry after it.
                                    If previous_outlet_id = outlet_id Then
                                        With Backups(list_count)
                                            .Outlet_Name = str_name
                                            .Outlet_ID = outlet_id
                                            .file_name = str_in2

                                            If str_in2.ToUpper.IndexOf("USER") > -1 Then
                                                .backup_type = "U"c
                                            ElseIf str_in2.ToUpper.IndexOf("SYS") > -1 Then
                                                .backup_type = "S"c
                                            End If
                                            ' Parts 1 and 2 of the split path become the date text
                                            ' and the letter; backup_letter is a Char, so only the
                                            ' first character of part 2 is kept.
                                            .backup_date = str_in2.Split("_"c)(1)
                                            .backup_letter = str_in2.Split("_"c)(2)

                                        End With
                                    Else
                                        ' This slot becomes the header row: file_name stays empty,
                                        ' so ToString shows the outlet instead of backup details.
                                        previous_outlet_id = outlet_id
                                        With Backups(list_count)
                                            .Outlet_Name = str_name
                                            .Outlet_ID = outlet_id
                                        End With

                                        list_count = list_count + 1
                                        ReDim Preserve Backups(list_count)

                                        Backups(list_count) = New Backup_Data()

                                        With Backups(list_count)
                                            .Outlet_Name = str_name
                                            .Outlet_ID = outlet_id
                                            .file_name = str_in2

                                            If str_in2.ToUpper.IndexOf("USER") > -1 Then
                                                .backup_type = "U"c
                                            ElseIf str_in2.ToUpper.IndexOf("SYS") > -1 Then
                                                .backup_type = "S"c
                                            End If
                                            .backup_date = str_in2.Split("_"c)(1)
                                            .backup_letter = str_in2.Split("_"c)(2)
                                        End With
                                    End If

                                End If
                            End If
                        End If

                    End If


                Next
            End If
        Next str_in

        If list_count > 0 Then
            Return True
        End If

ExitHere:
        Exit Function

ErrorHandler:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Function

    Private Function outlet_directory(ByVal dirpath As String, ByRef outid As Long) As Boolean

        Dim idstring As String
        Dim i As Integer

        ' InStr is 1-based and finds the first "out" anywhere in the lowercased path, returning 0
        ' when it is absent.
        i = InStr(LCase(dirpath), "out")

        If i Then
            ' Keeps everything after "out": for "\backup\liquor\backups\out12", i is 24 and the
            ' length 28, so Right keeps 28 - 24 - 2 = 2 characters, "12".
            idstring = Microsoft.VisualBasic.Right(dirpath, Microsoft.VisualBasic.Len(dirpath) - i - 2)
            ' A non-numeric suffix leaves outid unchanged, and the function returns its default
            ' False.
            If IsNumeric(idstring) Then
                outid = Val(idstring)
                outlet_directory = True
            End If

        End If

    End Function

    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        previous_import_outlet = ""


        ' Outlets is indexed from 1, so the list's 0-based SelectedIndex is shifted by one.
        selected_outlet_id = Outlets(Backup_List.SelectedIndex + 1).Outlet_ID
        Me.Close()
    End Sub

    Private Sub Outlet_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Backup_List.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Backup_List.SelectedIndex >= 0 Then
                ' Header and backup rows both carry Outlet_ID, so Enter picks the outlet from
                ' either kind of row.
                selected_outlet_id = CType(Backup_List.SelectedItem, Backup_Data).Outlet_ID
            End If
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
        On Error GoTo ErrorHandler

        Dim this_backup As Backup_Data

        If Me.Backup_List.SelectedIndex < 0 Then
            MsgBox("Please select a backup to restore")
            Exit Sub
        End If

        this_backup = Me.Backup_List.SelectedItem

        ' Header rows have no folder, so they cannot be restored.
        If this_backup.file_name = "" Then
            MsgBox("Please select a backup for this outlet")
            Exit Sub
        End If

        ' The overwrite prompt and reloadOutlet apply only when outlet_id is positive and equals
        ' the backup's outlet; backups of other outlets are restored without a prompt.
        If outlet_id > 0 Then
            If this_backup.Outlet_ID = outlet_id Then
                If MsgBox("This will overwrite the current data for " & vbCrLf & vbCrLf & this_backup.Outlet_Name & vbCrLf & vbCrLf & "Continue?", MsgBoxStyle.YesNo, "Restore backup") = MsgBoxResult.No Then
                    Exit Sub
                End If
                reloadOutlet = True
            End If
        End If

        restore_backup(this_backup.file_name)

        If this_backup.Outlet_ID = outlet_id Then
            selected_outlet_id = this_backup.Outlet_ID
        End If
        MsgBox("Backup restored")
        Me.Close()
        ' Rescans the backup folders and refills the list.
        Backups_Load(Nothing, Nothing)

ExitHere:
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        On Error GoTo ErrorHandler

        Dim this_backup As Backup_Data

        If Me.Backup_List.SelectedIndex < 0 Then
            MsgBox("Please select a backup to remove")
            Exit Sub
        End If

        this_backup = Me.Backup_List.SelectedItem

        If this_backup.file_name = "" Then
            MsgBox("Please select a backup to remove")
            Exit Sub
        End If

        ' A folder that no longer exists is skipped, and the list is rescanned either way so stale
        ' rows disappear.
        If System.IO.Directory.Exists(this_backup.file_name) Then
            deleteFolder(this_backup.file_name)
        End If

        Backups_Load(Nothing, Nothing)

ExitHere:
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        On Error GoTo ErrorHandler

        ' After Yes, the whole backup root is deleted, including every outlet's backups; the wait
        ' cursor shows during the delete.
        If MsgBox("This will clear ALL data from the backup " & vbCrLf & vbCrLf & "Are you sure you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CalsaVex") = MsgBoxResult.Yes Then
            Cursor.Current = Cursors.WaitCursor
            deleteFolder("\backup\liquor\backups")
            Cursor.Current = Cursors.Default
            Me.Close()
        End If

ExitHere:
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)
        Resume ExitHere
        Resume Next

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
