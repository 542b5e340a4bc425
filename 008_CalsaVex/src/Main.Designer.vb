<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.ProductCode = New System.Windows.Forms.TextBox
        Me.Device1 = New datalogic.device.Device
        Me.Barcode = New System.Windows.Forms.TextBox
        Me.UncountedButton = New System.Windows.Forms.Button
        Me.ZeroCountButton = New System.Windows.Forms.Button
        Me.CountButton = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SearchButton = New System.Windows.Forms.Button
        Me.AButton = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Beeper1 = New datalogic.device.Beeper
        Me.AuditTrailButton = New System.Windows.Forms.Button
        Me.OpeningStockLabel = New System.Windows.Forms.Label
        Me.ClosingStockLabel = New System.Windows.Forms.Label
        Me.SellingPriceLabel = New System.Windows.Forms.Label
        Me.Description = New System.Windows.Forms.Label
        Me.UserFlagButton = New System.Windows.Forms.Button
        Me.LocationsButton = New System.Windows.Forms.Button
        Me.SizeDescLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.BatteryMonitor1 = New datalogic.device.BatteryMonitor
        Me.QuantityLabel = New System.Windows.Forms.Label
        Me.ProductLabel = New System.Windows.Forms.Label
        Me.SectionNameLabel = New System.Windows.Forms.Label
        Me.SectionNumberLabel = New System.Windows.Forms.Label
        Me.LastCountLabel = New System.Windows.Forms.Label
        Me.SingleScanButton = New System.Windows.Forms.Button
        Me.FlagButton = New System.Windows.Forms.Button
        Me.AddProductButton = New System.Windows.Forms.Button
        Me.OutletDetailsLabel = New System.Windows.Forms.Label
        Me.OutletsButton = New System.Windows.Forms.Button
        Me.CountedButton = New System.Windows.Forms.Button
        Me.BarcodeButton = New System.Windows.Forms.Button
        Me.singlescanlabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ProductCode
        '
        Me.ProductCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProductCode.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ProductCode.Location = New System.Drawing.Point(5, 70)
        Me.ProductCode.Multiline = True
        Me.ProductCode.Name = "ProductCode"
        Me.ProductCode.Size = New System.Drawing.Size(161, 26)
        Me.ProductCode.TabIndex = 5
        Me.ProductCode.TabStop = False
        '
        'Barcode
        '
        Me.Barcode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.Barcode.Location = New System.Drawing.Point(5, 40)
        Me.Barcode.Multiline = True
        Me.Barcode.Name = "Barcode"
        Me.Barcode.Size = New System.Drawing.Size(190, 26)
        Me.Barcode.TabIndex = 1
        Me.Barcode.TabStop = False
        '
        'UncountedButton
        '
        Me.UncountedButton.Location = New System.Drawing.Point(145, 205)
        Me.UncountedButton.Name = "UncountedButton"
        Me.UncountedButton.Size = New System.Drawing.Size(35, 25)
        Me.UncountedButton.TabIndex = 11
        Me.UncountedButton.TabStop = False
        Me.UncountedButton.Text = "UP"
        '
        'ZeroCountButton
        '
        Me.ZeroCountButton.Location = New System.Drawing.Point(100, 235)
        Me.ZeroCountButton.Name = "ZeroCountButton"
        Me.ZeroCountButton.Size = New System.Drawing.Size(35, 25)
        Me.ZeroCountButton.TabIndex = 12
        Me.ZeroCountButton.TabStop = False
        Me.ZeroCountButton.Text = "ZC"
        '
        'CountButton
        '
        Me.CountButton.Location = New System.Drawing.Point(55, 235)
        Me.CountButton.Name = "CountButton"
        Me.CountButton.Size = New System.Drawing.Size(35, 25)
        Me.CountButton.TabIndex = 13
        Me.CountButton.TabStop = False
        Me.CountButton.Text = "C"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(196, 163)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(31, 25)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "C"
        '
        'SearchButton
        '
        Me.SearchButton.BackColor = System.Drawing.Color.Silver
        Me.SearchButton.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.SearchButton.Location = New System.Drawing.Point(170, 70)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(65, 25)
        Me.SearchButton.TabIndex = 15
        Me.SearchButton.TabStop = False
        Me.SearchButton.Text = "Search"
        '
        'AButton
        '
        Me.AButton.Location = New System.Drawing.Point(197, 221)
        Me.AButton.Name = "AButton"
        Me.AButton.Size = New System.Drawing.Size(31, 25)
        Me.AButton.TabIndex = 16
        Me.AButton.Text = "C"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(165, 102)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(31, 25)
        Me.Button2.TabIndex = 19
        Me.Button2.Text = "SP"
        '
        'Beeper1
        '
        Me.Beeper1.Frequency = 1500
        Me.Beeper1.Time = 1000
        '
        'AuditTrailButton
        '
        Me.AuditTrailButton.Location = New System.Drawing.Point(10, 205)
        Me.AuditTrailButton.Name = "AuditTrailButton"
        Me.AuditTrailButton.Size = New System.Drawing.Size(35, 25)
        Me.AuditTrailButton.TabIndex = 23
        Me.AuditTrailButton.TabStop = False
        Me.AuditTrailButton.Text = "AT"
        '
        'OpeningStockLabel
        '
        Me.OpeningStockLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.OpeningStockLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.OpeningStockLabel.Location = New System.Drawing.Point(5, 175)
        Me.OpeningStockLabel.Name = "OpeningStockLabel"
        Me.OpeningStockLabel.Size = New System.Drawing.Size(60, 25)
        '
        'ClosingStockLabel
        '
        Me.ClosingStockLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClosingStockLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ClosingStockLabel.Location = New System.Drawing.Point(70, 175)
        Me.ClosingStockLabel.Name = "ClosingStockLabel"
        Me.ClosingStockLabel.Size = New System.Drawing.Size(60, 25)
        '
        'SellingPriceLabel
        '
        Me.SellingPriceLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SellingPriceLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SellingPriceLabel.Location = New System.Drawing.Point(135, 145)
        Me.SellingPriceLabel.Name = "SellingPriceLabel"
        Me.SellingPriceLabel.Size = New System.Drawing.Size(60, 25)
        Me.SellingPriceLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Description
        '
        Me.Description.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Description.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Description.Location = New System.Drawing.Point(5, 100)
        Me.Description.Name = "Description"
        Me.Description.Size = New System.Drawing.Size(230, 40)
        '
        'UserFlagButton
        '
        Me.UserFlagButton.Location = New System.Drawing.Point(10, 235)
        Me.UserFlagButton.Name = "UserFlagButton"
        Me.UserFlagButton.Size = New System.Drawing.Size(35, 25)
        Me.UserFlagButton.TabIndex = 43
        Me.UserFlagButton.Text = "F"
        '
        'LocationsButton
        '
        Me.LocationsButton.Location = New System.Drawing.Point(55, 205)
        Me.LocationsButton.Name = "LocationsButton"
        Me.LocationsButton.Size = New System.Drawing.Size(35, 25)
        Me.LocationsButton.TabIndex = 50
        Me.LocationsButton.Text = "Lo"
        '
        'SizeDescLabel
        '
        Me.SizeDescLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SizeDescLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SizeDescLabel.Location = New System.Drawing.Point(5, 145)
        Me.SizeDescLabel.Name = "SizeDescLabel"
        Me.SizeDescLabel.Size = New System.Drawing.Size(60, 25)
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(27, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 25)
        '
        'UnitsLabel
        '
        Me.UnitsLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.UnitsLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UnitsLabel.Location = New System.Drawing.Point(70, 145)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(60, 25)
        '
        'BatteryMonitor1
        '
        Me.BatteryMonitor1.Enabled = False
        Me.BatteryMonitor1.Interval = 10000
        Me.BatteryMonitor1.Threshold = 20
        '
        'QuantityLabel
        '
        Me.QuantityLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.QuantityLabel.Location = New System.Drawing.Point(5, 5)
        Me.QuantityLabel.Name = "QuantityLabel"
        Me.QuantityLabel.Size = New System.Drawing.Size(120, 25)
        Me.QuantityLabel.Text = "Scan ?"
        '
        'ProductLabel
        '
        Me.ProductLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ProductLabel.Location = New System.Drawing.Point(5, 5)
        Me.ProductLabel.Name = "ProductLabel"
        Me.ProductLabel.Size = New System.Drawing.Size(150, 25)
        Me.ProductLabel.Text = "Select Product"
        '
        'SectionNameLabel
        '
        Me.SectionNameLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SectionNameLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SectionNameLabel.Location = New System.Drawing.Point(5, 145)
        Me.SectionNameLabel.Name = "SectionNameLabel"
        Me.SectionNameLabel.Size = New System.Drawing.Size(60, 25)
        '
        'SectionNumberLabel
        '
        Me.SectionNumberLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SectionNumberLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.SectionNumberLabel.Location = New System.Drawing.Point(70, 145)
        Me.SectionNumberLabel.Name = "SectionNumberLabel"
        Me.SectionNumberLabel.Size = New System.Drawing.Size(50, 25)
        '
        'LastCountLabel
        '
        Me.LastCountLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LastCountLabel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LastCountLabel.Location = New System.Drawing.Point(135, 175)
        Me.LastCountLabel.Name = "LastCountLabel"
        Me.LastCountLabel.Size = New System.Drawing.Size(60, 25)
        '
        'SingleScanButton
        '
        Me.SingleScanButton.BackColor = System.Drawing.Color.Silver
        Me.SingleScanButton.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.SingleScanButton.Location = New System.Drawing.Point(175, 5)
        Me.SingleScanButton.Name = "SingleScanButton"
        Me.SingleScanButton.Size = New System.Drawing.Size(65, 25)
        Me.SingleScanButton.TabIndex = 15
        Me.SingleScanButton.TabStop = False
        Me.SingleScanButton.Text = "Search"
        '
        'FlagButton
        '
        Me.FlagButton.Location = New System.Drawing.Point(85, 205)
        Me.FlagButton.Name = "FlagButton"
        Me.FlagButton.Size = New System.Drawing.Size(30, 25)
        Me.FlagButton.TabIndex = 11
        Me.FlagButton.TabStop = False
        Me.FlagButton.Text = "UP"
        '
        'AddProductButton
        '
        Me.AddProductButton.Location = New System.Drawing.Point(100, 205)
        Me.AddProductButton.Name = "AddProductButton"
        Me.AddProductButton.Size = New System.Drawing.Size(35, 25)
        Me.AddProductButton.TabIndex = 65
        Me.AddProductButton.TabStop = False
        Me.AddProductButton.Text = "AP"
        '
        'OutletDetailsLabel
        '
        Me.OutletDetailsLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OutletDetailsLabel.Location = New System.Drawing.Point(5, 5)
        Me.OutletDetailsLabel.Name = "OutletDetailsLabel"
        Me.OutletDetailsLabel.Size = New System.Drawing.Size(235, 35)
        Me.OutletDetailsLabel.Text = "   "
        '
        'OutletsButton
        '
        Me.OutletsButton.Location = New System.Drawing.Point(190, 235)
        Me.OutletsButton.Name = "OutletsButton"
        Me.OutletsButton.Size = New System.Drawing.Size(35, 25)
        Me.OutletsButton.TabIndex = 73
        Me.OutletsButton.TabStop = False
        Me.OutletsButton.Text = "O"
        '
        'CountedButton
        '
        Me.CountedButton.Location = New System.Drawing.Point(145, 235)
        Me.CountedButton.Name = "CountedButton"
        Me.CountedButton.Size = New System.Drawing.Size(35, 25)
        Me.CountedButton.TabIndex = 82
        Me.CountedButton.TabStop = False
        Me.CountedButton.Text = "CP"
        '
        'BarcodeButton
        '
        Me.BarcodeButton.Location = New System.Drawing.Point(205, 40)
        Me.BarcodeButton.Name = "BarcodeButton"
        Me.BarcodeButton.Size = New System.Drawing.Size(30, 25)
        Me.BarcodeButton.TabIndex = 91
        Me.BarcodeButton.TabStop = False
        Me.BarcodeButton.Text = "BC"
        '
        'singlescanlabel
        '
        Me.singlescanlabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.singlescanlabel.ForeColor = System.Drawing.Color.Red
        Me.singlescanlabel.Location = New System.Drawing.Point(218, 10)
        Me.singlescanlabel.Name = "singlescanlabel"
        Me.singlescanlabel.Size = New System.Drawing.Size(17, 20)
        Me.singlescanlabel.Text = "S"
        Me.singlescanlabel.Visible = False
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 270)
        Me.Controls.Add(Me.singlescanlabel)
        Me.Controls.Add(Me.BarcodeButton)
        Me.Controls.Add(Me.CountedButton)
        Me.Controls.Add(Me.OutletsButton)
        Me.Controls.Add(Me.OutletDetailsLabel)
        Me.Controls.Add(Me.AddProductButton)
        Me.Controls.Add(Me.LastCountLabel)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.SizeDescLabel)
        Me.Controls.Add(Me.LocationsButton)
        Me.Controls.Add(Me.UserFlagButton)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.SellingPriceLabel)
        Me.Controls.Add(Me.ClosingStockLabel)
        Me.Controls.Add(Me.OpeningStockLabel)
        Me.Controls.Add(Me.AuditTrailButton)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.CountButton)
        Me.Controls.Add(Me.ZeroCountButton)
        Me.Controls.Add(Me.UncountedButton)
        Me.Controls.Add(Me.Barcode)
        Me.Controls.Add(Me.ProductCode)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Main"
        Me.Text = "Main"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProductCode As System.Windows.Forms.TextBox
    Friend WithEvents Device1 As datalogic.device.Device
    Friend WithEvents Barcode As System.Windows.Forms.TextBox
    Friend WithEvents UncountedButton As System.Windows.Forms.Button
    Friend WithEvents ZeroCountButton As System.Windows.Forms.Button
    Friend WithEvents CountButton As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents AButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Beeper1 As datalogic.device.Beeper
    Friend WithEvents AuditTrailButton As System.Windows.Forms.Button
    Friend WithEvents OpeningStockLabel As System.Windows.Forms.Label
    Friend WithEvents ClosingStockLabel As System.Windows.Forms.Label
    Friend WithEvents SellingPriceLabel As System.Windows.Forms.Label
    Friend WithEvents Description As System.Windows.Forms.Label
    Friend WithEvents UserFlagButton As System.Windows.Forms.Button
    Friend WithEvents LocationsButton As System.Windows.Forms.Button
    Friend WithEvents SizeDescLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents BatteryMonitor1 As datalogic.device.BatteryMonitor
    Friend WithEvents QuantityLabel As System.Windows.Forms.Label
    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents SectionNameLabel As System.Windows.Forms.Label
    Friend WithEvents SectionNumberLabel As System.Windows.Forms.Label
    Friend WithEvents LastCountLabel As System.Windows.Forms.Label
    Friend WithEvents SingleScanButton As System.Windows.Forms.Button
    Friend WithEvents FlagButton As System.Windows.Forms.Button
    Friend WithEvents AddProductButton As System.Windows.Forms.Button
    Friend WithEvents OutletDetailsLabel As System.Windows.Forms.Label
    Friend WithEvents OutletsButton As System.Windows.Forms.Button
    Friend WithEvents CountedButton As System.Windows.Forms.Button
    Friend WithEvents BarcodeButton As System.Windows.Forms.Button
    Friend WithEvents singlescanlabel As System.Windows.Forms.Label
End Class
