''' <summary>
''' Collects a count entered as a number of whole packs for the current product and turns it into
''' item and unit totals. The form reads the shared product_index, bcfactor and Products data and
''' writes its results into the shared new_Items, new_Units, new_items_multiplier and count flags
''' before it closes. Enter submits the count and Esc cancels it.
''' </summary>
Public Class Packs
    Private Sub Items_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Items.KeyDown
        ' Key code 13 is Enter and 27 is Escape.
        Select Case e.KeyCode
            Case 13
                Process_Items()
            Case 27
                ' On cancel, the shared results are zeroed and count_added is set to False, so no
                ' count is reported back.
                new_Items = 0
                new_Units = 0
                count_added = False
                Me.Close()
        End Select
    End Sub
    Sub Process_Items()
        Dim flt_items As Single

        ' An empty box is accepted and counts as zero packs.
        If IsNumeric(Items.Text) Or Items.Text = "" Then
            ' OrElse stops CDbl from running on an empty string, which would raise an error.
            If Items.Text = "" OrElse CDbl(Items.Text) = Fix(CDbl(Items.Text)) Then
                If Items.Text = "" Then
                    flt_items = 0
                Else
                    flt_items = CDbl(Items.Text)
                End If
                ' The whole part of packs times bcfactor becomes new_Items. For example, 3 packs
                ' with a bcfactor of 4 gives 12 items and 0 units; a remainder comes only from a
                ' fractional bcfactor.
                new_Items = Fix(flt_items * bcfactor)
                If Products(prod_index).SizeNumber = 1 Then
                    ' When SizeNumber is 1, the fractional remainder is scaled by 1000 rather than
                    ' by SizeNumber.
                    new_Units = (flt_items * bcfactor - new_Items) * 1000
                Else
                    new_Units = (flt_items * bcfactor - new_Items) * Products(prod_index).SizeNumber
                End If
                new_items_multiplier = 1
                ' The count is recorded against the current bar and location in the shared flags
                ' before the form closes.
                LocationCounts(Bar_ID, Location_ID) = True
                count_added = True
                CountsMade = True
                Me.Close()
            Else
                Beep()
                MsgBox("You must enter a whole number" & vbLf & "or hit On/Esc to cancel.", 48, "CalsaVex")
                Items.Text = ""
            End If
        Else
            Beep()
            MsgBox("You must enter whole a number" & vbLf & "or hit On/Esc to cancel.", 48, "CalsaVex")
            Items.Text = ""
        End If
    End Sub

    Private Sub Packs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Products(prod_index).Description
        Me.Top = 225
        Me.Left = 3
        new_Items = 0
        new_Units = 0
        Items.Text = ""
        ItemsLabel.Text = "Pack of " & bcfactor.ToString & "*" & Products(prod_index).SizeDesc
    End Sub
End Class
