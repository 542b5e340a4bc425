' Edits a list of FTP server configurations held in one DataTable, whose columns F1 to F7 hold the
' name, address, port, username, password, start folder and a default flag. Load binds the table
' to the server combo box and finds the default row, then DropDownClosed copies the selected row
' into the text boxes. Key presses and the default checkbox set a shared dirty flag. Close then
' checks that flag and may validate and write the edits back to the row before passing the whole
' table and default index to save_ftp_settings.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.OleDb


Friend Class FTPSetup
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row index in the bound table, so it must be shifted when a row above it is deleted.
    ''' </summary>
    Dim defaultIndex As Integer = 0    ' Index of the configuration set marked as the default
    ''' <summary>
    ''' Dirty flag set by the key handlers and the default checkbox, and read when the form closes.
    ''' </summary>
    Dim save As Boolean = False

    Private Sub FTPSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ftp_settings_table As DataTable

        ' Cleared on every load, including the reload after a delete, so a delete alone does not
        ' prompt to save.
        save = False
        ftp_settings_table = get_server_details()
        If ftp_settings_table Is Nothing OrElse ftp_settings_table.Rows.Count = 0 Then
        Else
            ServerNameCB.DataSource = ftp_settings_table
            ServerNameCB.DisplayMember = "F1"
            ServerNameCB.ValueMember = "F1"
        End If

        ' Get the index of the table row that has the default flag set
        For index As Integer = 0 To If(ftp_settings_table Is Nothing, -1, ftp_settings_table.Rows.Count - 1)
            If ftp_settings_table.Rows(index)("F7") = 1 Then
                ServerNameCB.SelectedIndex = index
                defaultIndex = index
            End If
        Next

        ' The following routine fills the controls from the selected server
        ServerNameCB_DropDownClosed(Me, New System.EventArgs())

    End Sub

    Private Sub FTPSetup_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        If save = True Then
            ' Yes closes only when verifyChanges passes; otherwise its message has been shown and
            ' the form stays open for correction.
            Select Case MsgBox("Save your changes?", MsgBoxStyle.YesNoCancel, "Save changes")
                Case MsgBoxResult.Yes
                    ' Save changes, and close
                    If verifyChanges() Then
                        SaveChanges()
                        settings_changed = True
                        Me.Close()
                    End If

                Case MsgBoxResult.No
                    ' Close without saving changes
                    settings_changed = False
                    Me.Close()

                Case MsgBoxResult.Cancel
                    ' Do nothing

            End Select

        Else
            Me.Close()
        End If
    End Sub

    Private Sub FTPAddress_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPAddress.Leave
        Dim Pos As Short
        FTPAddress.Text = Trim(FTPAddress.Text)
    End Sub
	
	
	Private Sub FTPPort_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPPort.Leave
		' Removes every space, rejects non-numeric text, then drops only the first "." and the
		' first ",".
		Dim Pos As Short
        Dim Quit As Boolean
        FTPPort.Text = Trim(FTPPort.Text)
StripSpaces: 
		Quit = False 
		Pos = 1
		Do Until Quit
			' The search restarts at Pos, because the character after a removed space has shifted
			' into that position; "2 1" becomes "21".
			Pos = InStr(Pos, FTPPort.Text, " ")
			If (Pos <> 0) Then
				FTPPort.Text = Strings.Left(FTPPort.Text, Pos - 1) & Strings.Right(FTPPort.Text, Len(FTPPort.Text) - Pos)
			Else
				Quit = True
			End If
		Loop 
		' Focus goes back to the port box and the separator removal is skipped.
		If IsNumeric(FTPPort.Text) = False Then 
			MsgBox("The Port must be numeric", MsgBoxStyle.Exclamation, "FTP")
            FTPPort.Focus()
            Exit Sub
		End If
		' Only the first dot is removed, so "21.0" becomes "210".
		Pos = InStr(1, FTPPort.Text, ".")
		If (Pos <> 0) Then
            FTPPort.Text = Strings.Left(FTPPort.Text, Pos - 1) & Strings.Right(FTPPort.Text, Len(FTPPort.Text) - Pos)
        End If
		Pos = InStr(1, FTPPort.Text, ",")
		If (Pos <> 0) Then
			FTPPort.Text = Strings.Left(FTPPort.Text, Pos - 1) & Strings.Right(FTPPort.Text, Len(FTPPort.Text) - Pos)
		End If
	End Sub

	''' <summary>
	''' Normalises the folder to a leading slash and no trailing slash, for example "pub/" becomes
	''' "/pub".
	''' </summary>
	Private Sub FTPStartFolder_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FTPStartFolder.Leave
        ' Remove final "/"
        If FTPStartFolder.Text.Length > 1 Then
            If FTPStartFolder.Text.Chars(FTPStartFolder.Text.Length - 1) = "/" Then
                FTPStartFolder.Text = Strings.Left(FTPStartFolder.Text, FTPStartFolder.Text.Length - 1)
            End If
        End If

        ' Add / to front if it isn't there
        If FTPStartFolder.Text = "" Then
            FTPStartFolder.Text = "/"
        End If
        If FTPStartFolder.Text.Chars(0) <> "/" Then
            FTPStartFolder.Text = "/" & FTPStartFolder.Text
        End If

    End Sub

    ''' <summary>
    ''' Writes the trimmed text fields into the selected row of the bound table, which requires
    ''' SelectedIndex to be valid.
    ''' </summary>
    Private Sub SaveChanges()
        With ServerNameCB
            .DataSource.rows(.SelectedIndex)("F2") = Trim(FTPAddress.Text)
            ' Val keeps only the leading numeric part, so "21" is stored as the number 21.
            .DataSource.rows(.SelectedIndex)("F3") = Val(Trim(FTPPort.Text))
            .DataSource.rows(.SelectedIndex)("F4") = Trim(FTPUsername.Text)
            .DataSource.rows(.SelectedIndex)("F5") = Trim(FTPPassword.Text)
            .DataSource.rows(.SelectedIndex)("F6") = Trim(FTPStartFolder.Text)
        End With

        ' Saves the whole table, not just the edited row, together with the current default index.
        save_ftp_settings(ServerNameCB.DataSource, defaultIndex)

    End Sub

    Private Sub AddNewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewButton.Click
        Dim AddNew As FTPAddNew

        ' The form is hidden while the modal dialog works on the same bound table, and is shown
        ' again after the dialog is disposed.
        Me.Hide()

        AddNew = New FTPAddNew(ServerNameCB.DataSource)
        AddNew.ShowDialog()

        AddNew.Dispose()
        Me.Show()

    End Sub

    ''' <summary>
    ''' Also called directly by Load, with a fake sender, to fill the controls for the initial
    ''' selection.
    ''' </summary>
    Private Sub ServerNameCB_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNameCB.DropDownClosed
        ' Copy the settings for the selected connection into the
        ' connectlink form controls
        With ServerNameCB
            ' Skip if an uninitialized index is selected
            If .SelectedIndex <> -1 Then

                ' DBNull values are replaced in the row itself, so the plain assignments to the
                ' Text properties below receive strings.
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F1")) Then
                    ' If the first field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F1") = ""
                End If
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F2")) Then
                    ' If the second field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F2") = ""
                End If
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F3")) Then
                    ' If the third field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F3") = ""
                End If
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F4")) Then
                    ' If the fourth field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F4") = ""
                End If
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F5")) Then
                    ' If the fifth field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F5") = ""
                End If
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F6")) Then
                    ' If the sixth field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F6") = ""
                End If
                If IsDBNull(.DataSource.rows(.SelectedIndex)("F7")) Then
                    ' If the seventh field is blank, nothing to display
                    .DataSource.rows(.SelectedIndex)("F7") = ""
                End If

                FTPAddress.Text = .DataSource.rows(.SelectedIndex)("F2")
                FTPPort.Text = .DataSource.rows(.SelectedIndex)("F3")
                FTPUsername.Text = .DataSource.rows(.SelectedIndex)("F4")
                FTPPassword.Text = .DataSource.rows(.SelectedIndex)("F5")
                FTPStartFolder.Text = .DataSource.rows(.SelectedIndex)("F6")

                ' The box is ticked only for the row at defaultIndex, and only when that row's F7
                ' equals 1.
                If (defaultIndex = .SelectedIndex) Then
                    Me.DefaultCheckBox.Checked = .DataSource.rows(.SelectedIndex)("F7") = 1
                Else
                    DefaultCheckBox.Checked = False
                End If

            End If
        End With

    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim ftp_settings_table As DataTable
        Dim serverName As String
        Dim fullServerName As String

        serverName = ServerNameCB.Text
        fullServerName = FTPAddress.Text

        If MsgBox("Are you sure you want to delete " & serverName & " (" & fullServerName & ")?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ' Remove the selected server
            ftp_settings_table = ServerNameCB.DataSource
            Dim deletedIndex As Integer = ServerNameCB.SelectedIndex
            ' AcceptChanges removes the deleted row at once, so the rows below it move up by one
            ' index.
            ftp_settings_table.Rows(deletedIndex).Delete()
            ftp_settings_table.AcceptChanges()

            ' Example: with the default at 3, deleting row 1 moves it to 2; deleting the default
            ' row itself resets it to 0.
            If (defaultIndex = deletedIndex) Then
                defaultIndex = 0
            ElseIf defaultIndex > deletedIndex Then
                defaultIndex -= 1
            End If

            ' A delete is saved right away, then Load rebinds the table and reselects the default
            ' row.
            save_ftp_settings(ftp_settings_table, defaultIndex)

            ' Re-initialize the form
            FTPSetup_Load(Me, New System.EventArgs())

        End If
    End Sub

    ''' <summary>
    ''' Checks run in order and only the first failure is reported; the address needs a dot, the
    ''' port is checked only for length, and the start folder is not checked.
    ''' </summary>
    Public Function verifyChanges() As Boolean
        If FTPAddress.TextLength = 0 Then
            MsgBox("Please enter an address")
            verifyChanges = False
        ElseIf Not FTPAddress.Text.Contains(".") Then
            MsgBox("FTP Address is invalid")
            verifyChanges = False
        ElseIf FTPPort.TextLength = 0 Then
            MsgBox("Please enter a port number")
            verifyChanges = False
        ElseIf FTPUsername.TextLength = 0 Then
            MsgBox("Please enter a username")
            verifyChanges = False
        ElseIf FTPPassword.TextLength = 0 Then
            MsgBox("Please enter a password")
            verifyChanges = False
        Else
            verifyChanges = True
        End If
    End Function

    Private Sub ServerNameCB_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ServerNameCB.MouseClick
        ' Any click on the combo box opens its list.
        ServerNameCB.DroppedDown = True
    End Sub

    ''' <summary>
    ''' KeyPress does not receive Delete, so KeyDown below covers that key along with the other
    ''' editing keys.
    ''' </summary>
    Private Sub FTPSetup_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Letters, digits, punctuations, and symbols set the save flag
        ' Deliberately omit control characters

        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Then
            save = True
        End If

    End Sub


    ''' <summary>
    ''' Unticking the box leaves defaultIndex unchanged; only ticking it moves the default to the
    ''' current row.
    ''' </summary>
    Private Sub DefaultCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultCheckBox.Click
        save = True

        If DefaultCheckBox.Checked Then
            defaultIndex = ServerNameCB.SelectedIndex
        End If

    End Sub

    ''' <summary>
    ''' Space and Backspace are caught here as well as by KeyPress; setting the flag twice does no
    ''' harm.
    ''' </summary>
    Private Sub FTPSetup_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Delete, erase, space and backspace keys set the save flag
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.EraseEof Or e.KeyCode = Keys.Space Or e.KeyCode = Keys.Back Then
            save = True
        End If

    End Sub

End Class
