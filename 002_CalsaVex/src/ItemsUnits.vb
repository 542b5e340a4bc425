''' <summary>
''' Records a count of one product, chosen by prod_index, as whole items plus loose units, or as a
''' fraction worked out from a weight in grams. On load it seeds the Items box from
''' count_first_digit, which holds a key pressed before the form opened, and shows the weight
''' buttons only when MaxWeight is positive. Enter in Items runs Process_Items, which strips any "x"
''' multiplier and then either closes the form (single-size products) or moves focus to Units, where
''' Process_Units finishes the count. Results go back through shared variables such as new_Items,
''' new_Units, new_items_multiplier, count_added and CountsMade rather than through return values.
''' The gram and kilo buttons and the g/k keys all go through checkweights.
''' </summary>
Public Class ItemsUnits

    ''' <summary>
    ''' True until a key other than the handled special keys is pressed, so the decimal keys replace
    ''' the text while it is still fresh instead of appending to it.
    ''' </summary>
    Dim firstdigit As Boolean
    Dim multiplier As Boolean
    Public countOrderMode As Boolean = False

    Private Sub ItemsUnits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Products(prod_index).Description
        Me.Top = 225
        Me.Left = 10
        ' In count-order mode the pending new_Items and new_Units are kept, so an existing count
        ' can be edited instead of starting from zero.
        If Not countOrderMode Then
            new_Items = 0
            new_Units = 0
        End If

        new_items_multiplier = 1
        multiplier = False

        firstdigit = True
        ItemsLabel.Text = Products(prod_index).SizeDesc
        ' A SizeNumber of 1 means there is no split into units, so the Units box is hidden and the
        ' fraction is typed straight into Items.
        If Products(prod_index).SizeNumber = 1 Then
            UnitsLabel.Visible = False
            Units.Visible = False
        End If

        If Products(prod_index).MaxWeight > 0 Then
            GramButton.Visible = True
            KiloButton.Visible = True
        Else
            GramButton.Visible = False
            KiloButton.Visible = False
        End If

        ' Both "g" and "k" take the current scale reading as grams; any other non-empty value is
        ' the first key typed and is placed into Items.
        If count_first_digit = "g" Then
            checkweights(prod_index, Main.scaleWeight)
        ElseIf count_first_digit = "k" Then
            checkweights(prod_index, Main.scaleWeight)
        ElseIf count_first_digit <> "" Then
            firstdigit = False
            If Products(prod_index).SizeNumber = 1 Then
                ' A leading "0" is added so that the text stays numeric for Process_Items.
                If count_first_digit = "." Then
                    count_first_digit = "0."
                End If
                Items.Focus()
                Items.Text = count_first_digit
                Items.SelectionLength = 0
                Items.SelectionStart = Len(Items.Text)
            Else
                ' For multi-size products a leading "." means zero whole items, so Items becomes
                ' "0" and entry jumps straight to Units.
                If count_first_digit <> "." Then
                    Items.Focus()
                    Items.Text = count_first_digit
                    Items.SelectionLength = 0
                    Items.SelectionStart = 1
                Else
                    Items.Text = "0"
                    Me.ActiveControl = Units
                End If
            End If
            ' Cleared so that the next time the form opens it is not seeded with the same key.
            count_first_digit = ""
        End If
    End Sub
    Private Sub Items_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Items.KeyDown
        If e.KeyCode = Keys.Enter Then
            Main.Barcode.Text = ""
            bcfactor = 1
            Process_Items()
        ElseIf e.KeyCode = Keys.Escape Then 'Cancel Key
            ' Escape discards the pending values and leaves count_added False, so the caller sees
            ' that no count was made.
            new_Items = 0
            new_Units = 0
            count_added = False
            Me.Close()
        ElseIf e.KeyCode = Keys.F1 Or e.KeyCode = 190 Then
            'This is the Decimal Point Key or Period.
            If Products(prod_index).SizeNumber > 1 Then
                ' With a unit split there is no fraction, so the decimal key acts like Enter and
                ' moves on to Units.
                Process_Items()
                e.Handled = False
            Else
                If e.KeyCode = Keys.F1 Then
                    If firstdigit = True Then
                        Items.Text = "0."
                    Else
                        Items.Text &= "."
                    End If
                Else
                    ' The period key is not marked handled, so the text box still inserts its own
                    ' "." after this, which gives "0." on a fresh entry.
                    If firstdigit = True Then
                        Items.Text = "0"
                    Else
                        Items.Text &= ""
                    End If
                End If
                Items.SelectionStart = Items.TextLength
            End If
        ElseIf e.KeyCode = Keys.F2 Then
            ' F2 starts a multiplier, for example "3x6", which Process_Items splits off.
            Items.Text &= "x"
            Items.SelectionStart = Items.TextLength
            multiplier = True
        ElseIf e.KeyCode = Keys.Tab And GramButton.Visible = True Then
            GramButton_Click(sender, e)
        Else
            firstdigit = False
        End If
    End Sub
    Public Sub Process_Items()
        Dim process_now As Boolean = False
        Dim this_multiplier As String
        Dim multiple As Single
        ' InStr is 1-based and returns 0 when there is no "x".
        Dim windex As Integer = InStr(Items.Text, "x")
        If windex <> 0 Then
            ' For "3x6", windex is 2, so the multiplier is "6" and Items is cut back to "3".
            this_multiplier = Microsoft.VisualBasic.Right(Items.Text, Len(Items.Text) - windex)
            If IsNumeric(this_multiplier) Then
                multiple = Val(this_multiplier)
                If multiple > 0 Then
                    ' Only whole positive multipliers are accepted; "2.5" or "0" shows a message
                    ' and nothing is processed.
                    If multiple - Int(multiple) = 0 Then
                        new_items_multiplier = CInt(this_multiplier)
                        Items.Text = Microsoft.VisualBasic.Left(Items.Text, windex - 1)
                        process_now = True
                    Else
                        MsgBox("Multiplier must be a whole number", MsgBoxStyle.Exclamation, "CalsaVex")
                    End If
                Else
                    MsgBox("Multiplier must be a positive number", MsgBoxStyle.Exclamation, "CalsaVex")
                End If
            Else
                MsgBox("You must enter a number for the multiplier", MsgBoxStyle.Exclamation, "CalsaVex")
            End If
        Else
            process_now = True
        End If
        If process_now Then
            If IsNumeric(Items.Text) Or Items.Text = "" Then
                Dim new_stuff As Single
                If Items.Text = "" Then
                    new_stuff = 0
                Else
                    new_stuff = Val(Items.Text)
                End If
                new_Units = 0
                If Products(prod_index).SizeNumber = 1 Then
                    ' Fix truncates toward zero, and the fraction is stored as thousandths with
                    ' the same sign. For example, 2.345 gives 2 items and 345 units, and -2.345
                    ' gives -2 and -345.
                    new_Items = Fix(new_stuff)
                    If new_stuff <> Int(new_stuff) Then
                        new_Units = CInt((Math.Abs(new_stuff) - Int(Math.Abs(new_stuff))) * 1000)
                        If new_stuff < 0 Then new_Units = -new_Units
                    End If
                    LocationCounts(Bar_ID, Location_ID) = True ' This is needed for break operations
                    count_added = True
                    CountsMade = True
                    Me.Close()
                Else
                    new_Items = Fix(new_stuff)
                    If new_items_multiplier <> 1 Then
                        ' The multiplier is written back so it stays visible while units are
                        ' typed. A second Enter in Items parses it again.
                        Items.Text = Items.Text & "x" & new_items_multiplier
                    End If
                    ' A multi-size product needs a whole number of items; after a fractional entry
                    ' the focus stays in Items.
                    If new_stuff - Int(new_stuff) = 0 Then
                        Me.Units.Focus()
                        Me.Units.Text = ""
                    Else
                        Beep()
                        MsgBox("You must enter a whole number" & vbLf _
                        & "for an multiple item.", MsgBoxStyle.Exclamation, "CalsaVex")
                    End If
                End If
            Else
                Beep()
                MsgBox("You must enter a number" & vbLf & "or hit On/Esc to cancel.", MsgBoxStyle.Exclamation, "CalsaVex")
                Items.Text = ""
            End If
        End If
    End Sub
    Private Sub Units_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Units.GotFocus
    End Sub
    Private Sub Units_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Units.KeyDown
        If e.KeyCode = Keys.Enter Then 'Carriage Return
            Process_Units()
        ElseIf e.KeyCode = Keys.Escape Then 'Cancel Key
            Units.Text = ""
            Items.Focus()
        End If
    End Sub
    Public Sub Process_Units()
        ' An empty Units box counts as zero units. Only here and in the single-size branch of
        ' Process_Items is the count marked as added and the form closed.
        If IsNumeric(Me.Units.Text) Or Me.Units.Text = "" Then
            Dim new_stuff As Single
            If Me.Units.Text = "" Then
                new_stuff = 0
            Else
                new_stuff = Val(Me.Units.Text)
            End If
            If new_stuff - Int(new_stuff) = 0 Then
                new_Units = Fix(new_stuff)
                LocationCounts(Bar_ID, Location_ID) = True ' This is needed for break operations
                CountsMade = True
                count_added = True
                Me.Close()
            Else
                Beep()
                MsgBox("You must enter a whole number" & vbLf _
                & "for an individual item.", MsgBoxStyle.OkOnly, "CalsaVex")
            End If
        Else
            Beep()
            MsgBox("You must enter a number" & vbLf _
            & "or hit On/Esc to cancel.")
            Units.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The weight is in grams. It can be reduced by the optic weight, is checked against the
    ''' product's empty and full weights, and is turned into the fraction of a full product, rounded
    ''' to two places. For example, with an empty weight of 500, a full weight of 1500 and a reading
    ''' of 1000, the result is 0.5.
    ''' </summary>
    Public Sub checkweights(ByVal this_index As Integer, ByVal weight As Long)
        Dim MaxWeight As Long = Products(this_index).MaxWeight
        Dim MinWeight As Long = Products(this_index).MinWeight
        Dim OpticWeight As Long = Products(this_index).OpticWeight
        Me.Items.Focus()
        If OpticWeight > 0 Then
            If MsgBox("Does this include the weight of the optic", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                weight = weight - OpticWeight
            End If
        End If
        If weight < MinWeight Then
            MsgBox("The weight (" & weight & "g) is less than the empty weight (" & MinWeight & "g)")
            Me.Items.Text = ""
        ElseIf weight > MaxWeight Then
            MsgBox("Input weight (" & weight & "g) is greater than the full weight (" & MaxWeight & "g)")
            Me.Items.Text = ""
        Else
            ' This guards against dividing by zero or by a negative range; if the guard fails, the
            ' Items text is left unchanged.
            If MinWeight > 0 And MaxWeight > 0 And MinWeight < MaxWeight Then
                Me.Items.Text = Math.Round((weight - MinWeight) / (MaxWeight - MinWeight), 2)
            End If
            Me.Items.Select(Me.Items.Text.Length, 0)
            Me.Items.Focus()
        End If
    End Sub

    Private Sub GramButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GramButton.Click
        ' An empty or zero Items box means "read the scales". When readScales returns -1, the zero
        ' typed value is checked instead. A non-zero entry is taken as grams.
        If Val(Me.Items.Text) = 0 Then
            If readScales() = -1 Then
                checkweights(prod_index, Val(Me.Items.Text))
            Else
                checkweights(prod_index, Main.scaleWeight)
            End If
        Else
            checkweights(prod_index, Val(Me.Items.Text))
        End If
    End Sub

    Private Sub KiloButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KiloButton.Click
        ' The typed kilograms are turned into grams, so 1.2 becomes 1200, before the weight check.
        Me.Items.Text = Val(Me.Items.Text) * 1000
        checkweights(prod_index, Me.Items.Text)
    End Sub

    Private Sub GramButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GramButton.KeyDown
        ' Key presses on the buttons are passed to the Items handler, so Enter, Escape and the
        ' other keys still work when a button has focus.
        Items_KeyDown(sender, e)
    End Sub

    Private Sub KiloButton_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles KiloButton.KeyDown
        Items_KeyDown(sender, e)
    End Sub
End Class
