''' <summary>
''' Loads an outlet's exported product file into an in-memory array, lets the user filter and sort
''' it into a list, and copies the chosen product's values into the fields of an open AddProduct
''' form. The Load handler reads the file and picks a sort mode from the global search flags, then
''' load_products builds p_index, a 1-based map from list position to product slot, and add_products
''' turns that map into list text. remove_products relies on list_count still holding the number of
''' items shown, so load_products calls it before resetting the count. The import button reads
''' p_index back through the list's selected index, and the search button re-runs the whole filter
''' with a new keyboard entry.
''' </summary>
Public Class ImportProduct_ProductList

    Public outlet As Integer
    Public addproduct_form As AddProduct

    ''' <summary>
    ''' Maps a 1-based list position to a slot in IProducts; only entries 1 to list_count are
    ''' meaningful after a search.
    ''' </summary>
    Public p_index(20000) As Integer

    Dim sort_mode As Integer
    Dim filter_section As Integer
    Dim filter_subsection As Integer
    Dim typing_count As Boolean


    Dim saved_index As Integer
    ''' <summary>
    ''' Number of entries currently in p_index and in Search_List; remove_products uses it to know
    ''' how many items to delete.
    ''' </summary>
    Dim list_count As Integer

    Dim time_down As DateTime
    Dim time_up As DateTime

    ''' <summary>
    ''' Slot 0 is a scratch record that each parsed row is written into; slots 1 to Inum_products
    ''' hold the loaded products.
    ''' </summary>
    Dim IProducts(20000) As product_data
    Dim Inum_products As Integer

    ''' <summary>
    ''' Text the filters match against, taken from the global kb_entry set by the on-screen
    ''' keyboard.
    ''' </summary>
    Dim search_prefix As String

    Private Sub Search_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    Private Sub Search_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ImportProduct_ProductList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim prod_counter As Integer
        Dim import_path As String

        Dim data_line As String
        Dim prod_cols() As String


        import_path = "\liquor\out" & outlet & "\HH_Products1.txt"
        search_prefix = kb_entry

        'open input stream
        On Error GoTo handle_error
        ' With Resume Next in the handler, a missing file shows the error and execution carries on
        ' with the following statements.
        Dim input_file As New System.IO.StreamReader(import_path)
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'read file
        With IProducts(prod_counter)
            ' On an empty file prod_counter stays 0, so Inum_products becomes -1 and the filter
            ' loops in load_products run zero times.
            If input_file.EndOfStream = True Then
                MsgBox("Couldn't read product file")
            Else
                prod_counter = 1
                While (input_file.EndOfStream = False)
                    data_line = input_file.ReadLine
                    prod_cols = data_line.Split(",")
                    'Validate that there are the required 9 columns
                    If prod_cols.Length > 8 Then
                        ' Pads short rows to 32 entries so the fixed indexes up to 31 below exist
                        ' instead of raising an out-of-range error.
                        If prod_cols.Length < 32 Then ReDim Preserve prod_cols(31)
                        .Code = removeQuotes(prod_cols(0))
                        .Description = removeQuotes(prod_cols(1))
                        .BinNumber = removeQuotes(prod_cols(2))

                        .Vintage = prod_cols(3)

                        .Section = prod_cols(4)
                        .Subsection = prod_cols(5)
                        .SizeDesc = removeQuotes(prod_cols(6))
                        .SizeNumber = prod_cols(7)
                        .UOM = prod_cols(8)

                        .OpenItems = 0
                        .OpenUnits = 0

                        .TransItems = 0
                        .TransUnits = 0

                        .SellingPrice = prod_cols(14)

                        .Live = True

                        .Barcode1 = Val(prod_cols(16))
                        .BCFactor1 = Val(prod_cols(17))

                        .Barcode2 = Val(prod_cols(18))
                        .BCFactor2 = Val(prod_cols(19))

                        .Barcode3 = Val(prod_cols(20))
                        .BCFactor3 = Val(prod_cols(21))

                        .Barcode4 = Val(prod_cols(22))
                        .BCFactor4 = Val(prod_cols(23))

                        .Barcode5 = Val(prod_cols(24))
                        .BCFactor5 = Val(prod_cols(25))

                        .Barcode6 = Val(prod_cols(26))
                        .BCFactor6 = Val(prod_cols(27))

                        .MinWeight = Val(prod_cols(28))
                        .MaxWeight = Val(prod_cols(29))


                        .SizeCode = Val(prod_cols(31))

                        .OpticWeight = 0

                        .CloseItems = 0
                        .CloseUnits = 0

                        ' Example: after three valid rows prod_counter is 4 and slots 1 to 3 are
                        ' filled, giving Inum_products = 3 below.
                        IProducts(prod_counter) = IProducts(0)
                        prod_counter = prod_counter + 1
                    End If
                End While
            End If
        End With
        If input_file IsNot Nothing Then input_file.Close()

        Inum_products = prod_counter - 1
        Dim ind As Integer
        ' Clears any mapping left from an earlier use of this public array before the first
        ' search.
        For ind = 1 To 20000
            p_index(ind) = 0
        Next
        ' Mode 0 (never set) and mode 4 both fall back to code order before the flags are applied.
        If sort_mode = 0 Or sort_mode = 4 Then sort_mode = 1 'default is by code

        ' The flags are checked in order, so a later true flag overrides an earlier one;
        ' sect_search lists by section but orders by code.
        If code_search = True Then sort_mode = 1
        If desc_search = True Then sort_mode = 2
        If bin_search = True Then sort_mode = 3
        If sect_search = True Then sort_mode = 1
        If sect_desc_search = True Then sort_mode = 5


        load_products(True)

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
handle_error:
        MsgBox(Err.Description)
        Err.Clear()
        Resume Next

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        If Search_List.SelectedItem Is Nothing Then
            MsgBox("No product selected")
            Exit Sub
        End If


        ' SelectedIndex is 0-based while p_index starts at 1, so the first list item maps to
        ' p_index(1).
        prod_index = p_index(Search_List.SelectedIndex + 1)

        Dim product_id As String = IProducts(prod_index).Code
        ' A nonzero result means the code is already present; the user may still continue and edit
        ' the code on the AddProduct form.
        If FindProducts.FindProduct(product_id) <> 0 Then
            If vbNo = MsgBox("A product with code " & product_id & " already exists in this outlet. You can cancel the import, or you can amend the product code prior to import. Continue?", _
                             vbInformation + vbYesNo, "Import product") Then
                Exit Sub
            End If
        End If

        Dim import_product As product_data = IProducts(prod_index)
        With import_product
            ' If checkImportBarcodes returns False the import is abandoned and this form stays
            ' open.
            If checkImportBarcodes(import_product) Then
                import_prod_selected = True

                Dim i As Integer

                'fill in all fields
                Dim controlCollection As System.Windows.Forms.Control.ControlCollection = addproduct_form.Controls

                For i = 0 To controlCollection.Count - 1
                    If controlCollection(i).Name = "P_Code" Then
                        controlCollection(i).Text = .Code
                    End If
                    If controlCollection(i).Name = "P_Desc" Then
                        controlCollection(i).Text = .Description
                    End If
                    If controlCollection(i).Name = "P_SizeDesc" Then
                        controlCollection(i).Text = .SizeDesc
                    End If
                    If controlCollection(i).Name = "SectionComboBox" Then
                        Dim sectionCB As ComboBox = CType(controlCollection(i), ComboBox)
                        Dim ci As Object
                        For Each ci In sectionCB.Items
                            ' A combo item matches when its text up to the first space equals the
                            ' section number, e.g. item "3 Spirits" for section 3; if several
                            ' match, the last one stays selected.
                            If Split(ci.ToString, " ")(0) = .Section.ToString Then
                                sectionCB.SelectedItem = ci
                            End If
                        Next
                    End If
                    If controlCollection(i).Name = "SubsectionComboBox" Then
                        Dim subsectionCB As ComboBox = CType(controlCollection(i), ComboBox)
                        Dim ci As Object
                        For Each ci In subsectionCB.Items
                            If Split(ci.ToString, " ")(0) = .Subsection.ToString Then
                                subsectionCB.SelectedItem = ci
                            End If
                        Next
                    End If

                    If controlCollection(i).Name = "P_SizeNumber" Then
                        controlCollection(i).Text = .SizeNumber
                    End If
                    If controlCollection(i).Name = "P_SellingPrice" Then
                        controlCollection(i).Text = .SellingPrice
                    End If
                    ' Stock counts are cleared rather than imported.
                    If controlCollection(i).Name = "Items" Then
                        controlCollection(i).Text = ""
                    End If
                    If controlCollection(i).Name = "Units" Then
                        controlCollection(i).Text = ""
                    End If


                    addproduct_form.barcodes(1) = .Barcode1
                    addproduct_form.barcodes(2) = .Barcode2
                    addproduct_form.barcodes(3) = .Barcode3
                    addproduct_form.barcodes(4) = .Barcode4
                    addproduct_form.barcodes(5) = .Barcode5
                    addproduct_form.barcodes(6) = .Barcode6
                    addproduct_form.factors(1) = .BCFactor1
                    addproduct_form.factors(2) = .BCFactor2
                    addproduct_form.factors(3) = .BCFactor3
                    addproduct_form.factors(4) = .BCFactor4
                    addproduct_form.factors(5) = .BCFactor5
                    addproduct_form.factors(6) = .BCFactor6

                    addproduct_form.emptyweight = .MinWeight
                    addproduct_form.fullwieght = .MaxWeight

                    addproduct_form.sizecode = .SizeCode

                Next
            Else
                'no import for this one
                Exit Sub
            End If
        End With


        Me.Close()

    End Sub


    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Sets the global flag so the caller can tell a cancel from a completed import; closing
        ' with Escape does not set it.
        import_cancelled = True
        Me.Close()
    End Sub

    Private Sub load_products(ByVal remove As Boolean)
        Dim line_counter As Integer
        Dim pos As Integer
        Dim i As Integer
        Dim filter_ok As Boolean

        Dim sect_index(20) As Integer

        Dim sect_list_count(20) As Integer


        On Error GoTo display_error


        Me.Text = "Searching ..."
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        ' Must run before list_count is reset to 0, because remove_products deletes exactly
        ' list_count items.
        If remove = True Then
            remove_products()
        End If


        list_count = 0

        write_TechAuditTrail_File("Import Search Load " & search_prefix & " Sort " & sort_mode)
        ' A prefix containing anything other than letters, digits or spaces leaves the list empty
        ' and skips filtering.
        If check_search_prefix() = 0 Then GoTo bail_out

        Dim j As Integer
        Dim a As Integer

        ' Section-then-description mode ignores the prefix and the section filters and lists
        ' sections 1 to 20 in turn, so products in any other section never appear.
        If sect_desc_search = True Then
            For line_counter = 1 To 20
                System.Windows.Forms.Application.DoEvents()
                ' Records where each section's run starts; sect_list_count records where it ends.
                ' Example: 3 products in section 1 and none in section 2 give sect_index 1 and 4,
                ' counts 3 and 3.
                sect_index(line_counter) = list_count + 1
                For i = 1 To Inum_products
                    filter_ok = True
                    If IProducts(i).Section <> line_counter Then filter_ok = False

                    If filter_ok = True Then
                        ' Stops when a 1501st match is found; list_count is set to 0 so the next
                        ' remove_products does not try to delete items that were never added.
                        If list_count = 1500 Then
                            MsgBox("Search has over 1500 products. Please narrow your search", MsgBoxStyle.OkOnly, "Too many products")
                            Me.Text = "Too many products"
                            System.Windows.Forms.Application.DoEvents()
                            list_count = 0
                            Exit Sub
                        End If

                        list_count = list_count + 1
                        p_index(list_count) = i
                    End If
                Next i
                sect_list_count(line_counter) = list_count
            Next line_counter
        Else

            ' Every active filter must pass; each one only clears filter_ok, so the tests combine
            ' as a logical AND.
            For i = 1 To Inum_products
                filter_ok = True
                If filter_section <> 0 Then
                    If IProducts(i).Section <> filter_section Then filter_ok = False
                End If

                If filter_subsection <> 0 Then
                    If IProducts(i).Subsection <> filter_subsection Then filter_ok = False
                End If

                If search_prefix <> "" Then
                    If code_search = True Then
                        ' Product code is upper-cased but search_prefix is compared unchanged, so
                        ' letters in the prefix match only in upper case.
                        If Strings.Left(UCase(IProducts(i).Code), Len(search_prefix)) <> search_prefix Then filter_ok = False
                    End If

                    If desc_search = True Then
                        ' Description search matches the prefix anywhere in the text, unlike the
                        ' code and bin searches, which match only at the start.
                        pos = InStr(UCase(IProducts(i).Description), search_prefix)
                        If pos = 0 Then filter_ok = False
                    End If

                    If sect_search = True Then
                        ' Section search compares the numeric value of the prefix, so "12" matches
                        ' section 12.
                        If IProducts(i).Section <> Val(search_prefix) Then filter_ok = False
                    End If
                End If

                If bin_search = True Then
                    If search_prefix <> "" Then
                        If Strings.Left(UCase(IProducts(i).BinNumber), Len(search_prefix)) <> search_prefix Then filter_ok = False
                    Else
                        ' Bin search with an empty prefix lists only products that have a bin
                        ' number.
                        If IProducts(i).BinNumber = "" Then filter_ok = False
                    End If

                End If

                If filter_ok = True Then
                    If list_count = 1500 Then
                        MsgBox("Search has over 1500 products. Please narrow your search", MsgBoxStyle.OkOnly, "Too many products")
                        Me.Text = "Too many products"
                        System.Windows.Forms.Application.DoEvents()
                        list_count = 0
                        Exit Sub
                    End If

                    list_count = list_count + 1
                    p_index(list_count) = i
                End If
            Next i
        End If


        'do bubble sort
        If sect_desc_search = True Then
            For line_counter = 1 To 20
                ' Runs with one product (start equals end) are skipped; an empty section has start
                ' one past its end, so the inner loops run zero times.
                If sect_index(line_counter) <> sect_list_count(line_counter) Then
                    For i = sect_index(line_counter) To sect_list_count(line_counter)
                        For j = sect_index(line_counter) To sect_list_count(line_counter) - 1
                            If IProducts(p_index(j)).Description > IProducts(p_index(j + 1)).Description Then
                                a = p_index(j + 1)
                                p_index(j + 1) = p_index(j)
                                p_index(j) = a
                            End If
                        Next
                    Next
                End If
            Next
        Else
            ' Bubble sort of positions 1 to list_count: list_count passes each compare
            ' neighbouring pairs and swap the p_index entries, never the products themselves.
            For i = 1 To list_count
                For j = 1 To list_count - 1
                    If sort_mode = 1 Then
                        If IProducts(p_index(j)).Code > IProducts(p_index(j + 1)).Code Then
                            a = p_index(j + 1)
                            p_index(j + 1) = p_index(j)
                            p_index(j) = a
                        End If
                    Else
                        If sort_mode = 2 Then
                            If IProducts(p_index(j)).Description > IProducts(p_index(j + 1)).Description Then
                                a = p_index(j + 1)
                                p_index(j + 1) = p_index(j)
                                p_index(j) = a
                            End If
                        Else
                            ' Any other mode leaves matches in file order.
                            If sort_mode = 3 Then
                                If IProducts(p_index(j)).BinNumber > IProducts(p_index(j + 1)).BinNumber Then
                                    a = p_index(j + 1)
                                    p_index(j + 1) = p_index(j)
                                    p_index(j) = a
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If


        add_products()

bail_out:

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
display_error:
        MsgBox(Err.Description)
        ' On an error the list is left unfilled and only the cursor is restored.
        Resume bail_out
        Resume Next
    End Sub


    Private Sub remove_products()
        On Error GoTo handle_error

        Dim line_counter As Integer

        For line_counter = 1 To list_count
            ' Always removes the item at index 0, so the list shrinks from the top and ends empty
            ' when list_count matched the number of items shown.
            Search_List.Items.RemoveAt(0)
        Next

bail_out:
        Exit Sub
handle_error:
        MsgBox(Err.Description)
        Resume bail_out
        Resume Next

    End Sub

    Private Sub add_products()
        Dim line_counter As Integer
        Dim element As String

        On Error GoTo handle_error
        Search_List.BeginUpdate()
        For line_counter = 1 To list_count

            element = ""
            ' Example in mode 1: code "A12", description "GIN" and size "70CL" give "A12
            ' GIN(70CL)"; modes 2 and 5 drop the code and mode 3 shows the bin number in its
            ' place.
            If sort_mode = 1 Then
                element = IProducts(p_index(line_counter)).Code & " " & IProducts(p_index(line_counter)).Description & "(" & IProducts(p_index(line_counter)).SizeDesc & ")"
            Else
                If sort_mode = 2 Or sort_mode = 5 Then
                    element = IProducts(p_index(line_counter)).Description & "(" & IProducts(p_index(line_counter)).SizeDesc & ")"
                Else
                    If sort_mode = 3 Then
                        element = IProducts(p_index(line_counter)).BinNumber & " " & IProducts(p_index(line_counter)).Description & "(" & IProducts(p_index(line_counter)).SizeDesc & ")"
                    End If
                End If
            End If

            Search_List.Items.Add(element)
        Next line_counter


        Search_List.EndUpdate()
        ' Title shows the match count and a mode letter, e.g. "Search 42-C" for 42 products in
        ' code order, or "Search 42-SD" in section-then-description mode.
        Me.Text = "Search " & CStr(list_count) & "-"

        If sort_mode = 1 Then Me.Text = Me.Text & "C"
        If sort_mode = 2 Then Me.Text = Me.Text & "D"
        If sort_mode = 3 Then Me.Text = Me.Text & "B"
        If sect_desc_search = True Then Me.Text = Me.Text & "SD"

        If filter_section <> 0 Then
            If sort_mode <> 4 Then
                Me.Text = Me.Text & "-S" & filter_section
            End If
        End If

        If filter_subsection <> 0 Then
            If sort_mode <> 4 Then
                Me.Text = Me.Text & "-SS" & filter_subsection
            End If
        End If


        ' Selecting index 0 lets Enter import the first match straight away.
        If list_count > 0 Then
            Search_List.Focus()
            Search_List.SelectedIndex = 0
        Else
            MsgBox("No products match the filter" & vbCrLf & vbCrLf & search_prefix, MsgBoxStyle.OkOnly, "CalsaVex")
        End If
        write_TechAuditTrail_File("Search Display " & CStr(list_count))

bail_out:
        ' The beep is also reached from the error handler, so it sounds after every completed or
        ' failed fill.
        Beeper1.Beep()
        Exit Sub
handle_error:
        MsgBox(Err.Description)
        Resume bail_out
        Resume Next

    End Sub

    Private Function check_search_prefix() As Integer
        Dim i As Integer
        Dim debug_char As String

        On Error GoTo handle_error

        ' Returns -1 (acceptable) unless a character fails the check; an empty prefix therefore
        ' passes.
        check_search_prefix = -1
        For i = 1 To Len(search_prefix)
            debug_char = Mid(search_prefix, i, 1)
            If Char.IsLetterOrDigit(debug_char) = False And debug_char <> " " Then
                check_search_prefix = 0
            End If
        Next i

bail_out:
        Exit Function
handle_error:
        MsgBox(Err.Description)
        Resume bail_out
        Resume Next
    End Function


    Private Sub Search_List_KeyDown_1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Search_List.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        ' Enter imports the selected item directly through the import button's handler.
        If e.KeyCode = Keys.Enter Then Call Button1_Click(Nothing, Nothing)
    End Sub

    Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
        searching = True
        importing = True
        Dim kb_form As New Keyboard 'instantiate the keyboard
        searching = True
        ' ShowDialog blocks until the keyboard closes; kb_entry and kb_escape are read only after
        ' that.
        kb_form.ShowDialog() 'display the form

        kb_form.Dispose()
        kb_form = Nothing

        ' kb_escape is True when the keyboard was dismissed, in which case the current list is
        ' kept unchanged.
        If kb_escape = False Then
            ' Repeats the Load handler's mode selection so a search typed here uses the flags the
            ' keyboard just set.
            If sort_mode = 0 Or sort_mode = 4 Then sort_mode = 1 'default is by code

            If code_search = True Then sort_mode = 1
            If desc_search = True Then sort_mode = 2
            If bin_search = True Then sort_mode = 3
            If sect_search = True Then sort_mode = 1
            If sect_desc_search = True Then sort_mode = 5

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            search_prefix = kb_entry
            Call load_products(True)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
End Class
