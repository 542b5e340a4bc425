''' <summary>
''' Records a typed comment as a flag in the audit trail, then closes. The text comes from the text
''' box, the on-screen keyboard or the repeat button, and either Enter or the add button passes it
''' to add_the_flag. The shared Last_Flag_Comment carries the last comment between openings.
''' </summary>
Public Class AddFlag
    Private Sub AddFlag_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub AddFlag_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' An empty previous comment hides the repeat option, since there is nothing to repeat.
        If Not (Last_Flag_Comment = "") Then
            Me.Last_Label.Text = Last_Flag_Comment
        Else
            Me.Last_Label.Visible = False
            Me.RepeatButton.Visible = False
        End If
        F_Name.Text = ""
        F_Name.Focus()

    End Sub

    Private Sub FlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlagButton.Click

        ' The keyboard reads its starting text and 100-character limit from these shared values
        ' and leaves its result in kb_entry.
        kb_init_text = F_Name.Text
        kb_max_length = 100
        Dim form As CalsaVex.Keyboard
        form = New CalsaVex.Keyboard
        form.ShowDialog()
        form.Dispose()
        form = Nothing

        F_Name.Text = kb_entry

    End Sub
    Private Sub F_Name_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Name.KeyDown
        ' Enter only moves focus, so a second Enter reaches AddButton_KeyDown and adds the flag.
        If e.KeyCode = Keys.Return Then
            AddButton.Focus()

        End If

    End Sub

    Private Sub RepeatButton_Click(sender As System.Object, e As System.EventArgs) Handles RepeatButton.Click
        F_Name.Text = Last_Flag_Comment
        AddButton.Focus()

    End Sub

    Private Sub AddButton_Click(sender As System.Object, e As System.EventArgs) Handles AddButton.Click
        add_the_flag()

    End Sub

    Private Sub AddButton_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown
        If e.KeyCode = Keys.Return Then
            add_the_flag()
        End If

    End Sub

    Private Sub add_the_flag()
        AuditTrailFile.insert_audit_flag(F_Name.Text)
        ' Stored after the insert, so the next opening can offer this text for repeating.
        Last_Flag_Comment = F_Name.Text
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()

    End Sub

End Class
