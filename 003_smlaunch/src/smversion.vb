Module smversion
    ''' <summary>
    ''' Reads smversion.ini (name=value lines: MajorVersion, MinorVersion, BitVersion, OfficeVersion)
    ''' into the version globals in Publics. Returns False when the file can't be read.
    ''' </summary>
    Public Function readSMVersion() As Boolean
        Dim pos As Integer

        If Not My.Computer.FileSystem.FileExists(SMVersionFile) Then Return False
        Try
            For Each line As String In System.IO.File.ReadAllLines(SMVersionFile)
                pos = line.IndexOf("=")
                If pos > 0 Then
                    Select Case line.Substring(0, pos).Trim.ToUpper
                        Case "MAJORVERSION" : MajorVersion = line.Substring(pos + 1).Trim
                        Case "MINORVERSION" : MinorVersion = line.Substring(pos + 1).Trim
                        Case "BITVERSION" : BitVersion = line.Substring(pos + 1).Trim
                        Case "OFFICEVERSION" : OfficeVersion = CShort(Val(line.Substring(pos + 1)))
                    End Select
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Module
