''' <summary>
''' Loads HH_Subsections.TXT from the outlet's folder under \liquor into the shared Subsections
''' list, one string array per line. The first two comma-separated fields are trimmed and the first
''' must convert to an Integer. A missing file returns False with Subsections left empty; any other
''' error shows a message and returns False.
''' </summary>
Module SubsectionsFile

    Public Function read_subsections_file() As Boolean

        On Error GoTo err_handler

        Dim line As String

        Dim v As String = ""
        Dim w() As String
        Dim valid_import As Boolean = False

        ' Reset before the existence check, so a missing file leaves an empty list.
        Subsections = New ArrayList()

        'Read Subsections file into subsections ArrayList

        'Feb 2012 - prevent error dialog on open missing file
        If Not System.IO.File.Exists("\liquor" & _
            outlet_dir & "\HH_Subsections.TXT") Then
            Return False
        End If

        Dim objReader As IO.StreamReader
        objReader = New System.IO.StreamReader("\liquor" & _
            outlet_dir & "\HH_Subsections.TXT")

        Dim id As Integer

        Do While objReader.EndOfStream = False

            line = objReader.ReadLine
            w = Split(line, ",")
            w(0) = w(0).Substring(1)
            ' Drops one leading and two trailing characters, so "X12YZ" becomes "12".
            w(0) = w(0).Substring(0, w(0).Length - 2)
            ' A non-numeric first field raises an error and ends the read, keeping the rows
            ' already added.
            id = w(0)
            w(1) = w(1).Substring(1)
            w(1) = w(1).Substring(0, w(1).Length - 2)

            Subsections.Add(w)

        Loop

        valid_import = True

Err_exit:
        ' The reader is still unset if opening the file raised the error, so it is closed only
        ' when assigned.
        If objReader IsNot Nothing Then objReader.Close()
        Return valid_import

err_handler:
        MsgBox(Err.Description & vbCr & "Subsections file")
        Resume Err_exit
        Resume Next

    End Function

End Module
