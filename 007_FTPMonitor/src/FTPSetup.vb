' Edits FTP server entries held in a DataTable from FTP_settings.get_server_details. On load, the
' table is bound to the combo box with column F1 as the name. The row with F7 equal to 1 is
' selected and remembered as the default, and that row's columns F2 to F6 fill the text boxes.
' Leave handlers tidy the address, port and start folder as the user edits them. Saving writes the
' fields back into the selected row and passes the whole table and the default index to
' FTP_settings.save_ftp_settings, while add and delete work on the same bound table.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.data

Friend Class FTPSetup
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Row index of the default server in the bound table, handed to save_ftp_settings. Stays 0
    ''' when no row has F7 = 1.
    ''' </summary>
    Dim defaultIndex As Integer = 0

    Private Sub FTPSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim dt As DataTable = FTP_settings.get_server_details
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Exit Sub
        Else
            ServerNameCB.DataSource = dt
            ServerNameCB.DisplayMember = "F1"
            ServerNameCB.ValueMember = "F1"
        End If

        For i As Integer = 0 To dt.Rows.Count - 1
            ' If several rows have F7 = 1, the last one wins for both the selection and
            ' defaultIndex.
            If dt.Rows(i)("F7") = 1 Then
                ServerNameCB.SelectedIndex = i
                defaultIndex = i
            End If
        Next
        ' Called directly because setting SelectedIndex in code does not raise DropDownClosed, so
        ' the fields would otherwise stay empty.
        ServerNameCB_DropDownClosed(Me, New EventArgs)
    End Sub

    Private Sub FTPSetup_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub


    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        ' Cancel matches no action in the Select, leaving the form open and the edits unsaved.
        Dim mesgb As MsgBoxResult = MsgBox("Save your changes?", MsgBoxStyle.YesNoCancel, "Save changes")
        Select Case mesgb
        Case MsgBoxResult.No
            Me.Close()
        Case MsgBoxResult.Yes
            SaveChanges()
            Me.Close()
        Case MsgBoxResult.Cancel
        End Select
    End Sub

    Private Sub FTPAddress_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPAddress.Leave
        FTPAddress.Text = Trim(FTPAddress.Text)
    End Sub

    Private Sub FTPPort_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPPort.Leave
        FTPPort.Text = Trim(FTPPort.Text)
        Dim formatted As Boolean
        Dim check As Short = 1
        ' Removes every space one at a time: InStr finds the next space from position check, and
        ' the text is rebuilt without it. Example: "2 1" gives check = 2, Left "2" plus Right "1"
        ' = "21", then no space is found and the loop ends.
        While formatted = False
            check = InStr(check, FTPPort.Text, " ")
            If check Then
                FTPPort.Text = VB.Left(FTPPort.Text, check - 1) & VB.Right(FTPPort.Text, Len(FTPPort.Text) - check)
            Else
                formatted = True
            End If

        End While

        If IsNumeric(FTPPort.Text) = False Then
            MsgBox("The Port must be numeric", 48, "FTP")
            ' Focus goes back to the box and the text is left as entered.
            FTPPort.Focus()
        Else
            ' Only the first "." and the first "," are removed, so "2,121" becomes "2121".
            check = InStr(1, FTPPort.Text, ".")
            If check Then
                FTPPort.Text = VB.Left(FTPPort.Text, check - 1) & VB.Right(FTPPort.Text, Len(FTPPort.Text) - check)
            End If

            check = InStr(1, FTPPort.Text, ",")
            If check Then
                FTPPort.Text = VB.Left(FTPPort.Text, check - 1) & VB.Right(FTPPort.Text, Len(FTPPort.Text) - check)
            End If
        End If
    End Sub
    Private Sub FTPStartFolder_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FTPStartFolder.Leave
        ' Strips one trailing slash, but a lone "/" is kept as the root. Example: "/pub/" becomes
        ' "/pub".
        If FTPStartFolder.Text.Length > 1 Then
            If FTPStartFolder.Text(FTPStartFolder.Text.Length - 1) = "/" Then
                FTPStartFolder.Text = VB.Left(FTPStartFolder.Text, FTPStartFolder.Text.Length - 1)
            End If
        End If
        ' Empty input becomes the root, which also guarantees that Text(0) below has a character
        ' to read.
        If FTPStartFolder.Text = "" Then
            FTPStartFolder.Text = "/"
        End If
        If Not FTPStartFolder.Text(0) = "/" Then
            FTPStartFolder.Text = "/" + FTPStartFolder.Text
        End If
    End Sub
    Private Sub SaveChanges()
        ' With nothing selected there is no row to update, so nothing is saved.
        If ServerNameCB.SelectedIndex = -1 Then Exit Sub
        With ServerNameCB
            .DataSource.rows(.SelectedIndex)("F2") = Trim(FTPAddress.Text)
            ' Val reads the leading digits of the port text and yields 0 when there are none.
            .DataSource.rows(.SelectedIndex)("F3") = Val(Trim(FTPPort.Text))
            .DataSource.rows(.SelectedIndex)("F4") = Trim(FTPUsername.Text)
            .DataSource.rows(.SelectedIndex)("F5") = Trim(FTPPassword.Text)
            .DataSource.rows(.SelectedIndex)("F6") = Trim(FTPStartFolder.Text)
        End With
        FTP_settings.save_ftp_settings(ServerNameCB.DataSource, defaultIndex)
    End Sub

    Private Sub AddNewButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewButton.Click
        ' The form is hidden while FTPAddNew runs modally on the same bound table, then it is
        ' shown again.
        Me.Hide()
        Dim FTPAN As New FTPAddNew(ServerNameCB.DataSource)
        FTPAN.ShowDialog()
        FTPAN.Dispose()
        Me.Show()

    End Sub

    Private Sub ServerNameCB_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNameCB.DropDownClosed
        With ServerNameCB
            If Not .SelectedIndex = -1 Then
                FTPAddress.Text = .DataSource.rows(.SelectedIndex)("F2")
                FTPPort.Text = .DataSource.rows(.SelectedIndex)("F3")
                FTPUsername.Text = .DataSource.rows(.SelectedIndex)("F4")
                FTPPassword.Text = .DataSource.rows(.SelectedIndex)("F5")
                FTPStartFolder.Text = .DataSource.rows(.SelectedIndex)("F6")
                ' The checkbox mirrors F7, and its handler below only records defaultIndex.
                DefaultCheckBox.Checked = .DataSource.rows(.SelectedIndex)("F7") = 1
            End If
        End With
    End Sub

    Private Sub DefaultCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultCheckBox.CheckedChanged
        If DefaultCheckBox.Checked Then
            ' Unchecking leaves defaultIndex as it was.
            defaultIndex = ServerNameCB.SelectedIndex
        End If

    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim sname As String = ServerNameCB.Text
        Dim dt As DataTable 'Initialised later
        Dim ip As String = FTPAddress.Text
        Dim mb As MsgBoxResult = MsgBox("Are you sure you want to delete " & sname & " (" & ip & ")?", MsgBoxStyle.YesNo)
        If mb = MsgBoxResult.Yes AndAlso ServerNameCB.SelectedIndex <> -1 Then
            dt = CType(ServerNameCB.DataSource, DataTable)
            Dim delIndex As Integer = ServerNameCB.SelectedIndex
            dt.Rows(delIndex).Delete()
            ' AcceptChanges after Delete removes the row at once, so the indices of later rows
            ' shift down by one.
            dt.AcceptChanges()
            ' Keeps defaultIndex on the same server. Deleting the default falls back to row 0, and
            ' deleting an earlier row moves it down. Example: default 3, delete 1, new default 2.
            If defaultIndex = delIndex Then
                defaultIndex = 0
            ElseIf defaultIndex > delIndex Then
                defaultIndex -= 1
            End If
            FTP_settings.save_ftp_settings(dt, defaultIndex)
            ' Reloads the settings through get_server_details, rebinding the combo and refreshing
            ' the fields.
            FTPSetup_Load(Me, New System.EventArgs())
        End If
    End Sub

End Class
