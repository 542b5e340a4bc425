' Loads an outlet's comma-separated product file into an in-memory array, filters and sorts it
' according to the shared search flags and a typed prefix, and shows the matches in a list box so
' one can be copied into an AddProduct form. The load event reads the file into IProducts, picks
' sort_mode from the flags and calls load_products. That routine clears the old list with
' remove_products, checks the prefix, fills p_index with the array positions of the matches, sorts
' p_index and hands it to add_products for display. The import handler maps the selected row back
' through p_index. A new search from the keyboard dialog repeats the same path with a fresh
' prefix. outlet must be set before the form loads, and addproduct_form before an import.
Option Strict Off
Option Explicit On
Public Class ImportProduct_ProductList

    ''' <summary>
    ''' Chooses the outlet folder in the product file path read at load time.
    ''' </summary>
    Public outlet As Integer
    ''' <summary>
    ''' Receives the chosen product's values when the import button succeeds.
    ''' </summary>
    Public addproduct_form As AddProduct
    ''' <summary>
    ''' One-based map from list row to product: p_index(n) holds the IProducts position shown on
    ''' list row n, so list row 0 uses p_index(1).
    ''' </summary>
    Public p_index(20000) As Integer
    ''' <summary>
    ''' 1 lists and sorts by code, 2 by description, 5 groups by section and then description; 0 and
    ''' 4 are replaced by 1 whenever the mode is chosen.
    ''' </summary>
    Private sort_mode As Integer
    ''' <summary>
    ''' When nonzero, keeps only products in this section, except in a section/description search.
    ''' </summary>
    Private filter_section As Integer
    Private filter_subsection As Integer
    Private typing_count As Boolean
    Private saved_index As Integer
    ''' <summary>
    ''' Number of rows now in the list; remove_products relies on it to know how many rows to
    ''' delete.
    ''' </summary>
    Private list_count As Integer
    Private time_down As Date
    Private time_up As Date

    ''' <summary>
    ''' Products are stored from index 1; index 0 is never filled.
    ''' </summary>
    Private IProducts(20000) As Publics.product_data
    Private Inum_products As Integer
    Private search_prefix As String

    Private Sub ImportProduct_ProductList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, k As Integer
        Dim findex As String

        ' For example, outlet 3 gives the path "\food\out3\\hf_products1.txt".
        findex = "\food\out" & outlet & "\\hf_products1.txt"       'note double backslash between "1" and "txt" - needed by datalogic product file


        ' The first search reuses whatever entry the keyboard dialog last left in kb_entry.
        search_prefix = kb_entry

        On Error GoTo Err_Handler

        ' A missing file makes the constructor raise an error, which jumps to Err_Handler with
        ' efile still Nothing.
        Dim efile As New System.IO.StreamReader(findex)
        Dim eline As String
        Dim words() As String

        Cursor.Current = Cursors.WaitCursor

        ' An empty file only shows a message; the form still opens with an empty product array.
        If efile.EndOfStream Then
            MsgBox("Couldn't read product file")
        Else
            k = 1
            Do While Not efile.EndOfStream
                eline = efile.ReadLine()
                words = eline.Split(",")
                ' Lines with fewer than nine fields are skipped and do not use up an array slot.
                If words.Length > 8 Then
                    ' Short lines are padded to 22 fields so that fields 9 to 21 can be indexed
                    ' without an error; fields 6 to 8 are never read.
                    If words.Length < 22 Then ReDim Preserve words(21)
                    With IProducts(k)
                        .Code = removeQuotes(words(0))
                        .Description = removeQuotes(words(1))
                        .Section = words(2)
                        .SizeDesc = removeQuotes(words(3))
                        .SizeNumber = words(4)
                        .Cost = words(5)
                        ' Each imported record starts live with zero open and close counts.
                        .OpenItems = 0
                        .OpenUnits = 0
                        .Live = True
                        .Barcode1 = Val(words(9))
                        .BCFactor1 = Val(words(10))
                        .Barcode2 = Val(words(11))
                        .BCFactor2 = Val(words(12))
                        .Barcode3 = Val(words(13))
                        .BCFactor3 = Val(words(14))
                        .Barcode4 = Val(words(15))
                        .BCFactor4 = Val(words(16))
                        .Barcode5 = Val(words(17))
                        .BCFactor5 = Val(words(18))
                        .Barcode6 = Val(words(19))
                        .BCFactor6 = Val(words(20))
                        .SizeCode = Val(words(21))
                        .CloseItems = 0
                        .CloseUnits = 0
                    End With
                    k = k + 1
                End If
            Loop

        End If
        efile.Close()
        ' k is one past the last stored slot, so after three stored lines k is 4 and the count is
        ' 3.
        Inum_products = k - 1

        ' Clears the whole map before the first search; slot 0 is never used.
        For i = 1 To 20000
            p_index(i) = 0
        Next i


        'get initial button depressed from mode flags
        If sort_mode = 0 Or sort_mode = 4 Then
            sort_mode = 1
        End If
        ' Flags are checked in order and later ones win, so with both desc_search and
        ' sect_desc_search set the mode ends as 5.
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

        ' Passing True is harmless here because list_count is still 0, so nothing is removed.
        load_products(True)

        Cursor.Current = Cursors.Default

        Exit Sub

Err_Handler:
        ' Closes the reader if it was opened and returns without filling the list.
        If efile IsNot Nothing Then efile.Close()
        MsgBox(Err.Description)
        Err.Clear()
        Exit Sub
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click      'selected from product list
        Dim pcode As String
        Dim pproduct As product_data
        Dim i As Integer

        'get prod_index for selected product code
        If Search_List.SelectedItem Is Nothing Then
            MsgBox("No product selected", vbInformation, "Import product")
            Exit Sub
        End If

        ' SelectedIndex counts from 0 while p_index counts from 1, hence the added 1.
        prod_index = p_index(Search_List.SelectedIndex + 1)
        pcode = IProducts(prod_index).Code

        ' A duplicate code only warns; answering Yes continues the import so the code can be
        ' changed on the AddProduct form.
        If FindProduct(pcode) Then
            If (vbNo = MsgBox("A product with code " & pcode & " already exists in this outlet. You can cancel the import, or you can amend the product code prior to import. Continue?", vbYesNo + vbInformation, "Import product")) Then
                Exit Sub
            End If
        End If

        pproduct = IProducts(prod_index)

        ' When the barcode check returns False, nothing is copied and this form stays open.
        If checkImportBarcodes(pproduct) Then

            import_prod_selected = True

            'set values in AddProduct form
            With addproduct_form.Controls               'use form control collection with controls added dynamically
                ' Controls are found by name, so a missing control is simply not filled. The
                ' barcode, factor and size code copies sit inside this loop and get the same
                ' values on every pass.
                For i = 0 To .Count - 1
                    If .Item(i).Name = "P_Code" Then
                        .Item(i).Text = pproduct.Code
                    End If
                    If .Item(i).Name = "P_Desc" Then
                        .Item(i).Text = pproduct.Description
                    End If

                    If .Item(i).Name = "P_SizeDesc" Then
                        .Item(i).Text = pproduct.SizeDesc
                    End If

                    If .Item(i).Name = "SectionComboBox" Then
                        Dim combobox As ComboBox
                        combobox = CType(.Item(i), ComboBox)
                        For Each section In combobox.Items
                            ' A combo item matches when its first space-separated word equals the
                            ' section, so an item "12 Beers" matches section 12; the last matching
                            ' item is the one left selected.
                            If Split(section.ToString())(0) = pproduct.Section.ToString() Then
                                combobox.SelectedItem = section
                            End If
                        Next
                    End If

                    If .Item(i).Name = "P_SizeNumber" Then
                        .Item(i).Text = pproduct.SizeNumber
                    End If

                    ' Quantity boxes are cleared because the imported record carries no counts.
                    If .Item(i).Name = "Items" Then
                        .Item(i).Text = ""
                    End If

                    If .Item(i).Name = "Units" Then
                        .Item(i).Text = ""
                    End If

                    addproduct_form.barcodes(1) = pproduct.Barcode1
                    addproduct_form.barcodes(2) = pproduct.Barcode2
                    addproduct_form.barcodes(3) = pproduct.Barcode3
                    addproduct_form.barcodes(4) = pproduct.Barcode4
                    addproduct_form.barcodes(5) = pproduct.Barcode5
                    addproduct_form.barcodes(6) = pproduct.Barcode6

                    addproduct_form.factors(1) = pproduct.BCFactor1
                    addproduct_form.factors(2) = pproduct.BCFactor2
                    addproduct_form.factors(3) = pproduct.BCFactor3
                    addproduct_form.factors(4) = pproduct.BCFactor4
                    addproduct_form.factors(5) = pproduct.BCFactor5
                    addproduct_form.factors(6) = pproduct.BCFactor6

                    addproduct_form.sizecode = pproduct.SizeCode

                Next i
            End With

            ' The form closes only after the values have been copied.
            Close()
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' When remove is True, the rows from the previous search are deleted first, using the old
    ''' list_count before it is reset.
    ''' </summary>
    Private Sub load_products(ByVal remove As Boolean)
        Dim j, i, k As Integer
        Dim include_flag As Boolean
        Dim section, section_last As Integer
        ' Holds the first and last list positions for each of sections 1 to 20; products in other
        ' sections never appear in a section/description search.
        Dim section_index(20), section_indexlast(20) As Integer

        On Error GoTo Err_Handler

        Me.Text = "Searching ..."

        Cursor.Current = Cursors.WaitCursor
        ' Lets the "Searching ..." caption and wait cursor appear before the scan starts.
        Application.DoEvents()
        If remove Then
            remove_products()
        End If
        list_count = 0


        write_TechAuditTrail_File("Import Search Load " & search_prefix & " Sort " & sort_mode)

        ' A prefix with a disallowed character ends the search with the list already emptied.
        If check_search_prefix() = 0 Then
            GoTo quit_sub
        End If

        ' A section/description search ignores the prefix and filter_section and lists every
        ' product in sections 1 to 20, grouped by section.
        If sect_desc_search Then       'section/desc search
            For section = 1 To 20
                Application.DoEvents()
                ' An empty section gets a start one past its end, for example start 6 and end 5,
                ' so it is skipped when sorting.
                section_index(section) = list_count + 1
                For j = 1 To Inum_products

                    include_flag = True

                    If IProducts(j).Section <> section Then
                        include_flag = False
                    End If
                    If include_flag Then
                        ' The 1501st match abandons the search, resets list_count and returns
                        ' without displaying anything.
                        If list_count = 1500 Then
                            MsgBox("Search has over 1500 products. Please narrow your search", , "Too many products")
                            Me.Text = "Too many products"
                            Application.DoEvents()
                            list_count = 0
                            Exit Sub
                        End If
                        list_count = list_count + 1
                        p_index(list_count) = j
                    End If
                Next j
                section_indexlast(section) = list_count
            Next section
        Else
            ' Every enabled test must pass; any one failing test excludes the product.
            For j = 1 To Inum_products

                include_flag = True

                'if filter texts - check against filter
                If filter_section <> 0 Then           'filter section
                    If IProducts(j).Section <> filter_section Then
                        include_flag = False
                    End If
                End If

                If (search_prefix <> "") Then
                    If code_search Then             'code search
                        ' Only the product code is upper-cased, so prefix "AB" matches code
                        ' "ab12".
                        If Left(UCase(IProducts(j).Code), Len(search_prefix)) <> search_prefix Then
                            include_flag = False
                        End If
                    End If

                    If desc_search Then             'desc search
                        ' InStr gives the 1-based position of the prefix anywhere in the
                        ' description, or 0 when it is absent.
                        i = InStr(UCase(IProducts(j).Description), search_prefix)
                        If i = 0 Then
                            include_flag = False
                        End If
                    End If

                    If sect_search Then           'section code search
                        ' The prefix is read as a number, so "12" keeps only section 12.
                        If IProducts(j).Section <> Val(search_prefix) Then
                            include_flag = False
                        End If
                    End If
                End If

                If include_flag Then
                    If list_count = 1500 Then
                        MsgBox("Search has over 1500 products. Please narrow your search", , "Too many products")
                        Me.Text = "Too many products"
                        Application.DoEvents()
                        list_count = 0
                        Exit Sub
                    End If
                    list_count = list_count + 1
                    p_index(list_count) = j
                End If
            Next j
        End If

        'sort list into required order
        If sect_desc_search Then               'this is a straightened section search
            ' Bubble sort by description within each section's range; ranges with a single product
            ' are skipped because their start equals their end.
            For section = 1 To 20
                If section_index(section) <> section_indexlast(section) Then
                    For j = section_index(section) To section_indexlast(section)
                        For i = section_index(section) To (section_indexlast(section) - 1)
                            If IProducts(p_index(i)).Description > IProducts(p_index(i + 1)).Description Then
                                k = p_index(i + 1)
                                p_index(i + 1) = p_index(i)               'and further reordering
                                p_index(i) = k
                            End If
                        Next i
                    Next j
                End If
            Next section
        Else
            ' Bubble sort of the whole list: list_count passes of adjacent swaps. Any sort_mode
            ' other than 1 or 2 leaves the matches in file order.
            For j = 1 To list_count
                For i = 1 To (list_count - 1)
                    If sort_mode = 1 Then
                        If IProducts(p_index(i)).Code > IProducts(p_index(i + 1)).Code Then
                            k = p_index(i + 1)
                            p_index(i + 1) = p_index(i)               'and further reordering
                            p_index(i) = k
                        End If
                    Else
                        If sort_mode = 2 Then
                            If IProducts(p_index(i)).Description > IProducts(p_index(i + 1)).Description Then
                                k = p_index(i + 1)
                                p_index(i + 1) = p_index(i)               'and further reordering
                                p_index(i) = k
                            End If
                        End If
                    End If
                Next i
            Next j
        End If

        add_products()

quit_sub:
        Cursor.Current = Cursors.Default

        Exit Sub

' Reports the error and resumes at quit_sub so the cursor is restored.
Err_Handler:
        MsgBox(Err.Description)
        Resume quit_sub
        Resume Next

    End Sub

    Private Sub remove_products()

        Dim i As Integer

        On Error GoTo Err_Handler

        ' Deletes the top row list_count times, for example three RemoveAt(0) calls when three
        ' rows were listed.
        For i = 1 To list_count
            Search_List.Items.RemoveAt(0)
        Next i

quit_sub:
        Exit Sub

Err_Handler:
        MsgBox(Err.Description)
        Resume quit_sub
        Resume Next
    End Sub

    Private Sub add_products()
        Dim i As Integer
        Dim outstring As String

        On Error GoTo Err_Handler

        Search_List.BeginUpdate()

        For i = 1 To list_count
            outstring = ""
            ' Code mode shows, for example, "A100 Lager(Pint)"; description and section modes drop
            ' the code, and any other mode adds an empty row.
            If sort_mode = 1 Then
                outstring = IProducts(p_index(i)).Code & " " & IProducts(p_index(i)).Description & "(" & IProducts(p_index(i)).SizeDesc & ")"
            ElseIf sort_mode = 2 Or sort_mode = 5 Then
                outstring = IProducts(p_index(i)).Description & "(" & IProducts(p_index(i)).SizeDesc & ")"
            End If
            Search_List.Items.Add(outstring)
        Next i

        Search_List.EndUpdate()

        ' The caption summarises the search, for example "Search 42-C" in code mode or "Search
        ' 42-SD" in a section/description search.
        Me.Text = "Search " & CStr(list_count) & "-"
        If sort_mode = 1 Then
            Me.Text = Me.Text & "C"
        ElseIf sort_mode = 2 Then
            Me.Text = Me.Text & "D"
        ElseIf sort_mode = 3 Then
            Me.Text = Me.Text & "B"
        End If

        If sect_desc_search Then
            Me.Text = Me.Text & "SD"
        End If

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

        ' Selecting the first row lets Enter import it at once.
        If list_count > 0 Then
            Search_List.Focus()
            Search_List.SelectedIndex = 0
        Else
            MsgBox("No products match the filter" & vbCrLf & vbCrLf & search_prefix, , "CalsaVex Food")
        End If

        write_TechAuditTrail_File("Search Display " & CStr(list_count))

quit_sub:
        ' Beeps on both normal finish and error.
        Beeper1.Beep()

        Exit Sub
Err_Handler:
        MsgBox(Err.Description)
        Resume quit_sub
        Resume Next
    End Sub

    Private Function check_search_prefix() As Integer
        'this checks if key prefix is only alphanumeric or space - else error
        Dim ix As Integer
        Dim iprefix As String

        ' Returns -1 when every character is allowed (an empty prefix counts as allowed) and 0
        ' when any character is not a letter, digit or space.
        check_search_prefix = -1                              'initialised to default ok

        On Error GoTo Err_Handler

        For ix = 1 To Len(search_prefix)                         'check prefix for non-alphanumeric character
            iprefix = Mid(search_prefix, ix, 1)
            If (Not Char.IsLetterOrDigit(iprefix) And (iprefix <> " ")) Then
                check_search_prefix = 0
            End If
        Next

quit_sub:

        Exit Function
Err_Handler:
        MsgBox(Err.Description)
        Resume quit_sub
        Resume Next
    End Function

    Private Sub Search_List_KeyDown_1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Search_List.KeyDown
        ' Escape closes the form without importing.
        If e.KeyCode = Keys.Escape Then
            Close()
        End If

        ' Enter does the same as the import button.
        If e.KeyCode = Keys.Enter Then
            Button1_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click       'search product before import
        Dim Keyboard1 As Keyboard

        searching = True
        importing = True

        'get product code or description from user 
        Keyboard1 = New Keyboard
        searching = True
        ' Blocks until the keyboard dialog closes; the typed text comes back in kb_entry.
        Keyboard1.ShowDialog()

        Keyboard1.Dispose()
        Keyboard1 = Nothing

        ' When the dialog was escaped, the current list and prefix are left unchanged.
        If Not kb_escape Then

            'get initial button depressed from mode flags
            If sort_mode = 0 Or sort_mode = 4 Then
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


            Cursor.Current = Cursors.WaitCursor

            ' The new prefix replaces the old one before the list is rebuilt.
            search_prefix = kb_entry
            load_products(True)
        End If

        Cursor.Current = Cursors.Default

    End Sub

End Class
