<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeSellingPrice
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
        Me.CodeLabel = New System.Windows.Forms.Label
        Me.DescLabel = New System.Windows.Forms.Label
        Me.SPLabel = New System.Windows.Forms.Label
        Me.NewSP = New System.Windows.Forms.TextBox
        Me.NewSPLabel = New System.Windows.Forms.Label
        Me.ChangeButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.AddCommentButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CodeLabel
        '
        Me.CodeLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.CodeLabel.Location = New System.Drawing.Point(10, 20)
        Me.CodeLabel.Name = "CodeLabel"
        Me.CodeLabel.Size = New System.Drawing.Size(180, 20)
        Me.CodeLabel.Text = "Label1"
        '
        'DescLabel
        '
        Me.DescLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.DescLabel.Location = New System.Drawing.Point(10, 50)
        Me.DescLabel.Name = "DescLabel"
        Me.DescLabel.Size = New System.Drawing.Size(225, 40)
        Me.DescLabel.Text = "Label2"
        '
        'SPLabel
        '
        Me.SPLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.SPLabel.Location = New System.Drawing.Point(10, 100)
        Me.SPLabel.Name = "SPLabel"
        Me.SPLabel.Size = New System.Drawing.Size(225, 20)
        Me.SPLabel.Text = "Label3"
        '
        'NewSP
        '
        Me.NewSP.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.NewSP.Location = New System.Drawing.Point(65, 160)
        Me.NewSP.Name = "NewSP"
        Me.NewSP.Size = New System.Drawing.Size(100, 24)
        Me.NewSP.TabIndex = 3
        '
        'NewSPLabel
        '
        Me.NewSPLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.NewSPLabel.Location = New System.Drawing.Point(65, 135)
        Me.NewSPLabel.Name = "NewSPLabel"
        Me.NewSPLabel.Size = New System.Drawing.Size(100, 20)
        Me.NewSPLabel.Text = "New Price"
        Me.NewSPLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ChangeButton
        '
        Me.ChangeButton.Location = New System.Drawing.Point(19, 202)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.Size = New System.Drawing.Size(72, 38)
        Me.ChangeButton.TabIndex = 5
        Me.ChangeButton.Text = "Change"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(151, 202)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 38)
        Me.CloseButton.TabIndex = 6
        Me.CloseButton.Text = "Close"
        '
        'AddCommentButton
        '
        Me.AddCommentButton.Location = New System.Drawing.Point(19, 202)
        Me.AddCommentButton.Name = "AddCommentButton"
        Me.AddCommentButton.Size = New System.Drawing.Size(108, 38)
        Me.AddCommentButton.TabIndex = 11
        Me.AddCommentButton.Text = "Add Comment"
        Me.AddCommentButton.Visible = False
        '
        'ChangeSellingPrice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.AddCommentButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.NewSPLabel)
        Me.Controls.Add(Me.NewSP)
        Me.Controls.Add(Me.SPLabel)
        Me.Controls.Add(Me.DescLabel)
        Me.Controls.Add(Me.CodeLabel)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChangeSellingPrice"
        Me.Text = "Change Selling Price"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CodeLabel As System.Windows.Forms.Label
    Friend WithEvents DescLabel As System.Windows.Forms.Label
    Friend WithEvents SPLabel As System.Windows.Forms.Label
    Friend WithEvents NewSP As System.Windows.Forms.TextBox
    Friend WithEvents NewSPLabel As System.Windows.Forms.Label
    Friend WithEvents ChangeButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents AddCommentButton As System.Windows.Forms.Button
End Class
