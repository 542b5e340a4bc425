''' <summary>
''' Dialog that searches one other outlet for the barcode the caller sets through the barcode
''' property. On load it refreshes the outlet list through OutletsForm and fills the combo box with
''' "ID Name" entries, leaving out ID "0" and the current outlet_id, then reselects the last outlet
''' used. Search takes the ID from the selected text and calls searchOutlet; on success it sets
''' found and closes, otherwise it reports the miss and lets the user try again. The caller sets
''' barcode before showing the form and reads found after it closes.
''' </summary>
Public Class SearchOutletForBarcode

    Private _barcode As String
    ''' <summary>
    ''' Reset to False on every Load and set True only when searchOutlet succeeds.
    ''' </summary>
    Public found As Boolean

    Public Property barcode() As String
        Get
            Return _barcode
        End Get
        Set(ByVal Value As String)
            _barcode = Value
        End Set
    End Property

    Private Sub SearchOutletForBarcode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim outlet_index As Integer

        found = False

        'get or (re)read outlets file
        If OutletsForm.get_outlets("\liquor") Then
            ' The index is rebuilt only when get_outlets reports True, so p_index below matches a
            ' fresh read.
            OutletsForm.create_index()
        End If

        'Populate outlets combobox
        For outlet_index = 1 To OutletsForm.list_count
            'Exclude Outlet_ID = 0 (Set up item) and exclude current outlet (no point searching current outlet)
            If Not Outlets(OutletsForm.p_index(outlet_index)).Outlet_ID = "0" And Not Outlets(OutletsForm.p_index(outlet_index)).Outlet_ID = outlet_id Then
                ' The ID must come first and be followed by a space, because SearchButton_Click
                ' takes the text before the first space as the outlet number.
                OutletsCB.Items.Add(Outlets(OutletsForm.p_index(outlet_index)).Outlet_ID.ToString & " " & Outlets(OutletsForm.p_index(outlet_index)).Outlet_Name)
            End If
        Next outlet_index

        'set previous choice if there is one
        If Not previous_import_outlet = "" Then
            ' The saved value is the full "ID Name" item text stored by SearchButton_Click.
            OutletsCB.SelectedItem = previous_import_outlet
        End If

    End Sub

    Private Sub OutletsCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutletsCB.SelectedIndexChanged

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        'exit search without searching
        Me.Close()
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        'search here

        'if selection made - save selection
        If OutletsCB.SelectedItem <> "" Then
            ' Disabled while searching so another click cannot start a second search; it is
            ' re-enabled only on failure, because success closes the form.
            SearchButton.Enabled = False

            previous_import_outlet = OutletsCB.SelectedItem

            'get selected outlet number
            Dim w As String() = Split(OutletsCB.SelectedItem, " ")
            ' For example "12 Main Bar" splits into "12", "Main" and "Bar", and w(0) gives "12".
            Dim selected_outlet_number As String = w(0)

            'search outlet
            If Not searchOutlet(selected_outlet_number, barcode, True) Then
                MsgBox("Barcode not found in outlet " & OutletsCB.SelectedItem)
                SearchButton.Enabled = True
            Else
                found = True
                Me.Close()
            End If

        End If

    End Sub


    Private Sub SearchOutletForBarcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter Then
            'Enter searches
            SearchButton_Click(sender, e)
        End If
    End Sub
End Class
