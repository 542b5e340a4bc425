' Edits the six barcodes and their factors of the product at Products(prod_index) on a form fed by
' the Datalogic scanner. Load copies that record into the text fields and swaps Main's scanner
' read handler for this form's, and Closing swaps it back; the exits shown (Escape, Close button,
' unchanged save, finished save) all go through Me.Close, so the swap is always undone. Scanned
' reads land in whichever barcode field has focus, while typed entries are tidied as focus moves.
' change_the_barcodes validates all twelve fields, closes quietly when nothing differs, and after
' confirmation writes the record back and calls the change, products and backup file routines in
' that order.
Imports datalogic.datacapture
Imports datalogic.device2005
Imports datalogic.datacapture.helper

Partial Public Class ChangeBarcode

    ''' <summary>
    ''' Load and Closing are wired here with AddHandler; the control and key handlers below use
    ''' Handles clauses, and the scanner handler is attached only in Load.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf ChangeBarcode_Load
        AddHandler Closing, AddressOf ChangeBarcode_Closing
    End Sub

    ''' <summary>
    ''' Shows the current product (Products(prod_index)) with its six barcodes and factors, and takes
    ''' the scanner's reads while the form is open; Closing hands them back to Main.
    ''' </summary>
    Private Sub ChangeBarcode_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Barcodes are shown with CStr, so a slot stored as 0 appears as "0", the same text Clear
        ' and LostFocus put in an empty slot; the product description goes to the editable box
        ' while DescLabel is blanked.
        With Products(prod_index)
            CodeLabel.Text = .Code
            SizeDescLabel.Text = .SizeDesc
            DescLabel.Text = ""
            TextBoxDescription.Text = .Description
            Barcode1.Text = CStr(.Barcode1)
            Barcode2.Text = CStr(.Barcode2)
            Barcode3.Text = CStr(.Barcode3)
            Barcode4.Text = CStr(.Barcode4)
            Barcode5.Text = CStr(.Barcode5)
            Barcode6.Text = CStr(.Barcode6)
            ' Factors are shown with two decimals, e.g. a stored 1 appears as "1.00" and 2.5 as
            ' "2.50", the same form the factor LostFocus handlers and the save check produce.
            Factor1.Text = Format(.BCFactor1, "0.00")
            Factor2.Text = Format(.BCFactor2, "0.00")
            Factor3.Text = Format(.BCFactor3, "0.00")
            Factor4.Text = Format(.BCFactor4, "0.00")
            Factor5.Text = Format(.BCFactor5, "0.00")
            Factor6.Text = Format(.BCFactor6, "0.00")
        End With
        ' The scanner's reads come here instead of to Main's counting while the form is open.
        RemoveHandler Main.LaserMain.GoodReadEvent, AddressOf Main.LaserMain_GoodReadEvent
        AddHandler Main.LaserMain.GoodReadEvent, AddressOf LaserChangeBarcode_GoodReadEvent
    End Sub

    ''' <summary>
    ''' Reverses the swap made in Load, so after this form closes, reads go back to Main's handler
    ''' and this form's handler no longer receives them.
    ''' </summary>
    Private Sub ChangeBarcode_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        RemoveHandler Main.LaserMain.GoodReadEvent, AddressOf LaserChangeBarcode_GoodReadEvent
        AddHandler Main.LaserMain.GoodReadEvent, AddressOf Main.LaserMain_GoodReadEvent
    End Sub

    ''' <summary>
    ''' Escape leaves without saving; Products is only changed inside change_the_barcodes after the
    ''' OK prompt, so edits in the fields are simply dropped.
    ''' </summary>
    Private Sub ChangeBarcode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        'key pressed
        If e.KeyCode = Keys.Escape Then
            'close
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' A cleared slot gets "0" and "1.00": a zero barcode is skipped by the duplicate checks and
    ''' 1.00 lies inside the allowed factor range, so a cleared slot passes validation.
    ''' </summary>
    Private Sub Clear1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clear1.Click
        'clear barcode 1
        Barcode1.Text = "0"
        Factor1.Text = "1.00"
    End Sub

    Private Sub Clear2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clear2.Click
        'clear barcode 2
        Barcode2.Text = "0"
        Factor2.Text = "1.00"
    End Sub

    Private Sub Clear3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clear3.Click
        'clear barcode 3
        Barcode3.Text = "0"
        Factor3.Text = "1.00"
    End Sub

    Private Sub Clear4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clear4.Click
        'clear barcode 4
        Barcode4.Text = "0"
        Factor4.Text = "1.00"
    End Sub

    Private Sub Clear5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clear5.Click
        'clear barcode 5
        Barcode5.Text = "0"
        Factor5.Text = "1.00"
    End Sub

    Private Sub Clear6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clear6.Click
        'clear barcode 6
        Barcode6.Text = "0"
        Factor6.Text = "1.00"
    End Sub

    ''' <summary>
    ''' Enter walks the form in pairs: Barcode n to Factor n, then Factor n to Barcode n+1, ending
    ''' with Factor6 moving to ChangeButton.
    ''' </summary>
    Private Sub Barcode1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Barcode1.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to factor field
            Factor1.Focus()
        End If
    End Sub

    Private Sub Barcode2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Barcode2.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to factor field
            Factor2.Focus()
        End If
    End Sub

    Private Sub Barcode3_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Barcode3.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to factor field
            Factor3.Focus()
        End If
    End Sub

    Private Sub Barcode4_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Barcode4.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to factor field
            Factor4.Focus()
        End If
    End Sub

    Private Sub Barcode5_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Barcode5.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to factor field
            Factor5.Focus()
        End If
    End Sub

    Private Sub Barcode6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Barcode6.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to factor field
            Factor6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting all on focus means typed digits replace the old value rather than append to it.
    ''' </summary>
    Private Sub Barcode1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode1.GotFocus
        'select all text
        Barcode1.SelectAll()
    End Sub

    Private Sub Barcode2_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode2.GotFocus
        'select all text
        Barcode2.SelectAll()
    End Sub

    Private Sub Barcode3_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode3.GotFocus
        'select all text
        Barcode3.SelectAll()
    End Sub

    Private Sub Barcode4_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode4.GotFocus
        'select all text
        Barcode4.SelectAll()
    End Sub

    Private Sub Barcode5_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode5.GotFocus
        'select all text
        Barcode5.SelectAll()
    End Sub

    Private Sub Barcode6_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode6.GotFocus
        'select all text
        Barcode6.SelectAll()
    End Sub

    ''' <summary>
    ''' An emptied field becomes "0", the same state as Clear; Val("") would also give 0, so the
    ''' stored result is 0 either way.
    ''' </summary>
    Private Sub Barcode1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode1.LostFocus
        'lost focus
        If Barcode1.Text = "" Then
            'set to zero
            Barcode1.Text = "0"
        End If
    End Sub

    Private Sub Barcode2_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode2.LostFocus
        'lost focus
        If Barcode2.Text = "" Then
            'set to zero
            Barcode2.Text = "0"
        End If
    End Sub

    Private Sub Barcode3_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode3.LostFocus
        'lost focus
        If Barcode3.Text = "" Then
            'set to zero
            Barcode3.Text = "0"
        End If
    End Sub

    Private Sub Barcode4_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode4.LostFocus
        'lost focus
        If Barcode4.Text = "" Then
            'set to zero
            Barcode4.Text = "0"
        End If
    End Sub

    Private Sub Barcode5_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode5.LostFocus
        'lost focus
        If Barcode5.Text = "" Then
            'set to zero
            Barcode5.Text = "0"
        End If
    End Sub

    Private Sub Barcode6_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Barcode6.LostFocus
        'lost focus
        If Barcode6.Text = "" Then
            'set to zero
            Barcode6.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Clicking and pressing Enter on the button both run the same validation and save routine.
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeButton.Click
        'button clicked
        change_the_barcodes()
    End Sub

    Private Sub ChangeButton_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ChangeButton.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'record
            change_the_barcodes()
        End If
    End Sub
    ''' <summary>
    ''' Runs its checks in stages (numeric, duplicates, factor range); each stage stops at the first
    ''' failing field with a message and, mostly, moves focus there, leaving the form open so
    ''' nothing is stored until every stage passes.
    ''' </summary>
    Private Sub change_the_barcodes()
        '*******************************************************************************
        'checks okay, so update database
        '*******************************************************************************
        Dim added_deleted As Boolean
        Dim index As Integer
        Dim duplicate As String
        Dim ctrl As Control
        'message for duplicate barcode
        duplicate = "Duplicate barcodes not allowed"
        'trim fields
        Barcode1.Text = Trim(Barcode1.Text)
        Barcode2.Text = Trim(Barcode2.Text)
        Barcode3.Text = Trim(Barcode3.Text)
        Barcode4.Text = Trim(Barcode4.Text)
        Barcode5.Text = Trim(Barcode5.Text)
        Barcode6.Text = Trim(Barcode6.Text)
        Factor1.Text = Trim(Factor1.Text)
        Factor2.Text = Trim(Factor2.Text)
        Factor3.Text = Trim(Factor3.Text)
        Factor4.Text = Trim(Factor4.Text)
        Factor5.Text = Trim(Factor5.Text)
        Factor6.Text = Trim(Factor6.Text)
        '*******************************************************************************
        'check other fields
        'check barcodes are all numeric
        If Barcode1.Text <> "" And IsNumeric(Barcode1.Text) = False Then
            MsgBox("Barcodes must be numeric")
            Barcode1.Focus()
        ElseIf Barcode2.Text <> "" And IsNumeric(Barcode2.Text) = False Then
            MsgBox("Barcodes must be numeric")
            Barcode2.Focus()
        ElseIf Barcode3.Text <> "" And IsNumeric(Barcode3.Text) = False Then
            MsgBox("Barcodes must be numeric")
            Barcode3.Focus()
        ElseIf Barcode4.Text <> "" And IsNumeric(Barcode4.Text) = False Then
            MsgBox("Barcodes must be numeric")
            Barcode4.Focus()
        ElseIf Barcode5.Text <> "" And IsNumeric(Barcode5.Text) = False Then
            MsgBox("Barcodes must be numeric")
            Barcode5.Focus()
        ElseIf Barcode6.Text <> "" And IsNumeric(Barcode6.Text) = False Then
            MsgBox("Barcodes must be numeric")
            Barcode6.Focus()
        Else
            'check for duplicates
            If Val(Barcode1.Text) <> 0 Then
                If Val(Barcode1.Text) = Val(Barcode2.Text) Then
                    Barcode2.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode1.Text) = Val(Barcode3.Text) Then
                    Barcode3.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode1.Text) = Val(Barcode4.Text) Then
                    Barcode4.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode1.Text) = Val(Barcode5.Text) Then
                    Barcode5.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode1.Text) = Val(Barcode6.Text) Then
                    Barcode6.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                End If
            End If
            ' Slot 2 is only compared with slots 3 to 6, since its pairing with slot 1 was tested
            ' in the block above.
            If Val(Barcode2.Text) <> 0 Then
                If Val(Barcode2.Text) = Val(Barcode3.Text) Then
                    Barcode3.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode2.Text) = Val(Barcode4.Text) Then
                    Barcode4.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode2.Text) = Val(Barcode5.Text) Then
                    Barcode5.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode2.Text) = Val(Barcode6.Text) Then
                    Barcode6.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                End If
            End If
            If Val(Barcode3.Text) <> 0 Then
                If Val(Barcode3.Text) = Val(Barcode4.Text) Then
                    Barcode4.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode3.Text) = Val(Barcode5.Text) Then
                    Barcode5.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode3.Text) = Val(Barcode6.Text) Then
                    Barcode6.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                End If
            End If
            If Val(Barcode4.Text) <> 0 Then
                If Val(Barcode4.Text) = Val(Barcode5.Text) Then
                    Barcode5.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                ElseIf Val(Barcode4.Text) = Val(Barcode6.Text) Then
                    Barcode6.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                End If
            End If
            If Val(Barcode5.Text) <> 0 Then
                If Val(Barcode5.Text) = Val(Barcode6.Text) Then
                    Barcode6.Focus()
                    MsgBox(duplicate)
                    Exit Sub
                End If
            End If
            'check that barcode factors are ok; numeric, positive and 100 or less
            For Each ctrl In Me.Controls
                If ctrl.Name.StartsWith("Factor") Then
                    ' The slot number is taken from the name, e.g. "Factor4" becomes "4" and Val
                    ' gives 4; it is used only in the over-100 message.
                    index = Val(ctrl.Name.Replace("Factor", ""))
                    ' The factor must be numeric, above 0 and at most 100: "0" and "-2" are
                    ' rejected as not positive, "100" passes, and "150" in Factor4 gives "Barcode
                    ' factor 4 must be 100 or less."
                    If Not (IsNumeric(ctrl.Text)) Then
                        MsgBox("Barcode factors must be a positive number.")
                        ctrl.Focus()
                        Exit Sub
                    ElseIf Val(ctrl.Text) <= 0 Then
                        MsgBox("Barcode factors must be a positive number.")
                        ctrl.Focus()
                        Exit Sub
                    ElseIf Val(ctrl.Text) > 100 Then
                        MsgBox("Barcode factor " & index.ToString & " must be 100 or less.")
                        Exit Sub
                    Else
                        ' A passing factor is rewritten with two decimals, e.g. "2.5" becomes
                        ' "2.50" and "1.234" becomes "1.23", so the comparison and the saved
                        ' factor use the rounded value.
                        ctrl.Text = Format(Val(ctrl.Text), "0.00")
                    End If
                End If
            Next

            '*********************************************************************************

            If added_deleted = False Then
                ' The factors were just reformatted, so Val of the field, as the Single it is stored
                ' as, matches what will be stored. If all twelve values equal the stored ones, the
                ' form closes with no prompt and no file writes.
                If Products(prod_index).Barcode1 = Val(Barcode1.Text) And _
                 Products(prod_index).Barcode2 = Val(Barcode2.Text) And _
                 Products(prod_index).Barcode3 = Val(Barcode3.Text) And _
                 Products(prod_index).Barcode4 = Val(Barcode4.Text) And _
                 Products(prod_index).Barcode5 = Val(Barcode5.Text) And _
                 Products(prod_index).Barcode6 = Val(Barcode6.Text) And _
                 Products(prod_index).BCFactor1 = CSng(Val(Factor1.Text)) And _
                 Products(prod_index).BCFactor2 = CSng(Val(Factor2.Text)) And _
                 Products(prod_index).BCFactor3 = CSng(Val(Factor3.Text)) And _
                 Products(prod_index).BCFactor4 = CSng(Val(Factor4.Text)) And _
                 Products(prod_index).BCFactor5 = CSng(Val(Factor5.Text)) And _
                 Products(prod_index).BCFactor6 = CSng(Val(Factor6.Text)) Then
                    'no need to change
                    Me.Close()
                    Exit Sub
                End If
            End If
            ' Choosing Cancel stores nothing and leaves the form open with the trimmed and
            ' reformatted values, so the user can edit again or leave with Escape.
            If MsgBox("Change the barcodes?" & vbNewLine & vbNewLine & _
                "Are you sure?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Change Barcodes") = vbOK Then
                'make the changes
                Products(prod_index).Barcode1 = Val(Barcode1.Text)
                Products(prod_index).Barcode2 = Val(Barcode2.Text)
                Products(prod_index).Barcode3 = Val(Barcode3.Text)
                Products(prod_index).Barcode4 = Val(Barcode4.Text)
                Products(prod_index).Barcode5 = Val(Barcode5.Text)
                Products(prod_index).Barcode6 = Val(Barcode6.Text)
                ' Factors come from the two-decimal text set in the loop above, so a typed 1.234
                ' is saved as 1.23.
                Products(prod_index).BCFactor1 = Val(Factor1.Text)
                Products(prod_index).BCFactor2 = Val(Factor2.Text)
                Products(prod_index).BCFactor3 = Val(Factor3.Text)
                Products(prod_index).BCFactor4 = Val(Factor4.Text)
                Products(prod_index).BCFactor5 = Val(Factor5.Text)
                ' The in-memory record is complete before the file routines below run; they are
                ' handed only prod_index, the product code and outlet_id, not the new values.
                Products(prod_index).BCFactor6 = Val(Factor6.Text)
                '*********************************************************************************
                write_Changes_File_BC(prod_index)

                '*********************************************************************************
                Write_Products_File(1, Products(prod_index).Code)
                '*********************************************************************************
                copy_files_to_backup(outlet_id, "A"c, True)
                '*********************************************************************************
                MsgBox("Barcodes Changed", vbInformation, "CalsaVex")
                ' The fields are blanked and ChangeButton disabled before closing, and Me.Close
                ' then raises Closing, which hands the scanner back to Main.
                CodeLabel.Text = ""
                DescLabel.Text = ""
                Barcode1.Text = ""
                Barcode2.Text = ""
                Barcode3.Text = ""
                Barcode4.Text = ""
                Barcode5.Text = ""
                Barcode6.Text = ""
                CloseButton.Focus()
                ChangeButton.Enabled = False
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves without saving, through the same Closing handler as every other exit.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        'close
        Me.Close()
    End Sub

    ''' <summary>
    ''' Attached in Load in place of Main's handler, so while the form is open each good read comes
    ''' here and is either refused with a message or copied into a barcode field.
    ''' </summary>
    Private Sub LaserChangeBarcode_GoodReadEvent(ByVal sender As datalogic.datacapture.ScannerEngine)
        'barcode found
        Dim i As Integer
        ' FindBarcode is given the scanned text, and a nonzero result is treated as the barcode
        ' already belonging to a product. The later test against this form's fields compares exact
        ' text, so a scan of "123" does not match a field holding "0123" here; that case is only
        ' caught by the Val based duplicate check in change_the_barcodes.
        i = FindBarcode(Main.LaserMain.BarcodeDataAsText)
        'check if barcode already exists
        If i <> 0 Then
            'exists
            MsgBox("This barcode is already assigned to a product", vbOKOnly, "Assign barcode")
        Else
            'see if it is already being assigned to the product
            If Main.LaserMain.BarcodeDataAsText = Barcode1.Text Or _
             Main.LaserMain.BarcodeDataAsText = Barcode1.Text Or _
             Main.LaserMain.BarcodeDataAsText = Barcode2.Text Or _
             Main.LaserMain.BarcodeDataAsText = Barcode3.Text Or _
             Main.LaserMain.BarcodeDataAsText = Barcode4.Text Or _
             Main.LaserMain.BarcodeDataAsText = Barcode5.Text Or _
             Main.LaserMain.BarcodeDataAsText = Barcode6.Text Then
                'already being assigned
                MsgBox("This barcode is already being assigned to this product", vbOKOnly, "Assign barcode")
            Else
                'barcode not yet used; assign to the focused barcode field
                If Barcode1.Focused = True Then
                    ' Only a focused barcode field takes the read; if a factor field or a button
                    ' has focus, the scan is dropped without a message.
                    Barcode1.Text = Main.LaserMain.BarcodeDataAsText
                ElseIf Barcode2.Focused = True Then
                    Barcode2.Text = Main.LaserMain.BarcodeDataAsText
                ElseIf Barcode3.Focused = True Then
                    Barcode3.Text = Main.LaserMain.BarcodeDataAsText
                ElseIf Barcode4.Focused = True Then
                    Barcode4.Text = Main.LaserMain.BarcodeDataAsText
                ElseIf Barcode5.Focused = True Then
                    Barcode5.Text = Main.LaserMain.BarcodeDataAsText
                ElseIf Barcode6.Focused = True Then
                    Barcode6.Text = Main.LaserMain.BarcodeDataAsText
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' As with the barcode fields, selecting all lets a new factor replace the old one in one
    ''' entry.
    ''' </summary>
    Private Sub Factor1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor1.GotFocus
        'select all text
        Factor1.SelectAll()
    End Sub

    ''' <summary>
    ''' Continues the Enter chain from Factor1 to the next barcode slot.
    ''' </summary>
    Private Sub Factor1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Factor1.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to barcode 2
            Barcode2.Focus()
        End If
    End Sub

    Private Sub Factor2_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor2.GotFocus
        'select all text
        Factor2.SelectAll()
    End Sub

    Private Sub Factor2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Factor2.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to barcode 3
            Barcode3.Focus()
        End If
    End Sub

    Private Sub Factor3_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor3.GotFocus
        'select all text
        Factor3.SelectAll()
    End Sub

    Private Sub Factor3_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Factor3.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to barcode 4
            Barcode4.Focus()
        End If
    End Sub

    Private Sub Factor4_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor4.GotFocus
        'select all text
        Factor4.SelectAll()
    End Sub

    Private Sub Factor4_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Factor4.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to barcode 5
            Barcode5.Focus()
        End If
    End Sub

    Private Sub Factor5_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor5.GotFocus
        'select all text
        Factor5.SelectAll()
    End Sub

    Private Sub Factor5_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Factor5.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to barcode 6
            Barcode6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only numeric text is reformatted, e.g. "3" becomes "3.00"; anything else is left as typed so
    ''' change_the_barcodes can reject it with its message and focus.
    ''' </summary>
    Private Sub Factor1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor1.LostFocus
        'check factor
        If IsNumeric(Factor1.Text) Then
            Factor1.Text = Format(Val(Factor1.Text), "0.00")
        End If
    End Sub

    Private Sub Factor2_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor2.LostFocus
        'check factor
        If IsNumeric(Factor2.Text) Then
            Factor2.Text = Format(Val(Factor2.Text), "0.00")
        End If
    End Sub

    Private Sub Factor3_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor3.LostFocus
        'check factor
        If IsNumeric(Factor3.Text) Then
            Factor3.Text = Format(Val(Factor3.Text), "0.00")
        End If
    End Sub

    Private Sub Factor4_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor4.LostFocus
        'check factor
        If IsNumeric(Factor4.Text) Then
            Factor4.Text = Format(Val(Factor4.Text), "0.00")
        End If
    End Sub

    Private Sub Factor5_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor5.LostFocus
        'check factor
        If IsNumeric(Factor5.Text) Then
            Factor5.Text = Format(Val(Factor5.Text), "0.00")
        End If
    End Sub

    ''' <summary>
    ''' Same select-all behaviour as the other factor fields.
    ''' </summary>
    Private Sub Factor6_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor6.GotFocus
        'select all text
        Factor6.SelectAll()
    End Sub

    ''' <summary>
    ''' Last field in the Enter chain, so Enter here lands on the button whose Enter key runs the
    ''' save.
    ''' </summary>
    Private Sub Factor6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Factor6.KeyDown
        'key pressed
        If e.KeyCode = Keys.Enter Then
            'move to update button
            ChangeButton.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same formatting as the other factor fields, e.g. "0.5" becomes "0.50".
    ''' </summary>
    Private Sub Factor6_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Factor6.LostFocus
        'check factor
        If IsNumeric(Factor6.Text) Then
            Factor6.Text = Format(Val(Factor6.Text), "0.00")
        End If
    End Sub
End Class
