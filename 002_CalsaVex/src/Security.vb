Public Class Security

    Private Sub Security_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Security_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CR.Text = "Copyright 2014-2022" & vbCrLf & _
            "Welvenex Technology Ltd."
        ' Cleared first because the lines below append; each append starts with vbCrLf, so the
        ' notice begins with a blank line.
        CopyRight.Text = ""
        CopyRight.Text &= vbCrLf & "This computer program is protected"
        CopyRight.Text &= vbCrLf & "by  copyright laws and international"
        CopyRight.Text &= vbCrLf & "treaties. Unauthorised reproduction"
        CopyRight.Text &= vbCrLf & "any portion of it, may result in"
        CopyRight.Text &= vbCrLf & "severe civil and criminal penalties"
        CopyRight.Text &= vbCrLf & "and will be prosecuted to the maxi-"
        CopyRight.Text &= vbCrLf & "mum extent possible under the law."
        Licensed.Text = "This copy licensed to :"
        Customer.Text = customername
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub OKButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OKButton.KeyDown
        'Security : Close when Enter key pressed (from OK button)
        If e.KeyCode = Keys.Enter Then
            ' This handler belongs to the button, so Enter closes the form only while OK has
            ' focus, whereas Escape is handled by the form.
            Me.Close()
        End If
    End Sub
End Class
