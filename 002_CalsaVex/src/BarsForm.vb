''' <summary>
''' Lets the user switch which bar is being counted. The bars are listed with the current one marked
''' by an asterisk. Load fills the list and records First, so a row index plus First gives a bar
''' number. The Change button and the Enter key both reject an empty selection or the current bar,
''' then call Change_Bar. Change_Bar asks for confirmation, reloads the new bar's files, and only
''' then updates the shared bar and location state, the audit trail and the backup.
''' </summary>
Public Class BarsForm

    ' The bar number of list row 0, set by BarsForm_Load.
    Private First As Integer

    Private Sub BarsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If (e.KeyCode = Keys.Escape) Then Me.Close()

    End Sub

    Private Sub BarsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Bar_Name As String
        Dim Last, i As Integer

        ' With more than one bar, the list shows bars 0 to num_bars - 1; otherwise it shows only
        ' bar 1. For example, num_bars = 3 gives rows for bars 0, 1 and 2 with First = 0.
        If num_bars > 1 Then
            First = 0
            Last = num_bars - 1
        Else
            First = 1
            Last = 1
        End If

        BarList.BeginUpdate()

        For i = First To Last
            ' The bar number becomes the start of the row text, followed by a marker column and
            ' the bar's name.
            Bar_Name = i
            If i = Bar_ID Then
                Bar_Name &= " * "
            Else
                Bar_Name &= "    "
            End If
            Bar_Name &= Bars(i).Bar_Name
            BarList.Items.Add(Bar_Name)
        Next

        BarList.EndUpdate()
        If BarList.Items.Count > 0 Then
            ' The row index is the bar number minus First, so with First = 1 and Bar_ID = 1, row 0
            ' is selected.
            BarList.SelectedIndex = Bar_ID - First
        End If

    End Sub

    Private Sub ChangeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeButton.Click

        If BarList.SelectedIndex <> -1 Then
            ' Adding First to the row index turns it back into a bar number before it is compared
            ' with Bar_ID.
            If BarList.SelectedIndex + First <> Bar_ID Then
                Change_Bar(BarList.SelectedIndex + First)
            Else
                MsgBox("You are already counting in the cellar.", , "CalsaVex")
            End If
        Else
            MsgBox("You must select a bar to change to", , "CalsaVex")
        End If

    End Sub

    Private Sub BarList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BarList.KeyDown

        If (e.KeyCode = Keys.Enter) Then
            If BarList.SelectedIndex <> -1 Then
                If BarList.SelectedIndex + First <> Bar_ID Then
                    Change_Bar(BarList.SelectedIndex + First)
                Else
                    MsgBox("You are already counting in the cellar.", , "CalsaVex")
                End If
            Else
                MsgBox("You must select a bar to change to", , "CalsaVex")
            End If
        End If

    End Sub

    Private Sub Change_Bar(ByVal barnum As Integer)

        Dim i As Integer
        Dim str As String

        str = "Do you really want to change to" & vbNewLine & vbNewLine & Bars(barnum).Bar_Name & "?"
        i = MsgBox(str, MsgBoxStyle.YesNo, "CalsaVex")
        If i = MsgBoxResult.Yes Then

            Cursor.Current = Cursors.WaitCursor
            ' Nothing changes unless Check_Counts_Done returns True.
            If Check_Counts_Done("change bar") Then

                Me.Refresh()
                ' Close counts are zeroed before the new bar's files are read, so no values from
                ' the old bar remain.
                clear_arrays()
                If read_Products_File(barnum, False) Then
                    If Read_Count_File(barnum, False) Then

                        ' Bar and location state is updated only after both files read
                        ' successfully; if either read fails, the form stays open and Bar_ID keeps
                        ' its old value.
                        CountsMade = False
                        Bar_ID = barnum
                        Bar_Name = Bars(Bar_ID).Bar_Name
                        If Bars(Bar_ID).Num_Locations > 0 Then
                            ' The new bar's location 1 becomes current, or blank if the bar has no
                            ' locations.
                            Location_Name = LocationNames(Bar_ID, 1)
                        Else
                            Location_Name = ""
                        End If
                        Location_ID = 1
                        write_AuditTrail_File("Change Bar - " & Bar_ID & " - " & Bar_Name & " - " & Format(Now, "d MMM H:mm"))
                        ' A blank first location is renamed "Not Used", which also sets
                        ' Location_Name before the next audit entry is written.
                        If Location_Name = "" Then change_locname("Not Used", Bar_ID, 1)
                        write_AuditTrail_File("Change Loc - " & Location_ID & " - " & Location_Name & " - " & Format(Now, "d MMM H:mm"))
                        copy_files_to_backup(outlet_id, "A"c, False)
                        Count_Since_Flag = 0
                        last_counted_product_index = -1
                        Me.Close()

                    End If
                End If
            End If
            Cursor.Current = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Only entries 1 to 20000 are reset; entry 0 is left as it was.
    ''' </summary>
    Public Sub clear_arrays()

        Dim i As Integer

        For i = 1 To 20000
            Products(i).CloseItems = 0
            Products(i).CloseUnits = 0
        Next

    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The bar's location names are scanned from 0 to 100 for a trimmed match.
    ''' </summary>
    Private Sub change_locname(ByVal L_Name As String, ByVal Bar_ID As Long, ByVal Location_ID As Long)

        Dim Exists As Boolean
        Dim i As Integer

        Exists = False
        For i = 0 To 100
            If Trim(L_Name) = Trim(LocationNames(Bar_ID, i)) Then
                If L_Name <> "Not Used" Then Exists = True
            End If
        Next
        ' A non-blank name other than "Not Used" that already exists falls into the empty branch
        ' and is dropped without a message. Otherwise the name is stored, the config is saved and
        ' the change is logged and backed up.
        If Exists = True And Not Trim(L_Name) = "" Then
        Else
            LocationNames(Bar_ID, Location_ID) = L_Name
            If Location_ID = Location_ID Then Location_Name = L_Name
            write_config_file()
            write_AuditTrail_File("Edit location - " & Location_ID & " - " & L_Name)
            write_Changes_File_AL(Bar_ID, Location_ID, L_Name)
            copy_files_to_backup(outlet_id, "A"c, True)
        End If

    End Sub

End Class
