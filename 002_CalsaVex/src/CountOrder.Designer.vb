<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CountOrder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CloseButton = New System.Windows.Forms.Button
        Me.Product_List = New System.Windows.Forms.ListBox
        Me.SortBinButton = New System.Windows.Forms.Button
        Me.SortCodeButton = New System.Windows.Forms.Button
        Me.SortDescButton = New System.Windows.Forms.Button
        Me.UserFlagButton = New System.Windows.Forms.Button
        Me.CountButton = New System.Windows.Forms.Button
        Me.ZeroCountButton = New System.Windows.Forms.Button
        Me.AuditTrailButton = New System.Windows.Forms.Button
        Me.SellPriceButton = New System.Windows.Forms.Button
        Me.Beeper1 = New datalogic.device.Beeper
        Me.SortOrderButton = New System.Windows.Forms.Button
        Me.ResumeButton = New System.Windows.Forms.Button
        Me.PreviousCountButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(185, 235)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(52, 25)
        Me.CloseButton.TabIndex = 85
        Me.CloseButton.Text = "Close"
        '
        'Product_List
        '
        Me.Product_List.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Product_List.Location = New System.Drawing.Point(0, 0)
        Me.Product_List.Name = "Product_List"
        Me.Product_List.Size = New System.Drawing.Size(240, 200)
        Me.Product_List.TabIndex = 83
        '
        'SortBinButton
        '
        Me.SortBinButton.Location = New System.Drawing.Point(65, 205)
        Me.SortBinButton.Name = "SortBinButton"
        Me.SortBinButton.Size = New System.Drawing.Size(26, 25)
        Me.SortBinButton.TabIndex = 92
        Me.SortBinButton.TabStop = False
        Me.SortBinButton.Text = "SB"
        '
        'SortCodeButton
        '
        Me.SortCodeButton.Location = New System.Drawing.Point(35, 205)
        Me.SortCodeButton.Name = "SortCodeButton"
        Me.SortCodeButton.Size = New System.Drawing.Size(26, 25)
        Me.SortCodeButton.TabIndex = 91
        Me.SortCodeButton.TabStop = False
        Me.SortCodeButton.Text = "SC"
        '
        'SortDescButton
        '
        Me.SortDescButton.Location = New System.Drawing.Point(5, 205)
        Me.SortDescButton.Name = "SortDescButton"
        Me.SortDescButton.Size = New System.Drawing.Size(26, 25)
        Me.SortDescButton.TabIndex = 90
        Me.SortDescButton.TabStop = False
        Me.SortDescButton.Text = "SD"
        '
        'UserFlagButton
        '
        Me.UserFlagButton.Location = New System.Drawing.Point(35, 235)
        Me.UserFlagButton.Name = "UserFlagButton"
        Me.UserFlagButton.Size = New System.Drawing.Size(26, 25)
        Me.UserFlagButton.TabIndex = 89
        Me.UserFlagButton.Text = "F"
        '
        'CountButton
        '
        Me.CountButton.Location = New System.Drawing.Point(65, 235)
        Me.CountButton.Name = "CountButton"
        Me.CountButton.Size = New System.Drawing.Size(26, 25)
        Me.CountButton.TabIndex = 88
        Me.CountButton.TabStop = False
        Me.CountButton.Text = "C"
        '
        'ZeroCountButton
        '
        Me.ZeroCountButton.Location = New System.Drawing.Point(95, 235)
        Me.ZeroCountButton.Name = "ZeroCountButton"
        Me.ZeroCountButton.Size = New System.Drawing.Size(26, 25)
        Me.ZeroCountButton.TabIndex = 87
        Me.ZeroCountButton.TabStop = False
        Me.ZeroCountButton.Text = "ZC"
        '
        'AuditTrailButton
        '
        Me.AuditTrailButton.Location = New System.Drawing.Point(5, 235)
        Me.AuditTrailButton.Name = "AuditTrailButton"
        Me.AuditTrailButton.Size = New System.Drawing.Size(26, 25)
        Me.AuditTrailButton.TabIndex = 86
        Me.AuditTrailButton.TabStop = False
        Me.AuditTrailButton.Text = "AT"
        '
        'SellPriceButton
        '
        Me.SellPriceButton.Location = New System.Drawing.Point(210, 205)
        Me.SellPriceButton.Name = "SellPriceButton"
        Me.SellPriceButton.Size = New System.Drawing.Size(26, 25)
        Me.SellPriceButton.TabIndex = 93
        Me.SellPriceButton.TabStop = False
        Me.SellPriceButton.Text = "SP"
        '
        'Beeper1
        '
        Me.Beeper1.Frequency = 400
        Me.Beeper1.Time = 100
        '
        'SortOrderButton
        '
        Me.SortOrderButton.Location = New System.Drawing.Point(95, 205)
        Me.SortOrderButton.Name = "SortOrderButton"
        Me.SortOrderButton.Size = New System.Drawing.Size(26, 25)
        Me.SortOrderButton.TabIndex = 95
        Me.SortOrderButton.TabStop = False
        Me.SortOrderButton.Text = "SO"
        '
        'ResumeButton
        '
        Me.ResumeButton.Location = New System.Drawing.Point(125, 205)
        Me.ResumeButton.Name = "ResumeButton"
        Me.ResumeButton.Size = New System.Drawing.Size(26, 25)
        Me.ResumeButton.TabIndex = 97
        Me.ResumeButton.TabStop = False
        Me.ResumeButton.Text = "Re"
        '
        'PreviousCountButton
        '
        Me.PreviousCountButton.Location = New System.Drawing.Point(153, 235)
        Me.PreviousCountButton.Name = "PreviousCountButton"
        Me.PreviousCountButton.Size = New System.Drawing.Size(26, 25)
        Me.PreviousCountButton.TabIndex = 98
        Me.PreviousCountButton.TabStop = False
        Me.PreviousCountButton.Text = "PC"
        '
        'CountOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.PreviousCountButton)
        Me.Controls.Add(Me.ResumeButton)
        Me.Controls.Add(Me.SortOrderButton)
        Me.Controls.Add(Me.SellPriceButton)
        Me.Controls.Add(Me.SortBinButton)
        Me.Controls.Add(Me.SortCodeButton)
        Me.Controls.Add(Me.SortDescButton)
        Me.Controls.Add(Me.UserFlagButton)
        Me.Controls.Add(Me.CountButton)
        Me.Controls.Add(Me.ZeroCountButton)
        Me.Controls.Add(Me.AuditTrailButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Product_List)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CountOrder"
        Me.Text = "CountOrder"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Product_List As System.Windows.Forms.ListBox
    Friend WithEvents SortBinButton As System.Windows.Forms.Button
    Friend WithEvents SortCodeButton As System.Windows.Forms.Button
    Friend WithEvents SortDescButton As System.Windows.Forms.Button
    Friend WithEvents UserFlagButton As System.Windows.Forms.Button
    Friend WithEvents CountButton As System.Windows.Forms.Button
    Friend WithEvents ZeroCountButton As System.Windows.Forms.Button
    Friend WithEvents AuditTrailButton As System.Windows.Forms.Button
    Friend WithEvents SellPriceButton As System.Windows.Forms.Button
    Friend WithEvents Beeper1 As datalogic.device.Beeper
    Friend WithEvents SortOrderButton As System.Windows.Forms.Button
    Friend WithEvents ResumeButton As System.Windows.Forms.Button
    Friend WithEvents PreviousCountButton As System.Windows.Forms.Button
End Class
