' Dialog for counting whole packs of the current product. Load titles it and resets the shared
' amounts. Enter converts the typed pack count, scaled by bcfactor, into new_Items and new_Units.
' Escape discards the amounts and closes.
Option Explicit On

Public Class Packs

    Private Sub Items_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Items.KeyDown
        If e.KeyCode = Keys.Enter Then Process_Items()
        If e.KeyCode = Keys.Escape Then
            ' Escape clears the pending amounts and count_added so no count is recorded.
            new_Items = 0 : new_Units = 0
            count_added = False
            Me.Close()
        End If
    End Sub

    Public Sub Process_Items()
        If IsNumeric(Items.Text) Or Items.Text = "" Then
            ' An empty entry counts as zero packs, while a fractional entry is rejected.
            If Items.Text <> "" AndAlso CDbl(Items.Text) <> Fix(CDbl(Items.Text)) Then
                Beep()
                MsgBox("You must enter a whole number" & vbLf & _
                       "or hit On/Esc to cancel.", _
                       MsgBoxStyle.Exclamation, "CalsaVex Food")
                Items.Text = ""
            Else
                Dim x! : If Items.Text = "" Then x = 0.0 Else x = CDbl(Items.Text)
                ' For example, 1.5 packs with bcfactor 3 gives 4.5, so new_Items is 4 and the
                ' remaining 0.5 is turned into units below.
                new_Items = Fix(x * bcfactor)
                If Products(prod_index).SizeNumber = 1 Then
                    ' With a SizeNumber of 1, the fraction is scaled by 1000, so 0.5 becomes 500.
                    new_Units = (x * bcfactor - new_Items) * 1000.0!
                Else
                    new_Units = (x * bcfactor - new_Items) * Products(prod_index).SizeNumber
                End If
                new_items_multiplier = 1
                LocationCounts(Location_ID) = True : count_added = True : CountsMade = True : Me.Close()
            End If
        Else
            Beep()
            MsgBox("You must enter whole a number" & vbLf & _
                   "or hit On/Esc to cancel.", _
                   MsgBoxStyle.Exclamation, "CalsaVex Food")
            Items.Text = ""
        End If

    End Sub

    Private Sub Packs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Products(prod_index).Description
        Me.Top = 225 : Me.Left = 3
        new_Items = 0 : new_Units = 0
        Items.Text = ""
        ItemsLabel.Text = "Pack of " & bcfactor.ToString & "*" & Products(prod_index).SizeDesc
    End Sub

End Class
