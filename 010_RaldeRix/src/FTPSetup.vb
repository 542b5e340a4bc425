' Lets the user maintain a list of FTP server entries held in a DataTable whose columns F1 to F9
' hold the name, address, port, username, password, start folder, default flag, security key and
' passive flag. The form binds that table to ServerNameCB, and ServerNameCB_DropDownClosed copies
' the selected row into the edit controls and snapshots them with saveInitialSettings. Each action
' that leaves the current row compares the controls with that snapshot through saveRequired, or
' sees the addingServer flag, and offers to save. New rows are appended to the settings file and
' reloaded, and every save or delete hands the whole table to save_ftp_settings. The shared
' defaultIndex and defaultSet values track which row is the default and are shifted whenever a row
' is removed.
Imports WinSCP
Friend Class FTPSetup
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Control values captured by saveInitialSettings each time a row is loaded; saveRequired
    ''' compares the live, trimmed control text against these to decide whether to prompt.
    ''' </summary>
    Private initialServername As String
    Private initialAddress As String
    Private initialPort As String
    Private initialUsername As String
    Private initialPassword As String
    Private initialStartFolder As String
    Private initialSecurityKey As String
    Private initialDefault As Boolean
    Private initialPassive As Boolean
    ''' <summary>
    ''' Selected index recorded when the drop-down opens; ServerNameCB_DropDownClosed enables the
    ''' default checkbox only when the selection is still this index after it closes.
    ''' </summary>
    Private previousSelected As Integer

    ''' <summary>
    ''' Binds a freshly loaded table and either disables every edit control when there are no rows
    ''' or selects the default row (or row 0) and loads it. Other handlers call this again after
    ''' deleting a row so the form rebuilds from the saved table.
    ''' </summary>
    Private Sub FTPSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim tbl As DataTable
        tbl = RaldeRix.FTP_settings.get_server_details()
        ServerNameCB.DataSource = tbl
        ' An empty or missing table leaves the form with only the add and close actions usable.
        If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
            ServerNameCB.Enabled = False
            FTPAddress.Enabled = False
            FTPPort.Enabled = False
            FTPUsername.Enabled = False
            FTPPassword.Enabled = False
            FTPSecurityKey.Enabled = False
            DefaultCheckBox.Enabled = False
            PassiveCheckBox.Enabled = False
            FTPStartFolder.Enabled = False
            DeleteButton.Enabled = False
            TestButton.Enabled = False
        Else
            ServerNameCB.Enabled = True
            FTPAddress.Enabled = True
            FTPPort.Enabled = True
            FTPUsername.Enabled = True
            FTPPassword.Enabled = True
            FTPSecurityKey.Enabled = True
            DefaultCheckBox.Enabled = True
            PassiveCheckBox.Enabled = True
            FTPStartFolder.Enabled = True
            DeleteButton.Enabled = True
            TestButton.Enabled = True
            ServerNameCB.DisplayMember = "F1"
            ServerNameCB.ValueMember = "F1"
            If defaultSet = True Then
                ' defaultIndex must be less than the row count here, which is why every delete
                ' path shifts or resets it before calling this routine.
                ServerNameCB.SelectedIndex = defaultIndex
            Else
                ServerNameCB.SelectedIndex = 0
            End If
            ' Selecting by code does not raise DropDownClosed, so the handler is called directly
            ' to fill the controls and take the initial snapshot.
            Call ServerNameCB_DropDownClosed(Me, New System.EventArgs())
        End If

    End Sub

    Private Sub FTPSetup_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub
    ''' <summary>
    ''' True while a row appended by one of the add buttons has not yet been saved; while it is set,
    ''' answering No to the save prompt removes that row instead of just discarding edits.
    ''' </summary>
    Dim addingServer As Boolean = False
    ''' <summary>
    ''' Closing follows one of two paths: a pending new row is saved or removed, otherwise edits are
    ''' saved only if saveRequired reports a difference. Cancel keeps the form open.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Dim validField As Boolean = False
        If addingServer = True Then
            Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                Case vbNo
                    Dim tbl As DataTable = DirectCast(ServerNameCB.DataSource, DataTable)
                    ' Removing a row shifts later rows up, so the default index follows: deleting
                    ' row 1 while the default is row 3 leaves the default at row 2; deleting the
                    ' default row itself clears the default.
                    If defaultSet = True Then
                        If defaultIndex = ServerNameCB.SelectedIndex Then
                            defaultIndex = 0
                            defaultSet = False
                        ElseIf defaultIndex > ServerNameCB.SelectedIndex Then
                            defaultIndex -= 1
                            defaultSet = True
                        End If
                    End If
                    tbl.Rows(ServerNameCB.SelectedIndex).Delete()
                    ' AcceptChanges drops the deleted row from the table so row positions match
                    ' the combo indexes again before the table is saved.
                    tbl.AcceptChanges()
                    save_ftp_settings(tbl)
                    Call FTPSetup_Load(Me, New System.EventArgs())
                    addingServer = False
                    Me.Close()
                Case vbYes
                    Call SaveChanges()
                    addingServer = False
                    Me.Close()
                Case vbCancel
                    ServerNameCB.DroppedDown = False
                    Exit Sub
            End Select
        Else
            If saveRequired() = True Then
                Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                    Case vbNo
                    Case vbYes
                        If verifyChanges() Then
                            Call SaveChanges()
                        Else
                            Exit Sub
                        End If
                    Case vbCancel
                        Exit Sub
                End Select
            End If
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes the controls into the selected row, handles the default flag across all rows, then
    ''' passes the table to save_ftp_settings and sets loginRequired. Callers rely on SelectedIndex
    ''' pointing at the row being edited.
    ''' </summary>
    Private Sub SaveChanges()
        With ServerNameCB
            ' The row with the fixed hosted-server name keeps only a start folder and a default
            ' flag; its connection fields are blanked and passive is stored as 0.
            If .DataSource.rows(.SelectedIndex)("F1") = "Welvenex Hosted" Then
                .DataSource.rows(.SelectedIndex)("F2") = ""
                .DataSource.rows(.SelectedIndex)("F3") = 0
                .DataSource.rows(.SelectedIndex)("F4") = ""
                .DataSource.rows(.SelectedIndex)("F5") = ""
                .DataSource.rows(.SelectedIndex)("F6") = Trim(FTPStartFolder.Text)
                .DataSource.rows(.SelectedIndex)("F8") = ""
                .DataSource.rows(.SelectedIndex)("F9") = 0
                If DefaultCheckBox.Checked = True Then
                    .DataSource.rows(.SelectedIndex)("F7") = 1
                    defaultIndex = ServerNameCB.SelectedIndex
                    ' Only one row may carry F7 = 1: the selected row gets it and every other row
                    ' is reset to 0.
                    For index = 0 To (ServerNameCB.Items.Count - 1)
                        If Not index = ServerNameCB.SelectedIndex Then
                            .DataSource.rows(index)("F7") = 0
                        End If
                    Next
                Else
                    .DataSource.rows(.SelectedIndex)("F7") = 0
                End If
            Else
                .DataSource.rows(.SelectedIndex)("F2") = Trim(FTPAddress.Text)
                ' Val reads the leading number, so "21" stores 21, "21x" stores 21, and an empty
                ' box stores 0.
                .DataSource.rows(.SelectedIndex)("F3") = Val(Trim(FTPPort.Text))
                .DataSource.rows(.SelectedIndex)("F4") = Trim(FTPUsername.Text)
                .DataSource.rows(.SelectedIndex)("F5") = Trim(FTPPassword.Text)
                .DataSource.rows(.SelectedIndex)("F6") = Trim(FTPStartFolder.Text)
                .DataSource.rows(.SelectedIndex)("F8") = Trim(FTPSecurityKey.Text)
                If PassiveCheckBox.Checked = True Then
                    .DataSource.rows(.SelectedIndex)("F9") = 1
                Else
                    .DataSource.rows(.SelectedIndex)("F9") = 0
                End If
                If DefaultCheckBox.Checked = True Then
                    .DataSource.rows(.SelectedIndex)("F7") = 1
                    defaultIndex = ServerNameCB.SelectedIndex
                    defaultSet = True
                    For index = 0 To (ServerNameCB.Items.Count - 1)
                        If Not index = ServerNameCB.SelectedIndex Then
                            .DataSource.rows(index)("F7") = 0
                        End If
                    Next
                Else
                    .DataSource.rows(.SelectedIndex)("F7") = 0
                End If
            End If
        End With
        Dim tbl As DataTable = DirectCast(ServerNameCB.DataSource, DataTable)
        save_ftp_settings(tbl)
        ' Rebinding the same table refreshes the combo after the edits made through the row
        ' indexer.
        ServerNameCB.DataSource = tbl
        loginRequired = True
    End Sub


    ''' <summary>
    ''' Settles any pending edits first, then asks for a unique name, appends a blank entry to the
    ''' settings file, reloads and selects it. The new row stays marked by addingServer until it is
    ''' saved or removed.
    ''' </summary>
    Private Sub AddNewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewButton.Click
        Dim NoServerName As Boolean
        Dim servName As String
        Dim tbl As DataTable
        NoServerName = False
        servName = ""

        If addingServer = True Then
            Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                Case vbNo
                    tbl = DirectCast(ServerNameCB.DataSource, DataTable)
                    If defaultSet = True Then
                        If defaultIndex = ServerNameCB.SelectedIndex Then
                            defaultIndex = 0
                            defaultSet = False
                        ElseIf defaultIndex > ServerNameCB.SelectedIndex Then
                            defaultIndex -= 1
                        End If
                    End If
                    tbl.Rows(ServerNameCB.SelectedIndex).Delete()
                    tbl.AcceptChanges()
                    save_ftp_settings(tbl)
                    Call FTPSetup_Load(Me, New System.EventArgs())
                    addingServer = False
                Case vbYes
                    Call SaveChanges()
                    addingServer = False
                Case vbCancel
                    ServerNameCB.DroppedDown = False
                    Exit Sub
            End Select
        Else
            If saveRequired() = True Then
                Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                    Case vbNo
                    Case vbYes
                        If verifyChanges() Then
                            Call SaveChanges()
                        Else
                            ' verifyChanges returns True as written, so this branch is not reached
                            ' with the shown code.
                            Exit Sub
                        End If
                    Case vbCancel
                        Exit Sub
                End Select
            End If
        End If
        Do While NoServerName = False
            ' InputBox returns an empty string when the user cancels, which ends the loop without
            ' adding anything.
            servName = InputBox("Enter server name")
            servName = servName.Trim()
            If servName = "" Then
                NoServerName = True
            Else
                If ServerNameCB.DataSource IsNot Nothing Then
                    If ServerNameCB.DataSource.Rows.Count > 0 Then
                        Dim row As DataRow
                        For Each row In ServerNameCB.DataSource.Rows
                            ' A matching name aborts the whole add rather than asking again.
                            If row("F1") = servName Then
                                MsgBox("That name has already been used")
                                Exit Sub
                            End If
                        Next
                    End If
                End If
                ' With no bound table, any existing settings file is deleted so the new entry
                ' starts a fresh file.
                If ServerNameCB.DataSource Is Nothing Then
                    If System.IO.File.Exists("C:\Stocks8\" & RaldeRix.FTP_settings.settings_file_name) Then
                        System.IO.File.Delete("C:\Stocks8\" & RaldeRix.FTP_settings.settings_file_name)
                    End If
                End If

                ' Nine comma-separated fields in column order F1 to F9: the quoted name, empty
                ' address, port 0, empty username, password and start folder, default 0, empty
                ' key, and passive 1.
                System.IO.File.AppendAllText("C:\Stocks8\" & RaldeRix.FTP_settings.settings_file_name, Chr(34) + servName + Chr(34) + "," + Chr(34) + "" + Chr(34) + "," + "0" + "," + Chr(34) + "" + Chr(34) + "," + Chr(34) + "" + Chr(34) + "," + Chr(34) + "" + Chr(34) + "," + "0" + "," + Chr(34) + "" + Chr(34) + "," + "1")

                ServerNameCB.DataSource = RaldeRix.FTP_settings.get_server_details
                ServerNameCB.DisplayMember = "F1"
                ServerNameCB.ValueMember = "F1"

                NoServerName = True
            End If
        Loop

        'Select index, fill new line with default values
        If servName <> "" Then

            ' The appended entry is the last row of the reloaded table.
            ServerNameCB.SelectedIndex = ServerNameCB.DataSource.Rows.Count - 1
            Call ServerNameCB_DropDownClosed(Me, New System.EventArgs())
            DefaultCheckBox.Checked = False
            ' A new entry cannot be made the default until it has been saved and passed a test.
            DefaultCheckBox.Enabled = False

            'hook up combo
            tbl = DirectCast(ServerNameCB.DataSource, DataTable)
            save_ftp_settings(tbl)
            ServerNameCB.DataSource = tbl
            addingServer = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the edit controls from the selected row and snapshots them for saveRequired. Load and
    ''' the add buttons also call it directly after changing the selection by code.
    ''' </summary>
    Private Sub ServerNameCB_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNameCB.DropDownClosed
        With ServerNameCB
            If .SelectedIndex = -1 Then Exit Sub

            ' DBNull values are replaced with "" or 0 in the row itself, so the Text assignments
            ' and the F7 and F9 comparisons below never see a null.
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F1")) Then .DataSource.rows(.SelectedIndex)("F1") = ""
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F2")) Then .DataSource.rows(.SelectedIndex)("F2") = ""
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F3")) Then .DataSource.rows(.SelectedIndex)("F3") = 0
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F4")) Then .DataSource.rows(.SelectedIndex)("F4") = ""
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F5")) Then .DataSource.rows(.SelectedIndex)("F5") = ""
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F6")) Then .DataSource.rows(.SelectedIndex)("F6") = ""
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F7")) Then .DataSource.rows(.SelectedIndex)("F7") = 0
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F8")) Then .DataSource.rows(.SelectedIndex)("F8") = ""
            If IsDBNull(.DataSource.rows(.SelectedIndex)("F9")) Then .DataSource.rows(.SelectedIndex)("F9") = 0

            ' For the hosted entry only the start folder stays editable; the connection fields are
            ' shown blank.
            If .DataSource.rows(.SelectedIndex)("F1") = "Welvenex Hosted" Then
                FTPAddress.Text = ""
                FTPPort.Text = ""
                FTPUsername.Text = ""
                FTPPassword.Text = ""
                FTPStartFolder.Text = .DataSource.rows(.SelectedIndex)("F6")
                ' The default row shows its checkbox ticked but locked; for the hosted row the
                ' tick comes from F7, for other rows it is forced on.
                If defaultIndex = .SelectedIndex Then
                    DefaultCheckBox.Checked = (.DataSource.rows(.SelectedIndex)("F7") = 1)
                    DefaultCheckBox.Enabled = False
                Else
                    DefaultCheckBox.Checked = False
                    If (.SelectedIndex <> previousSelected) Then
                        DefaultCheckBox.Enabled = False
                    End If
                End If
                FTPSecurityKey.Text = ""
                PassiveCheckBox.Checked = False
                switchEdits(False)
                FTPStartFolder.Enabled = True
            Else
                FTPAddress.Text = .DataSource.rows(.SelectedIndex)("F2")
                FTPPort.Text = .DataSource.rows(.SelectedIndex)("F3")
                FTPUsername.Text = .DataSource.rows(.SelectedIndex)("F4")
                FTPPassword.Text = .DataSource.rows(.SelectedIndex)("F5")
                FTPStartFolder.Text = .DataSource.rows(.SelectedIndex)("F6")
                If defaultIndex = .SelectedIndex Then
                    DefaultCheckBox.Checked = True
                    DefaultCheckBox.Enabled = False
                Else
                    DefaultCheckBox.Checked = False
                    ' The checkbox is enabled only when the selection did not change while the
                    ' list was open, so picking a different row always locks it until a successful
                    ' test.
                    If .SelectedIndex = previousSelected Then
                        DefaultCheckBox.Enabled = True
                    Else
                        DefaultCheckBox.Enabled = False
                    End If
                End If

                FTPSecurityKey.Text = .DataSource.rows(.SelectedIndex)("F8")

                If .DataSource.rows(.SelectedIndex)("F9") = 1 Then
                    PassiveCheckBox.Checked = True
                Else
                    PassiveCheckBox.Checked = False
                End If
                switchEdits(True)
            End If

            ' Taken after every control is filled, so an untouched row reports no changes.
            saveInitialSettings()
            TestButton.Enabled = True
        End With
    End Sub
    ''' <summary>
    ''' Enables or disables all connection fields together with the test button; the name combo and
    ''' the default checkbox are left alone.
    ''' </summary>
    Private Sub switchEdits(ByVal enable As Boolean)
        FTPAddress.Enabled = enable
        FTPUsername.Enabled = enable
        FTPPort.Enabled = enable
        FTPPassword.Enabled = enable
        FTPSecurityKey.Enabled = enable
        PassiveCheckBox.Enabled = enable
        FTPStartFolder.Enabled = enable
        TestButton.Enabled = enable
    End Sub
    ''' <summary>
    ''' After confirmation, removes the selected row, adjusts the default index, saves the table and
    ''' reloads the form. Any pending new-row state is cleared.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim msg As String
        Dim serverName As String = ServerNameCB.Text.TrimEnd
        Dim serverAddress As String = FTPAddress.Text.Trim()
        ' The address is shown in the prompt only when one is filled in, for example "Are you sure
        ' you want to delete Backup (ftp.host)?".
        If serverAddress = "" Then
            msg = "Are you sure you want to delete " & serverName & " ?"
        Else
            msg = "Are you sure you want to delete " + serverName + " (" + serverAddress + ")?"
        End If

        Dim Answer As MsgBoxResult
        Answer = MsgBox(msg, MsgBoxStyle.YesNo)
        If Answer = MsgBoxResult.Yes Then
            Dim tbl As DataTable = DirectCast(ServerNameCB.DataSource, DataTable)

            If defaultSet = True Then
                ' With no selection (-1) the default is cleared before the row delete runs.
                If defaultIndex = ServerNameCB.SelectedIndex Or ServerNameCB.SelectedIndex = -1 Then
                    defaultIndex = 0
                    defaultSet = False
                ElseIf defaultIndex > ServerNameCB.SelectedIndex Then
                    defaultIndex -= 1
                    defaultSet = True
                End If
            End If

            tbl.Rows(ServerNameCB.SelectedIndex).Delete()
            tbl.AcceptChanges()
            save_ftp_settings(tbl)
            Call FTPSetup_Load(Me, New System.EventArgs())
            addingServer = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True as written, so each caller that checks it goes straight on to save or test.
    ''' </summary>
    Public Function verifyChanges() As Boolean
        Return (True)
    End Function

    Private Sub ServerNameCB_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ServerNameCB.MouseClick

        ServerNameCB.DroppedDown = True 'open drop-down list when user clicks combo box 

    End Sub

    ''' <summary>
    ''' Checking the box records the selected row as the default at once; unchecking leaves
    ''' defaultIndex and defaultSet unchanged until SaveChanges writes F7.
    ''' </summary>
    Private Sub DefaultCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultCheckBox.Click
        If DefaultCheckBox.Checked = True Then
            defaultIndex = ServerNameCB.SelectedIndex
            defaultSet = True
        End If
    End Sub
    Public Sub saveInitialSettings()
        ' SelectedValue is the F1 name because ValueMember is set to F1.
        initialServername = ServerNameCB.SelectedValue
        initialAddress = FTPAddress.Text.Trim()
        initialPort = FTPPort.Text.Trim()
        initialUsername = FTPUsername.Text.Trim()
        initialPassword = FTPPassword.Text.Trim()
        initialStartFolder = FTPStartFolder.Text.Trim()
        initialSecurityKey = FTPSecurityKey.Text.Trim()
        initialDefault = DefaultCheckBox.Checked
        initialPassive = PassiveCheckBox.Checked
    End Sub
    ''' <summary>
    ''' And binds tighter than Or, so this returns False when all eight values match the snapshot,
    ''' or whenever the combo has no items.
    ''' </summary>
    Public Function saveRequired() As Boolean
        If initialAddress = FTPAddress.Text.Trim() And
        initialPort = FTPPort.Text.Trim() And
        initialUsername = FTPUsername.Text.Trim() And
        initialPassword = FTPPassword.Text.Trim() And
        initialStartFolder = FTPStartFolder.Text.Trim() And
        initialSecurityKey = FTPSecurityKey.Text.Trim() And
        initialDefault = DefaultCheckBox.Checked And
        initialPassive = PassiveCheckBox.Checked Or
        ServerNameCB.Items.Count = 0 Then
            Return (False) 'No change to save
        Else
            Return (True) 'Changes need to be saved
        End If
    End Function
    ''' <summary>
    ''' Opening the list is the point where the user may leave the current row, so pending edits or
    ''' a pending new row are settled first. Cancel closes the list and keeps the row.
    ''' </summary>
    Private Sub ServerNameCB_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNameCB.DropDown
        If addingServer = True Then
            Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                Case vbNo
                    Dim tbl As DataTable = DirectCast(ServerNameCB.DataSource, DataTable)
                    If defaultSet = True Then
                        If defaultIndex = ServerNameCB.SelectedIndex Then
                            defaultIndex = 0
                            defaultSet = False
                        ElseIf defaultIndex > ServerNameCB.SelectedIndex Then
                            defaultIndex -= 1
                        End If
                    End If
                    tbl.Rows(ServerNameCB.SelectedIndex).Delete()
                    tbl.AcceptChanges()
                    save_ftp_settings(tbl)
                    Call FTPSetup_Load(Me, New System.EventArgs())
                    addingServer = False
                Case vbYes
                    Call SaveChanges()
                    addingServer = False
                Case vbCancel
                    ServerNameCB.DroppedDown = False
                    Exit Sub
            End Select
        Else
            If saveRequired() = True Then
                Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                    Case vbNo
                    Case vbYes
                        ' With verifyChanges returning False nothing is saved, yet the list still
                        ' opens and previousSelected is updated.
                        If verifyChanges() Then
                            Call SaveChanges()
                        Else

                        End If
                    Case vbCancel
                        ServerNameCB.DroppedDown = False
                        Exit Sub
                End Select
            End If
        End If
        ' Read by ServerNameCB_DropDownClosed to tell whether the selection changed while the list
        ' was open.
        previousSelected = ServerNameCB.SelectedIndex
    End Sub
    ''' <summary>
    ''' Passes the trimmed control values to testSettings. A passing test unlocks the default
    ''' checkbox unless it is already ticked, which is how a server becomes eligible to be the
    ''' default.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestButton.Click
        If verifyChanges() Then

            If testSettings(ServerNameCB.SelectedValue, FTPAddress.Text.Trim(), FTPPort.Text.Trim(), FTPUsername.Text.Trim(), FTPPassword.Text.Trim(), FTPSecurityKey.Text.Trim(), FTPStartFolder.Text.Trim(), PassiveCheckBox.Checked) Then

                MsgBox("Settings OK")
                If DefaultCheckBox.Checked Then DefaultCheckBox.Enabled = False Else DefaultCheckBox.Enabled = True
            End If
        Else
            DefaultCheckBox.Checked = False
            DefaultCheckBox.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Adds the single hosted-server entry, refusing if a row already has that name in any letter
    ''' case, then follows the same settle, append, reload and select steps as AddNewButton_Click.
    ''' </summary>
    Private Sub AddWelvenexButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddWelvenexButton.Click
        Dim alreadyAdded As Boolean = False

        If ServerNameCB.DataSource IsNot Nothing Then
            With ServerNameCB.DataSource
                For index = 0 To .Rows.Count - 1
                    Dim row As DataRow = .Rows(index)
                    ' Lowercasing both sides makes the duplicate check case-insensitive, unlike
                    ' the name check in AddNewButton_Click.
                    If row.Item("F1").ToString.ToLower = "Welvenex Hosted".ToLower Then
                        alreadyAdded = True
                        Exit For
                    End If
                Next
            End With
        End If
        If alreadyAdded = True Then
            MsgBox("You have already added settings for the Welvenex server.")
            Exit Sub
        End If
        Dim NoServerName As Boolean = False
        If addingServer = True Then
            Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                Case vbNo
                    Dim tbl As DataTable = DirectCast(ServerNameCB.DataSource, DataTable)
                    If defaultSet = True Then
                        If defaultIndex = ServerNameCB.SelectedIndex Then
                            defaultIndex = 0
                            defaultSet = False
                        ElseIf defaultIndex > ServerNameCB.SelectedIndex Then
                            defaultIndex -= 1
                        End If
                    End If
                    tbl.Rows(ServerNameCB.SelectedIndex).Delete()
                    tbl.AcceptChanges()
                    save_ftp_settings(tbl)
                    Call FTPSetup_Load(Me, New System.EventArgs())
                    addingServer = False
                Case vbYes
                    Call SaveChanges()
                    addingServer = False
                Case vbCancel
                    ServerNameCB.DroppedDown = False
                    Exit Sub
            End Select
        Else
            If saveRequired() = True Then
                Select Case MsgBox("Save your changes?", vbYesNoCancel, "Save changes")
                    Case vbNo
                    Case vbYes
                        If verifyChanges() Then
                            Call SaveChanges()
                        Else
                            Exit Sub
                        End If
                    Case vbCancel
                        Exit Sub
                End Select
            End If
        End If
        ' Same nine-field layout as a manually added server, with the fixed hosted name in F1.
        System.IO.File.AppendAllText("C:\Stocks8\" & RaldeRix.FTP_settings.settings_file_name, Chr(34) + "Welvenex Hosted" + Chr(34) + "," + Chr(34) + "" + Chr(34) + "," + "0" + "," + Chr(34) + "" + Chr(34) + "," + Chr(34) + "" + Chr(34) + "," + Chr(34) + "" + Chr(34) + "," + "0" + "," + Chr(34) + "" + Chr(34) + "," + "1")

        ServerNameCB.DataSource = RaldeRix.FTP_settings.get_server_details
        ServerNameCB.DisplayMember = "F1"
        ServerNameCB.ValueMember = "F1"

        'Select index, fill new line with default values
        ServerNameCB.SelectedIndex = ServerNameCB.DataSource.Rows.Count - 1
        Call ServerNameCB_DropDownClosed(Me, New System.EventArgs())
        DefaultCheckBox.Checked = False
        DefaultCheckBox.Enabled = False

        'hook up combo
        Dim tbl2 As DataTable = DirectCast(ServerNameCB.DataSource, DataTable)
        save_ftp_settings(tbl2)
        ServerNameCB.DataSource = tbl2
        ' Marks the hosted row as unsaved, so closing, adding or reopening the list will offer to
        ' save it or remove it.
        addingServer = True

    End Sub
End Class
