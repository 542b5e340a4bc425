' The form deals with a scanned barcode that matched no product and offers four ways to attach it
' to one: pick a product with the Search dialog, scan outlet folders on disk, choose an outlet in
' another dialog, or use the last product shown. The shared barcode field must be set before the
' form opens, since every path reads it. The Next button and the Enter key run the same dispatch
' and clear the shared show_zerocount_warning flag while a path runs. Paths that succeed close the
' form, and the others leave it open so another option can be tried.
Imports system
Imports datalogic.device
Imports datalogic.datacapture
Imports System.IO
Imports System.IO.Ports
Imports system.runtime.interopservices
Imports System.Runtime.InteropServices.Marshal
Imports system.text
Imports System.Convert
Imports datalogic.datacapture.systemstatus

Public Class UnknownBarcodeForm


    ''' <summary>
    ''' Shared, so the caller sets it on the class before showing the form.
    ''' </summary>
    Public Shared barcode As String

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        Me.Close()

    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click

        ' The flag stays off for the whole chosen operation and is turned back on afterwards,
        ' whatever the outcome.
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

        ' The current-product option is offered only when a product was shown last, and its label
        ' shows that product's description and size.
        If last_product_code <> "" Then
            CurrentProductRB.Text = "Assign to product " & last_product_code
            CurrentProductLabel.Text = last_product_description & " " & last_product_sizedesc
            CurrentProductRB.Visible = True
            CurrentProductLabel.Visible = True
            NextButton.Enabled = True
        Else
            CurrentProductRB.Visible = False
            CurrentProductLabel.Visible = False
        End If

        ' Setting Checked raises SearchRB.CheckedChanged, which enables Next, so Next is usable
        ' even when the current-product option is hidden.
        SearchRB.Checked = True

    End Sub

    Private Sub AssignToCurrentProduct()

        If last_product_code = "" Then
            MsgBox("No selected product to assign barcode to")
            Exit Sub
        End If

        ' The free-slot check comes before AssignBarcode, so a full product gets a message and the
        ' form stays open.
        If Not HasFreeBarcode(last_item) Then
            MsgBox("There are no available barcodes on that product", MsgBoxStyle.Information, "CalsaVex")
            Exit Sub
        End If

        ' The form closes only when AssignBarcode returns True.
        If AssignBarcode(last_item, barcode, 0) Then
            MsgBox("Assigned barcode " & barcode & " to " & Products(last_item).Description & " " & Products(last_item).SizeDesc)
            Me.Close()
        End If

    End Sub

    Private Sub SpecifyOutlet()

        Dim som As SearchOutletForBarcode = New SearchOutletForBarcode

        som.barcode = barcode
        show_zerocount_warning = False

        som.ShowDialog()

        ' The form closes only if the outlet dialog reports a match. The flag is restored in
        ' either case before the dialog is disposed.
        If som.found Then Me.Close()
        show_zerocount_warning = True

        som.Dispose()
        som = Nothing


    End Sub

    Private Sub SearchAllOutlets()

        Dim ofn As String
        Dim ot As String
        Dim od As DirectoryInfo
        Dim pb As ProgressBar = New ProgressBar()
        Dim f As Boolean = False
        ' Outlet folders sit under \liquor and are named "out" or "Out" plus a number. For
        ' example, "Out12" gives ot = "12".
        Dim outlet_directory As DirectoryInfo = New DirectoryInfo("\liquor")

        show_zerocount_warning = False

        ' When a master outlet is set, it is searched first on its own, and the full search is
        ' offered only if it finds nothing.
        If masterOutlet > 0 Then
            For Each od In outlet_directory.GetDirectories("out*")
                ot = od.Name.Replace("out", "").Replace("Out", "")
                ' Val turns the folder suffix into a number, so "12" matches masterOutlet = 12. A
                ' suffix without digits gives 0.
                If Val(ot) = masterOutlet Then
                    If searchOutlet(ot, barcode, False) Then
                        f = True
                        Exit For
                    End If
                End If
            Next
            show_zerocount_warning = True

            If Not f Then
                ofn = "Barcode not assigned from the master outlet. Do you want to seatch all outlets?"
            Else
                Me.Close()
                Exit Sub
            End If
        Else
            ofn = "This operation will search all outlets for a matching barcode and may take some time. Continue?"
        End If

        If MsgBox(ofn, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            pb.Minimum = 0
            ' The progress bar counts folders, and it advances before each folder is searched,
            ' including the skipped master folder.
            pb.Maximum = outlet_directory.GetDirectories("out*").Length
            pb.Visible = True
            pb.Value = 0
            Me.Controls.Add(pb)
            pb.BringToFront()
            For Each od In outlet_directory.GetDirectories("out*")
                ot = od.Name.Replace("out", "").Replace("Out", "")
                pb.Value += 1
                pb.Refresh()

                ' The master outlet is skipped because it was already searched above. With no
                ' master outlet, every folder is searched.
                If (masterOutlet = 0) Or ((masterOutlet > 0) And Not (Val(ot) = masterOutlet)) Then
                    If searchOutlet(ot, barcode, False) Then
                        f = True
                        ' The search stops at the first outlet that assigns the barcode.
                        Exit For
                    End If
                End If
            Next
            show_zerocount_warning = True

            If Not f Then
                MsgBox("Barcode not assigned")
            Else
                Me.Close()
            End If
        End If

    End Sub

    Private Sub SearchCurrentOutlet()

        Dim searchForm As Search = New Search

        ' assigning_barcode is -1 only while the Search dialog is open. A non-empty
        ' selected_prodcode afterwards means a product was chosen there, and prod_index identifies
        ' it.
        assigning_barcode = -1
        kb_entry = ""
        searchForm.ShowDialog()
        assigning_barcode = 0

        If (selected_prodcode <> "") Then
            ' It is cleared here so that a later search does not see an old selection.
            selected_prodcode = ""

            If Not HasFreeBarcode(prod_index) Then
                MsgBox("There are no available barcodes on that product", MsgBoxStyle.Information, "CalsaVex")
            Else
                AssignBarcode(prod_index, barcode, 0)
                MsgBox("Successfully assigned barcode")
                ' The main screen is refreshed for the last product code after the assignment.
                Main.Process_ProdCode(last_product_code)
                Me.Close()
            End If
        End If

        searchForm.Dispose()
        searchForm = Nothing

    End Sub

    Private Sub UnknownBarcodeForm_KeyDown_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Then
            ' Enter while Cancel has focus acts as Cancel. Otherwise it runs the same dispatch as
            ' the Next button.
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
