' Edits the name of one location in the current bar, reading from and writing to the shared
' LocationNames table indexed by Bar_ID and editlocnum. On load the form shows the stored name and
' remembers it. The name can be typed or entered through the Keyboard dialog, which takes and
' returns text through shared kb_ variables. Saving checks length, rejects names already used in
' the bar, then updates the table, refreshes the main display and writes the config, audit, change
' and backup files.
Option Explicit On
Option Strict On

Imports datalogic.datacapture.ocr


Public Class EditLocation
    ''' <summary>
    ''' Name shown at load; change_name compares against it so an unchanged name just closes the
    ''' form instead of raising a duplicate warning.
    ''' </summary>
    Dim startname As String 'as string

    Private Sub AddLocation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub AddLocation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        setup()
    End Sub

    ''' <summary>
    ''' Fills the label and text box from LocationNames, puts the caret at the end and records the
    ''' starting name.
    ''' </summary>
    Private Function setup() As Integer 'as integer
        LocLabel.Text = "Location " + CStr(editlocnum)
        L_Name.Text = LocationNames(Bar_ID, editlocnum)
        L_Name.Focus()
        L_Name.SelectionStart = L_Name.Text.Length
        startname = L_Name.Text
    End Function

    Private Sub LocButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocButton.Click
        kb_init_text = L_Name.Text
        kb_max_length = 30
        Dim frmKeyboard As New Keyboard
        frmKeyboard.ShowDialog()
        ' The typed text is taken only when the keyboard was not escaped.
        If kb_escape = False Then
            L_Name.Text = kb_entry
            L_Name.SelectionStart = L_Name.Text.Length
            AddButton.Focus()
        End If
        frmKeyboard.Dispose()
        frmKeyboard = Nothing
    End Sub

    Private Sub L_Name_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles L_Name.KeyDown
        If e.KeyCode = Keys.Enter Then
            AddButton.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Refocusing holds the user in the field until check_name passes.
    ''' </summary>
    Private Sub L_Name_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles L_Name.LostFocus
        If check_name() = False Then
            L_Name.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Blank text passes; over 30 characters warns and fails, so a 31-character name returns False.
    ''' </summary>
    Private Function check_name() As Boolean 'as boolean
        If L_Name.Text = "" Then
            Return True
        Else
            If Len(L_Name.Text) > 30 Then
                MsgBox("Location Name must be 30 characters max", MsgBoxStyle.Exclamation, "CalsaVex Food")
            Else
                Return True
            End If
            Return False
        End If
    End Function

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        If check_name() = False Then
            L_Name.Focus()
            Return
        End If
        change_name()
    End Sub

    Private Sub AddButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown
        If e.KeyCode = Keys.Enter Then
            change_name()
        End If
    End Sub

    Private Sub change_name()
        Dim locfound As Boolean = False
        ' Scans indices 0 to 100, including the location being edited, so an unchanged name
        ' matches itself; text exactly "Not Used" never counts as a match.
        For n As Integer = 0 To 100
            If Trim(L_Name.Text) = Trim(LocationNames(Bar_ID, n)) Then 'could be the current name
                If L_Name.Text <> "Not Used" Then                            'yes it can - if being renamed to "Not Used"
                    locfound = True
                End If
            End If
        Next
        ' A blank or whitespace-only name skips this branch and is saved.
        If locfound = True And Trim(L_Name.Text) <> "" Then
            If L_Name.Text = startname Then
                Me.Close()
            Else
                MsgBox("Duplicate location names are not allowed in the same bar", MsgBoxStyle.Exclamation, "CalsaVex Food")
            End If
        Else
            LocationNames(Bar_ID, editlocnum) = L_Name.Text
            ' Keeps the shared current-location name in step when the edited location is the
            ' active one.
            If Location_ID = editlocnum Then
                Location_Name = L_Name.Text
            End If
            Main.display_outlet_details()
            write_config_file()
            write_AuditTrail_File("Edit location - " + CStr(editlocnum) + " - " + L_Name.Text)
            write_Changes_File_AL(Bar_ID, editlocnum, L_Name.Text)
            copy_files_to_backup(outlet_id, "A"c, True)
            MsgBox("Location updated", MsgBoxStyle.Information, "CalsaVex Food")
            Me.Close()
        End If
    End Sub


    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub NotUsedButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotUsedButton.Click
        ' Clears the name; a blank name is saved without the duplicate check.
        L_Name.Text = ""
    End Sub

End Class
