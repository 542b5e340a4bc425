''' <summary>
''' Lets the user edit up to six barcodes, and a factor for each, for the product at prod_index in
''' the shared Products array. Values are typed in, or come from a laser scan into the focused
''' barcode box. Enter moves focus from barcode to factor to the next barcode, ending on
''' ChangeButton, and Enter or a click there runs change_the_barcodes. That routine trims and
''' validates every box and normalizes barcodes to whole numbers and factors to two decimals. Only
''' when something differs from the stored record does it ask for confirmation, then write the
''' values into Products, call the change-file, product-file and backup routines, and close.
''' </summary>
Public Class ChangeBarcode

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        AddHandler Closing, AddressOf ChangeBarcode_Closing
        AddHandler Load, AddressOf ChangeBarcode_Load
    End Sub

    ''' <summary>
    ''' Escape reaching the form closes it without saving, so any edits still in the boxes are never
    ''' written to Products.
    ''' </summary>
    Private Sub ChangeBarcode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        change_the_barcodes()
    End Sub
    ''' <summary>
    ''' Enter on the button runs the same routine as a click, because Factor6's Enter handler leaves
    ''' focus here at the end of the entry chain.
    ''' </summary>
    Private Sub ChangeButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChangeButton.KeyDown
        If e.KeyCode = Keys.Enter Then
            change_the_barcodes()
        End If
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order and each stops at the first failure. Trimming and normalizing
    ''' done before that point stay in the boxes, so the user sees the cleaned values. Nothing
    ''' reaches Products until every check passes and the user confirms.
    ''' </summary>
    Private Sub change_the_barcodes()
        Dim changed As Boolean
        Dim msg_dup_bc As String = "Duplicate barcodes not allowed"

        ' Spaces are removed first, so the empty test and IsNumeric below judge only the digits,
        ' and a padded value compares equal to an unpadded one.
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


        ' An empty box passes because it stands for no barcode, while "12a" stops here with focus
        ' on that box. IsNumeric also accepts decimals such as "12.7", which the whole-number step
        ' below turns into "13".
        If Barcode1.Text <> "" And Not IsNumeric(Barcode1.Text) Then
            MsgBox("Barcodes must be numeric")
            Barcode1.Focus()
            Exit Sub
        End If
        If Barcode2.Text <> "" And Not IsNumeric(Barcode2.Text) Then
            MsgBox("Barcodes must be numeric")
            Barcode2.Focus()
            Exit Sub
        End If
        If Barcode3.Text <> "" And Not IsNumeric(Barcode3.Text) Then
            MsgBox("Barcodes must be numeric")
            Barcode3.Focus()
            Exit Sub
        End If
        If Barcode4.Text <> "" And Not IsNumeric(Barcode4.Text) Then
            MsgBox("Barcodes must be numeric")
            Barcode4.Focus()
            Exit Sub
        End If
        If Barcode5.Text <> "" And Not IsNumeric(Barcode5.Text) Then
            MsgBox("Barcodes must be numeric")
            Barcode5.Focus()
            Exit Sub
        End If
        If Barcode6.Text <> "" And Not IsNumeric(Barcode6.Text) Then
            MsgBox("Barcodes must be numeric")
            Barcode6.Focus()
            Exit Sub
        End If

        ' Each box is rewritten as the whole number it is saved as, so equal values have equal text.
        Barcode1.Text = CLng(Val(Barcode1.Text)).ToString
        ' Val of an empty box is 0, so blanks become "0" here. A value such as "007" becomes "7",
        ' and "12.5" becomes "12" because CLng rounds halves to even. A number too large for Long
        ' makes CLng raise an OverflowException.
        Barcode2.Text = CLng(Val(Barcode2.Text)).ToString
        Barcode3.Text = CLng(Val(Barcode3.Text)).ToString
        Barcode4.Text = CLng(Val(Barcode4.Text)).ToString
        Barcode5.Text = CLng(Val(Barcode5.Text)).ToString
        Barcode6.Text = CLng(Val(Barcode6.Text)).ToString

        ' Each box is compared only with the boxes after it, so all fifteen pairs are covered
        ' once. A box holding "0" is an empty slot and may repeat freely: three zeros pass, while
        ' "123" in two boxes stops with focus on the later one.
        If Barcode1.Text <> "0" Then
            If Barcode1.Text = Barcode2.Text Then
                Barcode2.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode1.Text = Barcode3.Text Then
                Barcode3.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode1.Text = Barcode4.Text Then
                Barcode4.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode1.Text = Barcode5.Text Then
                Barcode5.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode1.Text = Barcode6.Text Then
                Barcode6.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
        End If

        If Barcode2.Text <> "0" Then
            If Barcode2.Text = Barcode3.Text Then
                Barcode3.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode2.Text = Barcode4.Text Then
                Barcode4.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode2.Text = Barcode5.Text Then
                Barcode5.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode2.Text = Barcode6.Text Then
                Barcode6.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
        End If

        If Barcode3.Text <> "0" Then
            If Barcode3.Text = Barcode4.Text Then
                Barcode4.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode3.Text = Barcode5.Text Then
                Barcode5.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode3.Text = Barcode6.Text Then
                Barcode6.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
        End If

        If Barcode4.Text <> "0" Then
            If Barcode4.Text = Barcode5.Text Then
                Barcode5.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
            If Barcode4.Text = Barcode6.Text Then
                Barcode6.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
        End If
        If Barcode5.Text <> "0" Then
            If Barcode5.Text = Barcode6.Text Then
                Barcode6.Focus()
                MsgBox(msg_dup_bc)
                Exit Sub
            End If
        End If


        ' Factor boxes are found by name prefix among the form's direct controls, so they are
        ' checked in Controls order rather than 1 to 6. A factor must parse, be above zero and be
        ' at most 100: "0" and "-2" fail the positivity test, and "150" fails the cap.
        For Each ctrl As Control In Me.Controls

            If ctrl.Name.StartsWith("Factor") Then
                ' The digits after "Factor" are read with Val only to number the over-100 message,
                ' e.g. Factor3 holding 120 gives "Barcode factor 3 must be 100 or less."
                Dim fact As Integer = CInt(Val(ctrl.Name.Replace("Factor", "")))
                If Not IsNumeric(ctrl.Text) Then
                    MsgBox("Barcode factors must be a positive number.")
                    ctrl.Focus()
                    Exit Sub
                End If

                If Val(ctrl.Text) <= 0 Then
                    MsgBox("Barcode factors must be a positive number.")
                    ctrl.Focus()
                    Exit Sub
                End If

                If Val(ctrl.Text) > 100 Then
                    MsgBox("Barcode factor " & fact.ToString & " must be 100 or less.")
                    Exit Sub
                End If
                ' Rewriting as "0.00" turns "2.5" into "2.50". The saved Single is read back from
                ' this text, so only the two-decimal form shown is stored, not any extra typed
                ' digits.
                ctrl.Text = Format(Val(ctrl.Text), "0.00")
            End If
        Next

        If Not changed Then
            ' Every stored field is compared with what the form now holds. Factors are converted
            ' with CSng, as they are on save, so an unchanged value does not count as a difference
            ' through Double rounding. If everything matches, the form closes with no prompt and
            ' no file writes.
            If Products(prod_index).Barcode1 <> Val(Barcode1.Text) Or Products(prod_index).Barcode2 <> Val(Barcode2.Text) Or Products(prod_index).Barcode3 <> Val(Barcode3.Text) Or Products(prod_index).Barcode4 <> Val(Barcode4.Text) Or Products(prod_index).Barcode5 <> Val(Barcode5.Text) Or Products(prod_index).Barcode6 <> Val(Barcode6.Text) Or Products(prod_index).BCFactor1 <> CSng(Val(Factor1.Text)) Or Products(prod_index).BCFactor2 <> CSng(Val(Factor2.Text)) Or Products(prod_index).BCFactor3 <> CSng(Val(Factor3.Text)) Or Products(prod_index).BCFactor4 <> CSng(Val(Factor4.Text)) Or Products(prod_index).BCFactor5 <> CSng(Val(Factor5.Text)) Or Products(prod_index).BCFactor6 <> CSng(Val(Factor6.Text)) Then

                Dim msg_result As MsgBoxResult
                ' Any answer but OK leaves the form open with the normalized entries, so the user
                ' can keep editing and press Change again.
                msg_result = (MsgBox("Change the barcodes?" & vbCrLf & vbCrLf & "Are you sure?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Change Barcodes"))

                If msg_result = MsgBoxResult.Ok Then
                    ' The in-memory record is updated before the calls below, which receive only
                    ' prod_index or fixed arguments rather than the new values.
                    Products(prod_index).Barcode1 = CLng(Val(Barcode1.Text))
                    Products(prod_index).Barcode2 = CLng(Val(Barcode2.Text))
                    Products(prod_index).Barcode3 = CLng(Val(Barcode3.Text))
                    Products(prod_index).Barcode4 = CLng(Val(Barcode4.Text))
                    Products(prod_index).Barcode5 = CLng(Val(Barcode5.Text))
                    Products(prod_index).Barcode6 = CLng(Val(Barcode6.Text))

                    Products(prod_index).BCFactor1 = CSng(Val(Factor1.Text))
                    Products(prod_index).BCFactor2 = CSng(Val(Factor2.Text))
                    Products(prod_index).BCFactor3 = CSng(Val(Factor3.Text))
                    Products(prod_index).BCFactor4 = CSng(Val(Factor4.Text))
                    Products(prod_index).BCFactor5 = CSng(Val(Factor5.Text))
                    Products(prod_index).BCFactor6 = CSng(Val(Factor6.Text))

                    ' The writes happen in this order: the change record for this product, then
                    ' the products file, then the backup copy for outlet_id. They run only after
                    ' the user confirmed and every field was assigned.
                    Call write_Changes_File_BC(prod_index)
                    Call Write_Products_File(1)
                    Call copy_files_to_backup(outlet_id, "A"c, True)
                    MsgBox("Barcodes Changed", MsgBoxStyle.Information, "CalsaVex Food")

                    ' The labels and barcode boxes are blanked and ChangeButton is disabled before
                    ' Close, so the button cannot run the save a second time.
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

            Else
                Me.Close()
            End If
        End If
    End Sub
   
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles a good laser read. The scanned text is first passed to FindBarcode, and a nonzero
    ''' result is treated as the barcode already belonging to a product. It is then compared with
    ''' the six boxes on this form. Either match shows a message and writes nothing. The comparison
    ''' is on raw text, so a scan of "0123" does not equal a box normalized to "123".
    ''' </summary>
    Private Sub LaserChangeBarcode_GoodReadEvent(ByVal sender As datalogic.datacapture.ScannerEngine)
        Dim found_barcode As Integer
        found_barcode = FindBarcode(Main.LaserMain.BarcodeDataAsText)
        If found_barcode <> 0 Then
            MsgBox("This barcode is already assigned to a product", MsgBoxStyle.OkOnly, "Assign barcode")
            Exit Sub

        ElseIf Main.LaserMain.BarcodeDataAsText = Barcode1.Text Or Main.LaserMain.BarcodeDataAsText = Barcode1.Text Or Main.LaserMain.BarcodeDataAsText = Barcode2.Text Or Main.LaserMain.BarcodeDataAsText = Barcode3.Text Or Main.LaserMain.BarcodeDataAsText = Barcode4.Text Or Main.LaserMain.BarcodeDataAsText = Barcode5.Text Or Main.LaserMain.BarcodeDataAsText = Barcode6.Text Then
            MsgBox("This barcode is already being assigned to this product", MsgBoxStyle.OkOnly, "Assign barcode")
            Exit Sub
        End If
        ' Each flag is True, so each test reduces to whether that box is focused. The scan goes
        ' into the focused barcode box, and if focus is on a factor box or a button, the scan is
        ' dropped.
        Dim pos1 As Boolean = True
        Dim pos2 As Boolean = True
        Dim pos3 As Boolean = True
        Dim pos4 As Boolean = True
        Dim pos5 As Boolean = True

        If pos1 = Barcode1.Focused Then
            Barcode1.Text = Main.LaserMain.BarcodeDataAsText
        ElseIf pos2 = Barcode2.Focused Then

            Barcode2.Text = Main.LaserMain.BarcodeDataAsText
        ElseIf pos3 = Barcode3.Focused Then
            Barcode3.Text = Main.LaserMain.BarcodeDataAsText
        ElseIf pos4 = Barcode4.Focused Then
            Barcode4.Text = Main.LaserMain.BarcodeDataAsText
        ElseIf pos5 = Barcode5.Focused Then
            Barcode5.Text = Main.LaserMain.BarcodeDataAsText
        ElseIf pos5 = Barcode6.Focused Then
            Barcode6.Text = Main.LaserMain.BarcodeDataAsText
        End If
 
    End Sub

    ''' <summary>
    ''' Enter from a factor box moves to the next slot's barcode box, continuing the chain each
    ''' barcode box's Enter handler starts.
    ''' </summary>
    Private Sub Factor1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Factor1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Barcode2.Focus()
        End If
    End Sub
    Private Sub Factor2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Factor2.KeyDown
        If e.KeyCode = Keys.Enter Then
            Barcode3.Focus()
        End If
    End Sub
    Private Sub Factor3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Factor3.KeyDown
        If e.KeyCode = Keys.Enter Then
            Barcode4.Focus()
        End If
    End Sub
    Private Sub Factor4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Factor4.KeyDown
        If e.KeyCode = Keys.Enter Then
            Barcode5.Focus()
        End If
    End Sub
    Private Sub Factor5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Factor5.KeyDown
        If e.KeyCode = Keys.Enter Then
            Barcode6.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only numeric text is reformatted, so "3" becomes "3.00" while "abc" stays as typed and is
    ''' rejected later by change_the_barcodes.
    ''' </summary>
    Private Sub Factor1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor1.LostFocus
        If IsNumeric(Factor1.Text) Then
            Factor1.Text = Format(Val(Factor1.Text), "0.00")
        End If

    End Sub

    Private Sub Factor2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor2.LostFocus
        If IsNumeric(Factor2.Text) Then
            Factor2.Text = Format(Val(Factor2.Text), "0.00")
        End If
    End Sub

    Private Sub Factor3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor3.LostFocus
        If IsNumeric(Factor3.Text) Then
            Factor3.Text = Format(Val(Factor3.Text), "0.00")
        End If
    End Sub

    Private Sub Factor4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor4.LostFocus
        If IsNumeric(Factor4.Text) Then
            Factor4.Text = Format(Val(Factor4.Text), "0.00")
        End If
    End Sub

    Private Sub Factor5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor5.LostFocus
        If IsNumeric(Factor5.Text) Then
            Factor5.Text = Format(Val(Factor5.Text), "0.00")
        End If
    End Sub

    Private Sub Factor6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor6.LostFocus
        If IsNumeric(Factor6.Text) Then
            Factor6.Text = Format(Val(Factor6.Text), "0.00")
        End If
    End Sub

    ''' <summary>
    ''' Clearing sets the slot to "0", the value the duplicate check treats as empty, and puts its
    ''' factor back to "1.00".
    ''' </summary>
    Private Sub Clear1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear1.Click
        Barcode1.Text = "0"
        Factor1.Text = "1.00"
    End Sub
    Private Sub Clear2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear2.Click
        Barcode2.Text = "0"
        Factor2.Text = "1.00"
    End Sub
    Private Sub Clear3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear3.Click
        Barcode3.Text = "0"
        Factor3.Text = "1.00"
    End Sub
    Private Sub Clear4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear4.Click
        Barcode4.Text = "0"
        Factor4.Text = "1.00"
    End Sub
    Private Sub Clear5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear5.Click
        Barcode5.Text = "0"
        Factor5.Text = "1.00"
    End Sub
    Private Sub Clear6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear6.Click
        Barcode6.Text = "0"
        Factor6.Text = "1.00"
    End Sub


    ''' <summary>
    ''' Enter from a barcode box moves to its own factor box, so each barcode is followed by its
    ''' factor.
    ''' </summary>
    Private Sub Barcode1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Factor1.Focus()
        End If
    End Sub
    Private Sub Barcode2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode2.KeyDown
        If e.KeyCode = Keys.Enter Then
            Factor2.Focus()
        End If
    End Sub
    Private Sub Barcode3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode3.KeyDown
        If e.KeyCode = Keys.Enter Then
            Factor3.Focus()
        End If
    End Sub
    Private Sub Barcode4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode4.KeyDown
        If e.KeyCode = Keys.Enter Then
            Factor4.Focus()
        End If
    End Sub
    Private Sub Barcode5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode5.KeyDown
        If e.KeyCode = Keys.Enter Then
            Factor5.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Leaving a barcode box empty fills in "0", the empty-slot value, so the box already shows
    ''' what change_the_barcodes would produce from it through Val.
    ''' </summary>
    Private Sub Barcode1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode1.LostFocus
        If Barcode1.Text = "" Then
            Barcode1.Text = "0"
        End If
    End Sub

    Private Sub Barcode2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode2.LostFocus
        If Barcode2.Text = "" Then
            Barcode2.Text = "0"
        End If
    End Sub

    Private Sub Barcode3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode3.LostFocus
        If Barcode3.Text = "" Then
            Barcode3.Text = "0"
        End If
    End Sub

    Private Sub Barcode4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode4.LostFocus
        If Barcode4.Text = "" Then
            Barcode4.Text = "0"
        End If
    End Sub

    Private Sub Barcode5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode5.LostFocus
        If Barcode5.Text = "" Then
            Barcode5.Text = "0"
        End If
    End Sub

    Private Sub Barcode6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode6.LostFocus
        If Barcode6.Text = "" Then
            Barcode6.Text = "0"
        End If
    End Sub
    Private Sub Barcode6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode6.KeyDown
        If e.KeyCode = Keys.Enter Then
            Factor6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets a newly typed value replace the old one instead of being
    ''' appended to it.
    ''' </summary>
    Private Sub Barcode1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode1.GotFocus
        Barcode1.SelectAll()
    End Sub
    Private Sub Barcode2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode2.GotFocus
        Barcode2.SelectAll()
    End Sub
    Private Sub Barcode3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode3.GotFocus
        Barcode3.SelectAll()
    End Sub
    Private Sub Barcode4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode4.GotFocus
        Barcode4.SelectAll()
    End Sub
    Private Sub Barcode5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode5.GotFocus
        Barcode5.SelectAll()
    End Sub
    Private Sub Barcode6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Barcode6.GotFocus
        Barcode6.SelectAll()
    End Sub

    Private Sub Factor1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor1.GotFocus
        Factor1.SelectAll()
    End Sub
    Private Sub Factor2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor2.GotFocus
        Factor2.SelectAll()
    End Sub
    Private Sub Factor3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor3.GotFocus
        Factor3.SelectAll()
    End Sub
    Private Sub Factor4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor4.GotFocus
        Factor4.SelectAll()
    End Sub
    Private Sub Factor5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor5.GotFocus
        Factor5.SelectAll()
    End Sub
    Private Sub Factor6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Factor6.GotFocus
        Factor6.SelectAll()
    End Sub

    ''' <summary>
    ''' The last factor ends the Enter chain on ChangeButton, whose own Enter handler then runs the
    ''' save.
    ''' </summary>
    Private Sub Factor6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Factor6.KeyDown
        If e.KeyCode = Keys.Enter Then
            ChangeButton.Focus()
        End If
    End Sub

End Class
