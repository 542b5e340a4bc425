Imports System.Data.OleDb

Module FTP_settings
    Public settings_file_name As String = "ftp_server_settings.txt"
    Public defaultSet As Boolean = False
    Public defaultIndex As Integer

    Public Sub get_default_settings()

        Dim get_servers As DataTable = get_server_details()

        Try


            If get_servers Is Nothing OrElse get_servers.Rows.Count = 0 Or Not defaultSet Then
                Main.update_status("Could not load settings.")
                Exit Sub
            End If

            For Each row As DataRow In get_servers.Rows

                If IsDBNull(row("F1")) Then
                    row("F1") = ""
                End If

                If IsDBNull(row("F2")) Then
                    row("F2") = ""
                End If

                If IsDBNull(row("F3")) Then
                    row("F3") = 0
                End If

                If IsDBNull(row("F4")) Then
                    row("F4") = ""
                End If

                If IsDBNull(row("F5")) Then
                    row("F5") = ""
                End If

                If IsDBNull(row("F6")) Then
                    row("F6") = ""
                End If

                If IsDBNull(row("F7")) Then
                    row("F7") = 0
                End If

                If IsDBNull(row("F8")) Then
                    row("F8") = ""
                End If

                If IsDBNull(row("F9")) Then
                    row("F9") = 0
                End If

                If row("F7") = 1 Then

                    FTP_Servername = row("F1")
                    FTP_Address = row("F2")
                    FTP_Port = row("F3")
                    FTP_Username = row("F4")
                    FTP_Password = row("F5")
                    FTP_StartFolder = row("F6")
                    FTP_FingerPrint = row("F8")
                    If row("F9") = 1 Then
                        FTP_PassiveMode = True
                    Else
                        FTP_PassiveMode = False
                    End If


                End If
            Next

        Catch ex As Exception
            Main.update_status("Could not load settings.")
            System.IO.File.Delete(Publics.ftpsettingsfile)

        End Try

    End Sub

    Public Function get_server_details() As DataTable
        Dim file_location As String = "C:\Stocks8"

        Dim myConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" &
                        file_location &
                        ";Extended Properties=""text;HDR=No;FMT=Delimited"";"

        Dim dt As New DataTable

        defaultIndex = 0
        defaultSet = False

        On Error GoTo ErrHandler

        If Not System.IO.File.Exists(file_location & "\" & settings_file_name) OrElse
                My.Computer.FileSystem.GetFileInfo(file_location & "\" & settings_file_name).Length = 0 Then

            Return Nothing

        End If

        Using Adp As New OleDbDataAdapter("select * from [" & settings_file_name & "]", myConnectionString)
            Adp.Fill(dt)      ' the DataTable DT will have the field names of the flat file 
        End Using
        ' Rows saved without the key and passive mode (FTPMonitor's seven columns) have them empty.
        For Each column In {"F8", "F9"}
            If Not dt.Columns.Contains(column) Then dt.Columns.Add(column)
        Next

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim row As DataRow = dt.Rows(i)
            If row("F7") = 1 Then
                defaultSet = True
                defaultIndex = i
            End If
        Next

ErrorExit:
        Return dt

ErrHandler:
        If Err.Number = 5 Then
            MsgBox("No servers have been set up")
            Resume ErrorExit
        End If
        MsgBox(Err.Description)
        Resume ErrorExit


    End Function

    Public Function save_ftp_settings(ByRef dt As DataTable) As Short

        On Error GoTo ErrHandler

        System.IO.File.Delete(ftpsettingsfile)

        Dim sw As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ftpsettingsfile, True, System.Text.Encoding.ASCII)

        For i = 0 To (dt.Rows.Count - 1)
            Dim row As DataRow = dt.Rows(i)
            Dim line As String

            line = """" & row("F1") & """," &
                """" & row("F2") & """," &
                "" & row("F3") & "," &
                """" & row("F4") & """," &
                """" & row("F5") & """," &
                """" & row("F6") & ""","

            If i = defaultIndex And defaultSet Then
                line = line & 1
            Else
                line = line & 0
            End If

            line = line & ",""" & row("F8") & """,""" & row("F9") & """"

            sw.WriteLine(line)
        Next

ErrorExit:
        sw.Close()
        Return Nothing
ErrHandler:
        MsgBox(Err.Description)
        Resume ErrorExit
        Resume Next

    End Function

End Module
