''' <summary>
''' Lists products from the shared Products array and lets the user pick one or enter a count
''' against it. load_products scans Products against the live, section, subsection, barcode and
''' search-prefix filters and stores matching indexes in p_index from slot 1. It then sorts those
''' slots, and add_products writes one list row per slot, so list row k maps to p_index(k + 1). Sort
''' and filter buttons change the fields and call load_products(True), which first deletes the old
''' rows using list_count. Enter returns the chosen code through Publics.selected_prodcode, and a
''' digit key opens ItemsUnits, after which Update_Product_Counts adds the entry to the product's
''' closing stock.
''' </summary>
Public Class Search
    ''' <summary>
    ''' Slot 0 is never written; slots 1..list_count hold Products indexes in display order.
    ''' load_products stops at 1500 matches, so only the low part of the array is used per search.
    ''' </summary>
    Public p_index(20000) As Integer
    ''' <summary>
    ''' 1 = code order, 2 = description, 3 = bin number, 5 = grouped by section then description;
    ''' Search_Load turns 0 or 4 into 1, and add_products shows description-only rows for both 2 and
    ''' 5.
    ''' </summary>
    Dim sort_mode As Integer
    ''' <summary>
    ''' 0 means no filter; any other value is used directly as True in If tests and as the section
    ''' number to match.
    ''' </summary>
    Dim filter_section As Integer
    Dim filter_subsection As Integer
    Dim filter_live As Boolean
    ''' <summary>
    ''' True only while the ItemsUnits dialog is open, so Search_List_SelectedIndexChanged snaps the
    ''' selection back to saved_index instead of changing prod_index.
    ''' </summary>
    Dim typing_count As Boolean
    Dim saved_index As Integer
    ''' <summary>
    ''' Row count shared by p_index and the list box; remove_products deletes exactly this many
    ''' rows, so it must still hold the old count when load_products(True) starts.
    ''' </summary>
    Dim list_count As Integer
    Dim time_down As DateTime, time_up As DateTime

    Private Sub Search_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Publics.search_screen_open = False
        ' A Cancel result wipes the selection globals and calls Main.clear; any other result
        ' leaves selected_prodcode as set by Enter or the Assign button.
        If Me.DialogResult = DialogResult.Cancel Then
            Publics.selected_prodcode = ""
            Publics.last_product_code = ""
            Publics.prod_index = 0
            Main.clear()
        End If
    End Sub

    ''' <summary>
    ''' Resets the selection, fits the buttons to barcode-assign or normal mode, picks sort_mode
    ''' from the search flags, clears p_index and the filters, then fills the list.
    ''' </summary>
    Private Sub Search_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error GoTo L1
        Me.Show()
        Publics.selected_prodcode = ""
        Publics.prod_index = 0

        ' Assign mode hides the count, audit, flag, add-product, price and weigh buttons and shows
        ' Assign, so the form only chooses a product for a barcode.
        If Publics.assigning_barcode Then
            AuditTrailButton.Visible = False
            CountButton.Visible = False
            ZeroCountButton.Visible = False
            UserFlagButton.Visible = False
            AddProductButton.Visible = False
            SellPriceButton.Visible = False
            AssignButton.Visible = True
            WeighButton.Visible = False
            NoBarcodesButton.Visible = True
        Else
            AuditTrailButton.Visible = True
            CountButton.Visible = True
            ZeroCountButton.Visible = True
            UserFlagButton.Visible = True
            AddProductButton.Visible = True
            SellPriceButton.Visible = True
            AssignButton.Visible = False
            ' Only the starting state; Search_List_SelectedIndexChanged later shows or hides it
            ' per product by MaxWeight.
            WeighButton.Visible = Main.weights
        End If

        If Publics.filterBarcodes Then
            NoBarcodesButton.ForeColor = Color.Red
        Else
            NoBarcodesButton.ForeColor = Color.Black
        End If
        NoBarcodesButton.Visible = True

        ' DoEvents lets the wait cursor paint before the product scan blocks the UI thread.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        ' sort_mode keeps its value between loads of this instance; 0 (never set) and 4 fall back
        ' to code order. The flag tests run in order, so the last true flag wins: desc_search and
        ' sect_desc_search both true gives 5.
        If sort_mode = 0 Or sort_mode = 4 Then sort_mode = 1
        If Publics.code_search Then sort_mode = 1
        If Publics.desc_search Then sort_mode = 2
        If Publics.bin_search Then sort_mode = 3
        If Publics.sect_search Then sort_mode = 1
        If Publics.sect_desc_search Then sort_mode = 5

        Dim n As Integer
        ' Clears slots 1 to 20000 so no index from an earlier search survives; slot 0 is left as
        ' is.
        For n = 1 To 20000
            p_index(n) = 0
        Next
        filter_section = 0
        filter_subsection = 0
        filter_live = True
        ' False because the freshly loaded list box has no rows to remove.
        load_products(False)

        Publics.search_screen_open = True
L0:
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Sub
    Private Sub Search_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Publics.selected_prodcode = ""
            Publics.last_product_code = ""
            Publics.prod_index = 0
            Main.clear()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds p_index and the list for the current flags, filters and search_prefix, then sorts
    ''' and displays it. Passing remove = True first deletes the rows of the previous result.
    ''' </summary>
    Private Sub load_products(ByVal remove As Boolean)
        Dim product As Integer
        Dim passed As Boolean
        Dim search_section As Integer
        ' For section s, sect_start_p_index(s) is the first p_index slot written for s and
        ' sect_store(s) the last filled slot after s; an empty section leaves start = store + 1.
        Dim sect_start_p_index(20) As Integer
        Dim sect_store(20) As Integer

        On Error GoTo L1
        Me.Text = "Searching ..."
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        ' Must run before list_count is reset, since remove_products counts rows with it.
        If remove Then remove_products()
        list_count = 0
        TechAuditTrailFile.write_TechAuditTrail_File("Search Load " & search_prefix & " Sort " & CStr(sort_mode) & " Live " & CStr(filter_live))
        ' check_search_prefix gives -1 (True) when every character is a letter, digit or space,
        ' e.g. "ABC 12", and 0 for "AB-1". With 0 nothing is scanned or added, so the list stays
        ' empty and the title stays "Searching ...".
        If check_search_prefix() Then
            If Publics.sect_desc_search Then
                ' One full pass over Products per section 1 to 20, so results come out grouped by
                ' ascending section. Products in any other section never appear here, and
                ' search_prefix is not tested in this branch.
                For search_section = 1 To 20
                    sect_start_p_index(search_section) = list_count + 1
                    For product = 1 To num_products
                        passed = True
                        ' Single-line nested If: the Live test only runs when filter_live is set,
                        ' and any failed test leaves passed False for the rest of the checks.
                        If filter_live Then If Not Products(product).Live Then passed = False
                        If Products(product).Section <> search_section Then passed = False
                        If filter_section Then If Products(product).Section <> filter_section Then passed = False
                        If filter_subsection Then If Products(product).Subsection <> filter_subsection Then passed = False

                        ' The no-barcodes filter keeps only products whose six barcode fields are
                        ' all zero.
                        If filterBarcodes Then
                            If Products(product).Barcode1 <> 0 Or _
                            Products(product).Barcode2 <> 0 Or _
                            Products(product).Barcode3 <> 0 Or _
                            Products(product).Barcode4 <> 0 Or _
                            Products(product).Barcode5 <> 0 Or _
                            Products(product).Barcode6 <> 0 Then
                                passed = False
                            End If
                        End If

                        If passed Then
                            ' Reached when 1500 matches are already stored and another passes,
                            ' i.e. on the 1501st match. list_count is zeroed and the sub exits
                            ' before add_products, so the list box is left empty.
                            If list_count = 1500 Then
                                MsgBox("Search has over 1500 products. Please narrow your search", MsgBoxStyle.OkOnly, "Too many products")
                                Me.Text = "Too many products"
                                System.Windows.Forms.Cursor.Current = Cursors.Default
                                System.Windows.Forms.Application.DoEvents()
                                list_count = 0
                                Exit Sub
                            End If
                            list_count = list_count + 1
                            p_index(list_count) = product
                        End If
                    Next
                    ' Last filled slot so far; the sort below uses it as the end of this section's
                    ' group.
                    sect_store(search_section) = list_count
                Next
                SortBinButton.Visible = True
                SortDescButton.Visible = True
                SortCodeButton.Visible = True
                FilterSectionButton.Visible = True
            Else
                ' Single pass for code, description, bin and section searches; matches keep
                ' Products order until the sort below.
                For product = 1 To num_products
                    passed = True
                    If filter_live Then If Not Products(product).Live Then passed = False
                    If filter_section Then If Products(product).Section <> filter_section Then passed = False
                    If filter_subsection Then If Products(product).Subsection <> filter_subsection Then passed = False

                    ' The product field is upper-cased but search_prefix is compared as stored, so
                    ' matching ignores case only for an upper-case prefix. Code and bin match as
                    ' "starts with", description as "contains".
                    If search_prefix <> "" Then
                        If Publics.code_search Then
                            If Strings.Left(UCase(Products(product).Code), Len(search_prefix)) <> search_prefix Then passed = False
                        End If
                        If Publics.desc_search Then
                            Dim pos As Integer
                            pos = InStr(UCase(Products(product).Description), search_prefix)
                            If pos = 0 Then passed = False
                        End If
                        If Publics.sect_search Then
                            ' Val reads the leading number of the prefix, so "12" matches section
                            ' 12 and a non-numeric prefix gives 0.
                            If Products(product).Section <> Val(search_prefix) Then passed = False
                        End If
                    End If
                    ' Outside the prefix block, so an empty prefix still filters in bin mode,
                    ' keeping only products with a non-blank BinNumber.
                    If Publics.bin_search Then
                        If search_prefix <> "" Then
                            If Strings.Left(UCase(Products(product).BinNumber), Len(search_prefix)) <> search_prefix Then passed = False
                        Else
                            If Products(product).BinNumber = "" Then passed = False
                        End If
                    End If

                    If filterBarcodes Then
                        If Products(product).Barcode1 <> 0 Or _
                        Products(product).Barcode2 <> 0 Or _
                        Products(product).Barcode3 <> 0 Or _
                        Products(product).Barcode4 <> 0 Or _
                        Products(product).Barcode5 <> 0 Or _
                        Products(product).Barcode6 <> 0 Then
                            passed = False
                        End If
                    End If

                    If passed Then
                        If list_count = 1500 Then
                            MsgBox("Search has over 1500 products. Please narrow your search", MsgBoxStyle.OkOnly, "Too many products")
                            Me.Text = "Too many products"
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            System.Windows.Forms.Application.DoEvents()
                            list_count = 0
                            Exit Sub
                        End If
                        list_count = list_count + 1
                        p_index(list_count) = product
                    End If
                Next
                SortBinButton.Visible = True
                SortDescButton.Visible = True
                SortCodeButton.Visible = True
                FilterSectionButton.Visible = True
            End If

            ' Sorts each section's group by description in place with adjacent swaps between
            ' sect_start_p_index and sect_store, so section order from the scan is kept. Example:
            ' section 3 filling slots 5..8 compares pairs (5,6), (6,7), (7,8) on each of four
            ' passes.
            If Publics.sect_desc_search Then
                Dim i As Integer
                Dim j As Integer
                For search_section = 1 To 20
                    ' A one-product group has start = store and is skipped; an empty group has
                    ' start = store + 1, so its loops run zero times.
                    If sect_start_p_index(search_section) <> sect_store(search_section) Then
                        For i = sect_start_p_index(search_section) To sect_store(search_section)
                            For j = sect_start_p_index(search_section) To sect_store(search_section) - 1
                                If Products(p_index(j)).Description > Products(p_index(j + 1)).Description Then
                                    Dim temp As Integer
                                    temp = p_index(j + 1)
                                    p_index(j + 1) = p_index(j)
                                    p_index(j) = temp
                                End If
                            Next
                        Next
                    End If
                Next
            Else
                ' list_count passes of adjacent swaps over slots 1 to list_count; each pass moves
                ' the largest remaining key to the end. Any sort_mode other than 1 to 3 leaves the
                ' scan order unchanged.
                Dim i As Integer
                Dim j As Integer
                For i = 1 To list_count
                    For j = 1 To list_count - 1
                        If sort_mode = 1 Then
                            If Products(p_index(j)).Code > Products(p_index(j + 1)).Code Then
                                Dim temp As Integer
                                temp = p_index(j + 1)
                                p_index(j + 1) = p_index(j)
                                p_index(j) = temp
                            End If
                        ElseIf sort_mode = 2 Then
                            If Products(p_index(j)).Description > Products(p_index(j + 1)).Description Then
                                Dim temp As Integer
                                temp = p_index(j + 1)
                                p_index(j + 1) = p_index(j)
                                p_index(j) = temp
                            End If
                        ElseIf sort_mode = 3 Then
                            If Products(p_index(j)).BinNumber > Products(p_index(j + 1)).BinNumber Then
                                Dim temp As Integer
                                temp = p_index(j + 1)
                                p_index(j + 1) = p_index(j)
                                p_index(j) = temp
                            End If
                        End If
                    Next
                Next
            End If
            add_products()
        End If
L0:
        ' Both normal completion and the error handler arrive here, so the default cursor is
        ' restored either way.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Sub
    ''' <summary>
    ''' Deletes list_count rows from the top of the list box, one RemoveAt(0) at a time. If the box
    ''' has fewer rows the call throws and the handler reports it.
    ''' </summary>
    Private Sub remove_products()
        On Error GoTo L1
        Dim product As Integer
        For product = 1 To list_count
            Search_List.Items.RemoveAt(0)
        Next
L0:
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes one row per p_index slot and builds a title holding the count, sort letter, SD for
    ''' section mode, L or A for live or all, and the section and subsection filters. Example: 42
    ''' live products by description in section 3 gives "Search 42-D-L-S3".
    ''' </summary>
    Private Sub add_products()
        On Error GoTo L1
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Search_List.BeginUpdate()
        Dim product As Integer
        Dim show As String
        For product = 1 To list_count
            show = ""
            ' Any mode other than 1, 2, 3 or 5 leaves show empty, adding a blank row.
            If sort_mode = 1 Then
                show = Products(p_index(product)).Code & " " & Products(p_index(product)).Description & "(" & Products(p_index(product)).SizeDesc & ")"
            ElseIf sort_mode = 2 Or sort_mode = 5 Then
                show = Products(p_index(product)).Description & "(" & Products(p_index(product)).SizeDesc & ")"
            ElseIf sort_mode = 3 Then
                show = Products(p_index(product)).BinNumber & " " & Products(p_index(product)).Description & "(" & Products(p_index(product)).SizeDesc & ")"
            End If
            Search_List.Items.Add(show)
        Next
        Search_List.EndUpdate()
        Me.Text = "Search " & CStr(list_count) & "-"
        If sort_mode = 1 Then
            Me.Text = Me.Text & "C-"
        ElseIf sort_mode = 2 Then
            Me.Text = Me.Text & "D-"
        ElseIf sort_mode = 3 Then
            Me.Text = Me.Text & "B-"
        End If
        If Publics.sect_desc_search Then
            Me.Text = Me.Text & "SD-"
        End If
        If filter_live Then
            Me.Text = Me.Text & "L"
        Else
            Me.Text = Me.Text & "A"
        End If
        If filter_section Then
            ' Mode 4 hides the filter labels in the title; Search_Load never keeps mode 4.
            If sort_mode <> 4 Then Me.Text = Me.Text & "-S" & CStr(filter_section)
        End If
        If filter_subsection Then
            If sort_mode <> 4 Then Me.Text = Me.Text & "-SS" & CStr(filter_subsection)
        End If
        ' Setting SelectedIndex to 0 raises SelectedIndexChanged, which sets prod_index to the
        ' first listed product.
        If list_count > 0 Then
            Search_List.Focus()
            Search_List.SelectedIndex = 0
        Else
            MsgBox("No products match the filter" & vbCrLf & vbCrLf & search_prefix, MsgBoxStyle.OkOnly, "CalsaVex")
        End If
        TechAuditTrailFile.write_TechAuditTrail_File("Search Display " & CStr(list_count))
L0:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Runs on success and after an error, so every load ends with a beep.
        Beeper1.Beep()
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns -1 (VB True) unless some character is neither a letter, digit nor space, in which
    ''' case it returns 0; an empty prefix returns -1.
    ''' </summary>
    Private Function check_search_prefix() As Integer
        On Error GoTo L1
        check_search_prefix = -1
        Dim i As Integer, thisChar As String
        For i = 1 To Len(search_prefix)
            thisChar = Mid(search_prefix, i, 1)
            ' The one-character String is converted implicitly to a Char for Char.IsLetterOrDigit.
            If Not Char.IsLetterOrDigit(thisChar) And thisChar <> " " Then
                check_search_prefix = 0
            End If
        Next
L0:
        Exit Function
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next
    End Function

    Private Sub AuditTrailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditTrailButton.Click
        Dim dialog As AuditTrail
        dialog = New AuditTrail
        dialog.ShowDialog()
        Search_List.Focus()
        dialog.Dispose()
        dialog = Nothing
    End Sub
    Private Sub UserFlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFlagButton.Click
        Dim dialog As AddFlag
        dialog = New AddFlag
        dialog.ShowDialog()
        dialog.Dispose()
        dialog = Nothing
    End Sub
    Private Sub ZeroCountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroCountButton.Click
        ' Presets Count_Since_Flag to -1 before writing the count flag; otherwise the same as
        ' CountButton without the message.
        Count_Since_Flag = -1
        AuditTrailFile.insert_count_flag()
    End Sub
    Private Sub CountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountButton.Click
        AuditTrailFile.insert_count_flag()
        ' The shown total is read after insert_count_flag has run.
        MsgBox("Number of counts" & vbLf & vbLf & CStr(Count_Since_Flag), MsgBoxStyle.Information, "Count")
    End Sub
    ''' <summary>
    ''' Each sort button only changes sort_mode; reloading with True clears the old rows and applies
    ''' the current filters again.
    ''' </summary>
    Private Sub SortCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortCodeButton.Click
        sort_mode = 1
        load_products(True)
    End Sub
    Private Sub SortDescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortDescButton.Click
        sort_mode = 2
        load_products(True)
    End Sub
    Private Sub SortBinButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortBinButton.Click
        sort_mode = 3
        load_products(True)
    End Sub
    Private Sub SellPriceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SellPriceButton.Click
        Dim dialog As ChangeSellingPrice
        dialog = New ChangeSellingPrice
        dialog.ShowDialog()
        Search_List.Focus()
        dialog.Dispose()
        dialog = Nothing
    End Sub
    ''' <summary>
    ''' Defaults to description search with an empty prefix, then opens Keyboard, which may change
    ''' the flags and kb_entry. If all five flags are False on return, nothing reloads and the old
    ''' list and prefix stay.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Publics.code_search = False
        Publics.desc_search = True
        Publics.bin_search = False
        Publics.sect_search = False
        Publics.sect_desc_search = False
        Publics.search_prefix = ""
        TechAuditTrailFile.write_TechAuditTrail_File("Search Search Button")
        kb_init_text = ""
        Dim kb As Keyboard
        kb = New Keyboard
        ' searching is True only while the keyboard dialog is open.
        searching = True
        kb.ShowDialog()
        searching = False
        If Publics.code_search Or Publics.desc_search Or Publics.bin_search Or Publics.sect_search Or Publics.sect_desc_search Then
            ' Same flag order as Search_Load, so the last true flag picks the sort mode.
            If Publics.code_search Then sort_mode = 1
            If Publics.desc_search Then sort_mode = 2
            If Publics.bin_search Then sort_mode = 3
            If Publics.sect_search Then sort_mode = 1
            If Publics.sect_desc_search Then sort_mode = 5
            search_prefix = kb_entry
            load_products(True)
        End If
        kb.Dispose()
        kb = Nothing
    End Sub
    Private Sub FilterLiveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterLiveButton.Click
        ' Flips between live-only and all products; the title ends in L or A to match.
        filter_live = Not filter_live
        load_products(True)
    End Sub
    Private Sub FilterSectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterSectionButton.Click
        ' Toggle: a set filter is cleared; otherwise the selected row's product section becomes
        ' the filter. Example: a selected product in section 4 gives filter_section 4 and "-S4" in
        ' the title.
        If filter_section Then
            filter_section = 0
            load_products(True)
            FilterSectionButton.ForeColor = Color.Black
        Else
            If Search_List.SelectedIndex <> -1 Then
                filter_section = Val(Products(p_index(Search_List.SelectedIndex + 1)).Section)
                load_products(True)
                FilterSectionButton.ForeColor = Color.Red
            Else
                MsgBox("You must have a product selected to filter by section", MsgBoxStyle.OkOnly, "CalsaVex")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter returns the selected product's code and closes the form. Outside assign mode, other
    ''' keys set prod_index, and count-start keys open the count dialog seeded with their character.
    ''' Any key pressed with no row selected only shows a message.
    ''' </summary>
    Private Sub Search_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Search_List.KeyDown
        If Search_List.SelectedIndex <> -1 Then
            If e.KeyCode = Keys.Enter Then
                Publics.selected_prodcode = Products(p_index(Search_List.SelectedIndex + 1)).Code
                Main.Barcode.Text = ""
                Publics.bcfactor = 1
                Publics.count_first_digit = ""
                Me.Close()
            ElseIf Not assigning_barcode Then
                Publics.prod_index = p_index(Search_List.SelectedIndex + 1)

                ' Key codes 48 to 57 are the top-row digit keys. F1 and period start a decimal,
                ' minus starts a negative count, and F11 or F12 pass "g" or "k", which the weigh
                ' buttons send.
                If ((e.KeyCode >= 48 And e.KeyCode <= 57) Or e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.F11 Or e.KeyCode = Keys.F12) Then
                    typing_count = True
                    saved_index = Search_List.SelectedIndex
                    If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
                        Publics.count_first_digit = "."
                    ElseIf e.KeyCode = Keys.OemMinus Then
                        Publics.count_first_digit = "-"
                    ElseIf e.KeyCode = Keys.F11 Then
                        Publics.count_first_digit = "g"
                    ElseIf e.KeyCode = Keys.F12 Then
                        Publics.count_first_digit = "k"
                    Else
                        ' For digit keys KeyValue equals the character code, so pressing 7
                        ' (KeyValue 55) gives "7".
                        Publics.count_first_digit = Chr(e.KeyValue)
                    End If
                    e.Handled = True
                    Publics.count_added = False
                    Dim dialog As ItemsUnits
                    dialog = New ItemsUnits
                    dialog.ShowDialog()
                    ' Restores the row that typing_count pinned while the dialog was open, before
                    ' the counts are applied to prod_index.
                    Search_List.SelectedIndex = saved_index
                    If Publics.count_added Then
                        Update_Product_Counts()
                    End If
                    Search_List.Focus()
                    typing_count = False
                    dialog.Dispose()
                    dialog = Nothing
                End If
            End If
        Else
            MsgBox("You must have a product selected to filter by description", MsgBoxStyle.OkOnly, "CalsaVex")
        End If
    End Sub
    ''' <summary>
    ''' While a count is typed the selection is forced back to saved_index. Otherwise prod_index
    ''' follows the row; at -1 it reads p_index(0), never written, so prod_index becomes 0 and no
    ''' audit entry is written.
    ''' </summary>
    Private Sub Search_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search_List.SelectedIndexChanged
        If typing_count Then
            Search_List.SelectedIndex = saved_index
        Else
            prod_index = p_index(Search_List.SelectedIndex + 1)
            If Search_List.SelectedIndex <> -1 Then
                TechAuditTrailFile.write_TechAuditTrail_File("Search select " & Search_List.SelectedIndex & " Prod " & prod_index & " " & Products(prod_index).Description)
            End If
            ' The weigh button shows only for products with MaxWeight above zero.
            If Products(prod_index).MaxWeight > 0 Then
                WeighButton.Visible = True
            Else
                WeighButton.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds the entered new_Items and new_Units, times new_items_multiplier, to the product's
    ''' closing stock and records the change. Totals above 99999 are rejected with a message and the
    ''' entry is discarded.
    ''' </summary>
    Private Sub Update_Product_Counts()
        Dim audit_string As String, number As Integer
        Dim total_items As Integer, total_units As Integer, float_items As Single, float_units As Single

        ' Fix drops the fraction toward zero, so 2.9 items counts as 2 in the stored totals.
        total_items = Fix(new_Items)
        total_units = new_Units
        ' Only a warning: a zero count is still applied and logged below.
        If new_Items = 0 And new_Units = 0 Then
            Beeper1.Beep()
            MsgBox("Warning" & vbCrLf & vbCrLf & "You entered a count of ZERO", MsgBoxStyle.Exclamation, "CalsaVex")
        End If
        ' For SizeNumber 1, items and units form one number with units as thousandths. Example:
        ' stock 2 items 500 units is 2.5; an entry of 1 item 250 units with multiplier 1 adds
        ' 1.25, giving 3.75, stored as 3 items and 750 units.
        If Products(prod_index).SizeNumber = 1 Then
            float_units = Products(prod_index).CloseItems + (Products(prod_index).CloseUnits / 1000)
            float_items = total_items + (total_units / 1000)
            float_units = float_units + (float_items * new_items_multiplier)
            If Fix(float_units) > 99999 Then
                MsgBox("This count would give a total of over " & CStr(99999) & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseItems = Fix(float_units)
            ' The fraction is taken from the absolute value and the sign put back, so -3.75 stores
            ' CloseItems -3 and CloseUnits -750.
            number = (Math.Abs(float_units) - Fix(Math.Abs(float_units))) * 1000
            If float_units < 0 Then number = 0 - number
            If Fix(number) > 99999 Then
                MsgBox("This count would give a units total of over " & CStr(99999) & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseUnits = number
            If float_items >= 0 Then
                audit_string = "  " & Products(prod_index).Description & "_" & CStr(float_items) & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            Else
                audit_string = "  " & Products(prod_index).Description & "_-" & CStr(Math.Abs(float_items)) & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            End If
            TechAuditTrailFile.write_TechAudit_Count(Products(prod_index).Code, new_items_multiplier, float_items)
        Else
            ' Other sizes add items and units separately with no carry between them, each checked
            ' against the 99999 ceiling before either is stored.
            If (Products(prod_index).CloseItems + (total_items * new_items_multiplier)) > 99999 Then
                MsgBox("This count would give a total of over " & CStr(99999) & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            If (Products(prod_index).CloseUnits + (total_units * new_items_multiplier)) > 99999 Then
                MsgBox("This count would give a units total of over " & CStr(99999) & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseItems = Products(prod_index).CloseItems + (total_items * new_items_multiplier)
            Products(prod_index).CloseUnits = Products(prod_index).CloseUnits + (total_units * new_items_multiplier)
            audit_string = "  " & Products(prod_index).Description & "_" & CStr(total_items) & " & " & CStr(total_units) & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            TechAuditTrailFile.write_TechAudit_Count(Products(prod_index).Code, new_items_multiplier, total_items, total_units)
        End If

        Dim i As Integer
        ' Writes the same audit line once per multiplier step, so multiplier 3 writes three
        ' identical lines and 0 writes none.
        For i = 1 To new_items_multiplier
            AuditTrailFile.write_AuditTrail_File(audit_string)
        Next

        ' Any applied count marks the product live, so it passes the live filter on later loads.
        Publics.Products(Publics.prod_index).Live = True
        ' new_Items and new_Units still hold the entered values here; they are cleared only at the
        ' end.
        If new_Items > 0 Or new_Units > 0 Or show_zerocount_warning Then Count_Since_Flag = Count_Since_Flag + new_items_multiplier
        ' Uses the truncated totals, so an items entry below 1 with zero units skips the count
        ' file.
        If total_items <> 0 Or total_units <> 0 Then CountFile.Write_Count_File(Bar_ID)
        copy_files_to_backup(outlet_id, "A"c, False)
        ' Cleared so the next count starts from zero; each rejected path clears them too.
        new_Items = 0
        new_Units = 0
    End Sub
    Private Sub AddProductButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddProductButton.Click
        Dim dialog As AddProduct
        dialog = New AddProduct
        dialog.ShowDialog()
        ' Reloads only when AddProduct reports a product was added, so the new product can appear
        ' in the list.
        If product_added Then load_products(True)
        dialog.Dispose()
        dialog = Nothing
    End Sub
    Private Sub AssignButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignButton.Click
        ' Passes the selected product's code back through selected_prodcode for the caller to read
        ' after the form closes.
        selected_prodcode = Products(p_index(Search_List.SelectedIndex + 1)).Code
        Me.Close()
    End Sub
    Private Sub FilterSubsectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterSubsectionButton.Click
        ' Same toggle as the section filter, using the selected product's subsection; the title
        ' shows "-SS" and the number.
        If filter_subsection Then
            filter_subsection = 0
            load_products(True)
            FilterSubsectionButton.ForeColor = Color.Black
        Else
            If Search_List.SelectedIndex <> -1 Then
                filter_subsection = Val(Products(p_index(Search_List.SelectedIndex + 1)).Subsection)
                load_products(True)
                FilterSubsectionButton.ForeColor = Color.Red
            Else
                MsgBox("You must have a product selected to filter by subsection", MsgBoxStyle.OkOnly, "CalsaVex")
            End If
        End If
    End Sub
    Private Sub WeighButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeighButton.Click
        If readScales() <> -1 Then
            ' After a good scale read, sends F11 through the key handler, so the count dialog
            ' opens with "g"; this needs a selected row and normal mode.
            Search_List_KeyDown(Search_List, New KeyEventArgs(Keys.F11))
        Else
            MsgBox("Unable to retreive weight from scales")
            Search_List.Focus()
        End If
    End Sub
    Private Sub OpticButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If readScales() <> -1 Then
            ' Same as the weigh button but sends F12, so the count dialog opens with "k".
            Search_List_KeyDown(Search_List, New KeyEventArgs(Keys.F12))
        Else
            MsgBox("Unable to retreive weight from scales")
            Search_List.Focus()
        End If
    End Sub

    Private Sub NoBarcodesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NoBarcodesButton.Click
        ' filterBarcodes is a Publics field, so the no-barcodes filter stays on for later openings
        ' of this form.
        If Publics.filterBarcodes Then
            Me.NoBarcodesButton.ForeColor = Color.Black
            Publics.filterBarcodes = False
        Else
            Me.NoBarcodesButton.ForeColor = Color.Red
            Publics.filterBarcodes = True
        End If
        Me.load_products(True)
    End Sub

    Private Sub Search_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'must be here as forms load event executes before forms hidden in menu return.
        If Publics.filterBarcodes Then
            Me.NoBarcodesButton.ForeColor = Color.Red
        Else
            Me.NoBarcodesButton.ForeColor = Color.Black
        End If
    End Sub
End Class
