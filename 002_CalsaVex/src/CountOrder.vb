''' <summary>
''' Lists the location's count-order records, lets the user re-sort them, and takes a count against
''' the chosen row. On load it clears the shared selection and reads the count-order file. It then
''' fills c_index with 1-based positions into Publics.Count_Order and sorts those positions by the
''' current sort_mode, so list row r always maps to c_index(r + 1). A digit, period, minus, F1 or F2
''' key on a row opens ItemsUnits for that record; if the dialog sets count_added,
''' Update_Product_Counts adds the count to the product's closing stock and writes the audit and
''' count files. Enter stores the row's product code and closes, while Escape or a Cancel close
''' clears the shared selection.
''' </summary>
Public Class CountOrder

    ''' <summary>
    ''' Escape clears the shared product code and index and calls Main.clear before closing, so the
    ''' caller is left with no selected product.
    ''' </summary>
    Private Sub CountOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Publics.selected_prodcode = ""
            Publics.prod_index = 0
            Main.clear()
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Entries 1 to list_count hold Count_Order indexes in display order, and entry 0 is unused;
    ''' declared as (20000), so at most 20000 records fit.
    ''' </summary>
    Dim c_index(20000) As Integer
    ''' <summary>
    ''' List row being counted; it is restored after the units dialog, and SelectedIndexChanged pins
    ''' the selection to it while typing_count is set.
    ''' </summary>
    Dim saved_index As Integer

    ''' <summary>
    ''' True only while the ItemsUnits dialog is open from Product_List_KeyDown.
    ''' </summary>
    Dim typing_count As Boolean
    Private Sub CountOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo trap

        ' Shows the form first so the "Searching ..." title is visible while the count-order file
        ' is read.
        Me.Show()


        Publics.selected_prodcode = ""
        Publics.prod_index = 0

        ' The first listing is in count order, sorted on each record's Item field.
        sort_mode = 4 'count order

        For x As Integer = 1 To 20000
            c_index(x) = 0
        Next x

        Cursor.Current = Cursors.WaitCursor
        Me.Text = "Searching ..."
        Application.DoEvents()


        If read_Count_Order_File() = True Then
            load_products(False)
        Else
            Me.Close()
        End If

        ' Resume is offered only when an earlier count left last_counted_product_index at 0 or
        ' above.
        If Publics.last_counted_product_index >= 0 Then
            ResumeButton.Visible = True
        Else
            ResumeButton.Visible = False
        End If


Bye:
        Cursor.Current = Cursors.Default
        Exit Sub
' Any error is shown, then Bye restores the default cursor.
trap:
        MsgBox(Err.Description)
        Resume Bye
        Resume Next

    End Sub

    ''' <summary>
    ''' 1 sorts by Code, 2 by Description, 3 by BinNumber and 4 by Item; the value also picks the
    ''' row text and the title suffix.
    ''' </summary>
    Dim sort_mode As Integer
    ''' <summary>
    ''' Number of rows currently in Product_List and of valid c_index entries; remove_products
    ''' relies on it still holding the previous count.
    ''' </summary>
    Dim list_count As Integer

    Private Sub load_products(ByVal remove As Boolean)
        On Error GoTo trap

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp As Integer

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Me.Text = "Searching ..."

        ' Rows must be removed before list_count is reset below, because remove_products deletes
        ' list_count rows.
        If remove = True Then
            remove_products()
        End If

        ' Starts from the identity mapping 1..num_location_counts, then sorts only these indexes
        ' and never moves the records.
        list_count = 0
        For i = 1 To Publics.num_location_counts
            list_count = list_count + 1
            c_index(list_count) = i

        Next i


        ' Bubble sort with a strict greater-than, so records with equal keys keep their order.
        ' Example: Items 3, 1, 2 start as c_index 1, 2, 3; the first pass gives 2, 3, 1, which
        ' already lists Items 1, 2, 3.
        For j = 1 To list_count
            For k = 1 To list_count - 1
                If sort_mode = 1 Then
                    If Publics.Count_Order(c_index(k)).Code > Publics.Count_Order(c_index(k + 1)).Code Then
                        temp = c_index(k + 1)
                        c_index(k + 1) = c_index(k)
                        c_index(k) = temp
                    End If
                Else


                    If sort_mode = 2 Then
                        If Publics.Count_Order(c_index(k)).Description > Publics.Count_Order(c_index(k + 1)).Description Then
                            temp = c_index(k + 1)
                            c_index(k + 1) = c_index(k)
                            c_index(k) = temp
                        End If
                    Else

                        If sort_mode = 3 Then
                            If Publics.Count_Order(c_index(k)).BinNumber > Publics.Count_Order(c_index(k + 1)).BinNumber Then
                                temp = c_index(k + 1)
                                c_index(k + 1) = c_index(k)
                                c_index(k) = temp
                            End If

                        Else

                            If sort_mode = 4 Then
                                If Publics.Count_Order(c_index(k)).Item > Publics.Count_Order(c_index(k + 1)).Item Then
                                    temp = c_index(k + 1)
                                    c_index(k + 1) = c_index(k)
                                    c_index(k) = temp
                                End If

                            End If
                        End If
                    End If
                End If
            Next k

        Next j

        ' Rows are added in sorted order, so row r shows Count_Order(c_index(r + 1)).
        add_products()

Bye:
        Cursor.Current = Cursors.Default
        Exit Sub
trap:
        MsgBox(Err.Description)
        Resume Bye
        Resume Next
    End Sub


    ''' <summary>
    ''' Deletes the top row list_count times, which clears the list only while list_count equals the
    ''' number of rows.
    ''' </summary>
    Private Sub remove_products()
        On Error GoTo trap

        Dim i As Integer
        For i = 1 To list_count
            Product_List.Items.RemoveAt(0)
        Next i

Bye:
        Exit Sub
trap:
        MsgBox(Err.Description)
        Resume Bye
        Resume Next
    End Sub

    Private Sub add_products()

        On Error GoTo trap
        Dim i As Integer
        Dim product_desc As String
        ' BeginUpdate and EndUpdate hold off repainting while the rows are added.
        Product_List.BeginUpdate()

        For i = 1 To list_count
            ' Only code order puts the code in front, e.g. code 12, description Gin, size 70cl
            ' gives "12 Gin(70cl)"; other modes give "Gin(70cl)".
            If sort_mode = 1 Then
                product_desc = Publics.Count_Order(c_index(i)).Code & " " & Publics.Count_Order(c_index(i)).Description & "(" & Publics.Count_Order(c_index(i)).SizeDesc & ")"

            Else
                product_desc = Publics.Count_Order(c_index(i)).Description & "(" & Publics.Count_Order(c_index(i)).SizeDesc & ")"

            End If
            Product_List.Items.Add(product_desc)

        Next i

        Product_List.EndUpdate()
        ' Title is the location name, the row count and a sort letter, e.g. "Bar 25-CO".
        Me.Text = Publics.Location_Name & " " & list_count & "-"
        If sort_mode = 1 Then
            Me.Text = Me.Text & "C"
        ElseIf sort_mode = 2 Then
            Me.Text = Me.Text & "D"
        ElseIf sort_mode = 3 Then
            Me.Text = Me.Text & "B"
        ElseIf sort_mode = 4 Then
            Me.Text = Me.Text & "CO"
        End If
        ' Selecting row 0 fires SelectedIndexChanged, which sets prod_index and writes an audit
        ' line.
        If list_count > 0 Then
            Product_List.Focus()
            Product_List.SelectedIndex = 0
        Else
            Application.DoEvents()
            MsgBox("No counts in this location", , "CalsaVex")
        End If
Bye:
        Exit Sub
trap:
        MsgBox(Err.Description)
        Resume Bye
        Resume Next
    End Sub

    ''' <summary>
    ''' Each helper form is shown modally and disposed afterward; focus goes back to the list so
    ''' keys keep reaching Product_List_KeyDown.
    ''' </summary>
    Private Sub AuditTrailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditTrailButton.Click
        Dim AuditTrailForm As New AuditTrail
        AuditTrailForm.ShowDialog()
        Product_List.Focus()

        AuditTrailForm.Dispose()
        AuditTrailForm = Nothing

    End Sub

    Private Sub UserFlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFlagButton.Click
        Dim AddFlagForm As New AddFlag
        AddFlagForm.ShowDialog()

        AddFlagForm.Dispose()
        AddFlagForm = Nothing
    End Sub

    Private Sub ZeroCountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroCountButton.Click
        ' Sets the counter to -1 before insert_count_flag runs, whereas the Count button leaves it
        ' unchanged.
        Publics.Count_Since_Flag = -1
        insert_count_flag()

    End Sub

    Private Sub CountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountButton.Click
        insert_count_flag()
        ' Shows Count_Since_Flag, which Update_Product_Counts raises by the multiplier for each
        ' positive count.
        MsgBox("Number of counts" & vbLf & vbLf & Publics.Count_Since_Flag, MsgBoxStyle.Information, "Count")
    End Sub

    ''' <summary>
    ''' Each sort button sets the mode and reloads with remove True, so the old rows are cleared
    ''' before the re-sorted ones are added.
    ''' </summary>
    Private Sub SortCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortCodeButton.Click
        sort_mode = 1
        load_products(True)

    End Sub

    Private Sub SortDescButton_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortDescButton.Click
        sort_mode = 2
        load_products(True)
    End Sub

    Private Sub SortBinButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortBinButton.Click
        sort_mode = 3
        load_products(True)
    End Sub

    Private Sub SortOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortOrderButton.Click
        sort_mode = 4
        load_products(True)
    End Sub

    Private Sub ResumeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResumeButton.Click
        ' Selects the row after the last counted one, or that row itself when it is the final row;
        ' e.g. with 10 rows and last index 9, row 9 stays selected.
        If Publics.last_counted_product_index < Product_List.Items.Count - 1 Then
            Product_List.SelectedIndex = Publics.last_counted_product_index + 1
        Else
            Product_List.SelectedIndex = Publics.last_counted_product_index
        End If
        Product_List.Focus()

        ResumeButton.Visible = False

    End Sub

    Private Sub SellPriceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SellPriceButton.Click
        Dim ChangePriceForm As New ChangeSellingPrice
        ChangePriceForm.ShowDialog()
        Product_List.Focus()
        ChangePriceForm.Dispose()
        ChangePriceForm = Nothing

    End Sub

    Private Sub Product_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Product_List.KeyDown

        ' P_Index links the count-order record to its entry in Publics.Products.
        Publics.prod_index = Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).P_Index
        If Me.Product_List.SelectedIndex <> -1 Then
            If e.KeyCode = Keys.Enter Then

                Publics.selected_prodcode = Publics.Products(c_index(Me.Product_List.SelectedIndex + 1)).Code
                ' The code is taken through P_Index, so it is the product behind the count-order
                ' record.
                Publics.selected_prodcode = Publics.Products(Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).P_Index).Code


                Me.Close()

            Else
                If Not Publics.assigning_barcode Then
                    ' KeyCode 48 to 57 are the top-row digit keys; together with period or F1,
                    ' minus and F2, they start a count unless a barcode is being assigned.
                    If (e.KeyCode >= 48 And e.KeyCode <= 57) Or e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.F2 Then
                        typing_count = True
                        saved_index = Me.Product_List.SelectedIndex

                        If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
                            Publics.count_first_digit = "."
                        ElseIf e.KeyCode = Keys.OemMinus Then
                            Publics.count_first_digit = "-"
                        Else
                            ' For digit keys, KeyValue is the character code, so Chr gives "0" to
                            ' "9" as the dialog's first digit.
                            Publics.count_first_digit = Chr(e.KeyValue)
                        End If

                        ' Marks the key handled so it is not processed further as list navigation.
                        e.Handled = True
                        Publics.count_added = False

                        Dim UnitsForm As New ItemsUnits
                        ' Reset to 1; whatever the dialog leaves here is how many times
                        ' Update_Product_Counts applies the count.
                        Publics.new_items_multiplier = 1
                        ' F2 edits the record's existing count instead of starting with a typed
                        ' character. For SizeNumber 1 it shows Items plus Units / 1000, e.g. 2 and
                        ' 500 give "2.5"; otherwise items and units go in separate fields.
                        If e.KeyCode = Keys.F2 Then
                            Publics.count_first_digit = ""
                            If Publics.Products(Publics.prod_index).SizeNumber = 1 Then
                                UnitsForm.Items.Text = CStr(CDbl(CStr(Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).Items)) + Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).Units / 1000)
                                UnitsForm.Items.Focus()
                                UnitsForm.Items.SelectionStart = UnitsForm.Items.Text.Length


                            Else
                                UnitsForm.Items.Text = Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).Items
                                UnitsForm.Process_Items()
                                UnitsForm.Units.Text = Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).Units
                                UnitsForm.Units.Focus()
                                UnitsForm.Units.SelectionStart = UnitsForm.Units.Text.Length

                            End If
                        End If
                        UnitsForm.countOrderMode = True

                        UnitsForm.ShowDialog()


                        ' Restores the counted row and records it, so Resume can continue from
                        ' here later.
                        Me.Product_List.SelectedIndex = saved_index
                        Publics.last_counted_product_index = saved_index

                        If Publics.count_added = True Then
                            Update_Product_Counts()

                        End If
                        ' Moves on to the next row unless the counted row was the last one.
                        If saved_index < Me.Product_List.Items.Count - 1 Then
                            saved_index = saved_index + 1
                        End If
                        Me.Product_List.SelectedIndex = saved_index
                        Product_List.Focus()


                        ' Cleared only after the selection is settled, so the pinning in
                        ' SelectedIndexChanged stays active until then.
                        typing_count = False

                        UnitsForm.Dispose()
                        UnitsForm = Nothing
                    End If
                End If
            End If

        Else
            ' Reached when no row is selected.
            MsgBox("You must have a product selected to filter by description", , "CalsaVex")
        End If

    End Sub

    Private Sub Product_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product_List.SelectedIndexChanged
        ' While the dialog is open, any selection change is forced back to the counted row.
        If typing_count = True Then
            Product_List.SelectedIndex = saved_index
            Publics.prod_index = Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).P_Index
        Else
            Publics.prod_index = Publics.Count_Order(c_index(Me.Product_List.SelectedIndex + 1)).P_Index
            If Me.Product_List.SelectedIndex <> -1 Then
                write_TechAuditTrail_File("Search select " & Me.Product_List.SelectedIndex & " Prod " & Publics.prod_index & " " & Publics.Products(Publics.prod_index).Description)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies Publics.new_Items and new_Units, times new_items_multiplier, to the current
    ''' product's closing stock, logs the change and saves the count and backup files.
    ''' </summary>
    Sub Update_Product_Counts()

        Dim change_string As String
        Dim new_items, new_units, temp_index As Integer
        Dim i As Integer
        Dim current_close_value As Single
        Dim count_value As Single

        ' Fix drops the fractional part, truncating toward zero.
        new_items = Fix(Publics.new_Items)
        new_units = Publics.new_Units

        ' A zero count is only warned about; processing still continues.
        If Publics.new_Items = 0 And Publics.new_Units = 0 Then
            Beeper1.Beep()
            MsgBox("Warning" & vbCrLf & vbCrLf & "You entered a count of ZERO", MsgBoxStyle.Exclamation, "CalsaVex") ' Display message.

        End If

        ' For SizeNumber 1, units are thousandths of an item. Example: close 3 items 250 units is
        ' 3.25; a count of 1.5 with multiplier 2 adds 3, giving 6.25, which is stored as
        ' CloseItems 6 and CloseUnits 250.
        If Publics.Products(Publics.prod_index).SizeNumber = 1 Then
            current_close_value = Publics.Products(Publics.prod_index).CloseItems + Publics.Products(Publics.prod_index).CloseUnits / 1000
            count_value = new_items + new_units / 1000

            current_close_value = current_close_value + (count_value * Publics.new_items_multiplier)


            Publics.Products(Publics.prod_index).CloseItems = Fix(current_close_value)

            ' Takes the fraction of the absolute value and restores the sign afterward, so -1.75
            ' becomes CloseItems -1 and CloseUnits -750.
            temp_index = (Math.Abs(current_close_value) - Fix(Math.Abs(current_close_value))) * 1000
            If current_close_value < 0 Then
                temp_index = -temp_index

            End If
            Publics.Products(Publics.prod_index).CloseUnits = temp_index
            ' A negative count is written as "-" followed by its absolute value.
            If count_value >= 0 Then
                change_string = "  " & Publics.Products(Publics.prod_index).Description & "_" & count_value & "_" & Publics.Products(Publics.prod_index).SizeDesc & "_" & Publics.Products(Publics.prod_index).Code
            Else
                change_string = "  " & Publics.Products(Publics.prod_index).Description & "_" & "-" & Math.Abs(count_value) & "_" & Publics.Products(Publics.prod_index).SizeDesc & "_" & Publics.Products(Publics.prod_index).Code

            End If

            write_TechAudit_Count(Publics.Products(Publics.prod_index).Code, Publics.new_items_multiplier, count_value)

        Else

            ' For other sizes, items and units are added separately, with no carry from units into
            ' items.
            Publics.Products(Publics.prod_index).CloseItems = Publics.Products(Publics.prod_index).CloseItems + (new_items * Publics.new_items_multiplier)
            Publics.Products(Publics.prod_index).CloseUnits = Publics.Products(Publics.prod_index).CloseUnits + (new_units * Publics.new_items_multiplier)

            change_string = "  " & Publics.Products(Publics.prod_index).Description & "_" & new_items & " & " & new_units & "_" & Publics.Products(Publics.prod_index).SizeDesc & "_" & Publics.Products(Publics.prod_index).Code

            write_TechAudit_Count(Publics.Products(Publics.prod_index).Code, Publics.new_items_multiplier, new_items, new_units)

        End If

        ' One audit-trail line is written per multiplier step.
        For i = 1 To Publics.new_items_multiplier
            write_AuditTrail_File(change_string)
        Next i

        Publics.Products(Publics.prod_index).Live = True


        ' Only positive entries raise the count-since-flag total, so negative or zero counts leave
        ' it unchanged.
        If Publics.new_Items > 0 Or Publics.new_Units > 0 Then
            Publics.Count_Since_Flag = Publics.Count_Since_Flag + Publics.new_items_multiplier

        End If
        ' The count file is written only for a nonzero count after truncation, but the backup copy
        ' runs every time.
        If (new_items <> 0) Or (new_units <> 0) Then
            Write_Count_File(Publics.Bar_ID)
        End If
        copy_files_to_backup(Publics.outlet_id, "A"c, False)
        ' Cleared so a later call cannot apply the same count again.
        Publics.new_Items = 0
        Publics.new_Units = 0
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub CountOrder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' A Cancel result clears the shared selection, as Escape does.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Publics.selected_prodcode = ""
            Publics.prod_index = 0
            Main.clear()

        End If


    End Sub

    ''' <summary>
    ''' Shows the previous-count form modally.
    ''' </summary>
    Private Sub PreviousCountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousCountButton.Click
        Dim PreviousCountForm As New PreviousCount
        PreviousCountForm.ShowDialog()

    End Sub
End Class
