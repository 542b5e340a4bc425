<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemsUnits
    Inherits System.Windows.Forms.Form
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
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Items = New System.Windows.Forms.TextBox
        Me.Units = New System.Windows.Forms.TextBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ItemsLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Items
        '
        Me.Items.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Items.Location = New System.Drawing.Point(65, 5)
        Me.Items.Name = "Items"
        Me.Items.Size = New System.Drawing.Size(50, 26)
        Me.Items.TabIndex = 0
        '
        'Units
        '
        Me.Units.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Units.Location = New System.Drawing.Point(165, 5)
        Me.Units.Name = "Units"
        Me.Units.Size = New System.Drawing.Size(50, 26)
        Me.Units.TabIndex = 1
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.UnitsLabel.Location = New System.Drawing.Point(120, 10)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(70, 20)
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
        'ItemsUnits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(218, 41)
        Me.ControlBox = False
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
#End Region
End Class
