<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Main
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
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents StatusText As System.Windows.Forms.TextBox
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents AuthButton As System.Windows.Forms.Button
	Public WithEvents QuitButton As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.StatusText = New System.Windows.Forms.TextBox()
		Me.AuthButton = New System.Windows.Forms.Button()
		Me.QuitButton = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(19, 9)
		Me.Picture1.Margin = New System.Windows.Forms.Padding(4)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(50, 50)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.Picture1.TabIndex = 2
		Me.Picture1.TabStop = False
		'
		'StatusText
		'
		Me.StatusText.AcceptsReturn = True
		Me.StatusText.BackColor = System.Drawing.SystemColors.Window
		Me.StatusText.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.StatusText.ForeColor = System.Drawing.SystemColors.WindowText
		Me.StatusText.Location = New System.Drawing.Point(19, 98)
		Me.StatusText.Margin = New System.Windows.Forms.Padding(4)
		Me.StatusText.MaxLength = 0
		Me.StatusText.Multiline = True
		Me.StatusText.Name = "StatusText"
		Me.StatusText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatusText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.StatusText.Size = New System.Drawing.Size(483, 186)
		Me.StatusText.TabIndex = 6
		'
		'AuthButton
		'
		Me.AuthButton.BackColor = System.Drawing.SystemColors.Control
		Me.AuthButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.AuthButton.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AuthButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AuthButton.Location = New System.Drawing.Point(264, 304)
		Me.AuthButton.Margin = New System.Windows.Forms.Padding(4)
		Me.AuthButton.Name = "AuthButton"
		Me.AuthButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AuthButton.Size = New System.Drawing.Size(115, 53)
		Me.AuthButton.TabIndex = 1
		Me.AuthButton.Text = "Authorise"
		Me.AuthButton.UseVisualStyleBackColor = False
		'
		'QuitButton
		'
		Me.QuitButton.BackColor = System.Drawing.SystemColors.Control
		Me.QuitButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.QuitButton.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.QuitButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.QuitButton.Location = New System.Drawing.Point(387, 304)
		Me.QuitButton.Margin = New System.Windows.Forms.Padding(4)
		Me.QuitButton.Name = "QuitButton"
		Me.QuitButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.QuitButton.Size = New System.Drawing.Size(116, 53)
		Me.QuitButton.TabIndex = 0
		Me.QuitButton.Text = "Exit"
		Me.QuitButton.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(121, 17)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(215, 60)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "StockManager Authorisation 11.1e"
		'
		'Main
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(527, 383)
		Me.Controls.Add(Me.StatusText)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.AuthButton)
		Me.Controls.Add(Me.QuitButton)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Main"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "StockManager Authorisation"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
