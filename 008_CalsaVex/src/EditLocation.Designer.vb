<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditLocation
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
        Me.L_Name = New System.Windows.Forms.TextBox
        Me.LocLabel = New System.Windows.Forms.Label
        Me.CloseButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.LocButton = New System.Windows.Forms.Button
        Me.NotUsedButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_Name
        '
        Me.L_Name.Location = New System.Drawing.Point(25, 75)
        Me.L_Name.Name = "L_Name"
        Me.L_Name.Size = New System.Drawing.Size(180, 23)
        Me.L_Name.TabIndex = 2
        '
        'LocLabel
        '
        Me.LocLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LocLabel.Location = New System.Drawing.Point(25, 40)
        Me.LocLabel.Name = "LocLabel"
        Me.LocLabel.Size = New System.Drawing.Size(125, 20)
        Me.LocLabel.Text = "Location"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(140, 215)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 30)
        Me.CloseButton.TabIndex = 16
        Me.CloseButton.Text = "Cancel"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(25, 215)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(72, 30)
        Me.AddButton.TabIndex = 15
        Me.AddButton.Text = "Change"
        '
        'LocButton
        '
        Me.LocButton.Location = New System.Drawing.Point(210, 75)
        Me.LocButton.Name = "LocButton"
        Me.LocButton.Size = New System.Drawing.Size(25, 23)
        Me.LocButton.TabIndex = 21
        Me.LocButton.Text = "..."
        '
        'NotUsedButton
        '
        Me.NotUsedButton.Location = New System.Drawing.Point(85, 127)
        Me.NotUsedButton.Name = "NotUsedButton"
        Me.NotUsedButton.Size = New System.Drawing.Size(72, 30)
        Me.NotUsedButton.TabIndex = 24
        Me.NotUsedButton.Text = "Clear"
        '
        'EditLocation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.NotUsedButton)
        Me.Controls.Add(Me.LocButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.LocLabel)
        Me.Controls.Add(Me.L_Name)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditLocation"
        Me.Text = "Edit Location"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_Name As System.Windows.Forms.TextBox
    Friend WithEvents LocLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents LocButton As System.Windows.Forms.Button
    Friend WithEvents NotUsedButton As System.Windows.Forms.Button
End Class
