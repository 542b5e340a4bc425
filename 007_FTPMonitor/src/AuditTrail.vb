' Appends a line to the audit trail file with date, time, outlet ID, message and outlet name in
' fixed tab columns; any failure only shows a message box.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module AuditTrail

    Public Sub add_to_audit_trail(ByRef mystring As String)
        On Error GoTo errorhandler
        FileOpen(1, HomeDir & audit_trail_file, OpenMode.Append)
        PrintLine(1, VB6.Format(Now, "dd-mmm-yy"), TAB(12), VB6.Format(Now, "hh:mm"), TAB(20), OutletID, TAB(26), mystring, TAB(55), OutletName)
OuttaHere:
        FileClose()
        Exit Sub
errorhandler:
        MsgBox(Err.Description)
        Resume OuttaHere
        Resume Next
    End Sub

End Module
