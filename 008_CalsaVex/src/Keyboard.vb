''' <summary>
''' An on-screen keyboard form that collects one line of text and hands it back through shared
''' fields on CalsaVex: kb_entry for the text, kb_escape for a cancel, and one of four search flags.
''' A mouse press stores the pointer position, and the form-level click that follows maps it onto a
''' row and column of the letters grid. In search mode a key edits the text box and the window title
''' directly; otherwise it is passed to SendKeys. Load must run first, because it clears the result
''' fields, chooses which buttons show, sets the key boundaries and fills the grid.
''' </summary>
Public Class Keyboard
    ''' <summary>
    ''' Key grid indexed (row, column) and filled by set_letters. "$" is backspace, "#" clears the
    ''' box and "&amp;" is enter. Any cell left empty yields "", so clicking there adds no
    ''' character.
    ''' </summary>
    Dim letters(10, 10) As String
    ''' <summary>
    ''' Set by Keyboard_MouseDown and read by Keyboard_Click, because the click event itself carries
    ''' no coordinates.
    ''' </summary>
    Dim xpos As Long
    Dim ypos As Long
    Dim row_no As Integer
    ''' <summary>
    ''' Top pixel edge of each key row, assigned in Keyboard_Load. Each row covers row_height pixels
    ''' from its edge.
    ''' </summary>
    Dim y_row1 As Integer
    Dim y_row2 As Integer
    Dim y_row3 As Integer
    Dim y_row4 As Integer
    Dim y_row5 As Integer
    Dim y_row6 As Integer
    Dim y_row7 As Integer
    Dim col_no As Integer
    ''' <summary>
    ''' Right pixel edge (exclusive) of each key column. A click left of x_col1 counts as column 1.
    ''' </summary>
    Dim x_col1 As Integer
    Dim x_col2 As Integer
    Dim x_col3 As Integer
    Dim x_col4 As Integer
    Dim x_col5 As Integer
    Dim x_col6 As Integer
    Dim x_col7 As Integer
    ''' <summary>
    ''' Caret position captured before a keystroke so that a rejected edit can put the caret back.
    ''' </summary>
    Public cursor_position As Integer
    ''' <summary>
    ''' Chooses UCase or LCase when a grid letter is typed. The grid itself always stores uppercase.
    ''' </summary>
    Dim shift_on As Boolean
    Private Const row_height As Integer = 25
    ''' <summary>
    ''' Text box contents from just before the last key press, restored when the new text is
    ''' rejected.
    ''' </summary>
    Dim previous_text As String

    ''' <summary>
    ''' Escape and Enter mirror the Cancel and Enter keys outside search mode. In search mode Enter
    ''' does nothing, so a search must go through F1, F2 or the search buttons.
    ''' </summary>
    Private Sub Keyboard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            CalsaVex.kb_escape = True
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter AndAlso searching = False Then
            CalsaVex.kb_entry = KBTextBox.Text
            Me.Close()
        End If

        If e.KeyCode = Keys.Back Then
        End If

        ' F1 or "." starts a code search with the same five-character limit as CodeButton. When
        ' not searching, these keys fall through with no effect.
        If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
            If searching = True Then
                If Len(KBTextBox.Text) > 5 Then
                    MsgBox("Code search must be a maximum of 5 characters", MsgBoxStyle.ApplicationModal, "CalsaVex Food")
                Else
                    CalsaVex.kb_entry = KBTextBox.Text
                    code_search = True
                    Me.Close()
                End If
            End If
        ElseIf e.KeyCode = Keys.F2 AndAlso searching = True Then
            CalsaVex.kb_entry = KBTextBox.Text
            desc_search = True
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Example: a click at (100, 120). 120 lies in 116..141, so the row is 4; 100 is not below 95
    ''' but is below 125, so the column is 4, and letters(4, 4) gives "K".
    ''' </summary>
    Private Sub Keyboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' The bands leave gaps (55..57, 84..86 and so on). A y value in a gap, above 30 or below
        ' row 7 reaches row 0 and is ignored.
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

        ' An x of 215 or more gives column 0. That grid cell is empty, so the click types nothing
        ' rather than being rejected.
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

        If row_no = 0 Then
            Exit Sub
        End If

        Dim LetterEntry As String
        LetterEntry = letters(row_no, col_no)
        ' Clear is handled before the length check so that it still works when the box is full.
        If LetterEntry = "#" Then
            KBTextBox.Text = ""
            Exit Sub
        End If
        ' At the limit only the control markers may pass, so backspace and enter still work.
        If KBTextBox.Text.Length = kb_max_length And Not (LetterEntry = "&" Or LetterEntry = "$" Or LetterEntry = "#") Then
            MsgBox("This input is limited to " + kb_max_length.ToString + " characters", MsgBoxStyle.ApplicationModal, "Error")
            Exit Sub
        End If
        ' In search mode the typed text is also mirrored into the window title, which starts as
        ' "Enter text". Backspace therefore trims the last character of both.
        If searching Then
            If LetterEntry = "&" Then
                ' The on-screen enter key has no meaning while searching, because the search
                ' buttons submit instead.
                LetterEntry = "" ' discard input
            ElseIf LetterEntry = "$" Then
                If Len(KBTextBox.Text) > 0 Then
                    KBTextBox.Text = Microsoft.VisualBasic.Left(KBTextBox.Text, Len(KBTextBox.Text) - 1)
                    Me.Text = Microsoft.VisualBasic.Left(Me.Text, Len(Me.Text) - 1)
                End If
            ElseIf shift_on = True Then
                Me.Text = Me.Text + UCase(LetterEntry)
                KBTextBox.Text = KBTextBox.Text + UCase(LetterEntry)
            Else
                Me.Text = Me.Text + LCase(LetterEntry)
                KBTextBox.Text = KBTextBox.Text + LCase(LetterEntry)
            End If

        Else
            ' Outside search mode, keys reach the focused control through SendKeys. This is why
            ' Load and ShiftButton_Click hand focus back to KBTextBox.
            If LetterEntry = "&" Then
                CalsaVex.kb_entry = KBTextBox.Text
                Me.Close()
            ElseIf LetterEntry = "$" Then
                SendKeys.SendBackspace()
            ElseIf shift_on = True Then
                SendKeys.SendInput(UCase(LetterEntry))
            Else
                SendKeys.SendInput(LCase(LetterEntry))
            End If
        End If
    End Sub
    Private Sub Keyboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Clears the results of any earlier use so that the caller sees only this session's
        ' outcome.
        kb_escape = False
        kb_entry = ""
        Me.Text = "Enter text"
        KBTextBox.Text = CalsaVex.kb_init_text
        CalsaVex.code_search = False
        CalsaVex.desc_search = False
        CalsaVex.sect_search = False
        CalsaVex.sect_desc_search = False
        If (CalsaVex.searching) Then
            CodeButton.Visible = True
            DescButton.Visible = True
            SecButton.Visible = True
            SecDescButton.Visible = True
            If CalsaVex.filterBarcodes Then
                NoBarcodesButton.ForeColor = Color.Red
            Else
                NoBarcodesButton.ForeColor = Color.Black
            End If
            NoBarcodesButton.Visible = True
            Enter.Visible = False
            ShiftButton.Visible = False
            LetterDot.Visible = False
        Else
            CodeButton.Visible = False
            DescButton.Visible = False
            SecButton.Visible = False
            SecDescButton.Visible = False
            NoBarcodesButton.Visible = False
            Enter.Visible = True
            ShiftButton.Visible = True
            LetterDot.Visible = True
        End If
        ' Shift starts on, so reset_letters shows uppercase captions to match the first typed
        ' letters.
        shift_on = True
        reset_letters()
        y_row1 = 30
        y_row2 = 58
        y_row3 = 87
        y_row4 = 116
        y_row5 = 145
        y_row6 = 174
        y_row7 = 203
        x_col1 = 35
        x_col2 = 65
        x_col3 = 95
        x_col4 = 125
        x_col5 = 155
        x_col6 = 185
        x_col7 = 215
        ' Must follow the searching check above, because the "." cell depends on it.
        set_letters()
        KBTextBox.Focus()
        ' Places the caret after kb_init_text so that new input is appended to the starting text.
        KBTextBox.SelectionStart = KBTextBox.Text.Length

    End Sub
    ''' <summary>
    ''' Rebuilds the grid from blank cells. Cells never assigned below, such as (6, 6) and (7, 3) to
    ''' (7, 5), stay empty and type nothing.
    ''' </summary>
    Private Function set_letters() As Integer
        Dim i As Integer
        Dim j As Integer
        For i = 0 To 9
            For j = 0 To 9
                letters(i, j) = ""
            Next j
        Next i
        letters(1, 1) = "1"
        letters(1, 2) = "2"
        letters(1, 3) = "3"
        letters(1, 4) = "4"
        letters(1, 5) = "5"
        letters(1, 6) = "$"   ' backspace
        letters(1, 7) = "$"   ' backspace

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
        ' In search mode the "." key types nothing, in line with LetterDot being hidden there.
        If searching Then
            letters(6, 7) = ""
        Else
            letters(6, 7) = "."
        End If
        letters(7, 1) = " "
        letters(7, 2) = " "
        letters(7, 6) = "&" ' enter
        letters(7, 7) = "&" ' enter
    End Function
    ''' <summary>
    ''' Changes only the key captions. The typed case comes from shift_on at click time, and both
    ''' callers ignore the returned -1.
    ''' </summary>
    Private Function reset_letters() As Integer
        If shift_on Then
            LetterA.Text = "A"
            LetterB.Text = "B"
            LetterC.Text = "C"
            LetterD.Text = "D"
            LetterE.Text = "E"
            LetterF.Text = "F"
            LetterG.Text = "G"
            LetterH.Text = "H"
            LetterI.Text = "I"
            LetterJ.Text = "J"
            LetterK.Text = "K"
            LetterL.Text = "L"
            LetterM.Text = "M"
            LetterN.Text = "N"
            LetterO.Text = "O"
            LetterP.Text = "P"
            LetterQ.Text = "Q"
            LetterR.Text = "R"
            LetterSS.Text = "S"
            LetterT.Text = "T"
            LetterU.Text = "U"
            LetterV.Text = "V"
            LetterW.Text = "W"
            LetterX.Text = "X"
            LetterY.Text = "Y"
            LetterZ.Text = "Z"
        Else
            LetterA.Text = "a"
            LetterB.Text = "b"
            LetterC.Text = "c"
            LetterD.Text = "d"
            LetterE.Text = "e"
            LetterF.Text = "f"
            LetterG.Text = "g"
            LetterH.Text = "h"
            LetterI.Text = "i"
            LetterJ.Text = "j"
            LetterK.Text = "k"
            LetterL.Text = "l"
            LetterM.Text = "m"
            LetterN.Text = "n"
            LetterO.Text = "o"
            LetterP.Text = "p"
            LetterQ.Text = "q"
            LetterR.Text = "r"
            LetterSS.Text = "s"
            LetterT.Text = "t"
            LetterU.Text = "u"
            LetterV.Text = "v"
            LetterW.Text = "w"
            LetterX.Text = "x"
            LetterY.Text = "y"
            LetterZ.Text = "z"
        End If
        Return (-1)
    End Function

    ''' <summary>
    ''' MouseDown fires before Click, so the stored point is in place when Keyboard_Click reads it.
    ''' </summary>
    Private Sub Keyboard_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        xpos = e.X
        ypos = e.Y
    End Sub

    Private Sub ShiftButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShiftButton.Click
        ' The toggle takes effect on the next click and relabels the letter keys at once.
        shift_on = Not shift_on
        reset_letters()
        KBTextBox.Focus()
    End Sub

    ''' <summary>
    ''' A code search accepts at most five characters. For example, "12345" is submitted, while
    ''' "123456" shows a message and keeps the form open.
    ''' </summary>
    Private Sub CodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodeButton.Click
        If Len(KBTextBox.Text) > 5 Then
            MsgBox("Code search must be a maximum of 5 characters", MsgBoxStyle.ApplicationModal, "CalsaVex Food")
        Else
            CalsaVex.kb_entry = KBTextBox.Text
            code_search = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A description search has no length or content check here.
    ''' </summary>
    Private Sub DescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescButton.Click
        CalsaVex.kb_entry = KBTextBox.Text
        desc_search = True
        Me.Close()
    End Sub

    Private Sub SecButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecButton.Click
        ' IsNumeric rejects text such as "abc". Val then enforces 1 to 20, so "21" is refused and
        ' "3" is submitted.
        If Not IsNumeric(KBTextBox.Text) Then
            MsgBox("Section number search must be a number", MsgBoxStyle.ApplicationModal, "CalsaVex Food")
        ElseIf Val(KBTextBox.Text) < 1 Or Val(KBTextBox.Text) > 20 Then
            MsgBox("Section number must be between 1 and 20", MsgBoxStyle.ApplicationModal, "CalsaVex Food")
        Else
            CalsaVex.kb_entry = KBTextBox.Text
            sect_search = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A section description search submits whatever text is in the box, with no check.
    ''' </summary>
    Private Sub SecDescButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecDescButton.Click
        CalsaVex.kb_entry = KBTextBox.Text
        sect_desc_search = True
        Me.Close()
    End Sub

    Private Sub KBTextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Snapshots the text and caret before the key changes them, so that KBTextBox_TextChanged can
    ''' roll back.
    ''' </summary>
    Private Sub KBTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Me.previous_text = KBTextBox.Text
        Me.cursor_position = KBTextBox.SelectionStart
    End Sub

    ''' <summary>
    ''' When isAlpha rejects the new text, restores the snapshot and caret. Setting Text raises
    ''' TextChanged again, this time with the earlier text.
    ''' </summary>
    Private Sub KBTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not isAlpha(KBTextBox.Text) Then
            MsgBox("Only alphanumeric, space and ""."" are allowed")
            Me.KBTextBox.Text = Me.previous_text
            Me.KBTextBox.SelectionStart = Me.cursor_position
        End If
    End Sub

    ''' <summary>
    ''' Toggles the shared barcode filter, using red to show it is on, the same colour Load uses
    ''' when it opens the form.
    ''' </summary>
    Private Sub NoBarcodesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoBarcodesButton.Click
        If CalsaVex.filterBarcodes Then
            NoBarcodesButton.ForeColor = Color.Black
            CalsaVex.filterBarcodes = False
        Else
            NoBarcodesButton.ForeColor = Color.Red
            CalsaVex.filterBarcodes = True
        End If
    End Sub
End Class
