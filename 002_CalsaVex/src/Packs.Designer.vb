<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Packs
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
        Me.ItemsLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Items
        '
        Me.Items.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Items.Location = New System.Drawing.Point(178, 8)
        Me.Items.Name = "Items"
        Me.Items.Size = New System.Drawing.Size(55, 26)
        Me.Items.TabIndex = 0
        '
        'ItemsLabel
        '
        Me.ItemsLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ItemsLabel.Location = New System.Drawing.Point(1, 11)
        Me.ItemsLabel.Name = "ItemsLabel"
        Me.ItemsLabel.Size = New System.Drawing.Size(174, 20)
        Me.ItemsLabel.Text = "Items"
        '
        'Packs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(234, 41)
        Me.ControlBox = False
        Me.Controls.Add(Me.Items)
        Me.Controls.Add(Me.ItemsLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Packs"
        Me.Text = "Enter the Count"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Items As System.Windows.Forms.TextBox
    Friend WithEvents ItemsLabel As System.Windows.Forms.Label
End Class
