' A form for entering one new product record: its section, subsection, code, description, size
' description, count per unit, selling price and an optional opening count. On load, and whenever
' the section or subsection selection changes, get_default_prodcode proposes an unused code built
' on the prefix shared by existing codes in that group. Each field's KeyDown moves focus forward
' on Enter and back on Esc, and the check_ functions validate fields, mostly from LostFocus
' handlers. Add_Product runs the checks in field order, appends the record to the shared Products
' array, writes the products, changes, audit trail and count files, and then clears the screen.
' Barcodes, factors, weights and size code come in through public fields from the import dialog
' and stay until clear_screen resets them.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class AddProduct
    ''' <summary>
    ''' True until a key other than Return, Esc, F1 or period is pressed in Items; lets F1 or period
    ''' put a leading "0" into an empty single-unit count. It is set only on load.
    ''' </summary>
    Dim firstdigit As Boolean
    ''' <summary>
    ''' Whole items parsed from the Items box; stored as the new product's CloseItems.
    ''' </summary>
    Dim new_items As Integer
    ''' <summary>
    ''' Part count stored as CloseUnits: thousandths from the decimal part of Items when the count
    ''' per unit is 1, otherwise the whole number in the Units box.
    ''' </summary>
    Dim new_units As Integer
    ''' <summary>
    ''' Set by the form's KeyDown when the last key was Esc, so the check_ functions fired by
    ''' LostFocus during backward navigation pass without complaint.
    ''' </summary>
    Dim escape_hit As Boolean
    ''' <summary>
    ''' Blocks the SelectedValueChanged handlers from recomputing the default code while the combo
    ''' boxes are being filled.
    ''' </summary>
    Dim loading As Boolean
    ''' <summary>
    ''' Slots 1 to 6 map to Barcode1 to Barcode6 of the stored record; slot 0 is never copied, and
    ''' zero means no barcode.
    ''' </summary>
    Public barcodes() As Long = {0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' Factors paired by index with barcodes; slots 1 to 6 become BCFactor1 to BCFactor6, and 1 is
    ''' the reset value.
    ''' </summary>
    Public factors() As Single = {1, 1, 1, 1, 1, 1, 1}
    ''' <summary>
    ''' Stored as MinWeight and MaxWeight; a weight change record is written only when either is
    ''' above zero.
    ''' </summary>
    Public emptyweight, fullwieght As Long
    ''' <summary>
    ''' Passed to write_Changes_File_AP and stored as SizeCode; clear_screen restores it to 1.
    ''' </summary>
    Public sizecode As Integer = 1         'Default for empty/full bottle comparison

    ''' <summary>
    ''' Each key press clears the flag first, so escape_hit reflects only the most recent key.
    ''' </summary>
    Private Sub AddProduct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        escape_hit = False
        If e.KeyCode = Keys.Escape Then escape_hit = True
    End Sub

    ''' <summary>
    ''' loading is raised before populate_comboboxes sets SelectedIndex, so the slow code search
    ''' runs once, after both boxes hold a selection.
    ''' </summary>
    Private Sub AddProduct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loading = True

        Me.Show()
        ' Cleared so that closing the form before anything is added goes through the unsaved-entry
        ' prompt in AddProduct_Closing.
        product_added = False
        P_Code.Focus()
        new_items = 0
        new_units = 0
        Items.Text = ""
        Units.Text = ""
        firstdigit = True
        P_SizeNumber.Text = "1"
        populate_comboboxes()
        ' Must follow populate_comboboxes, because the section and subsection numbers are parsed
        ' from the combo boxes' text.
        P_Code.Text = get_default_prodcode(GetSectionNumber, GetSubsectionNumber)

        loading = False
    End Sub

    ''' <summary>
    ''' Each Sections and Subsections entry is a string array with the number at (0) and the name at
    ''' (1). Only entries with a name are listed, as "number name", which GetSectionNumber and
    ''' GetSubsectionNumber split back on the first space.
    ''' </summary>
    Private Sub populate_comboboxes()
        Dim subsection() As String
        SubsectionComboBox.DataSource = Nothing
        For Each subsection In Subsections
            If subsection(1) <> "" Then
                SubsectionComboBox.Items.Add(subsection(0) & " " & subsection(1))
            End If
        Next
        ' With fewer than two subsections, the box is hidden. P_Code_KeyDown and
        ' SectionComboBox_KeyDown then skip it, and GetSubsectionNumber falls back to
        ' Subsections(0).
        If SubsectionComboBox.Items.Count < 2 Then
            SubsectionComboBox.Visible = False
            SubsectionComboBox.Enabled = False
            SubsectionComboBox.TabStop = False
            SubsectionLabel.Visible = False
        End If

        SectionComboBox.DataSource = Nothing
        For Each subsection In Sections
            If subsection(1) <> "" Then
                SectionComboBox.Items.Add(subsection(0) & " " & subsection(1))
            End If
        Next
        ' Needs at least one named section; on an empty list, setting SelectedIndex to 0 raises
        ' ArgumentOutOfRangeException.
        SectionComboBox.SelectedIndex = 0
        If SubsectionComboBox.Items.Count > 0 Then
            SubsectionComboBox.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' The on-screen Keyboard dialog exchanges text through the shared kb_init_text (initial value)
    ''' and kb_entry (result).
    ''' </summary>
    Private Sub CodeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeButton.Click
        kb_init_text = P_Code.Text
        Dim thisForm2 As New Keyboard
        thisForm2.ShowDialog()

        ' Codes are kept uppercase and trimmed, matching what check_code expects.
        P_Code.Text = Trim(UCase(kb_entry))
        P_Code.Focus()
        ' Focusing P_Code and then P_Desc raises P_Code's LostFocus, so a "ZZ" typed on the
        ' keyboard is still replaced with a generated code.
        P_Desc.Focus()

        thisForm2.Dispose()
        thisForm2 = Nothing
    End Sub

    ''' <summary>
    ''' Enter moves on to the description. Esc goes back to the subsection box when it is shown,
    ''' otherwise to the section box.
    ''' </summary>
    Private Sub P_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_Code.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            P_Desc.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            If SubsectionComboBox.Visible Then
                SubsectionComboBox.Focus()
            Else
                SectionComboBox.Focus()
            End If
        End If
    End Sub

    Private Sub P_Code_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Code.LostFocus
        ' The comparison ignores case, so "zz" also asks FindProducts.get_new_code for a code.
        If P_Code.Text.ToUpper = "ZZ" Then
            'Get new product code
            P_Code.Text = FindProducts.get_new_code()
        End If
    End Sub

    ''' <summary>
    ''' Returns True for an empty code or after Esc. It returns False for codes over 5 characters,
    ''' with non-alphanumeric characters, or already found, since the implicit result stays False in
    ''' each message branch. Example: "GN07" passes when FindProduct returns 0, and "GN-7" fails.
    ''' </summary>
    Private Function check_code() As Boolean
        Dim i As Integer
        Dim legal As Boolean = True

        ' Writes the uppercase form back to the box, so the stored code and the duplicate search
        ' both use it.
        P_Code.Text = P_Code.Text.ToUpper

        If escape_hit Then Return True

        ' An empty code passes here; Add_Product rejects it separately with its Trim test.
        If P_Code.Text = "" Then
            Return True
        End If

        If Len(P_Code.Text) <= 5 Then
            For i = 1 To Len(P_Code.Text)
                ' Mid is 1-based, so i runs over every character; a single bad character marks the
                ' code illegal, but the loop still finishes.
                If Char.IsLetterOrDigit(CChar(Mid(P_Code.Text, i, 1))) = False Then
                    legal = False
                End If
            Next

            If legal Then
                ' A result of 0 from FindProduct means no product has this code.
                If FindProducts.FindProduct(P_Code.Text) = 0 Then
                    check_code = True
                Else
                    MsgBox("Product code " & P_Code.Text & " is already used", MsgBoxStyle.Exclamation, "CalsaVex")
                End If
            Else
                MsgBox("Product code must be letters or numbers only", MsgBoxStyle.Exclamation, "CalsaVex")
            End If
        Else
            MsgBox("Product code must be " & 5 & " characters max", MsgBoxStyle.Exclamation, "CalsaVex")
        End If

    End Function


    ''' <summary>
    ''' Same keyboard exchange as CodeButton_Click, but the text is not uppercased; focus then moves
    ''' on to the size description.
    ''' </summary>
    Private Sub DescButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescButton.Click
        kb_init_text = P_Desc.Text
        Dim thisForm2 As New Keyboard
        thisForm2.ShowDialog()
        P_Desc.Text = Trim(kb_entry)
        P_Desc.Focus()
        P_SizeDesc.Focus()

        thisForm2.Dispose()
        thisForm2 = Nothing
    End Sub


    ''' <summary>
    ''' Enter moves forward to the size description; Esc moves back to the code.
    ''' </summary>
    Private Sub P_Desc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_Desc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            P_SizeDesc.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            P_Code.Focus()
        End If
    End Sub


    Private Sub P_Desc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Desc.LostFocus
    End Sub


    ''' <summary>
    ''' Unlike the code, an empty description returns False, so Add_Product shows "Invalid
    ''' description". Text over 50 characters, or containing a comma or an apostrophe, returns False
    ''' after its message.
    ''' </summary>
    Private Function check_desc() As Boolean
        Dim legal As Boolean = True

        If escape_hit Then Return True

        If P_Desc.Text = "" Then
            Return False
        End If

        If Len(P_Desc.Text) <= 50 Then
            ' InStr gives a 1-based position, or 0 when the character is absent, and any nonzero
            ' position counts as True here.
            If InStr(P_Desc.Text, ",") Then legal = False
            If InStr(P_Desc.Text, "'") Then legal = False
            If legal Then
                If Len(P_Desc.Text) < 1 Then
                    check_desc = False
                Else
                    check_desc = True
                End If
            Else
                MsgBox("Product description cannot contain commas or apostrophes", _
                MsgBoxStyle.Exclamation, "CalsaVex")
            End If
        Else
            MsgBox("Product description must be " & 50 & " characters max", MsgBoxStyle.Exclamation, "CalsaVex")
        End If

    End Function


    ''' <summary>
    ''' After the keyboard, focus jumps to the section box, while Enter in P_SizeDesc goes to
    ''' P_SizeNumber instead.
    ''' </summary>
    Private Sub SizeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SizeButton.Click
        kb_init_text = P_SizeDesc.Text
        Dim thisForm2 As New Keyboard
        thisForm2.ShowDialog()
        P_SizeDesc.Text = Trim(kb_entry)
        P_SizeDesc.Focus()
        SectionComboBox.Focus()

        thisForm2.Dispose()
        thisForm2 = Nothing
    End Sub


    ''' <summary>
    ''' Enter moves to the count per unit; Esc moves back to the description.
    ''' </summary>
    Private Sub P_SizeDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_SizeDesc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            P_SizeNumber.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            P_Desc.Focus()
        End If
    End Sub


    Private Sub P_SizeDesc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_SizeDesc.LostFocus
    End Sub


    ''' <summary>
    ''' An empty size description becomes "None" and passes; anything up to 6 characters is
    ''' accepted, so "75cl" passes and "1 litre" (7) fails.
    ''' </summary>
    Private Function check_sizedesc() As Boolean

        If escape_hit Then Return True

        If Len(P_SizeDesc.Text) <= 6 Then
            If Len(P_SizeDesc.Text) < 1 Then
                P_SizeDesc.Text = "None"
            End If
            check_sizedesc = True
        Else
            MsgBox("Size description must be " & 6 & " characters max", MsgBoxStyle.Exclamation, "CalsaVex")
        End If

    End Function


    Private Sub P_Section_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            P_SizeNumber.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            SectionComboBox.Text = ""
            P_SizeDesc.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Returns the focus to the section box when check_section fails, which never happens, since
    ''' check_section always returns True.
    ''' </summary>
    Private Sub P_Section_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        If check_section() = False Then
            SectionComboBox.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Always True, so the section step in Add_Product never blocks.
    ''' </summary>
    Private Function check_section() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Enter moves to the selling price; Esc moves back to the size description.
    ''' </summary>
    Private Sub P_SizeNumber_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_SizeNumber.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            P_SellingPrice.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            P_SizeDesc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A failed check puts focus back, keeping the user in the field until the count is numeric or
    ''' Esc was the last key.
    ''' </summary>
    Private Sub P_SizeNumber_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_SizeNumber.LostFocus
        If check_sizenumber() = False Then
            P_SizeNumber.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Empty text becomes "1". Any IsNumeric text passes, and Add_Product later converts it with
    ''' CInt, which rounds half to even, so "2.5" is stored as 2.
    ''' </summary>
    Private Function check_sizenumber() As Boolean

        If escape_hit Then Return True

        If P_SizeNumber.Text <> "" Then
            If IsNumeric(P_SizeNumber.Text) Then
                check_sizenumber = True
            Else
                MsgBox("Count must be a number", MsgBoxStyle.Exclamation, "CalsaVex")
            End If
        Else
            P_SizeNumber.Text = "1"
            check_sizenumber = True
        End If

    End Function


    ''' <summary>
    ''' Enter moves to the Items count; Esc moves back to the count per unit.
    ''' </summary>
    Private Sub P_SellingPrice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles P_SellingPrice.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            Items.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            P_SizeNumber.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A failed check keeps focus in the price field, as with P_SizeNumber.
    ''' </summary>
    Private Sub P_SellingPrice_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_SellingPrice.LostFocus
        If check_sellingprice() = False Then
            P_SellingPrice.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Empty text becomes "0.00"; any IsNumeric text passes and is later converted with CSng.
    ''' </summary>
    Private Function check_sellingprice() As Boolean

        If escape_hit Then Return True

        If P_SellingPrice.Text <> "" Then
            If IsNumeric(P_SellingPrice.Text) Then
                check_sellingprice = True
            Else
                MsgBox("Selling price must be a number", MsgBoxStyle.Exclamation, "CalsaVex")
            End If
        Else
            P_SellingPrice.Text = "0.00"
            check_sellingprice = True
        End If

    End Function

    ''' <summary>
    ''' Return parses the item count, treating an empty box as 0. For multi-unit products (count per
    ''' unit above 1), F1 or period also parses it and lets the key through, so focus moves to
    ''' Units. For single-unit products they only prepare the box for a decimal part.
    ''' </summary>
    Private Sub Items_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Items.KeyDown

        If e.KeyCode = Keys.Return Then
            If Items.Text = "" Then Items.Text = "0"
            Process_Items()
        ElseIf e.KeyCode = Keys.Escape Then
            P_SellingPrice.Focus()
        ElseIf e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
            ' The text is converted to a number for the comparison, so an empty P_SizeNumber
            ' cannot be compared.
            If P_SizeNumber.Text > 1 Then
                Process_Items()
                e.Handled = False
            Else
                If firstdigit Then
                    ' No digit typed yet, so a leading "0" is inserted, and the caret goes to the
                    ' end so a following period reads "0.".
                    Items.Text = "0"
                Else
                    Items.Text += ""
                End If
                Items.SelectionStart = Items.TextLength
            End If
        Else
            firstdigit = False
        End If

    End Sub

    ''' <summary>
    ''' Parses Items into new_items and new_units. When the count per unit is 1, the decimal part
    ''' becomes thousandths; Fix truncates toward zero. Otherwise a whole number is required, and
    ''' focus moves to the Units box.
    ''' </summary>
    Sub Process_Items()

        new_items = 0

        If IsNumeric(Items.Text) Or Items.Text = "" Then
            Dim temp_items As Single
            If Items.Text = "" Then
                temp_items = 0
            Else
                temp_items = Val(Items.Text)
            End If
            new_units = 0
            ' Numeric comparison, so "1.0" also counts as a single-unit product.
            If P_SizeNumber.Text = 1 Then
                new_items = Fix(temp_items)
                If temp_items <> Int(temp_items) Then
                    ' Worked example: 2.25 gives new_items 2 and new_units 250; -1.5 gives -1 and
                    ' -500, with the sign restored on the next line.
                    new_units = (Math.Abs(temp_items) - Int(Math.Abs(temp_items))) * 1000
                    If temp_items < 0 Then new_units = -new_units
                End If
                AddButton.Focus()
            Else
                new_items = Fix(temp_items)
                ' A zero difference from Int means the value is whole, negatives included; 3.5 is
                ' refused with a beep and message.
                If temp_items - Int(temp_items) = 0 Then
                    Units.Focus()
                    Units.Text = ""
                Else
                    Beep()
                    MsgBox("You must enter a whole number" & vbLf & _
                    "for an multiple item.", MsgBoxStyle.Exclamation, "CalsaVex")
                End If

            End If
        Else
            ' Non-numeric text is cleared, so the user retypes it or presses Esc to go back.
            Beep()
            MsgBox("You must enter a number" & vbLf & "or hit On/Esc to cancel.", MsgBoxStyle.Exclamation, "CalsaVex")
            Items.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Return parses the part count, treating an empty box as 0, and moves to the Add button; Esc
    ''' returns to Items.
    ''' </summary>
    Private Sub Units_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Units.KeyDown
        If e.KeyCode = Keys.Return Then
            If Units.Text = "" Then Units.Text = "0"
            Process_Units()
            AddButton.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            Items.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Takes the Units box as a whole number of parts into new_units; a fractional entry leaves
    ''' new_units at 0 and shows a message.
    ''' </summary>
    Sub Process_Units()

        new_units = 0

        If IsNumeric(Units.Text) Or Units.Text = "" Then
            Dim temp_units As Single
            If Units.Text = "" Then
                temp_units = 0
            Else
                temp_units = Val(Units.Text)
            End If
            If temp_units - Int(temp_units) = 0 Then
                new_units = Fix(temp_units)
                AddButton.Focus()
            Else
                Beep()
                MsgBox("You must enter a whole number" & vbLf & _
                "for an individual item.", MsgBoxStyle.OkOnly, "CalsaVex")
            End If

        Else
            Beep()
            MsgBox("You must enter a number" & vbLf & "or hit On/Esc to cancel.", MsgBoxStyle.OkOnly, Nothing)
            Units.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' Recomputes new_items and new_units from both boxes when the product is added, so typed
    ''' values count even if Return was never pressed. Non-numeric or fractional entries quietly
    ''' leave 0. It fails only when either value exceeds 99999.
    ''' </summary>
    Private Function check_items_units() As Boolean

        Dim temp_items, temp_units As Single
        Dim max_units As Integer

        new_items = 0

        If IsNumeric(Items.Text) Or Items.Text = "" Then
            If Items.Text = "" Then
                temp_items = 0
            Else
                temp_items = Val(Items.Text)
            End If
            new_units = 0
            ' Same decimal-to-thousandths split as Process_Items, such as 0.75 to 0 items and 750
            ' units.
            If P_SizeNumber.Text = 1 Then
                new_items = Fix(temp_items)
                If temp_items <> Int(temp_items) Then
                    new_units = (Math.Abs(temp_items) - Int(Math.Abs(temp_items))) * 1000
                    If temp_items < 0 Then new_units = -new_units
                End If
            Else
                new_items = Fix(temp_items)
            End If
        End If


        ' For multi-unit products, the Units box replaces any thousandths worked out above.
        If P_SizeNumber.Text > 1 Then
            new_units = 0
            If IsNumeric(Units.Text) Or Units.Text = "" Then
                If Units.Text = "" Then
                    temp_units = 0
                Else
                    temp_units = Val(Units.Text)
                End If
                If temp_units - Int(temp_units) = 0 Then
                    new_units = Fix(temp_units)
                End If
            End If
        End If


        max_units = 99999

        ' Example: 100000 items is refused. Only the upper bound is tested, so negative counts
        ' pass.
        If new_items > max_units Or new_units > max_units Then
            MsgBox("This count would give a total of over " & max_units & " which is too high.", MsgBoxStyle.Exclamation, "Illegal count")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' check_code runs here first and again inside Add_Product; on failure here, only check_code's
    ''' own message appears.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click

        ' A mouse click raises no KeyDown, so an earlier Esc is cleared here.
        escape_hit = False
        If check_code() Then Add_Product()

    End Sub


    ''' <summary>
    ''' Enter on the focused button goes straight to Add_Product, which still runs every check.
    ''' </summary>
    Private Sub AddButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AddButton.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            Add_Product()
        End If

    End Sub


    ''' <summary>
    ''' Checks run in field order and the first failure stops the add. The code and description
    ''' failures get an extra message and focus here; the others rely on their own messages. On
    ''' success the record is stored in memory before any file is written.
    ''' </summary>
    Private Sub Add_Product()

        ' And evaluates both sides, so check_code always runs. An empty code passes check_code but
        ' fails the Trim test, giving "Invalid product code".
        If check_code() And Not P_Code.Text.Trim = "" Then
            If check_desc() Then
                If check_sizedesc() Then
                    If check_section() Then
                        If check_sizenumber() Then
                            If check_sellingprice() Then
                                If check_items_units() Then
                                    If P_Code.Text <> "" Then
                                        add_Product_to_Data()

                                        ' With one bar, the file is appended for bar 1; otherwise
                                        ' it is appended for each bar index from 0 to num_bars -
                                        ' 1.
                                        If num_bars = 1 Then
                                            Append_Products_File(1, P_Code.Text)
                                        Else
                                            For i = 0 To num_bars - 1
                                                Append_Products_File(i, P_Code.Text)
                                            Next
                                        End If

                                        write_Changes_File_AP(P_Code.Text, P_Desc.Text, _
                                        GetSectionNumber(), GetSubsectionNumber(), P_SizeDesc.Text, _
                                        CInt(P_SizeNumber.Text), CSng(P_SellingPrice.Text), sizecode)
                                        ' Needs prod_index from add_Product_to_Data, so it must
                                        ' come after that call; the record is written only when
                                        ' some barcode in slots 1 to 6 is set.
                                        If barcodes(1) <> 0 Or barcodes(2) <> 0 Or barcodes(3) <> 0 Or
                                        barcodes(4) <> 0 Or barcodes(5) <> 0 Or barcodes(6) <> 0 Then
                                            write_Changes_File_BC(prod_index)
                                        End If
                                        If emptyweight > 0 Or fullwieght > 0 Then
                                            write_Changes_File_WT(P_Code.Text, emptyweight, fullwieght, 0)
                                        End If
                                        Dim msg As String = "Add product - " & P_Code.Text & _
                                            " " & P_Desc.Text & "(" & P_SizeDesc.Text & ")"
                                        write_AuditTrail_File(msg)
                                        ' An opening count is recorded only when nonzero. It marks
                                        ' the current bar and location as counted in
                                        ' LocationCounts, logs the quantity and rewrites the bar's
                                        ' count file.
                                        If new_items <> 0 Or new_units <> 0 Then
                                            LocationCounts(Bar_ID, Location_ID) = True
                                            If P_SizeNumber.Text > 1 Then
                                                ' Multi-unit line, e.g. a description "Gin" with 3
                                                ' items and 4 units gives "  Gin_3 & 4_70cl_GN07".
                                                msg = "  " & P_Desc.Text & "_" & new_items & " & " & new_units & "_" _
                                                    & P_SizeDesc.Text & "_" & P_Code.Text
                                            Else
                                                ' Single-unit quantity rebuilt from the split: 2
                                                ' items and 250 units give 2.25.
                                                Dim qty As Single = new_items + (new_units / 1000)
                                                If qty >= 0 Then
                                                    msg = "  " & P_Desc.Text & "_" & qty & "_" & P_SizeDesc.Text &
                                                        "_" & P_Code.Text
                                                Else
                                                    msg = "  " & P_Desc.Text & "_-" & Math.Abs(qty) & "_" & P_SizeDesc.Text &
                                                       "_" & P_Code.Text
                                                End If
                                                msg = "  " & P_Desc.Text & "_" & qty & "_" & P_SizeDesc.Text &
                                                   "_" & P_Code.Text
                                            End If
                                            write_AuditTrail_File(msg)
                                            Write_Count_File(Bar_ID)
                                        End If

                                        ' The backup is taken after all file writes for this
                                        ' product, so it includes them.
                                        copy_files_to_backup(outlet_id, "A"c, True)
                                        ' The zero-count warning is turned off only for the call
                                        ' to Main.Process_ProdCode, then turned back on.
                                        show_zerocount_warning = False
                                        Main.Process_ProdCode(P_Code.Text)
                                        show_zerocount_warning = True

                                        ' OK writes a fixed comment line naming the product to the
                                        ' audit trail; the other button skips it.
                                        If MsgBox("Click ""OK"" to add a comment to the audit trail, or ""X"" to continue", _
                                        MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Product added") = MsgBoxResult.Ok Then
                                            msg = "Comment   Add Product " & P_Code.Text & _
                                            " " & P_Desc.Text & "(" & P_SizeDesc.Text & ")"
                                            write_AuditTrail_File(msg)
                                        End If
                                        clear_screen()
                                        P_Code.Focus()
                                        ' Set after clear_screen; AddProduct_Closing uses it to
                                        ' allow closing once a product has been added.
                                        product_added = True

                                    Else
                                        MsgBox("Please enter a product code", _
                                        MsgBoxStyle.Information, "Add Product")
                                        P_Code.Focus()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                MsgBox("Invalid description")
                P_Desc.Focus()
            End If
        Else
            MsgBox("Invalid product code")
            P_Code.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Resets every field for the next product and recomputes the default code for the current
    ''' section and subsection.
    ''' </summary>
    Private Sub clear_screen()
        P_Code.Text = get_default_prodcode(GetSectionNumber, GetSubsectionNumber)
        P_Desc.Text = ""
        P_SizeDesc.Text = ""
        ' Setting "" fires P_SizeNumber_TextChanged, and Val("") is 0, so Units is shown; the two
        ' lines below hide it again, so this order matters.
        P_SizeNumber.Text = ""
        P_SellingPrice.Text = ""
        Items.Text = ""
        Units.Text = ""
        Units.Visible = False
        UnitsLabel.Visible = False
        ' An imported product's barcodes, weights and size code go with it, not with the next one.
        For i As Integer = 0 To 6
            barcodes(i) = 0
            factors(i) = 1
        Next i
        emptyweight = 0
        fullwieght = 0
        sizecode = 1
    End Sub

    ''' <summary>
    ''' Puts the record at index num_products + 1 and leaves that index in the shared prod_index for
    ''' write_Changes_File_BC. The Products array is not resized here. Open and transfer counts
    ''' start at zero, and the entered count becomes the closing count.
    ''' </summary>
    Private Sub add_Product_to_Data()
        num_products += 1
        prod_index = num_products
        Products(prod_index).Code = P_Code.Text
        Products(prod_index).Description = P_Desc.Text
        Products(prod_index).BinNumber = ""
        Products(prod_index).Vintage = 0
        Products(prod_index).Section = GetSectionNumber()
        Products(prod_index).Subsection = GetSubsectionNumber()
        Products(prod_index).SizeDesc = P_SizeDesc.Text
        ' CInt and CSng work on text that check_sizenumber and check_sellingprice have already
        ' accepted.
        Products(prod_index).SizeNumber = CInt(P_SizeNumber.Text)
        Products(prod_index).UOM = 1
        Products(prod_index).OpenItems = 0
        Products(prod_index).OpenUnits = 0
        Products(prod_index).TransItems = 0
        Products(prod_index).TransUnits = 0
        Products(prod_index).CloseItems = new_items
        Products(prod_index).CloseUnits = new_units
        Products(prod_index).SellingPrice = CSng(P_SellingPrice.Text)
        Products(prod_index).Live = True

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

        Products(prod_index).MinWeight = emptyweight
        Products(prod_index).MaxWeight = fullwieght
        Products(prod_index).SizeCode = sizecode
        Products(prod_index).OpticWeight = 0

    End Sub

    Private Function check_close() As Integer

    End Function

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub CloseButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CloseButton.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            Me.Close()
        End If

    End Sub

    Private Sub AddProduct_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus

    End Sub

    ''' <summary>
    ''' Enter moves to the subsection box, or to the code when it is hidden. Esc closes the form,
    ''' which goes through AddProduct_Closing.
    ''' </summary>
    Private Sub SectionComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SectionComboBox.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            If SubsectionComboBox.Visible Then
                SubsectionComboBox.Focus()
            Else
                P_Code.Focus()
            End If
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to the code; Esc returns to the section box.
    ''' </summary>
    Private Sub SubsectionComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SubsectionComboBox.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            P_Code.Focus()
        End If
        If e.KeyCode = Keys.Escape Then
            SectionComboBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Takes the number before the first space of the selected section entry. The box's text is
    ''' read: under Mono a key typed in the box (Enter too) leaves the entry shown but none selected.
    ''' </summary>
    Private Function GetSectionNumber() As Integer
        Return CInt(Split(SectionComboBox.Text, " ")(0))
    End Function

    ''' <summary>
    ''' When the subsection box is hidden, the number of the first Subsections entry is used, even
    ''' if that entry has no name.
    ''' </summary>
    Private Function GetSubsectionNumber() As Integer
        If SubsectionComboBox.Visible Then
            ' "2 Bottled" gives 2, as for sections; a leading part that is not a number makes CInt
            ' throw.
            Return CInt(Split(SubsectionComboBox.Text, " ")(0))
        Else
            Dim subsection() As String = Subsections(0)
            Return CInt(subsection(0))  'Just return first subsection
        End If
    End Function

    ''' <summary>
    ''' Val treats empty or non-numeric text as 0, so only exactly 1 hides the Units box.
    ''' </summary>
    Private Sub P_SizeNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_SizeNumber.TextChanged
        If Val(P_SizeNumber.Text) = 1 Then
            Units.Visible = False
            UnitsLabel.Visible = False
        Else
            Units.Visible = True
            UnitsLabel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The importing and import_cancelled flags are shared with ImportProduct_OutletList, which
    ''' also gets this form through addproduct_form. Afterwards the Units box is shown to match the
    ''' count per unit, and focus goes to Items.
    ''' </summary>
    Private Sub ImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        LabelCodeSearch.Visible = False
        importing = True
        import_cancelled = False
        Dim thisForm2 As New ImportProduct_OutletList
        thisForm2.addproduct_form = Me
        thisForm2.ShowDialog()
        If Val(P_SizeNumber.Text) = 1 Then
            Units.Visible = False
            UnitsLabel.Visible = False
            Items.Focus()
        Else
            Units.Visible = True
            UnitsLabel.Visible = True
            Items.Focus()
        End If

        ' The reminder appears only when a code is present and the import was not cancelled; the
        ' record is saved only when Add is pressed.
        If P_Code.Text <> "" And import_cancelled = False Then
            MsgBox("Check product details then click ""Add"" to finish import", _
            MsgBoxStyle.Information, "Add product")
        End If
        import_cancelled = False

        thisForm2.Dispose()
        thisForm2 = Nothing
        importing = False

    End Sub

    ''' <summary>
    ''' Closing is cancelled by default. It is allowed once a product has been added, or when the
    ''' answer is Yes. The answer defaults to Yes, so with empty description and size description
    ''' fields the form closes without a prompt.
    ''' </summary>
    Private Sub AddProduct_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim answer As MsgBoxResult = MsgBoxResult.Yes

        answer = MsgBoxResult.Yes

        e.Cancel = True

        If product_added Then
            P_Code.Text = ""
            e.Cancel = False
        End If

        If P_Desc.Text <> "" Or P_SizeDesc.Text <> "" Then
            answer = MsgBox("You haven't added that product" & vbCrLf & vbCrLf & _
            "Do you want to close anyway", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CalsaVex")
        End If

        If answer = MsgBoxResult.Yes Then
            e.Cancel = False
        End If

    End Sub

    ''' <summary>
    ''' Finds the longest prefix of the group's first code that every code in the group shares, then
    ''' tries the prefix plus zero-padded numbers. Lengths run from the group's longest code length
    ''' up to 5, and the first code FindProduct does not find is returned. It returns "" when there
    ''' are no products or no prefix is found, showing "No code found".
    ''' </summary>
    Function get_default_prodcode(ByVal sec_num As Integer, ByVal sub_sec_num As Integer) As String
        Dim first_code, test_string_beg, test_string_end, new_code As String
        Dim legal As Boolean
        Dim code_len As Integer
        Dim temp_string_end As String = ""
        Dim temp_string_formatter As String
        Dim temp_loop As Integer
        Dim last_num As Integer
        Dim over_max As Integer
        Dim test_string As String = ""
        new_code = ""
        code_len = 0
        Dim found_product As Integer = 0
        Dim code_ok As Boolean = True
        Dim isvalid As Boolean

        get_default_prodcode = ""

        If num_products = 0 Then
            get_default_prodcode = ""
            Exit Function
        End If


        LabelCodeSearch.Text = "finding code..."
        LabelCodeSearch.Visible = True

        Dim n As Integer

        ' A subsection above 1 with no products in this section falls back to subsection 1, so the
        ' search uses the whole section.
        If sub_sec_num > 1 Then
            'Check subsection exists for this section
            'If not, reduce to default subsection
            Dim foundsection As Boolean = False
            For n = 1 To num_products
                If Products(n).Section = sec_num And Products(n).Subsection = sub_sec_num Then
                    foundsection = True
                    Exit For
                End If
            Next
            If foundsection = False Then
                sub_sec_num = 1
            End If
        End If

        'Get code_len for current section and subsection

        code_len = get_code_length(sec_num, sub_sec_num)

        first_code = get_first_code(sec_num, sub_sec_num)
        ' Trial prefixes shrink from code_len - 1 characters. Example: codes GN01, GN02 and GN15
        ' with first code GN01: "GN0" fails on GN15, and "GN" matches all of them.
        For n = code_len - 1 To 0 Step -1
            test_string_beg = Strings.Left(first_code, n)
            legal = True
            'legal is true until first match is found
            System.Windows.Forms.Application.DoEvents()
            For i = 0 To num_products
                If Products(i).Section = sec_num Then
                    ' Subsection 1 or below means every product in the section is compared,
                    ' whatever its subsection.
                    If sub_sec_num > 1 Then
                        If Products(i).Subsection = sub_sec_num Then
                            'Get first n chars in code
                            'If no match in section, get out and try n - 1
                            If Strings.Left(Products(i).Code, n) <> test_string_beg Then
                                legal = False
                                Exit For
                            End If
                        End If
                    Else
                        'Get first n chars in code
                        'If no match in section, get out and try n - 1
                        If Strings.Left(Products(i).Code, n) <> test_string_beg Then
                            legal = False
                            Exit For
                        End If
                    End If
                End If
            Next
            ' The first prefix length that every code shares ends the search, so the longest
            ' shared prefix wins.
            If legal = True Then Exit For
            'legal is true if first match is found with value n, so exit
        Next

        If legal = False Then
            'ie no match found even with n = 0

            If sub_sec_num > 1 Then
                'Check main subsection for this section
                'If it exists, return default code, else exit function

                Dim subsection_one As String = get_default_prodcode(sec_num, 1)
                If subsection_one = "" Then
                    LabelCodeSearch.Text = "No code found"
                    LabelCodeSearch.Visible = True
                    get_default_prodcode = ""
                    Exit Function
                End If
            Else
                LabelCodeSearch.Text = "No code found"
                LabelCodeSearch.Visible = True
                get_default_prodcode = ""
                Exit Function
            End If

        End If

        ' A shared prefix of length 0 gives no pattern, so it goes to the "No code found" handling
        ' below.
        If n > 0 Then
            ' n = 0 means first n chars do not match, so no default code
            'n > 0 means there is a match for the first n chars

            last_num = Len(test_string_beg)
            'this is the length of the common string
            'Possible default code is this + more digits
            For temp_loop = code_len To 5
                System.Windows.Forms.Application.DoEvents()
                'find no of nums needed to complete code to a len of temp_loops
                'test each string built on common string + each number that fits into
                'the remaining chars of the code
                'ie so length of code is temp_loop
                'temp_loop starts off long as possible so if first num works
                'no need for anything longer

                'find how many spaces for extra digits
                found_product = temp_loop - last_num
                ' Example: prefix "GN" and length 4 give 2 free digits, so numbers 0 to 99 are
                ' tried as "GN00" to "GN99".
                legal = True
                'temp_string_end is highest number that fits into though remaining
                'digit spaces
                temp_string_end = StrDup(found_product, "9")
                'this is a string
                'eg if found_product = 3 then this is "999"

                'save this as a num to test
                'pointless testing anything higher so exit for when
                'this value reached by assigning n the max value
                over_max = Val(temp_string_end)
                'temp_string_formatter will be eg "000" if found_product = 3
                'this will be used as the format$ for formatting prefix + extra digits
                temp_string_formatter = StrDup(found_product, "0")

                ' Setting n to over_max ends the loop after the first free code, which is the
                ' lowest free number.
                For n = 0 To over_max
                    'go through each numeric value
                    test_string = test_string_beg
                    ' test_string_beg is common bit of string
                    test_string = test_string & _
                    Format$(n, temp_string_formatter)
                    If FindProduct(test_string) = 0 Then
                        get_default_prodcode = test_string
                        'new values of test_string build from common_bit + extra digit
                        'first time exit when a succes
                        n = over_max
                    End If
                Next
                ' A shorter length that yields a code stops the search before longer codes are
                ' tried.
                If get_default_prodcode <> "" Then Exit For
                'the result is now the lowest possible new code in
                'the product x digit range
            Next

        Else
            legal = False
        End If

        If legal = False Then
            'ie no match found even with n = 0
            'if no match in section, the get out and try default prodcode in subsection 1
            If sub_sec_num > 1 Then
                'Check main subsection for this section
                'If it exists, return default code, else exit function

                Dim subsection_one As String = get_default_prodcode(sec_num, 1)
                If subsection_one = "" Then
                    LabelCodeSearch.Text = "No code found"
                    LabelCodeSearch.Visible = True
                    get_default_prodcode = ""
                    Exit Function
                End If
            Else
                LabelCodeSearch.Text = "No code found"
                LabelCodeSearch.Visible = True
                get_default_prodcode = ""
                Exit Function
            End If

        End If

        LabelCodeSearch.Visible = False

ErrorHandler:
        Exit Function

        MsgBox(Err.Description)
        Resume ErrorHandler
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the length of the longest code in the group, with the same section and subsection
    ''' filter as the prefix search. It stops early at 5, the longest length check_code allows, and
    ''' returns 0 when the group has no products.
    ''' </summary>
    Function get_code_length(ByVal sec_num As Integer, ByVal sub_sec_num As Integer) As String

        Dim temp_code_len As Integer
        Dim i As Integer

        temp_code_len = 0

        For i = 0 To num_products
            If Products(i).Section = sec_num Then
                If sub_sec_num > 1 Then
                    If Products(i).Subsection = sub_sec_num Then
                        If (Len(Products(i).Code) > temp_code_len) Then temp_code_len = Len(Products(i).Code)
                        If temp_code_len = 5 Then Exit For
                    End If
                Else
                    If (Len(Products(i).Code) > temp_code_len) Then temp_code_len = Len(Products(i).Code)
                    If temp_code_len = 5 Then Exit For
                End If
            End If
        Next
        Return temp_code_len
    End Function

    ''' <summary>
    ''' Returns the code of the lowest-indexed product in the group, or "" when none matches; its
    ''' leading characters are the candidate prefixes.
    ''' </summary>
    Function get_first_code(ByVal sec_num As Integer, ByVal sub_sec_num As Integer) As String

        Dim first_code = ""
        Dim i As Integer

        For i = 0 To num_products
            If Products(i).Section = sec_num Then
                If sub_sec_num > 1 Then
                    If Products(i).Subsection = sub_sec_num Then
                        first_code = Products(i).Code
                        Exit For
                    End If
                Else
                    first_code = Products(i).Code
                    Exit For
                End If
            End If
        Next
        Return first_code
    End Function

    ''' <summary>
    ''' Recomputes the suggested code when the user picks a section; loading blocks this while
    ''' populate_comboboxes sets the first selection.
    ''' </summary>
    Private Sub SectionComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SectionComboBox.SelectedValueChanged
        If loading = False Then
            P_Code.Text = get_default_prodcode(GetSectionNumber, GetSubsectionNumber)
        End If
    End Sub

    Private Sub SubsectionComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubsectionComboBox.SelectedValueChanged
        If loading = False Then
            P_Code.Text = get_default_prodcode(GetSectionNumber, GetSubsectionNumber)
        End If
    End Sub

    ''' <summary>
    ''' Puts the caret after the suggested code without selecting it, so typing adds to the code
    ''' rather than replacing it.
    ''' </summary>
    Private Sub P_Code_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Code.GotFocus
        P_Code.SelectionStart = P_Code.TextLength
    End Sub
End Class
