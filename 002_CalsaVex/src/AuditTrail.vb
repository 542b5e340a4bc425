''' <summary>
''' Shows the audit trail file in a list box and lets the user inspect its lines. On load, every
''' line of Audit_Trail_File becomes one item in Audit_Trail_List, and the last item is selected.
''' Lines starting with two spaces are treated as count entries, and parse_count_line splits them on
''' underscores. display_details shows one such entry, and the Count button scans every list item
''' for entries whose parsed field matches the selected one. Enter in the list and the Details
''' button both call display_details, while Escape and the Close button close the form.
''' </summary>
Public Class AuditTrail
    Private Sub AuditTrail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub AuditTrail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        On Error GoTo err_AuditTrail_Load

        Dim audit_trail_line As String
        Dim at_sr As IO.StreamReader
        Dim no_of_lines As Integer = 0
        at_sr = IO.File.OpenText(Audit_Trail_File)
        ' Peek returns -1 at end of file, so each line becomes one list item and no_of_lines ends
        ' equal to the number of items added.
        While (at_sr.Peek >= 0)
            audit_trail_line = at_sr.ReadLine()
            Audit_Trail_List.Items.Add(audit_trail_line)
            no_of_lines = no_of_lines + 1
        End While

        at_sr.Close()
        Audit_Trail_List.Focus()
        ' Selects the last line read, which is the most recently appended one. With an empty file
        ' this sets -1, which leaves nothing selected.
        Audit_Trail_List.SelectedIndex() = no_of_lines - 1

exit_line:
        Exit Sub

err_AuditTrail_Load:
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next
    End Sub

    Private Sub Audit_Trail_List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Audit_Trail_List.KeyDown
        If e.KeyCode = Keys.Enter Then
            display_details()
        End If
    End Sub

    Private Sub DetailsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        display_details()

    End Sub

    Private Function display_details() As Integer

        On Error GoTo err_display_details

        Dim dd_line As String = ""
        Dim dc_code As String = ""
        Dim dc_barcode As String = ""
        Dim dc_description As String = ""
        Dim dc_size As String = ""
        Dim dd_details As String = ""

        dd_line = Audit_Trail_List.SelectedItem
        ' A count line starts with exactly two spaces. Lines indented by four spaces, and all
        ' other lines, are shown trimmed as they are. If parsing fails, dd_details stays empty and
        ' an empty box is shown.
        If Strings.Left(dd_line, 2) = "  " And Not Strings.Left(dd_line, 4) = "    " Then
            ' Arguments map by position to parse_count_line's parameters. dc_description gets the
            ' text after the third underscore, dc_barcode the trimmed text before the first,
            ' dc_size the third field and dc_code the second.
            If parse_count_line(dd_line, dc_description, dc_barcode, dc_size, dc_code) Then
                dd_details = "Count" & vbCrLf & dc_description & vbCrLf & dc_barcode & vbCrLf & dc_size & vbCrLf & dc_code
            End If
        Else
            dd_details = Trim(dd_line)
        End If

        MsgBox(dd_details, MsgBoxStyle.Information, "CalsaVex")
        Audit_Trail_List.Focus()

exit_line:
        Exit Function

err_display_details:
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Function

    Private Sub CountButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CountButton.Click

        On Error GoTo err_countbutton_click

        Dim cb_line As String = ""
        Dim cb_code As String = ""
        Dim cb_barcode As String = ""
        Dim cb_description As String = ""
        Dim i As Integer
        Dim cb_details As String
        Dim ltab As Integer

        Dim count_msg As String
        Dim b_code As String = ""

        ' ltab is -1 (True) until the first match, so the first matching field starts a new line
        ' and later ones are joined with commas.
        ltab = -1

        cb_line = Audit_Trail_List.SelectedItem

        ' Unlike display_details, four-space lines are not excluded here. Any other selection ends
        ' without a message.
        If Strings.Left(cb_line, 2) = "  " Then
        Else
            GoTo exit_line
        End If

        If parse_count_line(cb_line, cb_description, cb_barcode, b_code, cb_code) Then
        Else
            GoTo exit_line
        End If

        ' count_msg saves the value returned in the first ByRef argument (the text after the third
        ' underscore), because the loop below reuses the cb_ variables and would overwrite it.
        count_msg = cb_description
        cb_details = cb_description & vbCrLf & cb_barcode & vbCrLf & b_code

        ' Every item is scanned, including the selected line itself, so its own second field
        ' always appears. For example, two matching lines with second fields 3 and 5 add "3, 5" on
        ' a new line under the header.
        For i = 0 To Audit_Trail_List.Items.Count - 1

            cb_line = Audit_Trail_List.Items(i)
            ' if the item is a count command (starts "  ")
            If Strings.Left(cb_line, 2) = "  " Then
                ' parse the count line
                If parse_count_line(cb_line, cb_description, cb_barcode, b_code, cb_code) Then
                    ' if it is the right item
                    If cb_description = count_msg Then
                        ' ltab is tested as a Boolean: -1 is True, and after the first match it
                        ' becomes False (0).
                        If ltab Then
                            cb_details = cb_details & vbCrLf & cb_code
                            ltab = False
                        Else
                            cb_details = cb_details & ", " & cb_code
                        End If
                    End If
                End If
            End If

        Next

        MsgBox(cb_details, MsgBoxStyle.Information, "CalsaVex")

exit_line:
        Exit Sub

err_countbutton_click:
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Sub

    ''' <summary>
    ''' Splits at_line at its first three underscores. Example: "  Beer_12_Pint_A1" gives desc
    ''' "Beer", count "12", sizedesc "Pint" and code "A1", and any further underscores stay in code.
    ''' Returns True only when all three are found. Otherwise it returns False, and any ByRef
    ''' arguments already set keep their new values.
    ''' </summary>
    Private Function parse_count_line(ByVal at_line As String, ByRef code As String, ByRef desc As String, ByRef sizedesc As String, ByRef count As String) As Boolean

        On Error GoTo err_parse_count_line

        Dim val_pos As Integer

        val_pos = InStr(at_line, "_")
        If Not val_pos = 0 Then
            desc = Trim(Strings.Left(at_line, val_pos - 1))
            at_line = Strings.Right(at_line, Len(at_line) - val_pos)
            val_pos = InStr(at_line, "_")
            If Not val_pos = 0 Then
                count = Strings.Left(at_line, val_pos - 1)
                at_line = Strings.Right(at_line, Len(at_line) - val_pos)
                val_pos = InStr(at_line, "_")
                If Not val_pos = 0 Then
                    sizedesc = Strings.Left(at_line, val_pos - 1)
                    code = Strings.Right(at_line, Len(at_line) - val_pos)
                    parse_count_line = True
                Else
                    GoTo exit_line
                End If
            Else
                GoTo exit_line
            End If
        Else
            GoTo exit_line
        End If
exit_line:
        Exit Function

err_parse_count_line:
        MsgBox(Err.Description)
        Resume exit_line
        Resume Next

    End Function

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

End Class
