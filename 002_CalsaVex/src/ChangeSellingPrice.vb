''' <summary>
''' Lets the user change the selling price of the product at the shared index prod_index and records
''' the change. The form reads Products, prod_index, Bar_ID and outlet_id, so prod_index must point
''' at the chosen product before the form loads. The Enter key in the price box moves focus to the
''' Change button, and Enter or a click there runs change_the_price. That routine validates the
''' entry and asks for confirmation. It then updates the product in memory, appends a CHGSP record
''' and an audit line, rewrites the products file and copies files to backup. Afterwards the entry
''' controls are hidden, so a second change needs the form reopened, and an Add Comment button is
''' offered.
''' </summary>
Public Class ChangeSellingPrice

    Private Sub ChangeSellingPrice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub ChangeSellingPrice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        CodeLabel.Text = Products(prod_index).Code
        DescLabel.Text = Products(prod_index).Description
        SPLabel.Text = "Current selling price " & FormatNumber(Products(prod_index).SellingPrice, 2)

    End Sub

    ''' <summary>
    ''' Clicking Change and pressing Enter on the focused Change button both lead to the same
    ''' routine.
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click

        change_the_price()

    End Sub

    Private Sub ChangeButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChangeButton.KeyDown

        If e.KeyCode = Keys.Return Then
            change_the_price()
        End If

    End Sub

    Private Sub change_the_price()

        ' The checks run in order: empty text, then non-numeric text, then user confirmation. Only
        ' an Ok answer changes anything.
        If NewSP.Text <> "" Then
            If IsNumeric(NewSP.Text) Then
                If MsgBox("Change the selling price from " & vbCrLf & vbCrLf & FormatNumber(Products(prod_index).SellingPrice, 2) & "   to   " & _
                          FormatNumber(CDbl(NewSP.Text), 2) & vbCrLf & vbCrLf & "Are you sure?", _
                          MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Change Selling Price") = MsgBoxResult.Ok Then

                    ' The in-memory price is set first because every later write reads the price
                    ' and description back from Products(prod_index).
                    Products(prod_index).SellingPrice = CDbl(NewSP.Text)
                    write_Changes_File_SP(Products(prod_index).Code, Bar_ID, Products(prod_index).SellingPrice)
                    write_AuditTrail_File("Change SP - " & Products(prod_index).Description & " (" & Products(prod_index).SizeDesc & ") " & FormatNumber(Products(prod_index).SellingPrice, 2))
                    Write_Products_File(Bar_ID)
                    ' The backup copy runs last, after the changes, audit and products files have
                    ' all been written.
                    copy_files_to_backup(outlet_id, "A"c, True)
                    MsgBox("Selling Price Changed", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CalsaVex")
                    ' The fields are cleared and the entry hidden so the same change cannot be
                    ' applied twice; only Close or Add Comment remain.
                    CodeLabel.Text = ""
                    DescLabel.Text = ""
                    SPLabel.Text = ""
                    NewSP.Text = ""
                    NewSPLabel.Visible = False
                    NewSP.Visible = False
                    CloseButton.Focus()
                    ChangeButton.Visible = False
                    AddCommentButton.Visible = True

                End If
            Else
                MsgBox("The selling price must be a number", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Change Selling Price")
            End If
        Else
            MsgBox("You must specify a new selling price", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Change Selling Price")
        End If

    End Sub

    ''' <summary>
    ''' Enter moves focus to the Change button, so a second Enter applies the price. F1 appends a
    ''' decimal point and puts the caret after it, so 12 then F1 gives 12. ready for more digits.
    ''' </summary>
    Private Sub NewSP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NewSP.KeyDown

        If e.KeyCode = Keys.Return Then
            ChangeButton.Focus()
        End If

        Select Case e.KeyCode
            Case Keys.F1
                NewSP.Text = NewSP.Text & "."
                NewSP.SelectionStart = Len(NewSP.Text)
                NewSP.SelectionLength = 0
        End Select

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        Me.Close()

    End Sub

    Private Sub AddCommentButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddCommentButton.Click

        ' The comment line records the price already in Products, which is the new price after a
        ' change.
        write_AuditTrail_File("Comment   Price Change " & Products(prod_index).Description & " " & FormatNumber(Products(prod_index).SellingPrice, 2))
        AddCommentButton.Visible = False
        Me.Close()

    End Sub
End Class
