' Appends a dated, timed audit line with the outlet ID and name to the audit trail file in the
' home directory.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Module AuditTrail

    'Used to put an entry in the audit trail
    Sub add_to_audit_trail(ByRef mystring As String)
        On Error GoTo err_add_to_audit_trail
        FileOpen(1, Publics.HomeDir & audit_trail_file, OpenMode.Append)
        PrintLine(1, VB6.Format(Now, "dd-mmm-yy"), TAB(12), VB6.Format(Now, "hh:mm"), TAB(20), OutletID, TAB(26), mystring, TAB(55), OutletName)
exit_add_to_audit_trail:
        ' Closing with no argument closes every open file, and this runs on both the normal and
        ' error paths.
        FileClose()
        Exit Sub
err_add_to_audit_trail:
        MsgBox(Err.Description)
        Resume exit_add_to_audit_trail
        Resume Next
    End Sub
End Module
