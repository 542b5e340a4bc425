<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupsForm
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
        Me.SystemCheckBox = New System.Windows.Forms.CheckBox
        Me.UserCheckBox = New System.Windows.Forms.CheckBox
        Me.ClearButton = New System.Windows.Forms.Button
        Me.RestoreButton = New System.Windows.Forms.Button
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.Backup_List = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'SystemCheckBox
        '
        Me.SystemCheckBox.Checked = True
        Me.SystemCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SystemCheckBox.Location = New System.Drawing.Point(9, 208)
        Me.SystemCheckBox.Name = "SystemCheckBox"
        Me.SystemCheckBox.Size = New System.Drawing.Size(83, 20)
        Me.SystemCheckBox.TabIndex = 17
        Me.SystemCheckBox.Text = "System"
        Me.SystemCheckBox.Visible = False
        '
        'UserCheckBox
        '
        Me.UserCheckBox.Checked = True
        Me.UserCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UserCheckBox.Location = New System.Drawing.Point(89, 208)
        Me.UserCheckBox.Name = "UserCheckBox"
        Me.UserCheckBox.Size = New System.Drawing.Size(65, 20)
        Me.UserCheckBox.TabIndex = 16
        Me.UserCheckBox.Text = "User"
        Me.UserCheckBox.Visible = False
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(173, 208)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(60, 23)
        Me.ClearButton.TabIndex = 15
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.Visible = False
        '
        'RestoreButton
        '
        Me.RestoreButton.Location = New System.Drawing.Point(9, 233)
        Me.RestoreButton.Name = "RestoreButton"
        Me.RestoreButton.Size = New System.Drawing.Size(60, 23)
        Me.RestoreButton.TabIndex = 14
        Me.RestoreButton.Text = "Restore"
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(89, 233)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(60, 23)
        Me.RemoveButton.TabIndex = 13
        Me.RemoveButton.Text = "Remove"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(173, 233)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(60, 23)
        Me.CloseButton.TabIndex = 12
        Me.CloseButton.Text = "Close"
        '
        'Backup_List
        '
        Me.Backup_List.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Backup_List.Location = New System.Drawing.Point(4, 2)
        Me.Backup_List.Name = "Backup_List"
        Me.Backup_List.Size = New System.Drawing.Size(235, 200)
        Me.Backup_List.TabIndex = 11
        '
        'BackupsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.SystemCheckBox)
        Me.Controls.Add(Me.UserCheckBox)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.RestoreButton)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Backup_List)
        Me.Name = "BackupsForm"
        Me.Text = "BackupsForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SystemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UserCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Backup_List As System.Windows.Forms.ListBox
End Class
