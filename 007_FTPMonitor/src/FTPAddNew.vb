' Dialog that collects one FTP server entry, then trims and validates the text boxes and
' normalizes the port and start folder. It appends the entry as a row to the DataTable given to
' the constructor, which the caller shares by reference. It then passes the new row's index to
' FTP_settings.save_ftp_settings and closes.
Imports System.Windows.Forms
Imports System.Data

Public Class FTPAddNew
    Dim _dt As DataTable
    Sub New(ByVal dt As DataTable)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _dt = dt
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Me.Controls holds only the form's direct children, so text boxes nested in containers
        ' are not trimmed here.
        For Each _ctrl As Control In Me.Controls
            If TypeOf _ctrl Is TextBox Then
                _ctrl.Text = Trim(_ctrl.Text)
            End If
        Next

        If FTPServerName.Text = "" Then
            MsgBox("Server name cannot be blank")
            Exit Sub
        ElseIf FTPAddress.Text = "" Then
            MsgBox("Address cannot be blank")
            Exit Sub
        End If

        If FTPPort.Text = "" Then
            MsgBox("Port was left blank. Default port 21 will be used")
            FTPPort.Text = "21"
        End If

        ' IsNumeric accepts values such as "21.5" or "-5", so the dot and minus checks reject
        ' them; "8080" passes, while "0" fails the range test.
        If IsNumeric(FTPPort.Text) = False Or FTPPort.Text.Contains(".") = True Or FTPPort.Text.Contains("-") = True Or Val(FTPPort.Text) < 1 Or Val(FTPPort.Text) > 65535 Then
            MsgBox("Port must be a whole number from 1 to 65535")
            Exit Sub
        ElseIf FTPUsername.Text = "" Then
            MsgBox("Username cannot be blank")
            Exit Sub
        ElseIf FTPPassword.Text = "" Then
            MsgBox("Password cannot be blank")
            Exit Sub
        End If

        ' Only one trailing slash is removed, and a lone "/" is kept, so "/pub/" becomes "/pub".
        If FTPStartFolder.Text.Length > 1 Then
            If FTPStartFolder.Text(FTPStartFolder.Text.Length - 1) = "/" Then
                FTPStartFolder.Text = Strings.Left(FTPStartFolder.Text, FTPStartFolder.Text.Length - 1)
            End If
        End If

        If FTPStartFolder.Text = "" Then
            FTPStartFolder.Text = "/"
        End If


        ' The empty case was replaced by "/" above, so Text(0) always exists here; "pub" becomes
        ' "/pub".
        If FTPStartFolder.Text(0) <> "/" Then
            FTPStartFolder.Text = "/" & FTPStartFolder.Text
        End If

        If _dt.Rows.Count > 0 Then
            For Each _row As DataRow In _dt.Rows
                If _row("F1") = Trim(FTPServerName.Text) Then
                    MsgBox("That name has already been used")
                    Exit Sub
                End If
            Next
        End If


        ' Seven values in table column order; Val stores the port as a Double and the last value
        ' is fixed at 1.
        Dim _newRow(6) As Object
        _newRow(0) = FTPServerName.Text
        _newRow(1) = FTPAddress.Text
        _newRow(2) = Val(FTPPort.Text)
        _newRow(3) = FTPUsername.Text
        _newRow(4) = FTPPassword.Text
        _newRow(5) = FTPStartFolder.Text
        _newRow(6) = 1
        _dt.Rows.Add(_newRow)

        ' Count - 1 is the index of the row just added.
        FTP_settings.save_ftp_settings(_dt, _dt.Rows.Count - 1)

        Me.Close()

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub


End Class
