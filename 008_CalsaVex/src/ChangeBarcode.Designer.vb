<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeBarcode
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
        Me.ChangeButton = New System.Windows.Forms.Button
        Me.DescLabel = New System.Windows.Forms.Label
        Me.CodeLabel = New System.Windows.Forms.Label
        Me.TextBoxDescription = New System.Windows.Forms.TextBox
        Me.Factor6 = New System.Windows.Forms.TextBox
        Me.Factor5 = New System.Windows.Forms.TextBox
        Me.Factor4 = New System.Windows.Forms.TextBox
        Me.Factor3 = New System.Windows.Forms.TextBox
        Me.Factor2 = New System.Windows.Forms.TextBox
        Me.Factor1 = New System.Windows.Forms.TextBox
        Me.Clear6 = New System.Windows.Forms.Button
        Me.Barcode6 = New System.Windows.Forms.TextBox
        Me.Clear5 = New System.Windows.Forms.Button
        Me.Barcode5 = New System.Windows.Forms.TextBox
        Me.Clear4 = New System.Windows.Forms.Button
        Me.Clear3 = New System.Windows.Forms.Button
        Me.Clear2 = New System.Windows.Forms.Button
        Me.Clear1 = New System.Windows.Forms.Button
        Me.Barcode4 = New System.Windows.Forms.TextBox
        Me.Barcode3 = New System.Windows.Forms.TextBox
        Me.Barcode2 = New System.Windows.Forms.TextBox
        Me.Barcode1 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(144, 231)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 30)
        Me.CloseButton.TabIndex = 13
        Me.CloseButton.Text = "Close"
        '
        'ChangeButton
        '
        Me.ChangeButton.Location = New System.Drawing.Point(19, 231)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.Size = New System.Drawing.Size(72, 30)
        Me.ChangeButton.TabIndex = 12
        Me.ChangeButton.Text = "Change"
        '
        'DescLabel
        '
        Me.DescLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.DescLabel.Location = New System.Drawing.Point(10, 28)
        Me.DescLabel.Name = "DescLabel"
        Me.DescLabel.Size = New System.Drawing.Size(225, 40)
        Me.DescLabel.Text = "Label2"
        '
        'CodeLabel
        '
        Me.CodeLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.CodeLabel.Location = New System.Drawing.Point(10, 5)
        Me.CodeLabel.Name = "CodeLabel"
        Me.CodeLabel.Size = New System.Drawing.Size(180, 20)
        Me.CodeLabel.Text = "Label1"
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxDescription.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.TextBoxDescription.Location = New System.Drawing.Point(79, 3)
        Me.TextBoxDescription.Multiline = True
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.ReadOnly = True
        Me.TextBoxDescription.Size = New System.Drawing.Size(161, 39)
        Me.TextBoxDescription.TabIndex = 71
        Me.TextBoxDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Factor6
        '
        Me.Factor6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Factor6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Factor6.Location = New System.Drawing.Point(158, 195)
        Me.Factor6.Name = "Factor6"
        Me.Factor6.Size = New System.Drawing.Size(52, 26)
        Me.Factor6.TabIndex = 96
        '
        'Factor5
        '
        Me.Factor5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Factor5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Factor5.Location = New System.Drawing.Point(158, 166)
        Me.Factor5.Name = "Factor5"
        Me.Factor5.Size = New System.Drawing.Size(52, 26)
        Me.Factor5.TabIndex = 93
        '
        'Factor4
        '
        Me.Factor4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Factor4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Factor4.Location = New System.Drawing.Point(158, 137)
        Me.Factor4.Name = "Factor4"
        Me.Factor4.Size = New System.Drawing.Size(52, 26)
        Me.Factor4.TabIndex = 90
        '
        'Factor3
        '
        Me.Factor3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Factor3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Factor3.Location = New System.Drawing.Point(158, 108)
        Me.Factor3.Name = "Factor3"
        Me.Factor3.Size = New System.Drawing.Size(52, 26)
        Me.Factor3.TabIndex = 87
        '
        'Factor2
        '
        Me.Factor2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Factor2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Factor2.Location = New System.Drawing.Point(158, 79)
        Me.Factor2.Name = "Factor2"
        Me.Factor2.Size = New System.Drawing.Size(52, 26)
        Me.Factor2.TabIndex = 84
        '
        'Factor1
        '
        Me.Factor1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Factor1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Factor1.Location = New System.Drawing.Point(158, 50)
        Me.Factor1.Name = "Factor1"
        Me.Factor1.Size = New System.Drawing.Size(52, 26)
        Me.Factor1.TabIndex = 81
        '
        'Clear6
        '
        Me.Clear6.Location = New System.Drawing.Point(216, 196)
        Me.Clear6.Name = "Clear6"
        Me.Clear6.Size = New System.Drawing.Size(20, 20)
        Me.Clear6.TabIndex = 97
        Me.Clear6.Text = "X"
        '
        'Barcode6
        '
        Me.Barcode6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Barcode6.Location = New System.Drawing.Point(7, 195)
        Me.Barcode6.Name = "Barcode6"
        Me.Barcode6.Size = New System.Drawing.Size(145, 26)
        Me.Barcode6.TabIndex = 95
        '
        'Clear5
        '
        Me.Clear5.Location = New System.Drawing.Point(216, 167)
        Me.Clear5.Name = "Clear5"
        Me.Clear5.Size = New System.Drawing.Size(20, 20)
        Me.Clear5.TabIndex = 94
        Me.Clear5.Text = "X"
        '
        'Barcode5
        '
        Me.Barcode5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Barcode5.Location = New System.Drawing.Point(7, 166)
        Me.Barcode5.Name = "Barcode5"
        Me.Barcode5.Size = New System.Drawing.Size(145, 26)
        Me.Barcode5.TabIndex = 92
        '
        'Clear4
        '
        Me.Clear4.Location = New System.Drawing.Point(216, 138)
        Me.Clear4.Name = "Clear4"
        Me.Clear4.Size = New System.Drawing.Size(20, 20)
        Me.Clear4.TabIndex = 91
        Me.Clear4.Text = "X"
        '
        'Clear3
        '
        Me.Clear3.Location = New System.Drawing.Point(216, 109)
        Me.Clear3.Name = "Clear3"
        Me.Clear3.Size = New System.Drawing.Size(20, 20)
        Me.Clear3.TabIndex = 88
        Me.Clear3.Text = "X"
        '
        'Clear2
        '
        Me.Clear2.Location = New System.Drawing.Point(216, 80)
        Me.Clear2.Name = "Clear2"
        Me.Clear2.Size = New System.Drawing.Size(20, 20)
        Me.Clear2.TabIndex = 85
        Me.Clear2.Text = "X"
        '
        'Clear1
        '
        Me.Clear1.Location = New System.Drawing.Point(216, 51)
        Me.Clear1.Name = "Clear1"
        Me.Clear1.Size = New System.Drawing.Size(20, 20)
        Me.Clear1.TabIndex = 82
        Me.Clear1.Text = "X"
        '
        'Barcode4
        '
        Me.Barcode4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Barcode4.Location = New System.Drawing.Point(7, 137)
        Me.Barcode4.Name = "Barcode4"
        Me.Barcode4.Size = New System.Drawing.Size(145, 26)
        Me.Barcode4.TabIndex = 89
        '
        'Barcode3
        '
        Me.Barcode3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Barcode3.Location = New System.Drawing.Point(7, 108)
        Me.Barcode3.Name = "Barcode3"
        Me.Barcode3.Size = New System.Drawing.Size(145, 26)
        Me.Barcode3.TabIndex = 86
        '
        'Barcode2
        '
        Me.Barcode2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Barcode2.Location = New System.Drawing.Point(7, 79)
        Me.Barcode2.Name = "Barcode2"
        Me.Barcode2.Size = New System.Drawing.Size(145, 26)
        Me.Barcode2.TabIndex = 83
        '
        'Barcode1
        '
        Me.Barcode1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Barcode1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Barcode1.Location = New System.Drawing.Point(7, 50)
        Me.Barcode1.Name = "Barcode1"
        Me.Barcode1.Size = New System.Drawing.Size(145, 26)
        Me.Barcode1.TabIndex = 80
        '
        'ChangeBarcode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 270)
        Me.Controls.Add(Me.Factor6)
        Me.Controls.Add(Me.Factor5)
        Me.Controls.Add(Me.Factor4)
        Me.Controls.Add(Me.Factor3)
        Me.Controls.Add(Me.Factor2)
        Me.Controls.Add(Me.Factor1)
        Me.Controls.Add(Me.Clear6)
        Me.Controls.Add(Me.Barcode6)
        Me.Controls.Add(Me.Clear5)
        Me.Controls.Add(Me.Barcode5)
        Me.Controls.Add(Me.Clear4)
        Me.Controls.Add(Me.Clear3)
        Me.Controls.Add(Me.Clear2)
        Me.Controls.Add(Me.Clear1)
        Me.Controls.Add(Me.Barcode4)
        Me.Controls.Add(Me.Barcode3)
        Me.Controls.Add(Me.Barcode2)
        Me.Controls.Add(Me.Barcode1)
        Me.Controls.Add(Me.TextBoxDescription)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.DescLabel)
        Me.Controls.Add(Me.CodeLabel)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChangeBarcode"
        Me.Text = "Change Barcodes"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ChangeButton As System.Windows.Forms.Button
    Friend WithEvents DescLabel As System.Windows.Forms.Label
    Friend WithEvents CodeLabel As System.Windows.Forms.Label
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents Factor6 As System.Windows.Forms.TextBox
    Friend WithEvents Factor5 As System.Windows.Forms.TextBox
    Friend WithEvents Factor4 As System.Windows.Forms.TextBox
    Friend WithEvents Factor3 As System.Windows.Forms.TextBox
    Friend WithEvents Factor2 As System.Windows.Forms.TextBox
    Friend WithEvents Factor1 As System.Windows.Forms.TextBox
    Friend WithEvents Clear6 As System.Windows.Forms.Button
    Friend WithEvents Barcode6 As System.Windows.Forms.TextBox
    Friend WithEvents Clear5 As System.Windows.Forms.Button
    Friend WithEvents Barcode5 As System.Windows.Forms.TextBox
    Friend WithEvents Clear4 As System.Windows.Forms.Button
    Friend WithEvents Clear3 As System.Windows.Forms.Button
    Friend WithEvents Clear2 As System.Windows.Forms.Button
    Friend WithEvents Clear1 As System.Windows.Forms.Button
    Friend WithEvents Barcode4 As System.Windows.Forms.TextBox
    Friend WithEvents Barcode3 As System.Windows.Forms.TextBox
    Friend WithEvents Barcode2 As System.Windows.Forms.TextBox
    Friend WithEvents Barcode1 As System.Windows.Forms.TextBox
End Class
