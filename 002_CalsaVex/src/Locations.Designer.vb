<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Locations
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
        Me.LocList = New System.Windows.Forms.ListBox
        Me.ChangeButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LocList
        '
        Me.LocList.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LocList.Location = New System.Drawing.Point(5, 5)
        Me.LocList.Name = "LocList"
        Me.LocList.Size = New System.Drawing.Size(230, 200)
        Me.LocList.TabIndex = 0
        '
        'ChangeButton
        '
        Me.ChangeButton.Location = New System.Drawing.Point(10, 220)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.Size = New System.Drawing.Size(60, 30)
        Me.ChangeButton.TabIndex = 2
        Me.ChangeButton.Text = "Change"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(170, 220)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(60, 30)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Close"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(90, 220)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(60, 30)
        Me.AddButton.TabIndex = 4
        Me.AddButton.Text = "Edit"
        '
        'Locations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.LocList)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Locations"
        Me.Text = "Locations"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LocList As System.Windows.Forms.ListBox
    Friend WithEvents ChangeButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
End Class
