''' <summary>
''' Dialog for a scanned barcode that matches no product, offering four ways to attach it to one:
''' pick a product through the Search dialog, scan every outlet folder, let the user choose an
''' outlet, or use the product scanned last. The caller sets the shared barcode before showing the
''' form, and every path reads it from there. The Next button and the Enter key dispatch the same
''' way on whichever radio button is checked. A path closes the form only when the barcode was
''' placed. The global show_zerocount_warning is cleared while a path runs and set back to True
''' afterwards.
''' </summary>
Public Class UnknownBarcodeForm
    ''' <summary>
    ''' Shared, so it keeps its value across instances of the form and must be set before the form
    ''' is shown.
    ''' </summary>
    Public Shared barcode As String

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Warnings stay off for the whole chosen path and are switched back on even when the path
        ' has already closed the form.
        show_zerocount_warning = False
        If AssignRB.Checked Then
            SearchCurrentOutlet()
        ElseIf SearchRB.Checked Then
            SearchAllOutlets()
        ElseIf SpecifyOutletRB.Checked Then
            SpecifyOutlet()
        ElseIf CurrentProductRB.Checked Then
            AssignToCurrentProduct()
        End If
        show_zerocount_warning = True
    End Sub

    Private Sub AssignRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignRB.CheckedChanged
        NextButton.Enabled = True
    End Sub

    Private Sub SearchRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchRB.CheckedChanged
        NextButton.Enabled = True
    End Sub

    Private Sub OutletRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecifyOutletRB.CheckedChanged
        NextButton.Enabled = True
    End Sub

    Private Sub UnknownBarcodeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs before both branches, so the option checked below replaces it when the
        ' form opens. Setting it also fires SearchRadioButton_CheckedChanged, which enables Next.
        Me.SearchRB.Checked = True
        If last_product_code <> "" Then
            ' user has already scanned a product this session, so offer an option of assigning this barcode to that product
            Me.CurrentProductRB.Text = "Assign to product " & last_product_code
            Me.CurrentProductLabel.Text = last_product_description & " " & last_product_sizedesc
            Me.CurrentProductRB.Visible = True
            Me.CurrentProductLabel.Visible = True
            ' Checking this option unchecks the Search default. No handler for this button is
            ' shown here, so Next is enabled directly on the following line.
            Me.CurrentProductRB.Checked = True
            Me.NextButton.Enabled = True
        Else
            Me.CurrentProductRB.Visible = False
            Me.CurrentProductLabel.Visible = False
            ' Checking AssignRB runs AssignRadioButton_CheckedChanged, which enables Next.
            Me.AssignRB.Checked = True
        End If
    End Sub

    Private Sub AssignToCurrentProduct()
        If last_product_code = "" Then
            MsgBox("No selected product to assign barcode to", MsgBoxStyle.Information, "No product")
        Else
            ' Free slots are checked first, so AssignBarcode runs only on a product with room. If
            ' AssignBarcode returns False, this code shows no message and the form stays open.
            If Not Utils.HasFreeBarcode(last_item) Then
                MsgBox("There are no available barcodes on that product", MsgBoxStyle.Information, "CalsaVex Food")
            ElseIf Utils.AssignBarcode(last_item, barcode, 0) Then
                MsgBox("Assigned barcode " & barcode & " to " & Products(last_item).Description & " " & Products(last_item).SizeDesc, MsgBoxStyle.Information, "Barcode assigned")
                Me.Close()
            End If
        End If
    End Sub

    Private Sub SpecifyOutlet()
        Dim F As New SearchOutletForBarcode
        F.barcode = barcode
        show_zerocount_warning = False
        F.ShowDialog()
        ' The outlet dialog reports success through its found field, and only then does this form
        ' close.
        If F.found Then
            Me.Close()
        End If
        show_zerocount_warning = True
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub SearchAllOutlets()
        Dim found As Boolean
        Dim alert As String
        Dim strOutlet As String
        Dim FoodDir As System.IO.DirectoryInfo
        Dim Prog As New ProgressBar
        found = False
        ' The path is rooted at the current drive. Outlet folders are expected to be named out
        ' followed by the outlet number.
        FoodDir = New System.IO.DirectoryInfo("\food")
        Dim Dir As System.IO.DirectoryInfo
        Dim search_all As Boolean = False
        show_zerocount_warning = False
        Dim chunks() As String
        If masterOutlet > 0 Then
            ' look in the master outlet first
            For Each Dir In FoodDir.GetDirectories("out*")
                chunks = Dir.FullName.Split("\")
                ' For example, folder \food\out12 splits to a last chunk of out12, which becomes
                ' 12. Only the prefixes out and Out are stripped.
                strOutlet = chunks(chunks.Length - 1).Replace("out", "").Replace("Out", "")
                ' Because of AndAlso, searchOutlet runs only for the folder whose number equals
                ' masterOutlet, and the loop stops at the first hit.
                If Val(strOutlet) = masterOutlet AndAlso Utils.searchOutlet(CInt(strOutlet), barcode, False) Then
                    found = True
                    Exit For
                End If
            Next
            show_zerocount_warning = True
            If Not found Then
                search_all = True
            Else
                Me.Close()
            End If
        Else
            search_all = True
        End If
        ' Reached when there is no master outlet or the master did not assign the barcode. The
        ' user must confirm before the slower full scan starts.
        If search_all Then
            If masterOutlet > 0 Then
                alert = "Barcode not assigned from the master outlet. Do you want to seatch all outlets?"
            Else
                alert = "This operation will search all outlets for a matching barcode and may take some time. Continue?"
            End If
            If MsgBox(alert, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Prog.Minimum = 0
                ' The maximum equals the folder count and each folder adds one before it is
                ' searched. With five folders, Value runs from 1 to 5.
                Prog.Maximum = FoodDir.GetDirectories("out*").Length
                Prog.Visible = True
                Prog.Value = 0
                Me.Controls.Add(Prog)
                Prog.BringToFront()
                For Each Dir In FoodDir.GetDirectories("out*")
                    chunks = Dir.FullName.Split("\")
                    strOutlet = chunks(chunks.Length - 1).Replace("out", "").Replace("Out", "")
                    Prog.Value += 1
                    Prog.Refresh()
                    ' The master outlet is skipped here because it was already searched above.
                    If masterOutlet = 0 Or (masterOutlet > 0 And Val(strOutlet) <> masterOutlet) Then
                        If Utils.searchOutlet(CInt(strOutlet), barcode, False) Then
                            found = True
                            Exit For
                        End If
                    End If
                Next
                show_zerocount_warning = True
                If Not found Then
                    MsgBox("Barcode not assigned")
                Else
                    Me.Close()
                End If
            End If
        End If
    End Sub

    Private Sub SearchCurrentOutlet()

        Dim F As New Search
        ' Held at -1 only while the Search dialog is open and reset to 0 when it closes. kb_entry
        ' is cleared before the dialog opens.
        assigning_barcode = -1
        kb_entry = ""
        F.ShowDialog()
        assigning_barcode = 0
        ' A non-empty selected_prodcode means the dialog picked a product. prod_index then gives
        ' the product that receives the barcode.
        If selected_prodcode <> "" Then
            selected_prodcode = "" ' indicates no product was selected
            If Not Utils.HasFreeBarcode(prod_index) Then
                MsgBox("There are no available barcodes on that product", MsgBoxStyle.Information, "CalsaVex Food")
            ElseIf Utils.AssignBarcode(prod_index, barcode, 0) Then
                MsgBox("Successfully assigned barcode", MsgBoxStyle.Information, "Barcode assigned")
                ' After the barcode is assigned, last_product_code is processed again through Main
                ' before the form closes.
                Main.Process_ProdCode(last_product_code)
                Me.Close()
            End If
        End If
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub UnknownBarcodeForm_KeyDown_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form and does not return here, so the Enter check below still runs for
        ' the same key.
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.Enter Then
            ' Pressing Enter while Cancel has focus acts like Cancel instead of running the
            ' checked option.
            If e.KeyCode = Keys.Enter And CancelButton.Focused Then
                Me.Close()
                Exit Sub
            End If
            show_zerocount_warning = False
            If AssignRB.Checked Then
                SearchCurrentOutlet()
            ElseIf SearchRB.Checked Then
                SearchAllOutlets()
            ElseIf SpecifyOutletRB.Checked Then
                SpecifyOutlet()
            ElseIf CurrentProductRB.Checked Then
                AssignToCurrentProduct()
            End If
            show_zerocount_warning = True
        End If
    End Sub

End Class
