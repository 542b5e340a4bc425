''' <summary>
''' Creates flag_file holding the single line Audit Start when it is missing, leaves an existing
''' file untouched, and returns False only after showing an error.
''' </summary>
Module FlagFile

    Function create_flag_file() As Boolean
        Dim thisfileWriter As IO.StreamWriter

        On Error GoTo errhead

        create_flag_file = True


        If IO.File.Exists(flag_file) = False Then
            thisfileWriter = IO.File.CreateText(flag_file)

            thisfileWriter.WriteLine("Audit Start")

            thisfileWriter.Close()
        End If

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : create_flag_file = False : Resume errtail : Resume Next

    End Function

End Module
