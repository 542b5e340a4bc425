<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutletsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutletsForm))
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SelectButton = New System.Windows.Forms.Button()
        Me.Outlet_List = New System.Windows.Forms.ListBox()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.RestoreButton = New System.Windows.Forms.Button()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.NewRestoreButton = New System.Windows.Forms.Button()
        Me.BackupButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        resources.ApplyResources(Me.CloseButton, "CloseButton")
        Me.CloseButton.Name = "CloseButton"
        '
        'SelectButton
        '
        resources.ApplyResources(Me.SelectButton, "SelectButton")
        Me.SelectButton.Name = "SelectButton"
        '
        'Outlet_List
        '
        resources.ApplyResources(Me.Outlet_List, "Outlet_List")
        Me.Outlet_List.Name = "Outlet_List"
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
        'NewRestoreButton
        '
        resources.ApplyResources(Me.NewRestoreButton, "NewRestoreButton")
        Me.NewRestoreButton.Name = "NewRestoreButton"
        '
        'BackupButton
        '
        resources.ApplyResources(Me.BackupButton, "BackupButton")
        Me.BackupButton.Name = "BackupButton"
        '
        'OutletsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.BackupButton)
        Me.Controls.Add(Me.NewRestoreButton)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.RestoreButton)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.SelectButton)
        Me.Controls.Add(Me.Outlet_List)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OutletsForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents SelectButton As System.Windows.Forms.Button
    Friend WithEvents Outlet_List As System.Windows.Forms.ListBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents NewRestoreButton As System.Windows.Forms.Button
    Friend WithEvents BackupButton As System.Windows.Forms.Button
End Class
