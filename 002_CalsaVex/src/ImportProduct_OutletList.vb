''' <summary>
''' Lets the user choose another outlet to import a product from, then runs a keyboard search
''' followed by a product list for that outlet. Load fills the combo box from the sorted outlet
''' index and preselects the last outlet used or else the master outlet. The search handler saves
''' the shared search globals, shows the Keyboard and ImportProduct_ProductList forms modally in
''' turn, and restores the globals afterwards. Shared flags such as searching, importing, kb_escape,
''' import_prod_selected and import_cancelled carry state between these forms.
''' </summary>
Public Class ImportProduct_OutletList
    ''' <summary>
    ''' Set from outside this form; it is passed on unchanged to the product list form in the search
    ''' handler.
    ''' </summary>
    Public addproduct_form As AddProduct

    Private Sub OutletsCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Only the cancel paths set this flag; closing after a product is picked leaves it as it
        ' was.
        import_cancelled = True
        Me.Close()

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' With nothing selected the handler does nothing at all.
        If Me.OutletsCB.SelectedItem <> Nothing Then
            ' Remembered so that Load reselects this outlet the next time the form opens.
            previous_import_outlet = Me.OutletsCB.SelectedItem
            ' Search settings are saved here because the keyboard and product list overwrite them;
            ' they are put back before this handler returns.
            Dim lcode = code_search
            Dim ldesc = desc_search
            Dim lbin = bin_search
            Dim lsect = sect_search
            Dim lsectdesc = sect_desc_search
            Dim lorder = count_order_search
            Dim lprefix = search_prefix

            write_TechAuditTrail_File("Import Search button")
            search_prefix = ""
            kb_init_text = "" ' added 21-03-2012
            searching = True
            importing = True

            Dim searchkeyboardform As New Keyboard
            searching = True
            searchkeyboardform.ShowDialog()
            searchkeyboardform.Dispose()
            searchkeyboardform = Nothing
            searching = False
            ' force evaluation of form close event
            Application.DoEvents()

            ' An escaped keyboard skips the product list, but the search settings below are still
            ' restored.
            If kb_escape = True Then

            Else
                import_prod_selected = False
                Dim ImportProduct_ProductListform As New ImportProduct_ProductList 'ProductList
                ' The outlet number is the text before the first space, matching the format built
                ' in Load, e.g. "12 Bar" gives 12.
                ImportProduct_ProductListform.outlet = Val(Split(Me.OutletsCB.SelectedItem, " ")(0))
                ImportProduct_ProductListform.addproduct_form = addproduct_form ' gives the search form a reference to this form with which to create the initial hybrid keyboard 
                ' force evaluation of form close event
                Application.DoEvents()
                ImportProduct_ProductListform.ShowDialog()
                ImportProduct_ProductListform.Dispose()
                ImportProduct_ProductListform = Nothing
                searching = False
                ' The form stays open after the product list closes without a selection, so the
                ' user can search again.
                If import_prod_selected = True Then
                    Me.Close()
                End If
            End If
            code_search = lcode
            desc_search = ldesc
            bin_search = lbin
            sect_search = lsect
            sect_desc_search = lsectdesc
            count_order_search = lorder
            search_prefix = lprefix
        End If
    End Sub

    Private Sub ImportProduct_OutletList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Me.OutletsCB.Focus()

    End Sub

    Private Sub ImportProduct_OutletList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

        Me.OutletsCB.Focus()

    End Sub

    Private Sub ImportProduct_OutletList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub ImportProduct_OutletList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' create_index only runs when get_outlets returns True; otherwise p_index and list_count
        ' are used as they stand.
        If OutletsForm.get_outlets("\liquor") Then OutletsForm.create_index()
        Dim i As Integer = 1
        Dim previousmasteroutletindex As Integer
        For i = 1 To OutletsForm.list_count
            ' Outlet ID "0" and the current outlet_id are left out, so an outlet cannot import
            ' from itself.
            If Outlets(OutletsForm.p_index(i)).Outlet_ID <> "0" _
            And Outlets(OutletsForm.p_index(i)).Outlet_ID <> outlet_id Then
                Me.OutletsCB.Items.Add(Outlets(OutletsForm.p_index(i)).Outlet_ID.ToString + " " + Outlets(OutletsForm.p_index(i)).Outlet_Name)
                If Outlets(OutletsForm.p_index(i)).Outlet_ID = masterOutlet Then
                    ' If the master outlet is not listed this stays 0, so Load selects the first
                    ' item.
                    previousmasteroutletindex = Me.OutletsCB.Items.Count - 1
                End If
            End If
        Next

        ' A remembered outlet takes priority over the master outlet, but only while it is still in
        ' the list.
        If previous_import_outlet <> "" AndAlso Me.OutletsCB.Items.Contains(previous_import_outlet) Then
            Me.OutletsCB.SelectedItem = previous_import_outlet
        Else
            If masterOutlet <> 0 AndAlso Me.OutletsCB.Items.Count > 0 Then
                Me.OutletsCB.SelectedIndex = previousmasteroutletindex
            End If
        End If

    End Sub

    Private Sub OutletsCB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OutletsCB.KeyDown

        If e.KeyCode = Keys.Escape Then
            ' Escape and Enter in the combo box reuse the button handlers, which ignore their
            ' arguments.
            CancelButton_Click(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Enter Then
            SearchButton_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub SearchButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchButton.KeyDown
        If e.KeyCode = Keys.Enter Then
            SearchButton_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            ' Same effect as the Cancel button.
            import_cancelled = True
            Me.Close()
        End If

    End Sub


End Class
