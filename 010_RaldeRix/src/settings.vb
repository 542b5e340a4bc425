''' <summary>
''' get_settings reads the first line of C:\Stocks8\link.txt as a folder path and sets HomeDir to it
''' when that folder exists. If the folder is missing, it warns and falls back to the default. If
''' the file itself is absent, HomeDir is left as it was. The return value is never assigned, so it
''' is 0.
''' </summary>
Module settings
    Public Function get_settings() As Short
        On Error GoTo errhand

        Dim db_name As String ' database not used here - but for legacy now uses link.txt

        ' This closes every file opened through FileOpen, so file number 1 is free to use.
        FileClose()

        If file_exists("C:\Stocks8\link.txt") Then
            FileOpen(1, "C:\Stocks8\link.txt", OpenMode.Input)
            db_name = LineInput(1)
            db_name = Trim(db_name)
            FileClose()
            ' A blank first line falls back to the default folder.
            If IsDBNull(db_name) Or db_name = "" Then db_name = defhomedir
            If path_exists(db_name) Then
                If db_name <> defhomedir Then
                    MsgBox("Network path set to  " & vbCr & vbCr & db_name, MsgBoxStyle.Information, productname)
                    HomeDir = db_name
                Else
                    HomeDir = "C:\Stocks8"
                End If
            Else
                MsgBox("Network path not found  " & vbCr & vbCr & db_name & vbCr & vbCr & "defaulting to " & defhomedir, MsgBoxStyle.Exclamation, productname)
                HomeDir = "C:\Stocks8"
            End If
        End If

out:
        FileClose()
        Exit Function

' Any error shows its text, then resumes at out so the file still gets closed.
errhand:
        MsgBox(Err.Description)
        Resume out
        Resume Next

    End Function

End Module
