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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupsForm))
        Me.CloseButton = New System.Windows.Forms.Button
        Me.Backup_List = New System.Windows.Forms.ListBox
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.RestoreButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.UserCheckBox = New System.Windows.Forms.CheckBox
        Me.SystemCheckBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'CloseButton
        '
        resources.ApplyResources(Me.CloseButton, "CloseButton")
        Me.CloseButton.Name = "CloseButton"
        '
        'Backup_List
        '
        resources.ApplyResources(Me.Backup_List, "Backup_List")
        Me.Backup_List.Name = "Backup_List"
        '
        'RemoveButton
        '
        resources.ApplyResources(Me.RemoveButton, "RemoveButton")
        Me.RemoveButton.Name = "RemoveButton"
        '
        'RestoreButton
        '
        resources.ApplyResources(Me.RestoreButton, "RestoreButton")
        Me.RestoreButton.Name = "RestoreButton"
        '
        'ClearButton
        '
        resources.ApplyResources(Me.ClearButton, "ClearButton")
        Me.ClearButton.Name = "ClearButton"
        '
        'UserCheckBox
        '
        Me.UserCheckBox.Checked = True
        Me.UserCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.UserCheckBox, "UserCheckBox")
        Me.UserCheckBox.Name = "UserCheckBox"
        '
        'SystemCheckBox
        '
        Me.SystemCheckBox.Checked = True
        Me.SystemCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.SystemCheckBox, "SystemCheckBox")
        Me.SystemCheckBox.Name = "SystemCheckBox"
        '
        'BackupsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.SystemCheckBox)
        Me.Controls.Add(Me.UserCheckBox)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.RestoreButton)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Backup_List)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackupsForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Backup_List As System.Windows.Forms.ListBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents UserCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SystemCheckBox As System.Windows.Forms.CheckBox
End Class
