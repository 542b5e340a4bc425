''' <summary>
''' Shows a list of products from the shared Products array, chosen by whether their closing
''' quantities are zero or not according to the global Uncounted_Products flag, and optionally
''' limited to live products. load_products collects matching array positions into p_index, sorts
''' them by code or description and hands over to add_products, which fills Product_List and builds
''' the title. The sort and live buttons change sort_mode or filter_live and reload with remove set,
''' so the previous rows are cleared first. Row r of the list always corresponds to p_index(r + 1),
''' which DetailsButton_Click uses to find the product again.
''' </summary>
Public Class Uncounted
    ''' <summary>
    ''' Uses positions 1 to list_count as product numbers in list order; slot 0 stays unused.
    ''' </summary>
    Dim p_index(20000) As Integer
    Dim sort_mode As Integer
    Dim filter_live As Integer
    Dim list_count As Integer


    Private Sub Uncounted_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error GoTo local_error

        ' Showing the form and pumping messages first lets it paint before the product scan runs.
        Me.Show()
        Application.DoEvents()

        If Uncounted_Products = True Then
            LiveButton.Visible = True
        Else
            LiveButton.Visible = False
        End If

        ' Zero means no order was chosen yet, so code order is the default.
        If sort_mode = 0 Then sort_mode = 1

        For i = 1 To 20000
            p_index(i) = 0
        Next

        ' -1 is True in VB, so the first load shows live products only; the button flips it
        ' between -1 and 0.
        filter_live = -1

        load_products(False)

local_exit:
        Exit Sub

local_error:
        MsgBox(Err.Description)
        Resume local_exit
        Resume Next
    End Sub

    Private Sub Uncounted_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub load_products(ByVal [remove] As Boolean)

        Dim i1 As Integer
        Dim t As Integer

        Dim flag As Boolean

        On Error GoTo local_error

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Me.Text = "Searching ..."

        ' This must run before list_count is reset below, because remove_products deletes exactly
        ' the old list_count rows.
        If remove = True Then remove_products()

        list_count = 0
        For i = 1 To num_products
            flag = True
            ' The comparison binds before And, so this is filter_live And (Live = False): -1 And
            ' -1 gives -1 and drops a non-live product, while a filter of 0 keeps everything.
            If (filter_live And Products(i).Live = False) Then flag = False
            ' In uncounted mode a product qualifies only if both closing values are zero;
            ' otherwise at least one must be non-zero.
            If Uncounted_Products = True Then
                If (Products(i).CloseItems <> 0) Or (Products(i).CloseUnits <> 0) Then
                    flag = False
                End If
            Else
                If Products(i).CloseItems = 0 And Products(i).CloseUnits = 0 Then
                    flag = False
                End If
            End If
            If flag = True Then
                list_count = list_count + 1
                p_index(list_count) = i
            End If
        Next

        ' Bubble sort, with list_count passes over adjacent pairs, swapping entries in p_index
        ' rather than the products themselves.
        For i = 1 To list_count
            For i1 = 1 To (list_count - 1)
                If sort_mode = 1 Then
                    If Products(p_index(i1)).Code > Products(p_index(i1 + 1)).Code Then
                        t = p_index(i1 + 1)
                        p_index(i1 + 1) = p_index(i1)
                        p_index(i1) = t
                    End If
                Else
                    If Products(p_index(i1)).Description > Products(p_index(i1 + 1)).Description Then
                        t = p_index(i1 + 1)
                        p_index(i1 + 1) = p_index(i1)
                        p_index(i1) = t
                    End If
                End If
            Next
        Next


        add_products()

local_exit:
        Cursor.Current = Cursors.Default
        Exit Sub

local_error:
        MsgBox(Err.Description)
        Resume local_exit
        Resume Next
    End Sub

    Private Sub remove_products()
        Dim retry As Integer

        On Error GoTo local_error

        For retry = 1 To list_count
            ' Always removing index 0 empties the rows from the front, one per row added by the
            ' last load.
            Product_List.Items.RemoveAt(0)

        Next retry

local_exit:
        Exit Sub

local_error:
        MsgBox(Err.Description)
        Resume local_exit
        Resume Next
    End Sub

    Private Sub add_products()

        Dim r As Integer
        Dim add_string As String


        On Error GoTo local_error

        Product_List.BeginUpdate()

        For r = 1 To list_count

            If sort_mode = 1 Then
                add_string = Products(p_index(r)).Code
                add_string = add_string & " "
                add_string = add_string & Products(p_index(r)).Description
                add_string = add_string & "(" & Products(p_index(r)).SizeDesc & ")"
            Else
                add_string = Products(p_index(r)).Description
                add_string = add_string & "(" & Products(p_index(r)).SizeDesc & ")"
            End If
            If Uncounted_Products = False Then
                ' For size 1 the units are shown as thousandths of an item, e.g. 2 items and 250
                ' units display as 2.25.
                If Products(p_index(r)).SizeNumber = 1 Then
                    add_string = add_string & " " & FormatNumber(Products(p_index(r)).CloseItems + (Products(p_index(r)).CloseUnits / 1000), 2)
                Else
                    add_string = add_string & " " & FormatNumber(Products(p_index(r)).CloseItems, 0) & " & " & FormatNumber(Products(p_index(r)).CloseUnits, 0)
                End If
            End If

            Product_List.Items.Add(add_string)

        Next r

        Product_List.EndUpdate()

        If Uncounted_Products = True Then
            ' The title reads like "Uncounted Products 12-C-L": count, C or D for the sort, then L
            ' for live only or A for all.
            Me.Text = "Uncounted Products " & list_count & "-"
        Else
            Me.Text = "Counted Products " & list_count & "-"
        End If

        If sort_mode = 1 Then
            Me.Text = Me.Text & "C-"
        ElseIf sort_mode = 2 Then
            Me.Text = Me.Text & "D-"
        End If

        If filter_live <> 0 Then
            Me.Text = Me.Text & "L"
        Else
            Me.Text = Me.Text & "A"
        End If

        If list_count > 0 Then
            ' Selecting the first row gives DetailsButton_Click a valid index straight away.
            Product_List.Focus()
            Product_List.SelectedIndex = 0
        Else
            Cursor.Current = Cursors.Default
            If Uncounted_Products = True Then
                MsgBox("All products have a count", MsgBoxStyle.OkOnly, "CalsaVex Food")
            Else
                MsgBox("No products have a count", MsgBoxStyle.OkOnly, "CalsaVex Food")
            End If
        End If


local_exit:
        Cursor.Current = Cursors.Default
        Exit Sub


local_error:
        MsgBox(Err.Description)
        Resume local_exit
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
        'Toggle Live
        filter_live = Not filter_live
        load_products(True)
    End Sub

    Private Sub DetailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        Dim p_num As Integer
        Dim disp As String

        If Product_List.SelectedIndex < 0 Then Exit Sub
        ' List rows start at 0 while p_index starts at 1, hence the + 1.
        p_num = p_index(Product_List.SelectedIndex + 1)
        disp = Products(p_num).Code & Chr(13) & Chr(10) & Products(p_num).Description
        If Uncounted_Products = False Then
            If Products(p_num).SizeNumber > 1 Then
                disp = disp & Chr(13) & Chr(10) & Products(p_num).CloseItems & " & " & Products(p_num).CloseUnits
            Else
                Dim total_qty As Single
                ' Same items-plus-thousandths total as in the list, but shown with three decimals,
                ' e.g. 2 and 5 give 2.005.
                total_qty = Products(p_num).CloseItems + (Products(p_num).CloseUnits / 1000)
                disp = disp & Chr(13) & Chr(10) & FormatNumber(total_qty, 3)
            End If

        End If
        MsgBox(disp, MsgBoxStyle.Information, "Products")

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

End Class
