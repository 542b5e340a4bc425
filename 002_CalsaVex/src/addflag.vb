' Dialog for recording an audit flag comment. The text can be typed, entered through the Keyboard
' form, or copied from the previous comment with Repeat. Add passes the text to insert_audit_flag,
' keeps it in Last_Flag_Comment and closes the dialog.
Imports System.Windows.Forms
Public Class AddFlag

    Private Sub AddFlag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub AddFlag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty Last_Flag_Comment hides the previous-comment label and the Repeat button, since
        ' there is nothing to repeat.
        If Last_Flag_Comment <> "" Then
            Last_Label.Text = Last_Flag_Comment
        Else
            Last_Label.Visible = False
            RepeatButton.Visible = False
        End If

        F_Name.Text = ""
        F_Name.Focus()
    End Sub

    Private Sub FlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlagButton.Click
        ' The shared kb_init_text and kb_max_length are set before the modal Keyboard opens, and
        ' kb_entry is read back once ShowDialog returns.
        kb_init_text = F_Name.Text
        kb_max_length = 100

        Dim keyboard As New Keyboard
        keyboard.ShowDialog()
        F_Name.Text = kb_entry
        keyboard.Dispose()
        keyboard = Nothing
    End Sub

    Private Sub F_Name_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Name.KeyDown
        ' Enter only moves focus to Add, so a second Enter, handled by AddButton_KeyDown, adds the
        ' flag.
        If e.KeyCode = Keys.Enter Then
            AddButton.Focus()
        End If
    End Sub

    Private Sub RepeatButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepeatButton.Click
        F_Name.Text = Last_Flag_Comment
        AddButton.Focus()
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        add_the_flag()
    End Sub

    Private Sub AddButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown
        If e.KeyCode = Keys.Enter Then
            add_the_flag()
        End If
    End Sub

    Private Sub add_the_flag()
        insert_audit_flag(F_Name.Text)
        ' Stored so that the next time this dialog opens, it can show the comment and offer it
        ' through Repeat.
        Last_Flag_Comment = F_Name.Text
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
