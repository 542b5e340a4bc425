''' <summary>
''' Lists the previous audit's count for the current location and can copy it into the current
''' audit. On load, each Count_Order entry whose product lookup succeeds is shown as two lines: a
''' description line and a quantity line. Apply asks for confirmation, then passes each non-zero
''' entry through the shared new_Items and new_Units fields to CountOrder.Update_Product_Counts. It
''' also marks the location so that a repeat apply gets a stronger warning.
''' </summary>
Public Class PreviousCount
    Private Sub PreviousCount_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = 27 Then
            Me.Close()
        End If
    End Sub

    Private Sub PreviousCount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any error during loading shows its message and then leaves the handler through pcdone.
        On Error GoTo pcerr
        Dim i As Integer = 0, P_Index As Long
        For i = 1 To num_location_counts
            P_Index = FindProduct(Count_Order(i).Code)
            ' Only entries whose FindProduct result is above zero are listed.
            If P_Index > 0 Then
                If Products(P_Index).SizeNumber = 1 Then
                    ' For products with SizeNumber 1, the units are shown as a decimal part, so 4
                    ' items and 250 units read "4.250". Other products show "4 & 250".
                    If Count_Order(i).Units > 0 Then
                        Count_List.Items.Add(Count_Order(i).Description & " (" & Count_Order(i).SizeDesc & ")")
                        Count_List.Items.Add("  " & Count_Order(i).Items & "." & Count_Order(i).Units)
                    Else
                        Count_List.Items.Add(Count_Order(i).Description & " (" & Count_Order(i).SizeDesc & ")")
                        Count_List.Items.Add("  " & Count_Order(i).Items)
                    End If
                Else
                    Count_List.Items.Add(Count_Order(i).Description & " (" & Count_Order(i).SizeDesc & ")")
                    Count_List.Items.Add("  " & Count_Order(i).Items & " & " & Count_Order(i).Units)
                End If
            End If
        Next
        Count_List.Focus()
        ' This selects the last line so the list scrolls to the end. An empty list gives an index
        ' of -1, which means nothing is selected.
        Count_List.SelectedIndex = Count_List.Items.Count - 1
pcdone:
        Exit Sub
pcerr:
        MsgBox(Err.Description)
        Resume pcdone
        Resume Next

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Dim CloseButton As Boolean = True
        If LocationPreviousCountApplied(Bar_ID, Location_ID) Then
            ' A MsgBox result of 6 means Yes, so any other answer cancels the apply.
            If MsgBox("You have already applied the previous audit's count to this location. Are you sure you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Confirm") <> 6 Then
                CloseButton = False
            End If
        Else
            If MsgBox("This will apply the previous audit's count to this location. Are you sure you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Confirm") <> 6 Then
                CloseButton = False
            End If
        End If
        If CloseButton Then
            Dim i As Integer
            ' This loop starts at index 0, while the display loop starts at 1.
            For i = 0 To num_location_counts
                prod_index = Count_Order(i).P_Index
                new_Items = Count_Order(i).Items
                new_Units = Count_Order(i).Units
                ' Each entry is loaded into the same shared fields that Packs fills, with a
                ' multiplier of 1, before the update is called.
                new_items_multiplier = 1
                ' Entries with zero items and zero units are skipped.
                If new_Items <> 0 Or new_Units <> 0 Then
                    CountOrder.Update_Product_Counts()
                End If
            Next
            ' This flag makes the next apply for this location show the already-applied warning.
            LocationPreviousCountApplied(Bar_ID, Location_ID) = True
            MsgBox("The count from the previous audit has been applied", 0, "Info")
            Me.Close()
        End If
    End Sub
End Class
