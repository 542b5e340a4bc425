' Stand-in for VB6.Format of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility),
' which is not to be had here: only the formats the programs call, in their VB6 meaning
' ("mmm" is the month's name, "hh" the hour of a 24-hour clock, "mm" after it the minutes).
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    Public Module Support
        Public Function Format(expression As Object, style As String) As String
            Select Case style
                Case "dd-mmm-yy" : Return CDate(expression).ToString("dd-MMM-yy")
                Case "hh:mm" : Return CDate(expression).ToString("HH:mm")
            End Select
            Throw New NotSupportedException("VB6.Format """ & style & """")
        End Function
    End Module
End Namespace
