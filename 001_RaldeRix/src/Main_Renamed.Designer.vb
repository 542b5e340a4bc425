<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Renamed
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.


    Public WithEvents TidyButton As System.Windows.Forms.Button
    Public WithEvents StatusText As System.Windows.Forms.TextBox
    Public WithEvents DownloadButton As System.Windows.Forms.Button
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Renamed))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.TidyButton = New System.Windows.Forms.Button
        Me.StatusText = New System.Windows.Forms.TextBox
        Me.DownloadButton = New System.Windows.Forms.Button
        Me.SendButton = New System.Windows.Forms.Button
        Me.RetrieveButton = New System.Windows.Forms.Button
        Me.QuitButton = New System.Windows.Forms.Button
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.OutName = New System.Windows.Forms.Label
        Me.OutletLabel = New System.Windows.Forms.Label
        Me.OutProgress = New System.Windows.Forms.Label
        Me.outid = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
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
        'TidyButton
        '
        Me.TidyButton.BackColor = System.Drawing.SystemColors.Control
        Me.TidyButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.TidyButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TidyButton.Location = New System.Drawing.Point(165, 301)
        Me.TidyButton.Name = "TidyButton"
        Me.TidyButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TidyButton.Size = New System.Drawing.Size(76, 43)
        Me.TidyButton.TabIndex = 8
        Me.TidyButton.Text = "Tidy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Data" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.TidyButton.UseVisualStyleBackColor = False
        '
        'StatusText
        '
        Me.StatusText.AcceptsReturn = True
        Me.StatusText.BackColor = System.Drawing.SystemColors.Window
        Me.StatusText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StatusText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StatusText.Location = New System.Drawing.Point(14, 91)
        Me.StatusText.MaxLength = 0
        Me.StatusText.Multiline = True
        Me.StatusText.Name = "StatusText"
        Me.StatusText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.StatusText.Size = New System.Drawing.Size(379, 148)
        Me.StatusText.TabIndex = 6
        '
        'DownloadButton
        '
        Me.DownloadButton.BackColor = System.Drawing.SystemColors.Control
        Me.DownloadButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DownloadButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DownloadButton.Location = New System.Drawing.Point(14, 301)
        Me.DownloadButton.Name = "DownloadButton"
        Me.DownloadButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DownloadButton.Size = New System.Drawing.Size(76, 43)
        Me.DownloadButton.TabIndex = 4
        Me.DownloadButton.Text = "Send" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "App"
        Me.DownloadButton.UseVisualStyleBackColor = False
        '
        'SendButton
        '
        Me.SendButton.BackColor = System.Drawing.SystemColors.Control
        Me.SendButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SendButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SendButton.Location = New System.Drawing.Point(14, 245)
        Me.SendButton.Name = "SendButton"
        Me.SendButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SendButton.Size = New System.Drawing.Size(183, 43)
        Me.SendButton.TabIndex = 3
        Me.SendButton.Text = "Send Products"
        Me.SendButton.UseVisualStyleBackColor = False
        '
        'RetrieveButton
        '
        Me.RetrieveButton.BackColor = System.Drawing.SystemColors.Control
        Me.RetrieveButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RetrieveButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RetrieveButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RetrieveButton.Location = New System.Drawing.Point(210, 245)
        Me.RetrieveButton.Name = "RetrieveButton"
        Me.RetrieveButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RetrieveButton.Size = New System.Drawing.Size(183, 43)
        Me.RetrieveButton.TabIndex = 1
        Me.RetrieveButton.Text = "Retrieve Count"
        Me.RetrieveButton.UseVisualStyleBackColor = False
        '
        'QuitButton
        '
        Me.QuitButton.BackColor = System.Drawing.SystemColors.Control
        Me.QuitButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.QuitButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.QuitButton.Location = New System.Drawing.Point(316, 301)
        Me.QuitButton.Name = "QuitButton"
        Me.QuitButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuitButton.Size = New System.Drawing.Size(76, 43)
        Me.QuitButton.TabIndex = 0
        Me.QuitButton.Text = "Quit"
        Me.QuitButton.UseVisualStyleBackColor = False
        '
        'Image1
        '
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(336, 8)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(54, 48)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 10
        Me.Image1.TabStop = False
        '
        'OutName
        '
        Me.OutName.BackColor = System.Drawing.SystemColors.Control
        Me.OutName.Cursor = System.Windows.Forms.Cursors.Default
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
        Me.OutletLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutletLabel.Location = New System.Drawing.Point(320, 40)
        Me.OutletLabel.Name = "OutletLabel"
        Me.OutletLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutletLabel.Size = New System.Drawing.Size(40, 14)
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
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(91, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(153, 49)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "CalsaVex File Transfer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "11.1a"
        '
        'Main_Renamed
        '
        Me.AcceptButton = Me.DownloadButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(410, 356)
        Me.Controls.Add(Me.TidyButton)
        Me.Controls.Add(Me.StatusText)
        Me.Controls.Add(Me.DownloadButton)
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
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CalsaVex File Transfer"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
