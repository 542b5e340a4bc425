<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Restore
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
        Me.Outlet_List = New System.Windows.Forms.ListBox
        Me.RestoreButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.RestoreAll = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Outlet_List
        '
        Me.Outlet_List.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Outlet_List.Location = New System.Drawing.Point(5, 5)
        Me.Outlet_List.Name = "Outlet_List"
        Me.Outlet_List.Size = New System.Drawing.Size(230, 200)
        Me.Outlet_List.TabIndex = 4
        '
        'RestoreButton
        '
        Me.RestoreButton.Location = New System.Drawing.Point(85, 225)
        Me.RestoreButton.Name = "RestoreButton"
        Me.RestoreButton.Size = New System.Drawing.Size(60, 30)
        Me.RestoreButton.TabIndex = 9
        Me.RestoreButton.Text = "Restore"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(170, 225)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(60, 30)
        Me.CloseButton.TabIndex = 8
        Me.CloseButton.Text = "Close"
        '
        'RestoreAll
        '
        Me.RestoreAll.Location = New System.Drawing.Point(10, 225)
        Me.RestoreAll.Name = "RestoreAll"
        Me.RestoreAll.Size = New System.Drawing.Size(60, 30)
        Me.RestoreAll.TabIndex = 10
        Me.RestoreAll.Text = "All ?"
        '
        'Restore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.RestoreAll)
        Me.Controls.Add(Me.RestoreButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Outlet_List)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Restore"
        Me.Text = "Restore from Backup"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Outlet_List As System.Windows.Forms.ListBox
    Friend WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents RestoreAll As System.Windows.Forms.CheckBox
End Class
