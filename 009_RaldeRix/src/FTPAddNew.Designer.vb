<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTPAddNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FTPAddNew))
        Me.Label6 = New System.Windows.Forms.Label
        Me.FTPStartFolder = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.FTPPort = New System.Windows.Forms.TextBox
        Me.FTPPassword = New System.Windows.Forms.TextBox
        Me.FTPUsername = New System.Windows.Forms.TextBox
        Me.FTPAddress = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.FTPServerName = New System.Windows.Forms.TextBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(12, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(151, 21)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Server Name"
        '
        'FTPStartFolder
        '
        Me.FTPStartFolder.AcceptsReturn = True
        Me.FTPStartFolder.BackColor = System.Drawing.SystemColors.Window
        Me.FTPStartFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPStartFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPStartFolder.Location = New System.Drawing.Point(169, 242)
        Me.FTPStartFolder.MaxLength = 0
        Me.FTPStartFolder.Name = "FTPStartFolder"
        Me.FTPStartFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPStartFolder.Size = New System.Drawing.Size(320, 20)
        Me.FTPStartFolder.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(12, 240)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(185, 25)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Start folder"
        '
        'FTPPort
        '
        Me.FTPPort.AcceptsReturn = True
        Me.FTPPort.BackColor = System.Drawing.SystemColors.Window
        Me.FTPPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPPort.Location = New System.Drawing.Point(169, 110)
        Me.FTPPort.MaxLength = 0
        Me.FTPPort.Name = "FTPPort"
        Me.FTPPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPPort.Size = New System.Drawing.Size(320, 20)
        Me.FTPPort.TabIndex = 3
        '
        'FTPPassword
        '
        Me.FTPPassword.AcceptsReturn = True
        Me.FTPPassword.BackColor = System.Drawing.SystemColors.Window
        Me.FTPPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPPassword.Location = New System.Drawing.Point(169, 198)
        Me.FTPPassword.MaxLength = 0
        Me.FTPPassword.Name = "FTPPassword"
        Me.FTPPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPPassword.Size = New System.Drawing.Size(320, 20)
        Me.FTPPassword.TabIndex = 5
        '
        'FTPUsername
        '
        Me.FTPUsername.AcceptsReturn = True
        Me.FTPUsername.BackColor = System.Drawing.SystemColors.Window
        Me.FTPUsername.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPUsername.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPUsername.Location = New System.Drawing.Point(169, 154)
        Me.FTPUsername.MaxLength = 0
        Me.FTPUsername.Name = "FTPUsername"
        Me.FTPUsername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPUsername.Size = New System.Drawing.Size(320, 20)
        Me.FTPUsername.TabIndex = 4
        '
        'FTPAddress
        '
        Me.FTPAddress.AcceptsReturn = True
        Me.FTPAddress.BackColor = System.Drawing.SystemColors.Window
        Me.FTPAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPAddress.Location = New System.Drawing.Point(169, 66)
        Me.FTPAddress.MaxLength = 0
        Me.FTPAddress.Name = "FTPAddress"
        Me.FTPAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPAddress.Size = New System.Drawing.Size(320, 20)
        Me.FTPAddress.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(12, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(183, 21)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Port"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 193)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(185, 25)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Password"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(183, 21)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Username"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(183, 21)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Address"
        '
        'FTPServerName
        '
        Me.FTPServerName.AcceptsReturn = True
        Me.FTPServerName.BackColor = System.Drawing.SystemColors.Window
        Me.FTPServerName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPServerName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPServerName.Location = New System.Drawing.Point(169, 20)
        Me.FTPServerName.MaxLength = 0
        Me.FTPServerName.Name = "FTPServerName"
        Me.FTPServerName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPServerName.Size = New System.Drawing.Size(320, 20)
        Me.FTPServerName.TabIndex = 1
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(181, 288)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKButton.Size = New System.Drawing.Size(93, 51)
        Me.OKButton.TabIndex = 7
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.CancelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton.Location = New System.Drawing.Point(296, 288)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton.Size = New System.Drawing.Size(93, 51)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'FTPAddNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 351)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.FTPServerName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.FTPStartFolder)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.FTPPort)
        Me.Controls.Add(Me.FTPPassword)
        Me.Controls.Add(Me.FTPUsername)
        Me.Controls.Add(Me.FTPAddress)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FTPAddNew"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FTAddNew"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents FTPStartFolder As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents FTPPort As System.Windows.Forms.TextBox
    Public WithEvents FTPPassword As System.Windows.Forms.TextBox
    Public WithEvents FTPUsername As System.Windows.Forms.TextBox
    Public WithEvents FTPAddress As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents FTPServerName As System.Windows.Forms.TextBox
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents CancelButton As System.Windows.Forms.Button
End Class
