''' <summary>
''' Builds a filtered, sorted product list for the operator and acts on the chosen row: closing with
''' it, entering a stock count against it, or changing filters. Search_Load and each sort or filter
''' button set shared state (sort_mode, filter_section, filter_live, the global filterBarcodes and
''' search flags) and then call load_products. load_products fills p_index with positions in
''' Products, sorts them and calls add_products to draw the rows. List row N (zero-based) maps to
''' p_index(N + 1), so every handler that reads the selection adds one before indexing Products.
''' </summary>
Public Class Search
    ''' <summary>
    ''' Holds indices into Products in display order; only slots 1 to list_count are meaningful and
    ''' slot 0 is never filled by load_products, which stops collecting at 1500 matches.
    ''' </summary>
    Public p_index(20000) As Integer
    ''' <summary>
    ''' 1 means code order with the code shown, 2 means description order, and 5 means
    ''' section-then-description order, used with sect_desc_search; add_products gives other values
    ''' an empty row text.
    ''' </summary>
    Dim sort_mode As Integer
    Dim filter_letter As String
    Dim filter_section As Integer
    Dim filter_live As Boolean
    ''' <summary>
    ''' True only while the ItemsUnits dialog opened by a count keypress is showing;
    ''' Search_List_SelectedIndexChanged then forces the selection back to saved_index.
    ''' </summary>
    Dim typing_count As Boolean
    Dim saved_index As Integer
    ''' <summary>
    ''' Number of rows in Search_List and valid entries in p_index; remove_products uses it to know
    ''' how many rows to delete, so it must match the list box before each reload.
    ''' </summary>
    Dim list_count As Integer
    Dim time_down As Date
    Dim time_up As Date

    Private Sub Search_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Only a Cancel result wipes the shared product selection and resets Main.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            selected_prodcode = ""
            last_product_code = ""
            prod_index = 0
            Main.clear()
        End If
    End Sub

    Private Sub Search_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any runtime error shows its description and resumes at done; the same pattern is used by
        ' load_products, remove_products, add_products and check_search_prefix.
        On Error GoTo eh
        ' The form is shown before the product load so the DoEvents calls can paint it while
        ' searching.
        Me.Show()

        selected_prodcode = ""
        prod_index = 0

        ' Barcode assignment mode hides every counting and editing button and offers Assign
        ' instead.
        If assigning_barcode Then
            AuditTrailButton.Visible = False
            CountButton.Visible = False
            ZeroCountButton.Visible = False
            UserFlagButton.Visible = False
            AddProductButton.Visible = False
            SellPriceButton.Visible = False
            AssignButton.Visible = True
            NoBarcodesButton.Visible = True
        Else
            AuditTrailButton.Visible = True
            CountButton.Visible = True
            ZeroCountButton.Visible = True
            UserFlagButton.Visible = True
            AddProductButton.Visible = True
            SellPriceButton.Visible = True
            AssignButton.Visible = False
        End If

        If filterBarcodes Then
            NoBarcodesButton.ForeColor = Color.Red
        Else
            NoBarcodesButton.ForeColor = Color.Black
        End If
        NoBarcodesButton.Visible = True

        Application.DoEvents()
        ' The first load defaults to code order; the search flags below override it in turn, so if
        ' several are set the last true one (sect_desc_search) decides.
        If sort_mode = 0 Then
            sort_mode = 1
        End If
        If code_search Then
            sort_mode = 1
        End If
        If desc_search Then
            sort_mode = 2
        End If
        If sect_search Then
            sort_mode = 1
        End If
        If sect_desc_search Then
            sort_mode = 5
        End If
        For L = 1 To 20000
            p_index(L) = 0
        Next
        filter_section = 0
        filter_letter = ""
        filter_live = True
        ' False because the list box has no rows yet on first load.
        load_products(False)
        If num_bars > 1 Then
            AddProductButton.Visible = False
        End If
done:
        Exit Sub
eh:
        MsgBox(Err.Description)
        Resume done
        Resume Next
    End Sub

    Private Sub Search_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            selected_prodcode = ""
            last_product_code = ""
            prod_index = 0
            Main.clear()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list in three stages: collect matching product indices into p_index, sort them
    ''' in place, then hand off to add_products. With remove True the existing rows are deleted
    ''' first, using the old list_count.
    ''' </summary>
    Private Sub load_products(ByVal remove As Boolean)
        On Error GoTo eh
        Dim part_match As Boolean
        Dim N, P, L As Integer
        Dim start As Integer
        Dim starts(20) As Integer
        Dim finishes(20) As Integer

        Me.Text = "Searching ..."

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        If remove Then
            remove_products()
        End If
        ' Reset only after remove_products has used the old count.
        list_count = 0
        TechAuditTrailFile.write_TechAuditTrail_File("Search Load " & search_prefix & " Sort " & sort_mode & " Live " & filter_live)
        ' check_search_prefix returns -1 (treated as True) only when the prefix holds letters,
        ' digits or spaces; otherwise nothing is collected, list_count stays 0 and add_products
        ' shows the no-match message.
        If check_search_prefix() Then
            If sect_desc_search Then

                'First produce a list of each section under each sectionheader
                'The list will be between index starts(L) and finishes(L)
                For section_counter = 1 To 20

                    ' Each section gets a contiguous block of p_index. Example: 3 matches in
                    ' section 1 and none in section 2 give starts(1)=1, finishes(1)=3,
                    ' starts(2)=4, finishes(2)=3. Only sections 1 to 20 are gathered, and
                    ' search_prefix is not matched in this branch.
                    starts(section_counter) = list_count + 1
                    For L = 1 To num_products

                        'check for old product
                        part_match = True
                        ' Non-live products are dropped unless the live filter has been toggled
                        ' off.
                        If filter_live Then
                            If Products(L).Live = False Then
                                part_match = False
                            End If
                        End If

                        'check for old section
                        If Products(L).Section <> section_counter Then
                            part_match = False
                        End If

                        'check for colchosen filter
                        If filter_section <> 0 Then
                            If Products(L).Section <> filter_section Then
                                part_match = False
                            End If
                        End If

                        'check for filter out bars
                        If filterBarcodes Then
                            ' With the barcode filter on, only products whose six barcode fields
                            ' are all zero survive.
                            If (Products(L).Barcode1 <> 0) Or _
                                (Products(L).Barcode2 <> 0) Or _
                                (Products(L).Barcode3 <> 0) Or _
                                (Products(L).Barcode4 <> 0) Or _
                                (Products(L).Barcode5 <> 0) Or _
                                (Products(L).Barcode6 <> 0) Then
                                part_match = False
                            End If
                        End If

                        If part_match Then
                            ' Reaching a 1501st match abandons the whole search: list_count goes
                            ' back to 0 and the sub exits before add_products, so the list box is
                            ' left empty.
                            If list_count = 1500 Then
                                MsgBox("Search has over 1500 products. Please narrow your search", MsgBoxStyle.OkOnly, "Too many products")
                                Me.Text = "Too many products"
                                System.Windows.Forms.Cursor.Current = Cursors.Default
                                Application.DoEvents()
                                list_count = 0
                                Exit Sub
                            Else
                                list_count = list_count + 1
                                p_index(list_count) = L
                            End If
                        End If
                    Next L

                    finishes(section_counter) = list_count

                Next section_counter

                SortDescButton.Visible = True
                SortCodeButton.Visible = True
                FilterSectionButton.Visible = True

            Else 'Not section desc sort - normal old fashioned search
                ' Every product is tested against every active filter; any failed test clears
                ' part_match, so a product is listed only if it passes all of them.
                For L = 1 To num_products
                    part_match = True

                    'check for old product
                    If filter_live Then
                        If Products(L).Live = False Then
                            part_match = False
                        End If
                    End If

                    'check for colchosen filter
                    If filter_section <> 0 Then
                        If Products(L).Section <> filter_section Then
                            part_match = False
                        End If
                    End If

                    If code_search Then
                        ' The upper-cased code is compared with search_prefix as is; for example,
                        ' prefix "AB" matches code "ab12". An empty prefix compares an empty left
                        ' part and matches every code.
                        If Strings.Left(UCase(Products(L).Code), Len(search_prefix)) <> search_prefix Then
                            part_match = False
                        End If
                    End If
                    If desc_search Then
                        ' A description matches if the prefix appears anywhere in it, not only at
                        ' the start.
                        start = InStr(UCase(Products(L).Description), search_prefix)
                        If start = 0 Then
                            part_match = False
                        End If
                    End If
                    If sect_search Then
                        ' Val turns the prefix into a section number, so "12" matches section 12.
                        If Products(L).Section <> Val(search_prefix) Then
                            part_match = False
                        End If
                    End If

                    'check for filter out bars
                    If filterBarcodes Then
                        If (Products(L).Barcode1 <> 0) Or _
                            (Products(L).Barcode2 <> 0) Or _
                            (Products(L).Barcode3 <> 0) Or _
                            (Products(L).Barcode4 <> 0) Or _
                            (Products(L).Barcode5 <> 0) Or _
                            (Products(L).Barcode6 <> 0) Then
                            part_match = False
                        End If
                    End If

                    If part_match Then
                        If list_count = 1500 Then
                            MsgBox("Search has over 1500 products. Please narrow your search", MsgBoxStyle.OkOnly, "Too many products")
                            Me.Text = "Too many products"
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Application.DoEvents()
                            list_count = 0
                            Exit Sub
                        Else
                            list_count = list_count + 1
                            p_index(list_count) = L
                        End If
                    End If
                Next L
            End If
            SortDescButton.Visible = True
            SortCodeButton.Visible = True
            FilterSectionButton.Visible = True
        End If

        If sect_desc_search Then
            For section_counter = 1 To 20
                ' Each section block is bubble-sorted by description on its own, so the section
                ' grouping from the collection pass is kept. A single-entry block is skipped, and
                ' an empty block has finishes below starts, so its loops do not run.
                If starts(section_counter) <> finishes(section_counter) Then
                    For N = starts(section_counter) To finishes(section_counter)
                        For P = starts(section_counter) To finishes(section_counter) - 1
                            If Products(p_index(P)).Description > Products(p_index(P + 1)).Description Then
                                start = p_index((P + 1))
                                p_index((P + 1)) = p_index((P))
                                p_index((P)) = start
                            End If
                        Next P
                    Next N
                End If
            Next section_counter
        Else 'not sect_desc_search 
            ' list_count passes of adjacent swaps give a full bubble sort, which is quadratic in
            ' the number of matches. A sort_mode other than 1 or 2 leaves the collection order,
            ' which follows Products.
            For N = 1 To list_count
                For P = 1 To list_count - 1

                    If sort_mode = 1 Then

                        'SORT MODE 1 IS CODE SORT
                        '=========================

                        If Products(p_index(P)).Code > Products(p_index(P + 1)).Code Then
                            start = p_index((P + 1))
                            p_index((P + 1)) = p_index((P))
                            p_index((P)) = start
                        End If
                    ElseIf sort_mode = 2 Then

                        '=========================
                        'SORT MODE 2 IS DESCRIPTION SORT

                        If Products(p_index(P)).Description > Products(p_index(P + 1)).Description Then
                            start = p_index((P + 1))
                            p_index((P + 1)) = p_index((P))
                            p_index((P)) = start
                        End If

                    End If
                Next P
            Next N
        End If

        add_products()
done:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
eh:
        MsgBox(Err.Description)
        Resume done
        Resume Next
    End Sub

    ''' <summary>
    ''' Deletes the top row list_count times; this relies on list_count still holding the number of
    ''' rows currently shown.
    ''' </summary>
    Private Sub remove_products()
        On Error GoTo eh
        For p = 1 To list_count
            Search_List.Items.RemoveAt(0)
        Next
done:
        Exit Sub
eh:
        MsgBox(Err.Description)
        Resume done
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills Search_List from p_index and sets the title as a short summary of the active sort and
    ''' filters. Example row in code order: code "A1", description "Cola", size "330ml" gives "A1
    ''' Cola(330ml)"; modes 2 and 5 drop the code.
    ''' </summary>
    Private Sub add_products()
        On Error GoTo eh
        Dim N As Integer
        Dim text_args As String
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' BeginUpdate and EndUpdate stop the list box from redrawing after each added row.
        Search_List.BeginUpdate()
        For N = 1 To list_count
            text_args = ""
            If sort_mode = 1 Then
                text_args = Products(p_index(N)).Code & " " & Products(p_index(N)).Description & "(" & Products(p_index(N)).SizeDesc & ")"
            ElseIf sort_mode = 2 Or sort_mode = 5 Then
                text_args = Products(p_index(N)).Description & "(" & Products(p_index(N)).SizeDesc & ")"
            End If
            Search_List.Items.Add(text_args)
        Next N
        Search_List.EndUpdate()
        ' Example: 42 live products in description order filtered to section 3 gives the title
        ' "Search 42-D-L-S3".
        Me.Text = "Search " & list_count & "-"
        If sort_mode = 1 Then
            Me.Text = Me.Text & "C-"
        ElseIf sort_mode = 2 Then
            Me.Text = Me.Text & "D-"
        End If
        If filter_letter <> "" Then
            Me.Text = Me.Text & "F(" & filter_letter & ")-"
        End If
        If sect_desc_search Then
            Me.Text = Me.Text & "SD" & "-"
        End If
        If filter_live Then
            Me.Text = Me.Text & "L"
        Else
            Me.Text = Me.Text & "A"
        End If
        If filter_section <> 0 Then
            If sort_mode <> 4 Then
                Me.Text = Me.Text & "-S" & filter_section
            End If
        End If

        ' Selecting row 0 lets keys act at once; setting SelectedIndex also fires
        ' SelectedIndexChanged, which sets prod_index.
        If list_count > 0 Then
            Search_List.Focus()
            Search_List.SelectedIndex = 0
        Else
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("No products match the filter" & vbCrLf & vbCrLf & search_prefix, vbOKOnly, "CalsaVex Food")
        End If
        TechAuditTrailFile.write_TechAuditTrail_File("Search Display " & list_count)
done:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.Beeper1.Beep()
        Exit Sub
eh:
        MsgBox(Err.Description)
        Resume done
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns -1 when every character is a letter, digit or space and 0 otherwise; an empty prefix
    ''' passes. Example: "COLA 2" gives -1 and "COLA-2" gives 0.
    ''' </summary>
    Private Function check_search_prefix() As Integer
        'checks that the search_prefix is OK for searching
        'no other chars apart from letters or digits.
        Dim letter As String

        On Error GoTo eh
        check_search_prefix = -1

        For i = 1 To Len(search_prefix)

            letter = Mid(search_prefix, i, 1)
            If Not (Char.IsLetterOrDigit(letter) Or letter = " ") Then check_search_prefix = 0
        Next i
done:
        Exit Function
eh:
        MsgBox(Err.Description)
        Resume done
        Resume Next
    End Function

    Private Sub AuditTrailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditTrailButton.Click
        Dim audit_trail_form As New AuditTrail
        audit_trail_form.ShowDialog()
        audit_trail_form.Dispose()
        audit_trail_form = Nothing
        Search_List.Focus()
    End Sub

    Private Sub UserFlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFlagButton.Click
        Dim flag_form As New AddFlag
        flag_form.ShowDialog()
        flag_form.Dispose()
        flag_form = Nothing
    End Sub

    Private Sub ZeroCountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroCountButton.Click
        ' Count_Since_Flag is set to -1 just before the count flag is inserted, unlike
        ' CountButton, which leaves it unchanged.
        Count_Since_Flag = -1
        AuditTrailFile.insert_count_flag()
    End Sub

    Private Sub CountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountButton.Click
        AuditTrailFile.insert_count_flag()
        ' Shows the current value of Count_Since_Flag after the flag is inserted.
        MsgBox("Number of counts" & vbLf & vbLf & Count_Since_Flag, MsgBoxStyle.Information, "Count")
    End Sub

    Private Sub SortCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortCodeButton.Click
        sort_mode = 1
        load_products(True)
    End Sub

    Private Sub SortDescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortDescButton.Click
        sort_mode = 2
        load_products(True)
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' Resets to a description search with an empty prefix, then lets the Keyboard dialog
        ' change the flags and set kb_entry; sect_desc_search is not reset here and keeps its
        ' previous value.
        Dim keyboard_form As CalsaVex.Keyboard
        code_search = False
        desc_search = True
        sect_search = False
        search_prefix = ""
        TechAuditTrailFile.write_TechAuditTrail_File("Search Search Button")
        kb_init_text = ""
        keyboard_form = New CalsaVex.Keyboard
        ' searching is True only while the keyboard dialog is open.
        searching = True
        keyboard_form.ShowDialog()
        keyboard_form.Dispose()
        keyboard_form = Nothing
        searching = False
        ' Sort mode follows the same order of precedence as Search_Load, and the list is rebuilt
        ' only if some search flag is still set after the dialog.
        If code_search Or desc_search Or sect_search Or sect_desc_search Then
            If code_search Then
                sort_mode = 1
            End If
            If desc_search Then
                sort_mode = 2
            End If
            If sect_search Then
                sort_mode = 1
            End If
            If sect_desc_search Then
                sort_mode = 5
            End If
            search_prefix = kb_entry
            load_products(True)
        End If
    End Sub

    Private Sub FilterLiveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterLiveButton.Click
        ' The title ends in "L" when only live products are shown and "A" when all are.
        filter_live = Not filter_live
        load_products(True)
    End Sub

    Private Sub Search_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Search_List.KeyDown

        If Search_List.SelectedIndex <> -1 Then
            If e.KeyCode = Keys.Enter Then
                ' The row index is zero-based and p_index starts at 1, hence the + 1.
                selected_prodcode = Products(p_index(Search_List.SelectedIndex + 1)).Code
                Main.Barcode.Text = ""
                bcfactor = 1
                Me.Close()
            ElseIf Not assigning_barcode Then
                prod_index = p_index(Search_List.SelectedIndex + 1)
                ' Digits 0 to 9 (key codes 48 to 57), F1 or period (a leading decimal point) and
                ' minus (a negative count) start a count. The first character goes to ItemsUnits
                ' through count_first_digit; for example, pressing 5 gives KeyValue 53 and Chr
                ' gives "5".
                If (e.KeyCode >= 48 And e.KeyCode <= 57) Or e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.OemMinus Then
                    typing_count = True
                    ' The selection is pinned so the product being counted cannot change while the
                    ' dialog is open.
                    saved_index = Search_List.SelectedIndex
                    If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
                        count_first_digit = "."
                    ElseIf e.KeyCode = Keys.OemMinus Then
                        count_first_digit = "-"
                    Else
                        count_first_digit = Chr(e.KeyValue)
                    End If
                    e.Handled = True

                    count_added = False

                    Dim items_units_form As New ItemsUnits
                    items_units_form.ShowDialog()
                    items_units_form.Dispose()
                    items_units_form = Nothing

                    Search_List.SelectedIndex = saved_index

                    ' Counts are applied only when count_added is True after the dialog closes.
                    If count_added Then
                        Update_Product_Counts()
                    End If

                    Search_List.Focus()
                    typing_count = False
                End If
            End If
        Else
            MsgBox("You must have a product selected to filter by description", MsgBoxStyle.OkOnly, "CalsaVex Food")

        End If

    End Sub

    Private Sub Search_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search_List.SelectedIndexChanged
        ' While a count is being typed, any selection change is undone.
        If typing_count Then
            Search_List.SelectedIndex = saved_index
        Else
            prod_index = p_index(Search_List.SelectedIndex + 1)
            If Search_List.SelectedIndex <> -1 Then
                TechAuditTrailFile.write_TechAuditTrail_File("Search select " & Search_List.SelectedIndex & " Prod " & prod_index & " " & Products(prod_index).Description)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the entered new_Items and new_Units, scaled by new_items_multiplier, to
    ''' Products(prod_index) and then writes audit, count and backup output. A total over 99999
    ''' rejects the count; an accepted count also marks the product live. Both shared entry values
    ''' are zeroed on every exit path.
    ''' </summary>
    Private Sub Update_Product_Counts()

        Dim countline As String
        Dim i As Integer
        Dim tmp_new_items As Integer
        Dim tmp_new_units As Integer
        Dim new_item_val, new_unit_val As Single
        Dim new_unit_total As Integer

        tmp_new_items = Fix(new_Items)
        tmp_new_units = new_Units

        If new_Items = 0 And new_Units = 0 Then
            Beeper1.Beep()
            MsgBox("Warning" & vbCrLf & vbCrLf & "You entered a count of ZERO", MsgBoxStyle.Exclamation, "CalsaVex Food")
        End If


        ' For size number 1, items and units are merged into one decimal, with units as
        ' thousandths. Example: stock 2 items 500 units is 2.5; an entry of 1 item 250 units is
        ' 1.25, and with multiplier 2 the total is 2.5 + 2.5 = 5.0, stored as 5 items 0 units.
        If Products(prod_index).SizeNumber = 1 Then
            new_unit_val = Products(prod_index).CloseItems + Products(prod_index).CloseUnits / 1000
            new_item_val = tmp_new_items + tmp_new_units / 1000
            new_unit_val = new_unit_val + new_item_val * new_items_multiplier
            If Fix(new_unit_val) > 99999 Then
                MsgBox("This count would give a total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseItems = Fix(new_unit_val)
            ' The units part is the fractional part of the absolute total times 1000, with the
            ' sign restored. Example: -1.25 gives CloseItems -1 and CloseUnits -250.
            new_unit_total = (Math.Abs(new_unit_val) - Fix(Math.Abs(new_unit_val))) * 1000
            If new_unit_val < 0 Then
                new_unit_total = -new_unit_total
            End If
            If Fix(new_unit_total) > 99999 Then
                MsgBox("This count would give a units total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseUnits = new_unit_total
            ' A negative count is written with an explicit "_-" and the absolute value.
            If new_item_val >= 0 Then
                countline = "  " & Products(prod_index).Description & "_" & new_item_val & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            Else
                countline = "  " & Products(prod_index).Description & "_-" & Math.Abs(new_item_val) & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            End If


            TechAuditTrailFile.write_TechAudit_Count(Products(prod_index).Code, new_items_multiplier, new_item_val)

        Else
            ' For other sizes, items and units are kept separate and each is scaled by the
            ' multiplier. Example: CloseItems 10 plus 3 items times multiplier 4 gives 22.
            If Products(prod_index).CloseItems + tmp_new_items * new_items_multiplier > 99999 Then
                MsgBox("This count would give a total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            If (Products(prod_index).CloseUnits + tmp_new_units * new_items_multiplier) > 99999 Then
                MsgBox("This count would give a units total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseItems = Products(prod_index).CloseItems + tmp_new_items * new_items_multiplier
            Products(prod_index).CloseUnits = Products(prod_index).CloseUnits + tmp_new_units * new_items_multiplier
            countline = "  " & Products(prod_index).Description & "_" & tmp_new_items & " & " & tmp_new_units & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code

            TechAuditTrailFile.write_TechAudit_Count(Products(prod_index).Code, new_items_multiplier, tmp_new_items, tmp_new_units)

        End If

        ' The audit line is written once for each unit of the multiplier, so a count entered four
        ' times produces four lines.
        For i = 1 To new_items_multiplier
            AuditTrailFile.write_AuditTrail_File(countline)
        Next
        Products(prod_index).Live = True
        ' The count tally grows by the multiplier only for a positive entry or when
        ' show_zerocount_warning is set.
        If new_Items > 0 Or new_Units > 0 Or show_zerocount_warning Then
            Count_Since_Flag = Count_Since_Flag + new_items_multiplier
        End If
        ' The count file is written only when the truncated entry is non-zero.
        If tmp_new_items <> 0 Or tmp_new_units <> 0 Then
            CountFile.Write_Count_File(Bar_ID)
        End If

        ' A backup copy is made after each accepted count.
        copy_files_to_backup(outlet_id, "A"c, False)

        new_Items = 0
        new_Units = 0

    End Sub

    Private Sub AddProductButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddProductButton.Click
        Dim add_product_form As New AddProduct
        add_product_form.ShowDialog()
        add_product_form.Dispose()
        add_product_form = Nothing
        ' Reloads so a newly added product can appear in the list.
        load_products(True)
    End Sub

    Private Sub AssignButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignButton.Click
        ' Stores the code of the highlighted row as the product to assign and closes the form.
        selected_prodcode = Products(p_index(Search_List.SelectedIndex + 1)).Code
        Me.Close()
    End Sub

    Private Sub FilterSectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterSectionButton.Click
        ' The button toggles the filter: it clears an active section filter, or else it takes the
        ' section of the selected row. Red text marks the filter as active.
        If filter_section <> 0 Then
            filter_section = 0
            load_products(True)
            FilterSectionButton.ForeColor = Color.Black
        Else
            If Search_List.SelectedIndex <> -1 Then
                filter_section = Val(Products(p_index(Search_List.SelectedIndex + 1)).Section)
                load_products(True)
                FilterSectionButton.ForeColor = Color.Red
            Else
                MsgBox("You must have a product selected to filter by section", MsgBoxStyle.OkOnly, "CalsaVex Food")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the global barcode filter and its red or black indicator, then rebuilds the list.
    ''' </summary>
    Private Sub NoBarcodesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoBarcodesButton.Click
        If filterBarcodes Then
            NoBarcodesButton.ForeColor = Color.Black
            filterBarcodes = False
        Else
            NoBarcodesButton.ForeColor = Color.Red
            filterBarcodes = True
        End If
        load_products(True)
    End Sub

    Private Sub Search_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' filterBarcodes is held outside this form, so the button colour is synced again each time
        ' the form is activated.
        If filterBarcodes Then
            NoBarcodesButton.ForeColor = Color.Red
        Else
            NoBarcodesButton.ForeColor = Color.Black
        End If
    End Sub
End Class
