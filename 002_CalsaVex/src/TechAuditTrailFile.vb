''' <summary>
''' Keeps a timestamped text log at Tech_Audit_Trail_File. Opening creates the file, or recreates it
''' when startagain is set, then appends a "Restart" line. Writing appends one entry and closing
''' appends "End". The count overloads build stock count entries and pass them to the writer. Each
''' call opens, appends, flushes and closes, so no writer stays open between calls, and errors show
''' a message box instead of propagating.
''' </summary>
Module TechAuditTrailFile

    Public Function open_TechAuditTrail_File(ByVal startagain As Boolean) As Boolean
        On Error GoTo err_handler

        Dim objWriter As System.IO.StreamWriter
        'Create audit trail file on new day or if missing
        'Start again (delete if present), append start
        If System.IO.File.Exists(Tech_Audit_Trail_File) Then
            If startagain Then
                System.IO.File.Delete(Tech_Audit_Trail_File)
                objWriter = System.IO.File.CreateText(Tech_Audit_Trail_File)
                objWriter.Flush()
                objWriter.Close()
            End If
        Else
            objWriter = System.IO.File.CreateText(Tech_Audit_Trail_File)
            objWriter.Flush()
            objWriter.Close()
        End If

        'appand Restart line to audit trail
        objWriter = System.IO.File.AppendText(Tech_Audit_Trail_File)
        'write start line to audit trail
        objWriter.WriteLine(Now.ToString("HH':'mm':'ss dd-MMM-yyyy") & "    " & "Restart")
        objWriter.Flush()
        objWriter.Close()

        'audit trail file open success
        open_TechAuditTrail_File = True
exitpoint:
        Exit Function
err_handler:
        MsgBox(Err.Description)
        Resume exitpoint
        Resume Next
    End Function

    Public Function close_TechAuditTrail_File() As Boolean
        On Error GoTo err_handler

        Dim objWriter As System.IO.StreamWriter
        'write end line to audit trail
        If Not Tech_Audit_Trail_File = "" Then
            objWriter = System.IO.File.AppendText(Tech_Audit_Trail_File)
            objWriter.WriteLine(Now.ToString("HH':'mm':'ss dd-MMM-yyyy") & "    " & "End")
            objWriter.Flush()
            objWriter.Close()
        End If

        close_TechAuditTrail_File = True

exitpoint:
        Exit Function

err_handler:
        MsgBox(Err.Description)
        Resume exitpoint
        Resume Next
    End Function

    Public Function write_TechAuditTrail_File(ByVal audit_trail_entry As String) As Integer
        On Error GoTo err_handler

        Dim objWriter As System.IO.StreamWriter

        objWriter = System.IO.File.AppendText(Tech_Audit_Trail_File)

        'write line to audit trail
        objWriter.WriteLine(Now.ToString("HH':'mm':'ss dd-MMM-yyyy") & "    " & audit_trail_entry)
        objWriter.Flush()
        objWriter.Close()

exitpoint:
        Exit Function
err_handler:
        MsgBox(Err.Description)
        Resume exitpoint
        Resume Next
    End Function

    Public Sub write_TechAudit_Count(ByVal prodid As String, ByVal multiplier As Integer, _
                              ByVal items As Integer, ByVal units As Integer)
        ' The code comes from Products(prod_index). For example, multiplier 3, items 2 and units 5
        ' write "Count <code> 3*2&5"; with a multiplier of 1 or less they write "Count <code>
        ' 2&5".
        If multiplier > 1 Then
            write_TechAuditTrail_File("Count " & _
                Products(prod_index).Code & " " & _
                multiplier & "*" & items & "&" & units)
        Else
            write_TechAuditTrail_File("Count " & _
                Products(prod_index).Code & " " & _
                items & "&" & units)
        End If
    End Sub

    Public Sub write_TechAudit_Count(ByVal prodid As String, ByVal multiplier As Integer, _
                               ByVal total As Single)
        ' For example, multiplier 2 and total 1.5 write "Count <code> 2*1.5"; with a multiplier of
        ' 1 or less only the total follows the code.
        If multiplier > 1 Then
            write_TechAuditTrail_File("Count " & _
                Products(prod_index).Code & " " & _
                multiplier & "*" & total)
        Else
            write_TechAuditTrail_File("Count " & _
                Products(prod_index).Code & " " & _
                total)
        End If
    End Sub

End Module
