<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AuditTrail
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
        Me.CloseButton = New System.Windows.Forms.Button
        Me.DetailsButton = New System.Windows.Forms.Button
        Me.Audit_Trail_List = New System.Windows.Forms.ListBox
        Me.CountButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(170, 235)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(60, 25)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        '
        'DetailsButton
        '
        Me.DetailsButton.Location = New System.Drawing.Point(10, 235)
        Me.DetailsButton.Name = "DetailsButton"
        Me.DetailsButton.Size = New System.Drawing.Size(60, 25)
        Me.DetailsButton.TabIndex = 2
        Me.DetailsButton.Text = "Details"
        '
        'Audit_Trail_List
        '
        Me.Audit_Trail_List.Location = New System.Drawing.Point(5, 5)
        Me.Audit_Trail_List.Name = "Audit_Trail_List"
        Me.Audit_Trail_List.Size = New System.Drawing.Size(230, 226)
        Me.Audit_Trail_List.TabIndex = 3
        '
        'CountButton
        '
        Me.CountButton.Location = New System.Drawing.Point(90, 235)
        Me.CountButton.Name = "CountButton"
        Me.CountButton.Size = New System.Drawing.Size(60, 25)
        Me.CountButton.TabIndex = 4
        Me.CountButton.Text = "Counts"
        '
        'AuditTrail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.CountButton)
        Me.Controls.Add(Me.Audit_Trail_List)
        Me.Controls.Add(Me.DetailsButton)
        Me.Controls.Add(Me.CloseButton)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AuditTrail"
        Me.Text = "Audit Trail"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
    Friend WithEvents Audit_Trail_List As System.Windows.Forms.ListBox
    Friend WithEvents CountButton As System.Windows.Forms.Button
End Class
