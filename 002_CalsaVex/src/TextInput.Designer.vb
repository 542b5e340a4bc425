<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextInput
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
        Me.InputText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'InputText
        '
        Me.InputText.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.InputText.Location = New System.Drawing.Point(3, 8)
        Me.InputText.Name = "InputText"
        Me.InputText.Size = New System.Drawing.Size(212, 26)
        Me.InputText.TabIndex = 0
        '
        'TextInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(218, 41)
        Me.ControlBox = False
        Me.Controls.Add(Me.InputText)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextInput"
        Me.Text = "Enter text"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InputText As System.Windows.Forms.TextBox
End Class
