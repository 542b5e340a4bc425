''' <summary>
''' Lists products from the shared Products array that either lack a closing count or have one,
''' depending on the global Uncounted_Products flag, in a list box the user can sort and filter.
''' Load sets defaults and calls load_products, which optionally clears the old rows, gathers
''' matching product numbers into p_index, sorts them by code or description, then calls
''' add_products to fill the list and title. The sort and live buttons change sort_mode or
''' filter_live and rebuild through the same path. Slot n of p_index holds the product number shown
''' on list row n-1, which the details button relies on.
''' </summary>
Public Class Uncounted
    ''' <summary>
    ''' Used from slot 1, with slot 0 left unused. Entries past list_count are stale leftovers from
    ''' earlier loads.
    ''' </summary>
    Dim p_index(20000) As Integer
    Dim sort_mode As Integer
    ''' <summary>
    ''' Integer used as a flag: -1 shows only live products and 0 shows all of them.
    ''' </summary>
    Dim filter_live As Integer
    ''' <summary>
    ''' Number of rows currently in the list box; remove_products needs it to still hold the
    ''' previous load's count.
    ''' </summary>
    Dim list_count As Integer

    Private Sub Uncounted_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Uncounted_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Display_Error

        ' Showing the form and pumping messages paints it before the scan, which may be slow.
        Me.Show()
        Application.DoEvents()

        ' The live toggle is only offered in the uncounted view; since filter_live starts at -1,
        ' the counted view always lists live products only.
        If Uncounted_Products = True Then
            LiveButton.Visible = True
        Else
            LiveButton.Visible = False
        End If

        ' Zero means no sort has been chosen yet, so the default is code order (1); 2 means
        ' description order.
        If sort_mode = 0 Then
            sort_mode = 1
        End If

        Dim index As Integer
        For index = 1 To 20000
            p_index(index) = 0
        Next index

        filter_live = -1

        load_products(False)

Close_Here:
        Exit Sub

Display_Error:
        MsgBox(Err.Description)
        Resume Close_Here
        Resume Next
    End Sub

    Private Sub load_products(ByVal remove As Boolean)
        On Error GoTo Display_Error

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Me.Text = "Searching ..."

        ' This must run before list_count is reset below, because removal uses the old count.
        If remove = True Then
            remove_products()
        End If

        list_count = 0

        Dim index As Integer
        Dim p_ok As Boolean
        Dim s_index As Integer, t_temp As Integer

        For index = 1 To num_products
            p_ok = True

            ' And is bitwise here: -1 And True (-1) gives a nonzero value, so the test applies;
            ' with filter_live at 0 the result is 0 and nothing is rejected.
            If filter_live And Products(index).Live = False Then
                p_ok = False
            End If

            ' A product counts as counted if either CloseItems or CloseUnits is nonzero.
            If Uncounted_Products = True Then
                If Products(index).CloseItems <> 0 Or Products(index).CloseUnits <> 0 Then
                    p_ok = False
                End If
            Else
                If Products(index).CloseItems = 0 And Products(index).CloseUnits = 0 Then
                    p_ok = False
                End If
            End If

            If p_ok = True Then
                list_count = list_count + 1
                p_index(list_count) = index
            End If
        Next index

        ' Bubble sort over indices, not products: list_count passes, each swapping out-of-order
        ' neighbours. For example, codes B,A,C become A,B,C on the first pass; the later passes
        ' still run but make no swaps.
        For index = 1 To list_count
            For s_index = 1 To list_count - 1
                If sort_mode = 1 Then
                    If Products(p_index(s_index)).Code > Products(p_index(s_index + 1)).Code Then
                        t_temp = p_index(s_index + 1)
                        p_index(s_index + 1) = p_index(s_index)
                        p_index(s_index) = t_temp
                    End If
                Else
                    If Products(p_index(s_index)).Description > Products(p_index(s_index + 1)).Description Then
                        t_temp = p_index(s_index + 1)
                        p_index(s_index + 1) = p_index(s_index)
                        p_index(s_index) = t_temp
                    End If
                End If
            Next s_index
        Next index

        add_products()

Close_Here:
        Cursor.Current = Cursors.Default
        Exit Sub

Display_Error:
        MsgBox(Err.Description)
        Resume Close_Here
        Resume Next
    End Sub

    Private Sub remove_products()
        On Error GoTo Display_Error

        Dim index As Integer

        For index = 1 To list_count
            ' Always removing row 0 shifts the remaining rows up, so list_count removals empty the
            ' rows added by the last add_products.
            Product_List.Items.RemoveAt(0)
        Next index

Close_Here:
        Exit Sub

Display_Error:
        MsgBox(Err.Description)
        Resume Close_Here
        Resume Next
    End Sub

    Private Sub add_products()
        On Error GoTo Display_Error

        ' Repainting is suspended until EndUpdate, so many rows can be added without flicker.
        Product_List.BeginUpdate()

        Dim index As Integer
        Dim p_line As String

        For index = 1 To list_count
            If sort_mode = 1 Then
                p_line = Products(p_index(index)).Code & " " & Products(p_index(index)).Description & "(" & Products(p_index(index)).SizeDesc & ")"
            Else
                p_line = Products(p_index(index)).Description & "(" & Products(p_index(index)).SizeDesc & ")"
            End If
            If Uncounted_Products = False Then
                ' Size 1 products show items plus units as thousandths, so 3 items and 250 units
                ' display as 3.25. Other sizes show both as whole numbers, "3 & 250".
                If Products(p_index(index)).SizeNumber = 1 Then
                    p_line = p_line & " " & FormatNumber(Products(p_index(index)).CloseItems + Products(p_index(index)).CloseUnits / 1000, 2)
                Else
                    p_line = p_line & " " & FormatNumber(Products(p_index(index)).CloseItems, 0) & " & " & FormatNumber(Products(p_index(index)).CloseUnits, 0)
                End If
            End If
            Product_List.Items.Add(p_line)
        Next index

        Product_List.EndUpdate()

        If Uncounted_Products Then
            ' The title encodes the state, for example "Uncounted Products 12-C-L": row count, C
            ' or D for the sort, then L for live only or A for all.
            Me.Text = "Uncounted Products " & list_count & "-"
        Else
            Me.Text = "Counted Products " & list_count & "-"
        End If

        If sort_mode = 1 Then
            Me.Text = Me.Text & "C-"
        ElseIf sort_mode = 2 Then
            Me.Text = Me.Text & "D-"
        End If

        If filter_live Then
            Me.Text = Me.Text & "L"
        Else
            Me.Text = Me.Text & "A"
        End If

        ' Selecting the first row gives the details button a target; an empty list instead
        ' explains why nothing is shown.
        If list_count > 0 Then
            Product_List.Focus()
            Product_List.SelectedIndex = 0
        Else
            If Uncounted_Products Then
                MsgBox("All products have a count", 0, "CalsaVex")
            Else
                MsgBox("No products have a count", 0, "CalsaVex")
            End If
        End If

Close_Here:
        Cursor.Current = Cursors.Default
        Exit Sub

Display_Error:
        MsgBox(Err.Description)
        Resume Close_Here
        Resume Next
    End Sub

    Private Sub SortCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortCodeButton.Click
        sort_mode = 1
        load_products(True)
    End Sub

    Private Sub SortDescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortDescButton.Click
        sort_mode = 2
        load_products(True)
    End Sub

    Private Sub LiveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LiveButton.Click
        ' Not flips -1 to 0 and 0 to -1, keeping the flag in the two values the And test expects.
        filter_live = Not filter_live
        load_products(True)
    End Sub

    Private Sub DetailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        Dim p_index As Integer

        If Product_List.SelectedIndex < 0 Then
            Exit Sub
        End If

        ' List rows are 0-based while p_index starts at 1, hence the +1; the local p_index hides
        ' the field, so Me. is needed.
        p_index = Me.p_index(Product_List.SelectedIndex + 1)

        Dim s_out As String
        s_out = Products(p_index).Code & ControlChars.CrLf
        s_out = s_out & Products(p_index).Description

        If Uncounted_Products = False Then
            Dim count As Single
            ' Here the single-number form uses three decimals, so 3 items and 250 units show as
            ' 3.250.
            If Products(p_index).SizeNumber > 1 Then
                s_out = s_out & ControlChars.CrLf & Products(p_index).CloseItems & " & " & Products(p_index).CloseUnits
            Else
                count = Products(p_index).CloseItems + Products(p_index).CloseUnits / 1000
                s_out = s_out & ControlChars.CrLf & FormatNumber(count, 3)
            End If
        End If

        MsgBox(s_out, MsgBoxStyle.Information, "Products")
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
