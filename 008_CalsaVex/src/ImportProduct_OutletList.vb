''' <summary>
''' Lets the user pick an outlet to import products from, then runs a keyboard search and a product
''' list for that outlet. Load fills the combo with "ID Name" entries, skipping ID "0" and the
''' current outlet_id, and preselects the last used outlet or else the master outlet. Search saves
''' the shared search globals, shows Keyboard with searching and importing set, and on escape
''' restores them and stays open. Otherwise it shows ImportProduct_ProductList with the outlet
''' number and the owning AddProduct form, restores the globals, and closes only if
''' import_prod_selected came back true. The Cancel button and Escape on the Search button set
''' import_cancelled before closing.
''' </summary>
Public Class ImportProduct_OutletList
    Public addproduct_form As AddProduct

    Private Sub OutletsCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        import_cancelled = True
        Me.Close()
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If OutletsCB.SelectedItem = Nothing Then Exit Sub
        ' Remembered as the full combo text so the next Load can reselect the same entry.
        previous_import_outlet = OutletsCB.SelectedItem

        ' These globals are put back on both exit paths below, so the search dialogs leave no
        ' lasting change to them.
        Dim code_search_old As Boolean = code_search
        Dim desc_search_old As Boolean = desc_search
        Dim sect_search_old As Boolean = sect_search
        Dim sect_desc_search_old As Boolean = sect_desc_search
        Dim search_prefix_old As String = search_prefix
        write_TechAuditTrail_File("Import Search button")

        search_prefix = ""
        kb_init_text = ""
        searching = True
        importing = True
        Dim importing_keyboard As New Keyboard
        searching = True
        importing_keyboard.ShowDialog()
        importing_keyboard.Dispose()
        importing_keyboard = Nothing

        searching = False

        System.Windows.Forms.Application.DoEvents()
        If kb_escape = True Then
            code_search = code_search_old
            desc_search = desc_search_old
            sect_search = sect_search_old
            sect_desc_search = sect_desc_search_old
            search_prefix = search_prefix_old
            Exit Sub
        End If

        ' Cleared here so that only the product list opened below can set it and make this form
        ' close.
        import_prod_selected = False

        Dim productlist_form As New ImportProduct_ProductList

        ' The first space-separated token of the item is the outlet ID, e.g. "12 Bar" gives 12.
        productlist_form.outlet = Val(Split(OutletsCB.SelectedItem, " ")(0))     ' need integer
        productlist_form.addproduct_form = Me.addproduct_form

        System.Windows.Forms.Application.DoEvents()

        'display productlist_form
        productlist_form.ShowDialog()

        productlist_form.Dispose()
        productlist_form = Nothing

        code_search = code_search_old
        desc_search = desc_search_old
        sect_search = sect_search_old
        sect_desc_search = sect_desc_search_old
        search_prefix = search_prefix_old

        If import_prod_selected = True Then
            Me.Close()
        End If

    End Sub

    Private Sub ImportProduct_OutletList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim index, selected_index As Integer

        If OutletsForm.get_outlets("\food") Then
            OutletsForm.create_index()
        End If

        selected_index = 0

        ' The loop walks outlets through p_index positions 1 to list_count.
        For index = 1 To OutletsForm.list_count

            ' exclude outlet set as guest (0) and current stock count area
            If Outlets(OutletsForm.p_index(index)).Outlet_ID <> "0" And Outlets(OutletsForm.p_index(index)).Outlet_ID <> outlet_id Then
                OutletsCB.Items.Add(Outlets(OutletsForm.p_index(index)).Outlet_ID.ToString + " " + Outlets(OutletsForm.p_index(index)).Outlet_Name)

                If Outlets(OutletsForm.p_index(index)).Outlet_ID = masterOutlet Then ' highlight current outlet

                    ' This is the combo index of the master outlet's entry, and it stays 0 if that
                    ' outlet is never listed.
                    selected_index = OutletsCB.Items.Count - 1  ' previously set this to the master outlet/store/company?
                End If
            End If
        Next

        ' A remembered outlet wins if it is still listed; with masterOutlet 0 and nothing
        ' remembered, the combo is left with no selection.
        If previous_import_outlet <> "" AndAlso OutletsCB.Items.Contains(previous_import_outlet) Then
            OutletsCB.SelectedItem = previous_import_outlet
        ElseIf masterOutlet <> 0 Then
            OutletsCB.SelectedIndex = selected_index
        End If

    End Sub

    Private Sub ImportProduct_OutletList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub OutletsCB_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles OutletsCB.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' The button handlers ignore sender and e, so passing Nothing is enough.
            CancelButton_Click(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.Enter Then
            SearchButton_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ImportProduct_OutletList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        OutletsCB.Focus()
    End Sub

    Private Sub SearchButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchButton.KeyDown

        If e.KeyCode = Keys.Enter Then
            SearchButton_Click(Nothing, Nothing)
            Exit Sub

        ElseIf e.KeyCode = Keys.Escape Then
            import_cancelled = True
            Me.Close()
        End If
    End Sub

    Private Sub ImportProduct_OutletList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        OutletsCB.Focus()
    End Sub
End Class
