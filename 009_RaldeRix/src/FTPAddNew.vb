''' <summary>
''' Dialog that checks a new FTP server entry, adds it as a row to the DataTable passed in by the
''' caller, and hands that table with its new row count to FTP_settings.save_ftp_settings. OK trims
''' the text boxes, checks the fields in order, normalises the start folder and rejects a name
''' already in the table. The form closes only after a save or on Cancel.
''' </summary>
Public Class FTPAddNew
    Dim _dt As DataTable

    Public Sub New(ByVal dt As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _dt = dt

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        'Remove spaces
        For Each c As Control In Controls
            If TypeOf (c) Is TextBox Then
                c.Text = Trim(c.Text)
            End If
        Next

        If FTPServerName.Text = "" Then
            MsgBox("Server name cannot be blank")
        ElseIf FTPAddress.Text = "" Then
            MsgBox("Address cannot be blank")
        Else
            If FTPPort.Text = "" Then
                MsgBox("Port was left blank. Default port 21 will be used")
                FTPPort.Text = "21"
            End If

            ' Rejects values such as "21.5", "-3" or "70000"; the "." and "-" checks catch values
            ' that IsNumeric would accept.
            If Not IsNumeric(FTPPort.Text) Or FTPPort.Text.Contains(".") Or FTPPort.Text.Contains("-") Or Val(FTPPort.Text) < 1 Or Val(FTPPort.Text) > 65535 Then
                MsgBox("Port must be a whole number from 1 to 65535")
            ElseIf FTPUsername.Text = "" Then
                MsgBox("Username cannot be blank")
            ElseIf FTPPassword.Text = "" Then
                MsgBox("Password cannot be blank")
            Else
                ' Save data
                'remove trailing /
                If FTPStartFolder.Text.Length > 1 Then
                    ' Length above 1 keeps a lone "/" intact, while "/pub/" becomes "/pub".
                    If FTPStartFolder.Text(FTPStartFolder.Text.Length - 1) = "/" Then
                        FTPStartFolder.Text = Microsoft.VisualBasic.Left(FTPStartFolder.Text, FTPStartFolder.Text.Length - 1) 'remove trailing slash
                    End If
                End If

                If FTPStartFolder.Text = "" Then
                    FTPStartFolder.Text = "/"
                End If
                ' The blank check above makes the text non-empty, so index 0 exists; "pub" becomes
                ' "/pub".
                If FTPStartFolder.Text(0) <> "/" Then
                    FTPStartFolder.Text = "/" & FTPStartFolder.Text 'add leading /
                End If


                If _dt.Rows.Count > 0 Then
                    Dim dr2 As DataRow
                    For Each dr2 In _dt.Rows
                        ' Column F1 holds the server name, which Rows.Add below puts first. On a
                        ' match the form stays open and no row is added.
                        If dr2("F1") = Trim(FTPServerName.Text) Then
                            MsgBox("That name has already been used")
                            Exit Sub
                        End If
                    Next
                End If

                ' Values go in column order; the port is stored as the number from Val.
                _dt.Rows.Add(FTPServerName.Text, FTPAddress.Text, Val(FTPPort.Text), FTPUsername.Text, FTPPassword.Text, FTPStartFolder.Text, 1)

                FTP_settings.save_ftp_settings(_dt, _dt.Rows.Count)

                Close()
            End If
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Close()
    End Sub

End Class
