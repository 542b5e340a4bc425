Module AuditTrail

    Public Sub Add_to_audit_trail(ByRef mystring As String)
        Dim audit_trail_file As String

        On Error GoTo bad_file
        audit_trail_file = Publics.audit_trail_file
        FileOpen(1, audit_trail_file, OpenMode.Append) 'last parameter is default anyway

        PrintLine(1, Format(Now(), "dd-MMM-yy HH:mm"), mystring)
good_end:
        FileClose() 'apparently we can close all open files with the parameter omitted
        Exit Sub
bad_file:
        MsgBox(Err.Description)
        Resume good_end
    End Sub

End Module
