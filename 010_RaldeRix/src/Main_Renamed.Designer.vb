<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
	Public WithEvents LoginButton As System.Windows.Forms.Button
	Public WithEvents FTPSetupButton As System.Windows.Forms.Button
	Public WithEvents TidyButton As System.Windows.Forms.Button
	Public WithEvents StatusText As System.Windows.Forms.TextBox
	Public WithEvents SendButton As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents RetrieveButton As System.Windows.Forms.Button
	Public WithEvents QuitButton As System.Windows.Forms.Button
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents OutName As System.Windows.Forms.Label
	Public WithEvents OutletLabel As System.Windows.Forms.Label
	Public WithEvents OutProgress As System.Windows.Forms.Label
	Public WithEvents outid As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.LoginButton = New System.Windows.Forms.Button()
		Me.FTPSetupButton = New System.Windows.Forms.Button()
		Me.TidyButton = New System.Windows.Forms.Button()
		Me.StatusText = New System.Windows.Forms.TextBox()
		Me.SendButton = New System.Windows.Forms.Button()
		Me.RetrieveButton = New System.Windows.Forms.Button()
		Me.QuitButton = New System.Windows.Forms.Button()
		Me.Image1 = New System.Windows.Forms.PictureBox()
		Me.OutName = New System.Windows.Forms.Label()
		Me.OutletLabel = New System.Windows.Forms.Label()
		Me.OutProgress = New System.Windows.Forms.Label()
		Me.outid = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.ViewLogButton = New System.Windows.Forms.Button()
		Me.Status = New System.Windows.Forms.StatusStrip()
		Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Status.SuspendLayout()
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
		Me.FTPSetupButton.Location = New System.Drawing.Point(17, 305)
		Me.FTPSetupButton.Name = "FTPSetupButton"
		Me.FTPSetupButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FTPSetupButton.Size = New System.Drawing.Size(67, 43)
		Me.FTPSetupButton.TabIndex = 3
		Me.FTPSetupButton.Text = "FTP" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Setup"
		Me.FTPSetupButton.UseVisualStyleBackColor = False
		'
		'TidyButton
		'
		Me.TidyButton.BackColor = System.Drawing.SystemColors.Control
		Me.TidyButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.TidyButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
		Me.TidyButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.TidyButton.Location = New System.Drawing.Point(120, 305)
		Me.TidyButton.Name = "TidyButton"
		Me.TidyButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TidyButton.Size = New System.Drawing.Size(67, 43)
		Me.TidyButton.TabIndex = 4
		Me.TidyButton.Text = "Tidy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Data"
		Me.TidyButton.UseVisualStyleBackColor = False
		'
		'StatusText
		'
		Me.StatusText.AcceptsReturn = True
		Me.StatusText.BackColor = System.Drawing.SystemColors.Window
		Me.StatusText.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.StatusText.ForeColor = System.Drawing.SystemColors.WindowText
		Me.StatusText.Location = New System.Drawing.Point(16, 79)
		Me.StatusText.MaxLength = 0
		Me.StatusText.Multiline = True
		Me.StatusText.Name = "StatusText"
		Me.StatusText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatusText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.StatusText.Size = New System.Drawing.Size(379, 156)
		Me.StatusText.TabIndex = 6
		Me.StatusText.TabStop = False
		'
		'SendButton
		'
		Me.SendButton.BackColor = System.Drawing.SystemColors.Control
		Me.SendButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.SendButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SendButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SendButton.Location = New System.Drawing.Point(16, 247)
		Me.SendButton.Name = "SendButton"
		Me.SendButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SendButton.Size = New System.Drawing.Size(185, 43)
		Me.SendButton.TabIndex = 1
		Me.SendButton.Text = "Send Products"
		Me.SendButton.UseVisualStyleBackColor = False
		'
		'RetrieveButton
		'
		Me.RetrieveButton.BackColor = System.Drawing.SystemColors.Control
		Me.RetrieveButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.RetrieveButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.RetrieveButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RetrieveButton.Location = New System.Drawing.Point(208, 247)
		Me.RetrieveButton.Name = "RetrieveButton"
		Me.RetrieveButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RetrieveButton.Size = New System.Drawing.Size(185, 43)
		Me.RetrieveButton.TabIndex = 2
		Me.RetrieveButton.Text = "Retrieve Count"
		Me.RetrieveButton.UseVisualStyleBackColor = False
		'
		'QuitButton
		'
		Me.QuitButton.BackColor = System.Drawing.SystemColors.Control
		Me.QuitButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.QuitButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
		Me.QuitButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.QuitButton.Location = New System.Drawing.Point(326, 305)
		Me.QuitButton.Name = "QuitButton"
		Me.QuitButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.QuitButton.Size = New System.Drawing.Size(67, 43)
		Me.QuitButton.TabIndex = 6
		Me.QuitButton.Text = "Quit"
		Me.QuitButton.UseVisualStyleBackColor = False
		'
		'Image1
		'
		Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
		Me.Image1.Location = New System.Drawing.Point(344, 8)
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
		'OutletLabel
		'
		Me.OutletLabel.BackColor = System.Drawing.SystemColors.Control
		Me.OutletLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.OutletLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OutletLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OutletLabel.Location = New System.Drawing.Point(211, 49)
		Me.OutletLabel.Name = "OutletLabel"
		Me.OutletLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OutletLabel.Size = New System.Drawing.Size(127, 26)
		Me.OutletLabel.TabIndex = 11
		Me.OutletLabel.Text = "Outlet"
		Me.OutletLabel.Visible = False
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
		Me.Label1.Size = New System.Drawing.Size(161, 49)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "CalsaVex File Transfer 11.1a"
		'
		'ViewLogButton
		'
		Me.ViewLogButton.BackColor = System.Drawing.SystemColors.Control
		Me.ViewLogButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ViewLogButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
		Me.ViewLogButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ViewLogButton.Location = New System.Drawing.Point(223, 305)
		Me.ViewLogButton.Name = "ViewLogButton"
		Me.ViewLogButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ViewLogButton.Size = New System.Drawing.Size(67, 43)
		Me.ViewLogButton.TabIndex = 17
		Me.ViewLogButton.Text = "View Log"
		Me.ViewLogButton.UseVisualStyleBackColor = False
		'
		'Status
		'
		Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
		Me.Status.Location = New System.Drawing.Point(0, 355)
		Me.Status.Name = "Status"
		Me.Status.Size = New System.Drawing.Size(410, 22)
		Me.Status.TabIndex = 18
		Me.Status.Text = "Status"
		'
		'StatusLabel
		'
		Me.StatusLabel.Name = "StatusLabel"
		Me.StatusLabel.Size = New System.Drawing.Size(39, 17)
		Me.StatusLabel.Text = "Ready"
		'
		'Main_Renamed
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(410, 377)
		Me.Controls.Add(Me.Status)
		Me.Controls.Add(Me.ViewLogButton)
		Me.Controls.Add(Me.LoginButton)
		Me.Controls.Add(Me.FTPSetupButton)
		Me.Controls.Add(Me.TidyButton)
		Me.Controls.Add(Me.StatusText)
		Me.Controls.Add(Me.SendButton)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.RetrieveButton)
		Me.Controls.Add(Me.QuitButton)
		Me.Controls.Add(Me.Image1)
		Me.Controls.Add(Me.OutName)
		Me.Controls.Add(Me.OutletLabel)
		Me.Controls.Add(Me.OutProgress)
		Me.Controls.Add(Me.outid)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Main_Renamed"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "CalsaVex File Transfer"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Status.ResumeLayout(False)
		Me.Status.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents ViewLogButton As System.Windows.Forms.Button
	Friend WithEvents Status As StatusStrip
	Friend WithEvents StatusLabel As ToolStripStatusLabel
End Class
