''' <summary>
''' Appends one line per call to the audit file under HomeDir, holding date, 24-hour time, F when
''' doing_food is set or L otherwise, outlet ID and name, and the message. On any error it shows the
''' description and closes files.
''' </summary>
Module AuditTrail

    Public Sub add_to_audit_trail(ByRef mystring As String)

        On Error GoTo nogo

        Dim filename As String

        Dim doingwhich As String


        doingwhich = "L"
        If doing_food = True Then doingwhich = "F"

        filename = HomeDir & audit_trail_file

        FileOpen(1, filename, OpenMode.Append)

        ' Each kind of line break becomes " | " so an entry stays on one file line; because the
        ' parameter is ByRef, the caller's string is changed too.
        mystring = mystring.Replace(vbCrLf, " | ")
        mystring = mystring.Replace(vbCr, " | ")
        mystring = mystring.Replace(vbLf, " | ")

        ' "HH" is 24-hour time.
        PrintLine(1, Format(Now(), "dd-MMM-yy"), TAB(12), Format(Now(), "HH:mm"), TAB(20), doingwhich, TAB(23), OutletID, TAB(32), OutletName, TAB(62), mystring)


nogofix:
        ' FileClose with no arguments closes every open file, not only number 1.
        FileClose()
        Exit Sub

nogo:
        MsgBox(Err.Description)
        Resume nogofix
        Resume Next
    End Sub

End Module
