' Lets the user switch which location of the current bar is being counted, or open the location
' editor. load_locations fills the list from the shared Bars, LocationNames and LocationCounts
' data on load and again after the editor closes. Each entry starts with its location number,
' which the handlers read back to set editlocnum, enable AddButton, and, once the user confirms,
' change Location_ID and Location_Name.
Imports datalogic.datacapture
Imports datalogic.device2005
Imports System
Imports System.Data.SqlTypes

Public Class Locations

    Private Sub Locations_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        load_locations()
    End Sub
    Private Function load_locations() As Integer

        Dim p, idx As Integer
        Dim row, loc As String
        Dim j, n As Integer

        LocList.SelectedIndex = -1

        ' The count is taken first because each RemoveAt(0) shifts the rest down, so removing at
        ' index 0 that many times empties the list.
        idx = LocList.Items.Count
        For p = 1 To idx
            LocList.Items.RemoveAt(0)
        Next
        LocList.BeginUpdate()
        For p = 1 To Bars(Bar_ID).Num_Locations
            loc = p
            ' Numbers below 10 get two extra spaces so names line up: location 3, not current,
            ' named Kitchen gives "3      Kitchen", while current location 12 gives "12 *
            ' Kitchen".
            If p < 10 Then loc = loc & "  "
            If p = Location_ID Then loc = loc & " * " Else loc = loc & "    "
            loc = loc & LocationNames(Bar_ID, p)
            ' A trailing double asterisk marks a location whose LocationCounts entry is set.
            If LocationCounts(p) Then loc = loc & " **"
            LocList.Items.Add(loc)
        Next
        LocList.EndUpdate()

        If LocList.Items.Count > 0 Then
            ' Location_ID is used as a one-based position, so it must lie between 1 and the number
            ' of locations.
            LocList.SelectedIndex = Location_ID - 1
        Else
            MsgBox("No locations defined", MsgBoxStyle.Exclamation, "CalsaVex Food")
        End If

        If LocList.SelectedIndex <> -1 Then
            'get the number from the selected location
            j = InStr(LocList.SelectedItem, " ")
            ' InStr finds the first space and Left keeps text up to it, so "12 * Kitchen" gives j
            ' = 3, then "12 ", which Val reads as 12.
            n = Val(Microsoft.VisualBasic.Left(LocList.SelectedItem, j))
            If LocationCounts(n) Then AddButton.Enabled = False Else AddButton.Enabled = True
        End If
        ' When nothing is selected n stays 0, so editlocnum becomes 0.
        editlocnum = n
    End Function

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        change_loc()
    End Sub

    Private Sub LocList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LocList.KeyDown
        If e.KeyCode = Keys.Enter Then
            change_loc()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Function change_loc() As Integer

        Dim j, n As Integer
        Dim ans As Integer
        Dim loc As String

        If LocList.SelectedIndex <> -1 Then
            'get the number from the selected location
            j = InStr(LocList.SelectedItem, " ")
            n = Val(Microsoft.VisualBasic.Left(LocList.SelectedItem, j))
            If n = Location_ID Then
                MsgBox("You are already counting " & LocationNames(Bar_ID, n), MsgBoxStyle.Exclamation, "CalsaVex Food")
            Else
                ' Refuses a number beyond the bar's location count or one with a blank name.
                If n <= Bars(Bar_ID).Num_Locations And LocationNames(Bar_ID, n) <> "" Then
                    ans = MsgBox("Do you really want to change to" & vbCrLf & LocationNames(Bar_ID, n) & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "CalsaVex Food")
                    If ans = vbYes Then
                        Location_Name = LocationNames(Bar_ID, n)
                        Location_ID = n
                        ' The audit entry is written after the switch, so it records the new
                        ' number and name before the backup is copied and Count_Since_Flag is
                        ' reset.
                        write_AuditTrail_File("Change Loc - " & Location_ID & " - " & Location_Name & " - " & Format(Now, "d MMM H:mm"))
                        copy_files_to_backup(outlet_id, "A"c, False)
                        Count_Since_Flag = 0
                        Close()
                    End If
                End If
            End If
        Else
            MsgBox("You must select a new location", MsgBoxStyle.Exclamation, "CalsaVex Food")
        End If
    End Function

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim newform As New EditLocation
        newform.ShowDialog()
        newform.Dispose()
        newform = Nothing
        ' Rebuilds the list so changes made in the editor appear.
        load_locations()
    End Sub

    Private Sub LocList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocList.SelectedIndexChanged
        Dim j, id As Integer

        If LocList.SelectedIndex <> -1 Then
            'get the number from the selected location
            j = InStr(LocList.SelectedItem, " ")
            id = Val(Microsoft.VisualBasic.Left(LocList.SelectedItem, j))
            If LocationCounts(id) Then AddButton.Enabled = False Else AddButton.Enabled = True
        End If
        ' As in load_locations, id stays 0 when no item is selected.
        editlocnum = id
    End Sub

End Class
