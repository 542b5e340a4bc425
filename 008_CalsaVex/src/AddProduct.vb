''' <summary>
''' A Windows Forms screen for creating one product. The user enters a code, description, size text,
''' section, pack size and an opening count, either by hand, through the on-screen Keyboard form, or
''' by importing from another outlet. The check_* functions validate each field, and Add_Product
''' runs them in order. When they pass, it appends the product to the shared Products array, writes
''' the products, changes and audit-trail files, makes a backup, parses the count into
''' new_Items/new_Units, and hands the code to Main.Process_ProdCode. When the form opens, and each
''' time the section changes, get_default_prodcode proposes the next free code for that section. It
''' does this by finding the prefix that all of the section's codes share and appending the lowest
''' unused zero-padded number.
''' </summary>
Public Class AddProduct
    ''' <summary>
    ''' Reset on every form-level key press and set only for Escape. While it is set, each check_*
    ''' function returns True at once without checking anything, and AddButton_Click clears it
    ''' before validating.
    ''' </summary>
    Dim escape_hit As Boolean
    ''' <summary>
    ''' True only while Load runs. It stops SectionComboBox_SelectedValueChanged from computing a
    ''' default code while the combobox is being filled.
    ''' </summary>
    Dim loading As Boolean
    ''' <summary>
    ''' Seven slots (0 to 6), but only slots 1 to 6 are stored. A value of zero counts as no
    ''' barcode. The array is public so the import dialog, which receives a reference to this form,
    ''' can fill it. clear_screen zeroes it.
    ''' </summary>
    Public barcodes(6) As Long
    ''' <summary>
    ''' Slots 1 to 6 become BCFactor1 to BCFactor6. clear_screen sets every slot back to 1.
    ''' </summary>
    Public factors() As Single = {1, 1, 1, 1, 1, 1, 1}
    ''' <summary>
    ''' Stored on the product and sent to the changes file; clear_screen resets it to 1.
    ''' </summary>
    Public sizecode As Integer = 1


    ''' <summary>
    ''' Order matters here. The combobox must hold a selection before GetSectionNumber reads
    ''' SelectedItem, and loading must stay True until the default code has been set directly.
    ''' </summary>
    Private Sub AddProduct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim prod_code As String

        loading = True
        Me.Show()
        P_Code.Focus()

        P_SizeNumber.Text = "1"
        populate_comboboxes()

        prod_code = get_default_prodcode(GetSectionNumber)

        P_Code.Text = prod_code
        loading = False
    End Sub

    ''' <summary>
    ''' Lists one "number name" entry for each section whose name is not empty. SelectedIndex = 0
    ''' needs at least one such entry.
    ''' </summary>
    Private Sub populate_comboboxes()

        Dim any As String()

        ' Items.Add cannot be used while a DataSource is bound, so it is cleared first.
        SectionComboBox.DataSource = Nothing
        For Each any In Publics.Sections
            If any(1) <> "" Then
                SectionComboBox.Items.Add(any(0) & " " & any(1))
            End If
        Next
        SectionComboBox.SelectedIndex = 0
    End Sub

    Private Sub AddProduct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        escape_hit = False
        If e.KeyCode = Keys.Escape Then
            escape_hit = True
        End If
    End Sub

    ''' <summary>
    ''' The Keyboard form works through shared state: it is seeded from Publics.kb_init_text, and
    ''' the result is read from Publics.kb_entry after it closes. Focusing P_Code and then P_Desc
    ''' makes P_Code lose focus, so its "ZZ" replacement still runs.
    ''' </summary>
    Private Sub CodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeButton.Click
        Publics.kb_init_text = P_Code.Text
        Dim frmKeyboard As New Keyboard
        frmKeyboard.ShowDialog()
        frmKeyboard.Dispose()
        frmKeyboard = Nothing
        P_Code.Text = Trim(UCase(Publics.kb_entry))
        P_Code.Focus()
        P_Desc.Focus()
    End Sub

    Private Sub P_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_Code.KeyDown

        If e.KeyCode = Keys.Enter Then P_Desc.Focus()

        If e.KeyCode = Keys.Escape Then SectionComboBox.Focus()

    End Sub

    ''' <summary>
    ''' Typing "ZZ" in any case swaps it for the code returned by FindProducts.get_new_code.
    ''' </summary>
    Private Sub P_Code_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Code.LostFocus
        If P_Code.Text.ToUpper = "ZZ" Then
            P_Code.Text = FindProducts.get_new_code()
        End If
    End Sub

    ''' <summary>
    ''' An empty code passes here and is rejected later by Add_Product. The box text is uppercased
    ''' in place even when Escape short-circuits the check. For example, "ab-1" becomes "AB-1" and
    ''' fails on the dash.
    ''' </summary>
    Private Function check_code() As Boolean

        Dim i As Integer
        Dim i_char_ok As Boolean
        check_code = True
        P_Code.Text = P_Code.Text.ToUpper

        If escape_hit = True Then
            check_code = True
            Exit Function
        End If

        If P_Code.Text = "" Then
            check_code = True
            Exit Function
        End If

        If Len(P_Code.Text) > 5 Then
            MsgBox("Product code must be " & CStr(5) & " characters max", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_code = False
            Exit Function
        End If

        'need to check the P_code has only letters or numbers
        i_char_ok = True
        ' Char.IsLetterOrDigit checks one character at a time. A single bad character is enough to
        ' fail, so the loop never needs to stop early.
        For i = 1 To Len(P_Code.Text)
            If Char.IsLetterOrDigit(CChar(Mid(P_Code.Text, i, 1))) = False Then
                i_char_ok = False
            End If
        Next i
        If i_char_ok = False Then
            MsgBox("Product code must be letters or numbers only", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_code = False
            Exit Function
        End If

        'need to check that the P_code does not exist
        If FindProducts.FindProduct(P_Code.Text) <> 0 Then
            MsgBox("Product code " & P_Code.Text & " is already used", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_code = False
            Exit Function
        End If
    End Function

    Private Sub DescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescButton.Click
        Publics.kb_init_text = P_Desc.Text
        Dim frmKeyboard As New Keyboard
        frmKeyboard.ShowDialog()
        frmKeyboard.Dispose()
        frmKeyboard = Nothing
        P_Desc.Text = Trim(Publics.kb_entry)
        P_Desc.Focus()
        P_SizeDesc.Focus()
    End Sub

    Private Sub P_Desc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_Desc.KeyDown

        If e.KeyCode = Keys.Enter Then P_SizeDesc.Focus()

        If e.KeyCode = Keys.Escape Then P_Code.Focus()

    End Sub

    Private Sub P_Desc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Desc.LostFocus
    End Sub

    ''' <summary>
    ''' allowEmpty decides the result for an empty description; Add_Product passes False, so an
    ''' empty description is refused there.
    ''' </summary>
    Private Function check_desc(ByVal allowEmpty As Boolean) As Boolean

        Dim col_ok As Boolean

        col_ok = True
        check_desc = True

        If escape_hit = True Then
            check_desc = True
            Exit Function
        End If

        If P_Desc.Text = "" Then
            check_desc = allowEmpty
            Exit Function
        End If

        If Len(P_Desc.Text) > 50 Then
            MsgBox("Product description must be " & CStr(50) & " characters max", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_desc = False
            Exit Function
        End If

        'need to check that the description does not contain a comma
        If InStr(P_Desc.Text, ",") <> 0 Then
            col_ok = False
        End If

        'need to check that the description does not contain a byte(39)
        If InStr(P_Desc.Text, Chr(39)) <> 0 Then
            col_ok = False
        End If

        If col_ok = True Then
            If Len(P_Desc.Text) < 1 Then
                check_desc = False
            Else
                check_desc = True
            End If
        Else
            MsgBox("Product description cannot contain commas or apostrophes", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_desc = False
        End If
    End Function

    Private Sub SizeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SizeButton.Click
        Publics.kb_init_text = P_SizeDesc.Text
        Dim frmKeyboard As New Keyboard
        frmKeyboard.ShowDialog()
        frmKeyboard.Dispose()
        frmKeyboard = Nothing
        P_SizeDesc.Text = Trim(Publics.kb_entry)
        P_SizeDesc.Focus()
        SectionComboBox.Focus()

    End Sub

    Private Sub P_SizeDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_SizeDesc.KeyDown

        If e.KeyCode = Keys.Enter Then P_SizeNumber.Focus()

        If e.KeyCode = Keys.Escape Then P_Desc.Focus()

    End Sub

    Private Sub P_SizeDesc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_SizeDesc.LostFocus
    End Sub

    ''' <summary>
    ''' Allows at most 20 characters. An empty size description is replaced with "None", so the
    ''' stored value is never empty.
    ''' </summary>
    Private Function check_sizedesc() As Boolean

        check_sizedesc = True

        If escape_hit = True Then
            check_sizedesc = True
            Exit Function
        End If

        If Len(P_SizeDesc.Text) > 20 Then
            MsgBox("Size description must be " & CStr(20) & " characters max", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_sizedesc = False
            Exit Function
        End If

        If Len(P_SizeDesc.Text) < 1 Then P_SizeDesc.Text = "None"
        check_sizedesc = True

    End Function

    Private Sub SectionComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SectionComboBox.KeyDown

        If e.KeyCode = Keys.Enter Then P_Code.Focus()
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    ''' <summary>
    ''' Always passes; the choice is limited to the sections listed in the combobox.
    ''' </summary>
    Private Function check_section() As Boolean

        check_section = True
    End Function

    Private Sub P_SizeNumber_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_SizeNumber.KeyDown

        If e.KeyCode = Keys.Enter Then Items.Focus()
        If e.KeyCode = Keys.Escape Then P_SizeDesc.Focus()

    End Sub

    Private Sub P_SizeNumber_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_SizeNumber.LostFocus
        ' Focus is pulled back until the text is numeric. Leaving the box empty turns it into "1".
        If check_sizenumber() = False Then P_SizeNumber.Focus()
    End Sub

    ''' <summary>
    ''' IsNumeric also accepts decimals such as "2.5". Later, CInt converts the text to an Integer
    ''' when the value is stored and sent to the changes file.
    ''' </summary>
    Private Function check_sizenumber() As Boolean

        check_sizenumber = True

        If escape_hit = True Then
            check_sizenumber = True
            Exit Function
        End If

        If P_SizeNumber.Text = "" Then
            P_SizeNumber.Text = "1"
            check_sizenumber = True
            Exit Function
        End If

        If Not IsNumeric(P_SizeNumber.Text) Then
            MsgBox("Count must be a number", MsgBoxStyle.Exclamation, "CalsaVex Food")
            check_sizenumber = False
            Exit Function
        End If

        check_sizenumber = True

    End Function

    ''' <summary>
    ''' Clearing escape_hit means an earlier Escape cannot skip validation. If this first check_code
    ''' fails, only its own message appears, because Add_Product is never reached.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click

        escape_hit = False
        If check_code() = False Then
            Exit Sub
        End If
        Add_Product()
    End Sub

    Private Sub AddButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown

        ' Enter on the button calls Add_Product directly, bypassing the extra check_code call in
        ' AddButton_Click.
        If e.KeyCode = Keys.Enter Then Add_Product()

        If e.KeyCode = Keys.Escape Then
            If Units.Visible Then
                Units.Focus()
            Else
                Items.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validation runs first, and the first failure stops everything. add_Product_to_Data must run
    ''' before write_Changes_File_BC because it sets Publics.prod_index. The order of the checks
    ''' also matters: check_sizenumber guarantees numeric pack-size text before check_items_units
    ''' compares it with a number.
    ''' </summary>
    Private Sub Add_Product()

        If check_code() = False Then
            MsgBox("Invalid product code")
            P_Code.Focus()
            Exit Sub
        End If
        If check_desc(False) = False Then
            MsgBox("Invalid description")
            P_Desc.Focus()
            Exit Sub
        End If
        If check_sizedesc() = False Then Exit Sub
        If check_section() = False Then Exit Sub
        If check_sizenumber() = False Then Exit Sub
        If check_items_units() = False Then Exit Sub
        ' Needed because check_code accepts an empty code.
        If P_Code.Text = "" Then
            MsgBox("Please enter a product code", MsgBoxStyle.Information, "Add Product")
            P_Code.Focus()
            Exit Sub
        End If

        add_Product_to_Data()
        ProductsFile.Write_Products_File(1)
        ' Cost goes out as "0.00", matching the zero cost stored in add_Product_to_Data.
        ChangesFile.write_Changes_File_AP(P_Code.Text, P_Desc.Text, GetSectionNumber, P_SizeDesc.Text, CInt(P_SizeNumber.Text), "0.00", sizecode)
        ' A barcode change record is written only when at least one of slots 1 to 6 is nonzero.
        If barcodes(1) = 0 And barcodes(2) = 0 And barcodes(3) = 0 And barcodes(4) = 0 And barcodes(5) = 0 And barcodes(6) = 0 Then
        Else
            ChangesFile.write_Changes_File_BC(Publics.prod_index)
        End If
        AuditTrailFile.write_AuditTrail_File("Add product - " & P_Code.Text & " " & P_Desc.Text & "(" & P_SizeDesc.Text & ")")
        FileCommon.copy_files_to_backup(Publics.outlet_id, "A"c, True)

        Dim audit_comment As String
        Dim Proceed As MsgBoxResult
        ' Counts are parsed again after the product is stored. Units are processed only when the
        ' box holds text.
        Process_Items()
        If Units.Text <> "" Then
            Process_Units()
        End If


        ' The zero-count warning is switched off only for this call and then restored.
        Publics.show_zerocount_warning = False
        Main.Process_ProdCode(P_Code.Text)
        Publics.show_zerocount_warning = True

        ' OK writes an extra "Comment" line to the audit trail; Cancel or X skips it.
        Proceed = MsgBox("Click " & Chr(34) & "OK" & Chr(34) & " to add a comment to the audit trail, or " & Chr(34) & "X" & Chr(34) & " to continue", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Product added")
        If Proceed = MsgBoxResult.Ok Then
            audit_comment = "Comment   Add Product " & P_Code.Text & " " & P_Desc.Text & "(" & P_SizeDesc.Text & ")"
            AuditTrailFile.write_AuditTrail_File(audit_comment)
        End If

        ' The new code is already in Products, so the default code proposed next will differ from
        ' it.
        clear_screen()

        MsgBox("Product Added", MsgBoxStyle.Information, "Add Product")
        P_Code.Focus()

    End Sub

    ''' <summary>
    ''' Setting P_SizeNumber to "" fires TextChanged. Val("") is 0, not 1, so that handler shows
    ''' Units. The lines after it hide Units again. Barcodes, factors and sizecode are reset so the
    ''' next product does not inherit imported values.
    ''' </summary>
    Private Sub clear_screen()
        P_Code.Text = get_default_prodcode(GetSectionNumber)
        P_SizeNumber.Text = ""
        Items.Text = ""
        Units.Text = ""
        Units.Visible = False
        UnitsLabel.Visible = False
        P_Desc.Text = ""
        P_SizeDesc.Text = ""
        For i As Integer = 0 To 6
            barcodes(i) = 0
            factors(i) = 1
        Next i
        sizecode = 1
    End Sub

    ''' <summary>
    ''' num_products is incremented first, so products occupy indexes 1 to num_products and the new
    ''' one takes the last slot. Products must already have room at that index. Cost and all open
    ''' and close counts start at zero.
    ''' </summary>
    Private Sub add_Product_to_Data()

        num_products += 1
        prod_index = Publics.num_products
        Products(prod_index).Code = P_Code.Text
        Products(prod_index).Description = P_Desc.Text
        Products(prod_index).SizeDesc = P_SizeDesc.Text
        Products(prod_index).SizeNumber = CInt(P_SizeNumber.Text)
        Products(prod_index).Live = True
        Products(prod_index).Section = GetSectionNumber()
        Products(prod_index).Cost = 0
        Products(prod_index).OpenItems = 0
        Products(prod_index).OpenUnits = 0
        Products(prod_index).CloseItems = 0
        Products(prod_index).CloseUnits = 0
        Products(prod_index).Barcode1 = barcodes(1)
        Products(prod_index).Barcode2 = barcodes(2)
        Products(prod_index).Barcode3 = barcodes(3)
        Products(prod_index).Barcode4 = barcodes(4)
        Products(prod_index).Barcode5 = barcodes(5)
        Products(prod_index).Barcode6 = barcodes(6)
        Products(prod_index).BCFactor1 = factors(1)
        Products(prod_index).BCFactor2 = factors(2)
        Products(prod_index).BCFactor3 = factors(3)
        Products(prod_index).BCFactor4 = factors(4)
        Products(prod_index).BCFactor5 = factors(5)
        Products(prod_index).BCFactor6 = factors(6)
        Products(prod_index).SizeCode = sizecode
    End Sub


    Private Function check_close() As Integer
        check_close = 0
    End Function

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub CloseButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown

        If e.KeyCode = Keys.Enter Then Me.Close()

    End Sub

    Private Sub ImportButton_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Publics.importing is True only while the import dialog is open. The dialog gets this form as
    ''' addproduct_form, so it can fill the fields. Afterwards the Units box is shown or hidden for
    ''' the imported pack size, and the flags are reset.
    ''' </summary>
    Private Sub ImportButton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click

        LabelCodeSearch.Visible = False


        Publics.importing = True
        Publics.import_cancelled = False
        Dim addprod_form As New ImportProduct_OutletList
        addprod_form.addproduct_form = Me
        addprod_form.ShowDialog()
        If Val(P_SizeNumber.Text) = 1 Then
            Units.Visible = False
            UnitsLabel.Visible = False
            Items.Focus()
        Else
            Units.Visible = True
            UnitsLabel.Visible = True
            Items.Focus()
        End If

        ' The reminder appears only if the import produced a code and was not cancelled.
        If P_Code.Text <> "" And Publics.import_cancelled = False Then
            MsgBox("Check product details then click " & Chr(34) & "Add" & Chr(34) & " to finish import", MsgBoxStyle.Information, "Add product")
        End If
        Publics.import_cancelled = False
        addprod_form.Dispose()
        addprod_form = Nothing
        Publics.importing = False

    End Sub

    ''' <summary>
    ''' Takes the text before the first space of the selected entry, so "3 Frozen" gives 3. This
    ''' relies on the "number name" format built by populate_comboboxes.
    ''' </summary>
    Private Function GetSectionNumber() As Integer

        Dim str_meat As String
        str_meat = Split(SectionComboBox.SelectedItem.ToString, " ")(0)
        GetSectionNumber = CInt(str_meat)
    End Function
    ''' <summary>
    ''' Only a pack size of exactly 1 hides Units. Any other value shows it, including empty or
    ''' non-numeric text, because Val returns 0 for those.
    ''' </summary>
    Private Sub P_SizeNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P_SizeNumber.TextChanged
        If Val(P_SizeNumber.Text) = 1 Then
            Units.Visible = False
            UnitsLabel.Visible = False
        Else
            Units.Visible = True
            UnitsLabel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Enter treats an empty box as "0", parses it, and moves on to Units if it is visible, or to
    ''' Add otherwise. F1 or the period key does different things depending on pack size. When the
    ''' pack size is over 1, it removes any periods, jumps to Units and parses. When the pack size
    ''' is 1, a decimal point is allowed, because the fraction becomes units in Process_Items, and
    ''' the caret moves to the end.
    ''' </summary>
    Private Sub Items_KeyDown_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Items.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Items.Text = "" Then Items.Text = "0"
            Process_Items()
            If Units.Visible = True Then
                Units.Focus()
            Else
                AddButton.Focus()
            End If

        ElseIf e.KeyCode = Keys.Escape Then

            P_SizeNumber.Focus()

        ElseIf (e.KeyCode = Keys.F1) Or (e.KeyCode = Keys.OemPeriod) Then

            If Val(P_SizeNumber.Text) > 1 Then
                e.Handled = True
                Items.Text = Items.Text.Replace(".", "")
                Units.Focus()
                Process_Items()
            Else
                If Items.Text = "" Then
                    Items.Text = "0"
                Else
                    Items.Text = Items.Text & ""
                End If
                Items.SelectionStart = Items.TextLength
            End If

        End If
    End Sub

    ''' <summary>
    ''' Enter only fills in "0" and moves on. The units text is parsed later, by Process_Units in
    ''' Add_Product.
    ''' </summary>
    Private Sub Units_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Units.KeyDown

        If e.KeyCode = Keys.Enter Then
            If Units.Text = "" Then Units.Text = "0"
            AddButton.Focus()
        End If

        If e.KeyCode = Keys.Escape Then
            Items.Focus()
        End If

    End Sub
    ''' <summary>
    ''' A whole number goes into new_Units and sets the location and count flags. For example, "3"
    ''' gives 3, while "2.5" shows a warning and leaves new_Units unchanged. Non-numeric text is
    ''' cleared after the message.
    ''' </summary>
    Public Sub Process_Units()

        Dim f_count As Single
        If IsNumeric(Units.Text) Or Units.Text = "" Then
            If Units.Text = "" Then
                f_count = 0
                Units.Text = CStr(0)
            Else
                f_count = Val(Units.Text)
            End If
            If f_count - Int(f_count) = 0 Then
                new_Units = CInt(Fix(f_count))
                Publics.LocationCounts(Location_ID) = True
                Publics.CountsMade = True
                Publics.count_added = True
            Else
                Beep()
                MsgBox("You must enter a whole number" & Chr(10) & "for an individual item.", MsgBoxStyle.OkOnly, "CalsaVex Food")
            End If
        Else
            Beep()
            MsgBox("You must enter a number" & Chr(10) & "or hit On/Esc to cancel.")
            Units.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' Accepts "N" or "NxM". For example, "4x6" sets new_items_multiplier to 6 and leaves "4" in
    ''' the box. If the multiplier after the first x is not a positive whole number, nothing is
    ''' parsed and the multiplier stays 1.
    ''' </summary>
    Public Sub Process_Items()

        Dim i_finished As Boolean
        Dim f_count As Single
        Dim j As Integer
        Dim multiplier_input As String

        i_finished = False

        new_items_multiplier = 1
        If Items.Text = "" Then Items.Text = CStr(0)

        j = InStr(Items.Text, "x")
        If j <> 0 Then
            multiplier_input = Strings.Right(Items.Text, Len(Items.Text) - j)
            If IsNumeric(multiplier_input) Then
                f_count = Val(multiplier_input)
                If f_count > 0 Then
                    If f_count - Int(f_count) = 0 Then
                        new_items_multiplier = CInt(multiplier_input)
                        Items.Text = Strings.Left(Items.Text, j - 1)
                        i_finished = True
                    Else
                        MsgBox("Multiplier must be a whole number", MsgBoxStyle.Exclamation, "CalsaVex Food")
                    End If
                Else
                    MsgBox("Multiplier must be a positive number", MsgBoxStyle.Exclamation, "CalsaVex Food")
                End If
            Else
                MsgBox("You must enter a number for the multiplier", MsgBoxStyle.Exclamation, "CalsaVex Food")
            End If
        Else
            i_finished = True
        End If

        If i_finished Then
            If IsNumeric(Items.Text) Or Items.Text = "" Then
                If Items.Text = "" Then
                    f_count = 0
                Else
                    f_count = Val(Items.Text)
                End If
                new_Units = 0
                ' With a pack size of 1, the fraction becomes thousandths in new_Units. "2.25"
                ' gives 2 items and 250 units, and "-1.5" gives -1 and -500, because Fix truncates
                ' toward zero and the sign is applied afterwards.
                If CInt(Val(P_SizeNumber.Text)) = 1 Then
                    new_Items = CInt(Fix(f_count))
                    If f_count <> Int(f_count) Then
                        'dealing with solids of size=1
                        new_Units = CInt((Math.Abs(f_count) - Int(Math.Abs(f_count))) * 1000)
                        If f_count < 0 Then
                            new_Units = 0 - new_Units
                        End If
                    End If
                    Publics.LocationCounts(Location_ID) = True
                    Publics.count_added = True
                    Publics.CountsMade = True
                Else
                    ' With a pack size over 1, a multiplier is written back as "NxM", so a later
                    ' call parses the same multiplier again. A fractional count produces a
                    ' warning, but new_Items still holds the truncated value.
                    new_Items = CInt(Fix(f_count))
                    If new_items_multiplier <> 1 Then
                        Items.Text = new_Items & "x" & new_items_multiplier
                    End If
                    If f_count - Int(f_count) = 0 Then
                    Else
                        Beep()
                        MsgBox("You must enter a whole number" & Chr(10) & "for an multiple item.", MsgBoxStyle.Exclamation, "CalsaVex Food")
                    End If
                End If
            Else
                Beep()
                MsgBox("You must enter a number" & Chr(10) & "or hit On/Esc to cancel.", MsgBoxStyle.Exclamation, "CalsaVex Food")
                Items.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cancel starts as True. Closing goes ahead if Publics.product_added is set, or if the user
    ''' answers Yes to the prompt. When the description and size text are both empty, retval stays
    ''' Yes, so the form closes without a prompt.
    ''' </summary>
    Private Sub AddProduct_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim retval As MsgBoxResult = MsgBoxResult.Yes
        retval = MsgBoxResult.Yes

        e.Cancel = True
        If Publics.product_added Then
            P_Code.Text = ""
            e.Cancel = False
        End If

        If P_Desc.Text <> "" Or P_SizeDesc.Text <> "" Then
            retval = MsgBox("You haven't added that product" & vbCrLf & vbCrLf & "Do you want to close anyway", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "CalsaVex Food")
        End If

        If retval = MsgBoxResult.Yes Then e.Cancel = False
    End Sub

    ''' <summary>
    ''' Returns "" when there are no products, or when no free code is found. The root is the
    ''' longest prefix, shorter than the section's longest code, that every code in the section
    ''' shares. Example: codes BR01, BR02 and BR10 have a longest length of 4; prefix BR0 fails on
    ''' BR10, so the root is BR. Then "BR" plus two digits is tried from BR00 upward, and the first
    ''' code FindProduct does not find is returned.
    ''' </summary>
    Public Function get_default_prodcode(ByVal sec_num As Integer) As String
        Dim i_found As Boolean
        Dim i_code_length As Integer
        Dim i_ok As Boolean
        Dim strFirstCode As String
        Dim strPaddedNum As String
        Dim i_root_length As Integer
        Dim i_num As Integer
        Dim maxnum As Integer
        Dim strCode As String
        Dim i_padding_required As Integer
        Dim strRoot As String = ""
        Dim i_len_code_begin As Integer
        Dim i_pad_code As Integer

        strCode = ""
        i_code_length = 0
        i_pad_code = 0
        i_ok = True
        get_default_prodcode = ""

        If Publics.num_products = 0 Then
            get_default_prodcode = ""
            Exit Function
        End If

        LabelCodeSearch.Text = "finding code..."
        LabelCodeSearch.Visible = True

        'find the longest start that every code in this section shares
        i_code_length = CInt(get_code_length(sec_num))
        strFirstCode = get_first_code(sec_num)
        ' If the section has no products, the code length is 0, this loop runs from -1 to 0 with
        ' Step -1 and never executes, and i_found stays False. Otherwise a prefix of length 0
        ' always matches, so the loop always finds a root.
        For i_root_length = i_code_length - 1 To 0 Step -1
            strRoot = Strings.Left(strFirstCode, i_root_length)
            i_found = True
            ' DoEvents lets the label and form repaint during the scans over every product.
            System.Windows.Forms.Application.DoEvents()
            For i_indx As Integer = 1 To Publics.num_products
                If Products(i_indx).Section = sec_num Then
                    If Strings.Left(Products(i_indx).Code, i_root_length) <> strRoot Then
                        i_found = False
                        Exit For
                    End If
                End If
            Next i_indx
            If i_found Then Exit For
        Next i_root_length

        If i_found = False Then
            LabelCodeSearch.Text = "No code found"
            LabelCodeSearch.Visible = True
            Exit Function
        End If

        ' A root of length 0 means the codes share no prefix, so no code is proposed.
        If i_root_length > 0 Then
            i_len_code_begin = Len(strRoot)
            ' Wider codes are tried, up to the 5-character limit, only after every number at the
            ' current width is taken. For example, a padding of 3 gives maxnum 999 and the format
            ' "000".
            For i_pad_code = i_code_length To 5
                System.Windows.Forms.Application.DoEvents()
                i_padding_required = i_pad_code - i_len_code_begin
                i_ok = True
                maxnum = CInt(Val(StrDup(i_padding_required, "9")))         'this gets you largest number you want
                strPaddedNum = StrDup(i_padding_required, "0")              'this just pads out the string with 0s
                For i_num = 0 To maxnum
                    strCode = strRoot
                    strCode = strCode & Format(i_num, strPaddedNum)
                    If FindProducts.FindProduct(strCode) = 0 Then
                        get_default_prodcode = strCode
                        ' Setting i_num to maxnum ends the number loop after this pass.
                        i_num = maxnum
                    End If
                Next i_num
                If get_default_prodcode <> "" Then
                    Exit For
                End If
            Next i_pad_code
        Else
            i_ok = False
        End If

        If i_ok = False Then
            LabelCodeSearch.Text = "No code found"
            LabelCodeSearch.Visible = True
            Exit Function
        End If

        LabelCodeSearch.Visible = False
        Exit Function
Err_Handler:
        MsgBox(Err.Description)
        Resume Exit_Handler
        Resume Next
Exit_Handler:
    End Function

    ''' <summary>
    ''' Returns the section's longest code length as a string, and stops early at 5, the maximum
    ''' length check_code allows. Index 0 is scanned as well as 1 to num_products.
    ''' </summary>
    Public Function get_code_length(ByVal sec_num As Integer) As String

        Dim i_indx As Integer
        Dim i_code_length As Integer

        For i_indx = 0 To Publics.num_products
            If Products(i_indx).Section = sec_num Then
                If Len(Products(i_indx).Code) > i_code_length Then
                    i_code_length = Len(Products(i_indx).Code)
                End If
                If i_code_length = 5 Then Exit For
            End If
        Next i_indx

        get_code_length = CStr(i_code_length)

    End Function
    ''' <summary>
    ''' Returns the code at the lowest index that belongs to the section, or "" if none does.
    ''' </summary>
    Public Function get_first_code(ByVal sec_num As Integer) As String

        Dim i_indx As Integer

        get_first_code = ""

        For i_indx = 0 To Publics.num_products
            If Products(i_indx).Section = sec_num Then
                get_first_code = Products(i_indx).Code
                Exit Function
            End If
        Next i_indx

    End Function

    Private Sub SectionComboBox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionComboBox.SelectedValueChanged
        If loading Then
            Exit Sub
        End If

        ' Every section change replaces the code box with a proposal for that section, overwriting
        ' anything typed.
        P_Code.Text = get_default_prodcode(GetSectionNumber)
    End Sub

    Private Sub P_Code_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Code.GotFocus
        ' Putting the caret at the end lets typing extend the proposed code.
        P_Code.SelectionStart = P_Code.TextLength
    End Sub

    ''' <summary>
    ''' Recomputes new_Items and new_Units from the boxes without any multiplier. Text is compared
    ''' with numbers through implicit conversion, which depends on check_sizenumber having already
    ''' made P_SizeNumber numeric. Non-numeric or fractional units leave new_Units at 0. Either
    ''' value above 99999 is refused; for example, "100000" items fails.
    ''' </summary>
    Private Function check_items_units() As Boolean
        Dim f_count As Single
        new_Items = 0

        If IsNumeric(Items.Text) Or Items.Text = "" Then
            If Items.Text = "" Then
                f_count = 0
            Else
                f_count = Val(Items.Text)
            End If
            new_Units = 0
            If P_SizeNumber.Text = 1 Then
                new_Items = CInt(Fix(f_count))
                If f_count <> Int(f_count) Then
                    'dealing with solids of size=1
                    new_Units = CInt((Math.Abs(f_count) - Int(Math.Abs(f_count))) * 1000)
                    If f_count < 0 Then
                        new_Units = 0 - new_Units
                    End If
                End If
            Else
                new_Items = CInt(Fix(f_count))
            End If
        End If

        If P_SizeNumber.Text > 1 Then
            new_Units = 0
            If IsNumeric(Units.Text) Or Units.Text = "" Then
                If Units.Text = "" Then
                    f_count = 0
                Else
                    f_count = Val(Units.Text)
                End If
                If f_count - Int(f_count) = 0 Then
                    new_Units = CInt(Fix(f_count))
                End If
            End If
        End If

        If new_Items > 99999 Or new_Units > 99999 Then
            MsgBox("This count would give a total of over " & CStr(99999) & " which is too high.", MsgBoxStyle.Exclamation, "Illegal count")
            check_items_units = False
            Exit Function
        End If

        check_items_units = True

    End Function
End Class
