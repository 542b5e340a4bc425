<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddFlag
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
        Me.FlagButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.FlagLabel = New System.Windows.Forms.Label
        Me.F_Name = New System.Windows.Forms.TextBox
        Me.Last_Label = New System.Windows.Forms.Label
        Me.RepeatButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'FlagButton
        '
        Me.FlagButton.Location = New System.Drawing.Point(206, 69)
        Me.FlagButton.Name = "FlagButton"
        Me.FlagButton.Size = New System.Drawing.Size(25, 23)
        Me.FlagButton.TabIndex = 26
        Me.FlagButton.Text = "..."
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(136, 209)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 30)
        Me.CloseButton.TabIndex = 25
        Me.CloseButton.Text = "Close"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(21, 209)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(72, 30)
        Me.AddButton.TabIndex = 24
        Me.AddButton.Text = "Add"
        '
        'FlagLabel
        '
        Me.FlagLabel.Location = New System.Drawing.Point(21, 34)
        Me.FlagLabel.Name = "FlagLabel"
        Me.FlagLabel.Size = New System.Drawing.Size(125, 20)
        Me.FlagLabel.Text = "Flag Comment"
        '
        'F_Name
        '
        Me.F_Name.Location = New System.Drawing.Point(21, 69)
        Me.F_Name.Name = "F_Name"
        Me.F_Name.Size = New System.Drawing.Size(180, 23)
        Me.F_Name.TabIndex = 23
        '
        'Last_Label
        '
        Me.Last_Label.Location = New System.Drawing.Point(99, 122)
        Me.Last_Label.Name = "Last_Label"
        Me.Last_Label.Size = New System.Drawing.Size(125, 20)
        '
        'RepeatButton
        '
        Me.RepeatButton.Location = New System.Drawing.Point(19, 117)
        Me.RepeatButton.Name = "RepeatButton"
        Me.RepeatButton.Size = New System.Drawing.Size(72, 30)
        Me.RepeatButton.TabIndex = 29
        Me.RepeatButton.Text = "Repeat"
        '
        'AddFlag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.Last_Label)
        Me.Controls.Add(Me.RepeatButton)
        Me.Controls.Add(Me.FlagButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.FlagLabel)
        Me.Controls.Add(Me.F_Name)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddFlag"
        Me.Text = "Flag"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlagButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents FlagLabel As System.Windows.Forms.Label
    Friend WithEvents F_Name As System.Windows.Forms.TextBox
    Friend WithEvents Last_Label As System.Windows.Forms.Label
    Friend WithEvents RepeatButton As System.Windows.Forms.Button
End Class
