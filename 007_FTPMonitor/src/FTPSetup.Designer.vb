<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTPSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents DeleteButton As System.Windows.Forms.Button
    Public WithEvents FTPPort As System.Windows.Forms.TextBox
    Public WithEvents FTPPassword As System.Windows.Forms.TextBox
    Public WithEvents FTPUsername As System.Windows.Forms.TextBox
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents FTPAddress As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents FTPStartFolder As System.Windows.Forms.TextBox
    Friend WithEvents ServerNameCB As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents AddNewButton As System.Windows.Forms.Button
    Friend WithEvents DefaultCheckBox As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FTPSetup))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.FTPPort = New System.Windows.Forms.TextBox()
        Me.FTPPassword = New System.Windows.Forms.TextBox()
        Me.FTPUsername = New System.Windows.Forms.TextBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.FTPAddress = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FTPStartFolder = New System.Windows.Forms.TextBox()
        Me.ServerNameCB = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.AddNewButton = New System.Windows.Forms.Button()
        Me.DefaultCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.SystemColors.Control
        Me.DeleteButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DeleteButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.DeleteButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DeleteButton.Location = New System.Drawing.Point(136, 417)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeleteButton.Size = New System.Drawing.Size(93, 51)
        Me.DeleteButton.TabIndex = 9
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'FTPPort
        '
        Me.FTPPort.AcceptsReturn = True
        Me.FTPPort.BackColor = System.Drawing.SystemColors.Window
        Me.FTPPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPPort.Location = New System.Drawing.Point(24, 161)
        Me.FTPPort.MaxLength = 0
        Me.FTPPort.Name = "FTPPort"
        Me.FTPPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPPort.Size = New System.Drawing.Size(320, 20)
        Me.FTPPort.TabIndex = 1
        '
        'FTPPassword
        '
        Me.FTPPassword.AcceptsReturn = True
        Me.FTPPassword.BackColor = System.Drawing.SystemColors.Window
        Me.FTPPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPPassword.Location = New System.Drawing.Point(24, 279)
        Me.FTPPassword.MaxLength = 0
        Me.FTPPassword.Name = "FTPPassword"
        Me.FTPPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPPassword.Size = New System.Drawing.Size(320, 20)
        Me.FTPPassword.TabIndex = 3
        '
        'FTPUsername
        '
        Me.FTPUsername.AcceptsReturn = True
        Me.FTPUsername.BackColor = System.Drawing.SystemColors.Window
        Me.FTPUsername.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPUsername.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPUsername.Location = New System.Drawing.Point(24, 219)
        Me.FTPUsername.MaxLength = 0
        Me.FTPUsername.Name = "FTPUsername"
        Me.FTPUsername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPUsername.Size = New System.Drawing.Size(320, 20)
        Me.FTPUsername.TabIndex = 2
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(251, 417)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(93, 51)
        Me.CloseButton.TabIndex = 5
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'FTPAddress
        '
        Me.FTPAddress.AcceptsReturn = True
        Me.FTPAddress.BackColor = System.Drawing.SystemColors.Window
        Me.FTPAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPAddress.Location = New System.Drawing.Point(24, 106)
        Me.FTPAddress.MaxLength = 0
        Me.FTPAddress.Name = "FTPAddress"
        Me.FTPAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPAddress.Size = New System.Drawing.Size(320, 20)
        Me.FTPAddress.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(183, 21)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Port"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(24, 255)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(185, 25)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Password"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 195)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(183, 21)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Username"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(24, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(183, 21)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Address"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(24, 317)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(185, 25)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Start folder"
        '
        'FTPStartFolder
        '
        Me.FTPStartFolder.AcceptsReturn = True
        Me.FTPStartFolder.BackColor = System.Drawing.SystemColors.Window
        Me.FTPStartFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FTPStartFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FTPStartFolder.Location = New System.Drawing.Point(24, 345)
        Me.FTPStartFolder.MaxLength = 0
        Me.FTPStartFolder.Name = "FTPStartFolder"
        Me.FTPStartFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPStartFolder.Size = New System.Drawing.Size(320, 20)
        Me.FTPStartFolder.TabIndex = 4
        '
        'ServerNameCB
        '
        Me.ServerNameCB.FormattingEnabled = True
        Me.ServerNameCB.Location = New System.Drawing.Point(24, 41)
        Me.ServerNameCB.Name = "ServerNameCB"
        Me.ServerNameCB.Size = New System.Drawing.Size(320, 21)
        Me.ServerNameCB.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(24, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(183, 21)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Server Name"
        '
        'AddNewButton
        '
        Me.AddNewButton.BackColor = System.Drawing.SystemColors.Control
        Me.AddNewButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddNewButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.AddNewButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddNewButton.Location = New System.Drawing.Point(24, 417)
        Me.AddNewButton.Name = "AddNewButton"
        Me.AddNewButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddNewButton.Size = New System.Drawing.Size(93, 51)
        Me.AddNewButton.TabIndex = 14
        Me.AddNewButton.Text = "Add" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "New"
        Me.AddNewButton.UseVisualStyleBackColor = False
        '
        'DefaultCheckBox
        '
        Me.DefaultCheckBox.AutoSize = True
        Me.DefaultCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultCheckBox.Location = New System.Drawing.Point(24, 381)
        Me.DefaultCheckBox.Name = "DefaultCheckBox"
        Me.DefaultCheckBox.Size = New System.Drawing.Size(159, 20)
        Me.DefaultCheckBox.TabIndex = 15
        Me.DefaultCheckBox.Text = "Make active server"
        Me.DefaultCheckBox.UseVisualStyleBackColor = True
        '
        'FTPSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(370, 484)
        Me.Controls.Add(Me.DefaultCheckBox)
        Me.Controls.Add(Me.AddNewButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ServerNameCB)
        Me.Controls.Add(Me.FTPStartFolder)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.FTPPort)
        Me.Controls.Add(Me.FTPPassword)
        Me.Controls.Add(Me.FTPUsername)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.FTPAddress)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FTPSetup"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FTP Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
