''' <summary>
''' Provides an on-screen keyboard form that collects text into shared variables, which the caller
''' reads after the form closes. On load it picks a layout from the shared searching flag, fills a
''' grid of key characters and hooks every Label to the form's tap handlers. A MouseDown handler
''' records where the tap fell, and Keyboard_Click turns that position into a row and column to look
''' up the character. Outside search mode characters go through SendKeys to the focused text box; in
''' search mode they are appended to KBTextBox directly. The form ends by setting kb_entry plus one
''' search flag, or kb_escape, so callers must inspect those once it returns.
''' </summary>
Public Class Keyboard
    ''' <summary>
    ''' Grid of key characters indexed (row, column); row 0 and column 0 are never filled, so a tap
    ''' outside the keys looks up "".
    ''' </summary>
    Dim letters(10, 10) As String
    ''' <summary>
    ''' Last tap position in form coordinates, written by the MouseDown handlers and read by
    ''' Keyboard_Click, so a MouseDown must come before each Click.
    ''' </summary>
    Dim xpos, ypos As Long
    Dim row_no, y_row1, y_row2, y_row3, y_row4, y_row5, y_row6, y_row7 As Integer
    Dim col_no, x_col1, x_col2, x_col3, x_col4, x_col5, x_col6, x_col7 As Integer
    ''' <summary>
    ''' Caret position saved on each key press so TextChanged can put it back after rejecting an
    ''' edit.
    ''' </summary>
    Public cursor_position As Integer
    ''' <summary>
    ''' True shows and sends upper case; it is reset to True on every load.
    ''' </summary>
    Dim shift_on As Boolean
    Const row_height As Integer = 25
    Dim previous_text As String   'Used to store previous value of textbox

    ''' <summary>
    ''' Escape and Enter close without setting a search flag; Enter is ignored in search mode, so a
    ''' search must finish through F1, F2 or a search button.
    ''' </summary>
    Private Sub Keyboard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            kb_escape = True
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter Then
            If searching = False Then
                kb_entry = KBTextBox.Text
                Me.Close()
            End If
        End If
        If e.KeyCode = Keys.Back Then
        End If

        ' F1 or the period key acts as the code search button and keeps its 5 character limit: a 6
        ' character entry shows the message and leaves the form open.
        If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
            If searching = True Then
                If Len(KBTextBox.Text) > 5 Then
                    MsgBox("Code search must be a maximum of 5 characters", , "CalsaVex")
                Else
                    kb_entry = KBTextBox.Text
                    code_search = True
                    Me.Close()
                End If
            End If
        ElseIf e.KeyCode = Keys.F2 Then
            If searching = True Then
                kb_entry = KBTextBox.Text
                desc_search = True
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Worked example: a tap at (100, 90) is inside the 87–112 band, giving row 3, and is left of
    ''' 125 but not of 95, giving column 4, so ch is "D".
    ''' </summary>
    Private Sub Keyboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Row 1 needs no lower check because the branch above already took y below 30; a y between
        ' bands, such as 56 (after 54 and before 58), falls to row 0.
        If ypos < y_row1 Then
            row_no = 0
        ElseIf ypos < y_row1 + row_height Then
            row_no = 1
        ElseIf y_row2 <= ypos And ypos <= y_row2 + row_height Then
            row_no = 2
        ElseIf y_row3 <= ypos And ypos <= y_row3 + row_height Then
            row_no = 3
        ElseIf y_row4 <= ypos And ypos <= y_row4 + row_height Then
            row_no = 4
        ElseIf y_row5 <= ypos And ypos <= y_row5 + row_height Then
            row_no = 5
        ElseIf y_row6 <= ypos And ypos <= y_row6 + row_height Then
            row_no = 6
        ElseIf y_row7 <= ypos And ypos <= y_row7 + row_height Then
            row_no = 7
        Else
            row_no = 0
        End If

        ' Columns have no gaps: each x_colN is the right edge of column N, and an x of 215 or more
        ' gives column 0, whose entries are "".
        If xpos < x_col1 Then
            col_no = 1
        ElseIf xpos < x_col2 Then
            col_no = 2
        ElseIf xpos < x_col3 Then
            col_no = 3
        ElseIf xpos < x_col4 Then
            col_no = 4
        ElseIf xpos < x_col5 Then
            col_no = 5
        ElseIf xpos < x_col6 Then
            col_no = 6
        ElseIf xpos < x_col7 Then
            col_no = 7
        Else
            col_no = 0
        End If
        ' Row 0 means the tap missed every row band, so nothing is typed.
        If row_no = 0 Then
            Exit Sub
        End If
        Dim ch As String
        ch = letters(row_no, col_no)
        ' "#" clears the box at any length, before the length limit is checked.
        If ch = "#" Then
            KBTextBox.Text = ""
            Exit Sub
        End If
        ' At the limit only the control keys pass: "$" still deletes and "&" still finishes, while
        ' any other key shows the message.
        If KBTextBox.Text.Length = kb_max_length Then
            If ch <> "&" And ch <> "$" And ch <> "#" Then
                MsgBox("This input is limited to " + kb_max_length.ToString + " characters", , "Error")
                Exit Sub
            End If
        End If

        If searching = False Then 'This section sends text direct to program
            ' Under Mono a tap between the keys gives the form's first button the focus.
            KBTextBox.Focus()
            If ch = "&" Then      'Enter (for multiline textboxes)
                kb_entry = KBTextBox.Text
                Me.Close()
            ElseIf ch = "$" Then    'Backspace
                SendKeys.SendBackspace()
            Else
                ' Grid entries are stored upper case, so the case sent follows shift_on rather
                ' than the stored character.
                If shift_on = True Then
                    SendKeys.SendInput(UCase(ch))
                Else
                    SendKeys.SendInput(LCase(ch))
                End If
            End If
        Else 'This section sends text to search textbox
            If ch = "&" Then      'ENTER
                ' In search mode the Enter key types nothing; F1, F2 or a search button finishes
                ' the entry instead.
                ch = ""
            ElseIf ch = "$" Then    'BACKSPACE
                ' Guarded so a backspace on an empty box never asks Left for -1 characters.
                If Len(KBTextBox.Text) > 0 Then
                    KBTextBox.Text = Strings.Left(KBTextBox.Text, Len(KBTextBox.Text) - 1)
                End If
            Else
                If shift_on = True Then
                    KBTextBox.Text = KBTextBox.Text + UCase(ch)
                Else
                    KBTextBox.Text = KBTextBox.Text + LCase(ch)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every output flag and kb_entry is cleared before showing, so values left by an earlier use
    ''' of the form are not read as this session's result.
    ''' </summary>
    Private Sub Keyboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        kb_escape = False
        kb_entry = ""
        Me.Text = "Enter text"
        KBTextBox.Text = kb_init_text
        code_search = False
        desc_search = False
        bin_search = False
        sect_search = False
        sect_desc_search = False
        count_order_search = False
        ' Search mode shows the search buttons and hides Enter, Shift and the period key;
        ' set_letters matches this by blanking the period key's character.
        If searching = True Then
            CodeButton.Visible = True
            DescButton.Visible = True
            BinButton.Visible = True
            SecButton.Visible = True
            SecDescButton.Visible = True
            ' The button colour mirrors filterBarcodes: red while filtering is on.
            If filterBarcodes = True Then
                NoBarcodesButton.ForeColor = System.Drawing.Color.Red()
            Else
                NoBarcodesButton.ForeColor = System.Drawing.Color.Black()
            End If
            NoBarcodesButton.Visible = True
            If search_screen_open = True Or importing = True Then
                CountOrderButton.Visible = False
            Else
                CountOrderButton.Visible = True
            End If
            Enter.Visible = False
            ShiftButton.Visible = False
            LetterDot.Visible = False
        Else
            CodeButton.Visible = False
            DescButton.Visible = False
            BinButton.Visible = False
            SecButton.Visible = False
            SecDescButton.Visible = False
            CountOrderButton.Visible = False
            NoBarcodesButton.Visible = False
            Enter.Visible = True
            ShiftButton.Visible = True
            LetterDot.Visible = True
        End If

        ' shift_on is set before reset_letters so the labels start in upper case; set_letters
        ' reads searching to decide what the period key types.
        shift_on = True
        reset_letters()
        ' Top edge of each row band in pixels; with row_height 25, row 2 spans 58–83 inclusive and
        ' row 1 spans 30–54.
        y_row1 = 30 : y_row2 = 58 : y_row3 = 87 : y_row4 = 116 : y_row5 = 145 : y_row6 = 174 : y_row7 = 203
        ' Right edge of each column: column 1 is x below 35, column 2 is 35–64, and so on until
        ' column 7 ends before 215.
        x_col1 = 35 : x_col2 = 65 : x_col3 = 95 : x_col4 = 125 : x_col5 = 155 : x_col6 = 185 : x_col7 = 215
        set_letters()
        ' A key is a Label, which takes the tap itself on the desktop framework (on the handheld's,
        ' the tap reaches the form): it is handed on to the form's handlers.
        For Each key In Me.Controls.OfType(Of Label)()
            AddHandler key.MouseDown, AddressOf Key_MouseDown
            AddHandler key.Click, AddressOf Keyboard_Click
        Next
        KBTextBox.Focus()                                                         'This makes the cursor flash
        ' The caret goes after the initial text so typing appends to it.
        KBTextBox.SelectionStart = KBTextBox.Text.Length
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the grid. "$" is backspace, "#" clear, "&amp;" enter and " " space;
    ''' these keys span two columns, so columns 6–7 of rows 1, 2 and 7 and columns 1–2 of row 7 hold
    ''' the same character.
    ''' </summary>
    Private Function set_letters() As Integer
        Dim r, c As Integer
        For r = 0 To 9
            For c = 0 To 9
                letters(r, c) = ""
            Next c
        Next r
        letters(1, 1) = "1"
        letters(1, 2) = "2"
        letters(1, 3) = "3"
        letters(1, 4) = "4"
        letters(1, 5) = "5"
        letters(1, 6) = "$"
        letters(1, 7) = "$"
        letters(2, 1) = "6"
        letters(2, 2) = "7"
        letters(2, 3) = "8"
        letters(2, 4) = "9"
        letters(2, 5) = "0"
        letters(2, 6) = "#"
        letters(2, 7) = "#"
        letters(3, 1) = "A"
        letters(3, 2) = "B"
        letters(3, 3) = "C"
        letters(3, 4) = "D"
        letters(3, 5) = "E"
        letters(3, 6) = "F"
        letters(3, 7) = "G"
        letters(4, 1) = "H"
        letters(4, 2) = "I"
        letters(4, 3) = "J"
        letters(4, 4) = "K"
        letters(4, 5) = "L"
        letters(4, 6) = "M"
        letters(4, 7) = "N"
        letters(5, 1) = "O"
        letters(5, 2) = "P"
        letters(5, 3) = "Q"
        letters(5, 4) = "R"
        letters(5, 5) = "S"
        letters(5, 6) = "T"
        letters(5, 7) = "U"
        letters(6, 1) = "V"
        letters(6, 2) = "W"
        letters(6, 3) = "X"
        letters(6, 4) = "Y"
        letters(6, 5) = "Z"
        ' In search mode the period key maps to "", so a tap on it types nothing.
        If searching = True Then
            letters(6, 7) = ""
        Else
            letters(6, 7) = "."
        End If
        letters(7, 1) = " "
        letters(7, 2) = " "
        letters(7, 6) = "&"
        letters(7, 7) = "&"
    End Function
    ''' <summary>
    ''' Only relabels the letter keys; the character typed comes from the letters grid and shift_on,
    ''' not from these labels.
    ''' </summary>
    Private Function reset_letters() As Integer
        If shift_on = True Then
            LetterA.Text = "A" : LetterB.Text = "B" : LetterC.Text = "C" : LetterD.Text = "D" : LetterE.Text = "E"
            LetterF.Text = "F" : LetterG.Text = "G" : LetterH.Text = "H" : LetterI.Text = "I" : LetterJ.Text = "J"
            LetterK.Text = "K" : LetterL.Text = "L" : LetterM.Text = "M" : LetterN.Text = "N" : LetterO.Text = "O"
            LetterP.Text = "P" : LetterQ.Text = "Q" : LetterR.Text = "R" : LetterSS.Text = "S" : LetterT.Text = "T"
            LetterU.Text = "U" : LetterV.Text = "V" : LetterW.Text = "W" : LetterX.Text = "X" : LetterY.Text = "Y" : LetterZ.Text = "Z"
        Else
            LetterA.Text = "a" : LetterB.Text = "b" : LetterC.Text = "c" : LetterD.Text = "d" : LetterE.Text = "e"
            LetterF.Text = "f" : LetterG.Text = "g" : LetterH.Text = "h" : LetterI.Text = "i" : LetterJ.Text = "j"
            LetterK.Text = "k" : LetterL.Text = "l" : LetterM.Text = "m" : LetterN.Text = "n" : LetterO.Text = "o"
            LetterP.Text = "p" : LetterQ.Text = "q" : LetterR.Text = "r" : LetterSS.Text = "s" : LetterT.Text = "t"
            LetterU.Text = "u" : LetterV.Text = "v" : LetterW.Text = "w" : LetterX.Text = "x" : LetterY.Text = "y" : LetterZ.Text = "z"
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Taps landing on the form itself already arrive in form coordinates.
    ''' </summary>
    Private Sub Keyboard_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        xpos = e.X : ypos = e.Y
    End Sub

    Private Sub Key_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The tap's place on the form, for Keyboard_Click.
        xpos = sender.Left + e.X : ypos = sender.Top + e.Y
    End Sub


    ''' <summary>
    ''' Flips case and relabels the keys; focus returns to the text box so the caret keeps showing.
    ''' </summary>
    Private Sub ShiftButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShiftButton.Click
        shift_on = Not shift_on
        reset_letters()
        KBTextBox.Focus()                                                         'This makes the cursor flash
    End Sub

    ''' <summary>
    ''' Bin and code searches reject more than 5 characters and keep the form open; the description
    ''' searches have no length check.
    ''' </summary>
    Private Sub BinButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BinButton.Click
        If Len(KBTextBox.Text) > 5 Then
            MsgBox("Bin number search must be a maximum of 5 characters", , "CalsaVex")
        Else
            kb_entry = KBTextBox.Text
            bin_search = True
            Me.Close()
        End If
    End Sub

    Private Sub CodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeButton.Click
        If Len(KBTextBox.Text) > 5 Then
            MsgBox("Code search must be a maximum of 5 characters", , "CalsaVex")
        Else
            kb_entry = KBTextBox.Text
            code_search = True
            Me.Close()
        End If
    End Sub

    Private Sub DescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescButton.Click
        kb_entry = KBTextBox.Text
        desc_search = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Accepts only numbers from 1 to 20 inclusive: "7" closes with sect_search set, "0" or "21"
    ''' shows the range message, and "abc" fails the IsNumeric check first.
    ''' </summary>
    Private Sub SecButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecButton.Click
        If Not IsNumeric(KBTextBox.Text) Then
            MsgBox("Section number search must be a number", , "CalsaVex")
            Exit Sub
        End If
        If Val(KBTextBox.Text) < 1 Or Val(KBTextBox.Text) > 20 Then
            MsgBox("Section number must be between 1 and 20", , "CalsaVex")
            Exit Sub
        End If
        kb_entry = KBTextBox.Text
        sect_search = True
        Me.Close()
    End Sub

    Private Sub SecDescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecDescButton.Click
        kb_entry = KBTextBox.Text
        sect_desc_search = True
        Me.Close()
    End Sub

    Private Sub CountOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountOrderButton.Click
        kb_entry = KBTextBox.Text
        count_order_search = True
        Me.Close()
    End Sub

    Private Sub KBTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles KBTextBox.LostFocus
    End Sub

    ''' <summary>
    ''' Rejected text is rolled back to the copy and caret saved by KBTextBox_KeyDown.
    ''' </summary>
    Private Sub KBTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles KBTextBox.TextChanged
        If isAlpha(KBTextBox.Text) = False Then
            MsgBox("Only alphanumeric, space and "".""" + " are allowed")
            KBTextBox.Text = previous_text
            KBTextBox.SelectionStart = cursor_position
        End If
    End Sub

    ''' <summary>
    ''' Runs before the key changes the text, so these hold the state to restore if TextChanged
    ''' rejects the edit.
    ''' </summary>
    Private Sub KBTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles KBTextBox.KeyDown
        previous_text = KBTextBox.Text
        cursor_position = KBTextBox.SelectionStart
    End Sub

    ''' <summary>
    ''' Toggles the barcode filter without closing the form; the colour follows the flag the same
    ''' way as on load.
    ''' </summary>
    Private Sub NoBarcodesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoBarcodesButton.Click

        If filterBarcodes = True Then
            NoBarcodesButton.ForeColor = System.Drawing.Color.Black()
            filterBarcodes = False
        Else
            NoBarcodesButton.ForeColor = System.Drawing.Color.Red()
            filterBarcodes = True
        End If

    End Sub

End Class
