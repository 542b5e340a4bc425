<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Search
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
        Me.AuditTrailButton = New System.Windows.Forms.Button
        Me.AddProductButton = New System.Windows.Forms.Button
        Me.UserFlagButton = New System.Windows.Forms.Button
        Me.CountButton = New System.Windows.Forms.Button
        Me.ZeroCountButton = New System.Windows.Forms.Button
        Me.SellPriceButton = New System.Windows.Forms.Button
        Me.SortDescButton = New System.Windows.Forms.Button
        Me.SortCodeButton = New System.Windows.Forms.Button
        Me.Search_List = New System.Windows.Forms.ListBox
        Me.FilterLiveButton = New System.Windows.Forms.Button
        Me.Beeper1 = New datalogic.device.Beeper
        Me.SearchButton = New System.Windows.Forms.Button
        Me.AssignButton = New System.Windows.Forms.Button
        Me.FilterSectionButton = New System.Windows.Forms.Button
        Me.NoBarcodesButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'AuditTrailButton
        '
        Me.AuditTrailButton.Location = New System.Drawing.Point(5, 240)
        Me.AuditTrailButton.Name = "AuditTrailButton"
        Me.AuditTrailButton.Size = New System.Drawing.Size(26, 25)
        Me.AuditTrailButton.TabIndex = 58
        Me.AuditTrailButton.TabStop = False
        Me.AuditTrailButton.Text = "AT"
        '
        'AddProductButton
        '
        Me.AddProductButton.Location = New System.Drawing.Point(210, 240)
        Me.AddProductButton.Name = "AddProductButton"
        Me.AddProductButton.Size = New System.Drawing.Size(26, 25)
        Me.AddProductButton.TabIndex = 69
        Me.AddProductButton.TabStop = False
        Me.AddProductButton.Text = "AP"
        '
        'UserFlagButton
        '
        Me.UserFlagButton.Location = New System.Drawing.Point(35, 240)
        Me.UserFlagButton.Name = "UserFlagButton"
        Me.UserFlagButton.Size = New System.Drawing.Size(26, 25)
        Me.UserFlagButton.TabIndex = 68
        Me.UserFlagButton.Text = "F"
        '
        'CountButton
        '
        Me.CountButton.Location = New System.Drawing.Point(65, 240)
        Me.CountButton.Name = "CountButton"
        Me.CountButton.Size = New System.Drawing.Size(26, 25)
        Me.CountButton.TabIndex = 67
        Me.CountButton.TabStop = False
        Me.CountButton.Text = "C"
        '
        'ZeroCountButton
        '
        Me.ZeroCountButton.Location = New System.Drawing.Point(95, 240)
        Me.ZeroCountButton.Name = "ZeroCountButton"
        Me.ZeroCountButton.Size = New System.Drawing.Size(26, 25)
        Me.ZeroCountButton.TabIndex = 66
        Me.ZeroCountButton.TabStop = False
        Me.ZeroCountButton.Text = "ZC"
        '
        'SellPriceButton
        '
        Me.SellPriceButton.Location = New System.Drawing.Point(180, 240)
        Me.SellPriceButton.Name = "SellPriceButton"
        Me.SellPriceButton.Size = New System.Drawing.Size(26, 25)
        Me.SellPriceButton.TabIndex = 70
        Me.SellPriceButton.TabStop = False
        Me.SellPriceButton.Text = "SP"
        Me.SellPriceButton.Visible = False
        '
        'SortDescButton
        '
        Me.SortDescButton.Location = New System.Drawing.Point(5, 210)
        Me.SortDescButton.Name = "SortDescButton"
        Me.SortDescButton.Size = New System.Drawing.Size(26, 25)
        Me.SortDescButton.TabIndex = 72
        Me.SortDescButton.TabStop = False
        Me.SortDescButton.Text = "SD"
        '
        'SortCodeButton
        '
        Me.SortCodeButton.Location = New System.Drawing.Point(35, 210)
        Me.SortCodeButton.Name = "SortCodeButton"
        Me.SortCodeButton.Size = New System.Drawing.Size(26, 25)
        Me.SortCodeButton.TabIndex = 73
        Me.SortCodeButton.TabStop = False
        Me.SortCodeButton.Text = "SC"
        '
        'Search_List
        '
        Me.Search_List.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Search_List.Location = New System.Drawing.Point(0, 0)
        Me.Search_List.Name = "Search_List"
        Me.Search_List.Size = New System.Drawing.Size(240, 200)
        Me.Search_List.TabIndex = 74
        '
        'FilterLiveButton
        '
        Me.FilterLiveButton.Location = New System.Drawing.Point(150, 210)
        Me.FilterLiveButton.Name = "FilterLiveButton"
        Me.FilterLiveButton.Size = New System.Drawing.Size(26, 25)
        Me.FilterLiveButton.TabIndex = 77
        Me.FilterLiveButton.TabStop = False
        Me.FilterLiveButton.Text = "Lv"
        '
        'Beeper1
        '
        Me.Beeper1.Frequency = 400
        Me.Beeper1.Time = 100
        '
        'SearchButton
        '
        Me.SearchButton.BackColor = System.Drawing.Color.Silver
        Me.SearchButton.Location = New System.Drawing.Point(180, 210)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(55, 25)
        Me.SearchButton.TabIndex = 79
        Me.SearchButton.TabStop = False
        Me.SearchButton.Text = "Search"
        '
        'AssignButton
        '
        Me.AssignButton.BackColor = System.Drawing.Color.Silver
        Me.AssignButton.Location = New System.Drawing.Point(180, 240)
        Me.AssignButton.Name = "AssignButton"
        Me.AssignButton.Size = New System.Drawing.Size(55, 25)
        Me.AssignButton.TabIndex = 80
        Me.AssignButton.TabStop = False
        Me.AssignButton.Text = "Assign"
        '
        'FilterSectionButton
        '
        Me.FilterSectionButton.Location = New System.Drawing.Point(95, 210)
        Me.FilterSectionButton.Name = "FilterSectionButton"
        Me.FilterSectionButton.Size = New System.Drawing.Size(26, 25)
        Me.FilterSectionButton.TabIndex = 82
        Me.FilterSectionButton.TabStop = False
        Me.FilterSectionButton.Text = "FS"
        '
        'NoBarcodesButton
        '
        Me.NoBarcodesButton.Location = New System.Drawing.Point(151, 240)
        Me.NoBarcodesButton.Name = "NoBarcodesButton"
        Me.NoBarcodesButton.Size = New System.Drawing.Size(25, 25)
        Me.NoBarcodesButton.TabIndex = 249
        Me.NoBarcodesButton.Text = "NB"
        '
        'Search
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 268)
        Me.Controls.Add(Me.NoBarcodesButton)
        Me.Controls.Add(Me.FilterSectionButton)
        Me.Controls.Add(Me.AssignButton)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.FilterLiveButton)
        Me.Controls.Add(Me.Search_List)
        Me.Controls.Add(Me.SortCodeButton)
        Me.Controls.Add(Me.SortDescButton)
        Me.Controls.Add(Me.SellPriceButton)
        Me.Controls.Add(Me.AddProductButton)
        Me.Controls.Add(Me.UserFlagButton)
        Me.Controls.Add(Me.CountButton)
        Me.Controls.Add(Me.ZeroCountButton)
        Me.Controls.Add(Me.AuditTrailButton)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Search"
        Me.Text = "Search"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AuditTrailButton As System.Windows.Forms.Button
    Friend WithEvents AddProductButton As System.Windows.Forms.Button
    Friend WithEvents UserFlagButton As System.Windows.Forms.Button
    Friend WithEvents CountButton As System.Windows.Forms.Button
    Friend WithEvents ZeroCountButton As System.Windows.Forms.Button
    Friend WithEvents SellPriceButton As System.Windows.Forms.Button
    Friend WithEvents SortDescButton As System.Windows.Forms.Button
    Friend WithEvents SortCodeButton As System.Windows.Forms.Button
    Friend WithEvents FilterLiveButton As System.Windows.Forms.Button
    Friend WithEvents Search_List As System.Windows.Forms.ListBox
    Friend WithEvents Beeper1 As datalogic.device.Beeper
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents AssignButton As System.Windows.Forms.Button
    Friend WithEvents FilterSectionButton As System.Windows.Forms.Button
    Protected WithEvents NoBarcodesButton As System.Windows.Forms.Button
End Class
