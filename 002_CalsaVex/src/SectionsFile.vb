''' <summary>
''' Loads HH_Sections.TXT from the outlet's folder under \liquor into the shared Sections list, one
''' string array per line. The first two comma-separated fields are trimmed and the first must
''' convert to an Integer. A missing file returns False with Sections left empty; any other error
''' shows a message and returns False, keeping the lines already added.
''' </summary>
Module SectionsFile

    Public Function read_sections_file() As Boolean

        On Error GoTo err_handler

        Dim line As String

        Dim v As String = ""
        Dim w() As String
        Dim valid_import As Boolean = False

        ' Replaced before the existence check, so a missing file still clears old sections.
        Sections = New ArrayList()

        'Read Sections file into sections ArrayList

        'Feb 2012 - prevent error dialog on open missing file
        If Not System.IO.File.Exists("\liquor" & _
            outlet_dir & "\HH_Sections.TXT") Then
            Return False
        End If

        Dim objReader As IO.StreamReader
        objReader = New System.IO.StreamReader("\liquor" & _
            outlet_dir & "\HH_Sections.TXT")

        Dim id As Integer

        Do While objReader.EndOfStream = False

            line = objReader.ReadLine
            w = Split(line, ",")
            w(0) = w(0).Substring(1)
            ' Drops one leading and two trailing characters, so a field "X12YZ" becomes "12".
            w(0) = w(0).Substring(0, w(0).Length - 2)
            ' A non-numeric first field raises an error here and ends the read through
            ' err_handler.
            id = w(0)
            w(1) = w(1).Substring(1)
            w(1) = w(1).Substring(0, w(1).Length - 2)

            ' The trimmed array is stored as is, with any fields after the second left untouched.
            Sections.Add(w)

        Loop

        valid_import = True

Err_exit:
        objReader.Close()
        Return valid_import

err_handler:
        MsgBox(Err.Description & vbCr & "Sections file")
        Resume Err_exit
        Resume Next

    End Function

End Module
