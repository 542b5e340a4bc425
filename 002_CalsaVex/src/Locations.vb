''' <summary>
''' Shows the current bar's locations in a list, marks the one being counted, and lets the user
''' switch counting to another location or open the EditLocation dialog. load_locations rebuilds the
''' list after get_audit_trail_counts refreshes LocationCounts, then selects the entry for
''' Location_ID. Each entry's text starts with its location number and a space, and load_locations,
''' change_loc and the selection handler all parse that number back out of the text. Selecting a
''' location that has stock counts disables AddButton, and the parsed number is stored in
''' editlocnum.
''' </summary>
Public Class Locations

    Private Sub Locations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Locations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' KeyPreview sends key presses to the form before the focused control, so Escape closes
        ' the form whichever control has focus.
        Me.KeyPreview = True
        load_locations()

    End Sub

    Private Sub load_locations()

        Dim loc_num As Integer
        Dim l_str As String
        Dim sel_num As Integer
        Dim X As Integer
        Dim item_count As Integer

        LocList.SelectedIndex = -1

        ' Clear the list
        item_count = LocList.Items.Count
        ' The count is taken before the loop because each RemoveAt(0) shrinks Items.Count.
        For loc_num = 1 To item_count
            LocList.Items.RemoveAt(0)
        Next

        ' Work out which locations are occupied and read in the location names
        get_audit_trail_counts()

        ' Add items to list
        LocList.BeginUpdate()
        For loc_num = 1 To Bars(Bar_ID).Num_Locations

            ' Padded with spaces for aligning location names
            l_str = CStr(loc_num)
            ' For example, current location 3 named Bar gives "3" + "  " + " * " + "Bar" = "3   *
            ' Bar", and location 12 that is not current gives "12    " plus its name; either way
            ' the first space ends the number.
            If loc_num < 10 Then l_str = l_str + "  "

            If loc_num = Location_ID Then
                l_str = l_str + " * "
            Else
                l_str = l_str + "    "
            End If
            l_str = l_str + LocationNames(Bar_ID, loc_num)
            ' Add stars to indicate that the location has stockcounts
            If LocationCounts(Bar_ID, loc_num) Then
                l_str = l_str + " **"
            End If
            LocList.Items.Add(l_str)
        Next
        LocList.EndUpdate()

        If LocList.Items.Count > 0 Then
            ' Entries were added in order 1 to Num_Locations, so location N sits at index N - 1.
            LocList.SelectedIndex = Location_ID - 1
        Else
            MsgBox("No locations defined", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CalsaVex")
        End If

        If LocList.SelectedIndex <> -1 Then
            ' InStr is 1-based, so Left keeps the number plus one space, which Val ignores: "12
            ' Bar **" gives X = 3, "12 " and then 12.
            X = InStr(CStr(LocList.SelectedItem), " ")
            sel_num = Val(Strings.Left(CStr(LocList.SelectedItem), X))

            ' Check location is empty
            If LocationCounts(Bar_ID, sel_num) Then
                AddButton.Enabled = False
            Else
                AddButton.Enabled = True
            End If
        End If
        ' When the list is empty, sel_num keeps its default of 0, so editlocnum becomes 0.
        editlocnum = sel_num

    End Sub

    Private Sub LocList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LocList.KeyDown
        If e.KeyCode = Keys.Enter Then change_loc()
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        change_loc()
    End Sub

    ''' <summary>
    ''' No value is ever assigned to the result, so it is always 0, and both shown callers discard
    ''' it.
    ''' </summary>
    Private Function change_loc() As Integer

        Dim X As Integer
        Dim loc_num As Integer
        Dim ans As Integer

        If LocList.SelectedIndex <> -1 Then

            X = InStr(CStr(LocList.SelectedItem), " ")
            loc_num = Val(Strings.Left(CStr(LocList.SelectedItem), X))

            ' Same location
            If loc_num = Location_ID Then
                MsgBox("You are already counting " & LocationNames(Bar_ID, loc_num), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CalsaVex")
            Else
                ' Goes ahead only for a number within Num_Locations whose name is not empty.
                If (loc_num <= Bars(Bar_ID).Num_Locations And LocationNames(Bar_ID, loc_num) <> "") Then
                    ans = MsgBox("Do you really want to change to" & vbCrLf & LocationNames(Bar_ID, loc_num) & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1, "CalsaVex")
                    If ans = MsgBoxResult.Yes Then
                        Location_Name = LocationNames(Bar_ID, loc_num)
                        Location_ID = loc_num

                        ' The change is written to the audit trail and the files are copied to
                        ' backup before Count_Since_Flag and last_counted_product_index are reset
                        ' to 0 and -1.
                        write_AuditTrail_File("Change Loc - " & CStr(Location_ID) & " - " & Location_Name & " - " & Format(Now, "d MMM H:mm"))
                        copy_files_to_backup(outlet_id, "A"c, False)
                        Count_Since_Flag = 0
                        last_counted_product_index = -1
                        Me.Close()
                    End If
                End If
            End If
        Else
            MsgBox("You must select a new location", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CalsaVex")
        End If

    End Function

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim aFrm As New EditLocation
        aFrm.ShowDialog()
        ' The list is rebuilt after the dialog closes so that changes made there show up. A form
        ' shown with ShowDialog is not disposed when it closes, so it is disposed here.
        load_locations()

        aFrm.Dispose()
        aFrm = Nothing

    End Sub

    '-------------------------------
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        Me.Close()

    End Sub

    Private Sub LocList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocList.SelectedIndexChanged

        Dim X As Integer
        Dim loc_num As Integer

        If LocList.SelectedIndex <> -1 Then
            X = InStr(CStr(LocList.SelectedItem), " ")
            loc_num = Val(Strings.Left(CStr(LocList.SelectedItem), X))

            ' Check location is empty
            If LocationCounts(Bar_ID, loc_num) Then
                AddButton.Enabled = False
            Else
                AddButton.Enabled = True
            End If
        End If
        ' If the selection is cleared, loc_num stays 0 and editlocnum becomes 0.
        editlocnum = loc_num
    End Sub
End Class
