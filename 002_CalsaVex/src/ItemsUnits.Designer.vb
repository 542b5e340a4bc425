<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemsUnits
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
        Me.Items = New System.Windows.Forms.TextBox
        Me.Units = New System.Windows.Forms.TextBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ItemsLabel = New System.Windows.Forms.Label
        Me.GramButton = New System.Windows.Forms.Button
        Me.KiloButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Items
        '
        Me.Items.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Items.Location = New System.Drawing.Point(50, 5)
        Me.Items.Name = "Items"
        Me.Items.Size = New System.Drawing.Size(55, 26)
        Me.Items.TabIndex = 0
        '
        'Units
        '
        Me.Units.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Units.Location = New System.Drawing.Point(160, 5)
        Me.Units.Name = "Units"
        Me.Units.Size = New System.Drawing.Size(55, 26)
        Me.Units.TabIndex = 1
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.UnitsLabel.Location = New System.Drawing.Point(115, 10)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(75, 20)
        Me.UnitsLabel.Text = "Units"
        '
        'ItemsLabel
        '
        Me.ItemsLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ItemsLabel.Location = New System.Drawing.Point(5, 10)
        Me.ItemsLabel.Name = "ItemsLabel"
        Me.ItemsLabel.Size = New System.Drawing.Size(65, 20)
        Me.ItemsLabel.Text = "Items"
        '
        'GramButton
        '
        Me.GramButton.Location = New System.Drawing.Point(152, 7)
        Me.GramButton.Name = "GramButton"
        Me.GramButton.Size = New System.Drawing.Size(26, 25)
        Me.GramButton.TabIndex = 86
        Me.GramButton.TabStop = False
        Me.GramButton.Text = "g"
        Me.GramButton.Visible = False
        '
        'KiloButton
        '
        Me.KiloButton.Location = New System.Drawing.Point(189, 7)
        Me.KiloButton.Name = "KiloButton"
        Me.KiloButton.Size = New System.Drawing.Size(26, 25)
        Me.KiloButton.TabIndex = 87
        Me.KiloButton.TabStop = False
        Me.KiloButton.Text = "kg"
        Me.KiloButton.Visible = False
        '
        'ItemsUnits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(218, 41)
        Me.ControlBox = False
        Me.Controls.Add(Me.KiloButton)
        Me.Controls.Add(Me.GramButton)
        Me.Controls.Add(Me.Units)
        Me.Controls.Add(Me.Items)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.ItemsLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ItemsUnits"
        Me.Text = "Enter the Count"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Items As System.Windows.Forms.TextBox
    Friend WithEvents Units As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsLabel As System.Windows.Forms.Label
    Friend WithEvents GramButton As System.Windows.Forms.Button
    Friend WithEvents KiloButton As System.Windows.Forms.Button
End Class
