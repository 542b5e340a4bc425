' Collects a stock count for the product at Products(prod_index), either as one decimal quantity
' or as whole items plus loose units, and returns it through shared variables. Load zeroes
' new_Items and new_Units, resets new_items_multiplier to 1, and may preset Items from
' count_first_digit. Enter in Items runs Process_Items, which strips an optional "x" multiplier
' and then either finishes (single-size products) or moves focus to Units. Enter in Units runs
' Process_Units to finish. Finishing sets LocationCounts(Location_ID), CountsMade and count_added
' before closing; Escape in Items zeroes the results and clears count_added.
Option Strict Off
Option Explicit On
Public Class ItemsUnits
    ''' <summary>
    ''' Stays True until some other key reaches Items or a preset digit is loaded; while True, F1 or
    ''' period replaces the box text instead of appending to it.
    ''' </summary>
    Private firstdigit As Boolean
    Private multiplier As Boolean


    Private Sub ItemsUnits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Products(prod_index).Description
        Me.Top = 225
        Me.Left = 10
        ' Results start at zero and the multiplier at 1, so values left over from an earlier count
        ' don't carry into this one.
        new_Items = 0 'Disable override
        new_Units = 0
        new_items_multiplier = 1
        multiplier = False
        Items.Text = ""
        Units.Text = ""
        firstdigit = True
        ItemsLabel.Text = Products(prod_index).SizeDesc
        ' A SizeNumber of 1 means the product is counted as a single decimal quantity, so the
        ' Units box is not needed.
        If Products(prod_index).SizeNumber = 1 Then
            UnitsLabel.Visible = False
            Units.Visible = False 'Invisible for decimal single item products
        End If
        ' count_first_digit holds a key typed before this form opened; it is cleared at the end so
        ' it is applied only once.
        If count_first_digit <> "" Then
            firstdigit = False
            'Handles first digit in counting
            If Products(prod_index).SizeNumber = 1 Then
                'Preset items
                If count_first_digit = "." Then
                    ' A leading "." is turned into "0." so the text stays numeric, e.g. typing .5
                    ' ends as 0.5.
                    count_first_digit = "0."
                End If
                Items.Focus()
                Items.Text = count_first_digit
                Items.SelectionLength = 0
                Items.SelectionStart = Len(Items.Text)
            Else
                'Preset units
                If count_first_digit <> "." Then
                    Items.Focus()
                    Items.Text = count_first_digit
                    Items.SelectionLength = 0
                    Items.SelectionStart = 1
                Else
                    ' For multi-size products a leading "." means no whole items, so Items is set
                    ' to 0 and entry starts in Units.
                    Items.Text = "0"
                    Me.ActiveControl = Units
                End If
            End If
            count_first_digit = ""
        End If
    End Sub

    Private Sub Items_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Items.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then

            Main.Barcode.Text = ""
            bcfactor = 1
            Process_Items() 'Remove carriage return from entry
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape Then

            new_Items = 0
            new_Units = 0
            count_added = False
            Me.Close()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Or e.KeyCode = System.Windows.Forms.Keys.OemPeriod Then

            ' For multi-size products F1 or period acts like Enter and moves on to Units.
            If Products(prod_index).SizeNumber > 1 Then
                Process_Items()
                e.Handled = False
            Else
                If e.KeyCode = System.Windows.Forms.Keys.F1 Then
                    If firstdigit Then
                        Items.Text = "0."
                    Else
                        Items.Text = Items.Text & "."
                    End If
                Else
                    ' The period key is not marked handled here, so the text box can still insert
                    ' the typed character after this text.
                    If firstdigit Then
                        Items.Text = "0"
                    Else
                        Items.Text = Items.Text & ""
                    End If
                End If
                Items.SelectionStart = Items.TextLength
            End If
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F2 Then

            ' F2 appends "x"; the digits typed after it become the item multiplier.
            Items.Text = Items.Text & "x" 'Add multiplier to entry box
            Items.SelectionStart = Items.TextLength
            multiplier = True
        Else
            firstdigit = False
        End If
    End Sub

    Sub Process_Items()
        Dim Value As Single
        Dim MultString As String
        Dim MultPos As Integer
        Dim proceed As Boolean
        proceed = False
        'Process multiplier

        MultPos = InStr(Items.Text, "x")
        If MultPos Then
            'Stripping multiplier out of items entry
            MultString = Right(Items.Text, Len(Items.Text) - MultPos)
            If IsNumeric(MultString) Then
                Value = CType(Val(MultString), Single)
                If Value > 0 Then
                    If (Value - Int(Value)) = 0 Then
                        ' If any multiplier check fails, proceed stays False and the entry is left
                        ' in the box for correction.
                        new_items_multiplier = MultString
                        Items.Text = Left(Items.Text, MultPos - 1) 'Strip out multiplier
                        proceed = True
                    Else
                        MsgBox("Multiplier must be a whole number", MsgBoxStyle.Exclamation, "CalsaVex Food")
                    End If
                Else
                    MsgBox("Multiplier must be a positive number", MsgBoxStyle.Exclamation, "CalsaVex Food")
                End If
            Else
                MsgBox("You must enter a number for the multiplier", MsgBoxStyle.Exclamation, "CalsaVex Food")
            End If
        Else
            proceed = True 'no multiplier available.
        End If
        If proceed Then
            'Process number of items.
            If IsNumeric(Items.Text) Or Items.Text = "" Then
                If Items.Text = "" Then
                    Value = 0
                Else
                    Value = CType(Val(Items.Text), Single)
                End If
                new_Units = 0
                If Products(prod_index).SizeNumber = 1 Then
                    ' Fix truncates toward zero. For 2.25, new_Items is 2 and new_Units is 250,
                    ' the fraction in thousandths; for -2.25, they are -2 and -250.
                    new_Items = Fix(Value)
                    If Value <> Int(Value) Then
                        'Holds decimal part of value
                        new_Units = CInt((Math.Abs(Value) - Int(Math.Abs(Value))) * 1000)
                        If Value < 0 Then new_Units = -new_Units
                    End If
                    LocationCounts(Location_ID) = True
                    count_added = True
                    CountsMade = True
                    Me.Close()
                Else
                    new_Items = Fix(Value)
                    If new_items_multiplier <> 1 Then
                        ' The multiplier is put back so the box still shows "12x3" while units are
                        ' being entered.
                        Items.Text = Items.Text & "x" & CStr(new_items_multiplier)
                    End If
                    ' new_Items is already set above even when the value has a fraction; the
                    ' message keeps the user in Items to retype it.
                    If Value - Int(Value) = 0 Then

                        Units.Focus()
                        Units.Text = ""
                    Else
                        Beep()
                        MsgBox("You must enter a whole number" & Chr(10) & "for an multiple item.", MsgBoxStyle.Exclamation, "CalsaVex Food")
                    End If
                End If
            Else
                Beep()
                MsgBox("You must enter a number" & Chr(10) & "or hit On/Esc to cancel.", MsgBoxStyle.Exclamation, "CalsaVex Food")
                Items.Text = ""
            End If
        End If
    End Sub

    Private Sub Units_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Units.GotFocus

    End Sub

    Private Sub Units_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Units.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then

            Process_Units()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape Then

            ' Escape here does not close the form; it clears Units and returns to Items.
            Units.Text = ""
            Items.Focus()
        End If
    End Sub

    Sub Process_Units()
        If IsNumeric(Units.Text) Or Units.Text = "" Then

            Dim Value As Single
            If Units.Text = "" Then
                Value = 0
            Else
                Value = CType(Val(Units.Text), Single)
            End If
            ' Units must be whole, and an empty box counts as zero. Entering 5 gives new_Units 5
            ' and keeps the new_Items value set by Process_Items.
            If Value - Int(Value) = 0 Then
                new_Units = Fix(Value)
                LocationCounts(Location_ID) = True
                CountsMade = True
                count_added = True
                Me.Close()
            Else
                Beep()
                MsgBox("You must enter a whole number" & Chr(10) & "for an individual item.", MsgBoxStyle.OkOnly, "CalsaVex Food")
            End If
        Else
            Beep()
            MsgBox("You must enter a number" & Chr(10) & "or hit On/Esc to cancel.")
            Units.Text = ""
        End If
    End Sub
End Class
