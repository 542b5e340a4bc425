<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Main_Renamed
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    ' Windows Form Designer support
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents LoginButton As System.Windows.Forms.Button
    Public WithEvents FTPSetupButton As System.Windows.Forms.Button
    Public WithEvents OptionsButton As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents QuitButton As System.Windows.Forms.Button
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents OutName As System.Windows.Forms.Label
    Public WithEvents OutProgress As System.Windows.Forms.Label
    Public WithEvents outid As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Renamed))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.LoginButton = New System.Windows.Forms.Button
        Me.FTPSetupButton = New System.Windows.Forms.Button
        Me.OptionsButton = New System.Windows.Forms.Button
        Me.QuitButton = New System.Windows.Forms.Button
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.OutName = New System.Windows.Forms.Label
        Me.OutProgress = New System.Windows.Forms.Label
        Me.outid = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(14, 7)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(50, 50)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 2
        Me.Picture1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picture1, "EPOC32")
        '
        'LoginButton
        '
        Me.LoginButton.BackColor = System.Drawing.SystemColors.Control
        Me.LoginButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.LoginButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LoginButton.Location = New System.Drawing.Point(312, 16)
        Me.LoginButton.Name = "LoginButton"
        Me.LoginButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LoginButton.Size = New System.Drawing.Size(25, 27)
        Me.LoginButton.TabIndex = 14
        Me.LoginButton.Text = "L"
        Me.LoginButton.UseVisualStyleBackColor = False
        Me.LoginButton.Visible = False
        '
        'FTPSetupButton
        '
        Me.FTPSetupButton.BackColor = System.Drawing.SystemColors.Control
        Me.FTPSetupButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.FTPSetupButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FTPSetupButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FTPSetupButton.Location = New System.Drawing.Point(17, 398)
        Me.FTPSetupButton.Name = "FTPSetupButton"
        Me.FTPSetupButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FTPSetupButton.Size = New System.Drawing.Size(81, 43)
        Me.FTPSetupButton.TabIndex = 3
        Me.FTPSetupButton.Text = "Server Details"
        Me.FTPSetupButton.UseVisualStyleBackColor = False
        '
        'OptionsButton
        '
        Me.OptionsButton.BackColor = System.Drawing.SystemColors.Control
        Me.OptionsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptionsButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.OptionsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionsButton.Location = New System.Drawing.Point(256, 398)
        Me.OptionsButton.Name = "OptionsButton"
        Me.OptionsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptionsButton.Size = New System.Drawing.Size(81, 43)
        Me.OptionsButton.TabIndex = 5
        Me.OptionsButton.Text = "Options"
        Me.OptionsButton.UseVisualStyleBackColor = False
        '
        'QuitButton
        '
        Me.QuitButton.BackColor = System.Drawing.SystemColors.Control
        Me.QuitButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.QuitButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.QuitButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.QuitButton.Location = New System.Drawing.Point(505, 398)
        Me.QuitButton.Name = "QuitButton"
        Me.QuitButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuitButton.Size = New System.Drawing.Size(81, 43)
        Me.QuitButton.TabIndex = 6
        Me.QuitButton.Text = "Quit"
        Me.QuitButton.UseVisualStyleBackColor = False
        '
        'Image1
        '
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(353, 7)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(50, 50)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 16
        Me.Image1.TabStop = False
        '
        'OutName
        '
        Me.OutName.BackColor = System.Drawing.SystemColors.Control
        Me.OutName.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutName.Location = New System.Drawing.Point(77, 63)
        Me.OutName.Name = "OutName"
        Me.OutName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutName.Size = New System.Drawing.Size(144, 14)
        Me.OutName.TabIndex = 12
        '
        'OutProgress
        '
        Me.OutProgress.BackColor = System.Drawing.SystemColors.Control
        Me.OutProgress.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutProgress.Location = New System.Drawing.Point(328, 64)
        Me.OutProgress.Name = "OutProgress"
        Me.OutProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutProgress.Size = New System.Drawing.Size(49, 15)
        Me.OutProgress.TabIndex = 10
        Me.OutProgress.Visible = False
        '
        'outid
        '
        Me.outid.BackColor = System.Drawing.SystemColors.Control
        Me.outid.Cursor = System.Windows.Forms.Cursors.Default
        Me.outid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.outid.Location = New System.Drawing.Point(14, 63)
        Me.outid.Name = "outid"
        Me.outid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.outid.Size = New System.Drawing.Size(36, 15)
        Me.outid.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(91, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(215, 49)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "StockMaster FTP Monitor 0.1a"
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(17, 66)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(569, 300)
        Me.TreeView1.TabIndex = 17
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "StockManager FTP Monitor"
        Me.NotifyIcon1.Visible = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 20000
        '
        'Main_Renamed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(623, 454)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.LoginButton)
        Me.Controls.Add(Me.FTPSetupButton)
        Me.Controls.Add(Me.OptionsButton)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.QuitButton)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.OutName)
        Me.Controls.Add(Me.OutProgress)
        Me.Controls.Add(Me.outid)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.Name = "Main_Renamed"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "StockMaster FTP Monitor"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
#End Region
End Class
