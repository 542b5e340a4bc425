<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Security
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
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CR = New System.Windows.Forms.Label()
        Me.CopyRight = New System.Windows.Forms.Label()
        Me.Licensed = New System.Windows.Forms.Label()
        Me.Customer = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(90, 225)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(60, 30)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        '
        'CR
        '
        Me.CR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CR.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.CR.Location = New System.Drawing.Point(5, 5)
        Me.CR.Name = "CR"
        Me.CR.Size = New System.Drawing.Size(230, 40)
        Me.CR.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CopyRight
        '
        Me.CopyRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CopyRight.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.CopyRight.Location = New System.Drawing.Point(5, 50)
        Me.CopyRight.Name = "CopyRight"
        Me.CopyRight.Size = New System.Drawing.Size(230, 115)
        Me.CopyRight.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Licensed
        '
        Me.Licensed.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Licensed.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Licensed.Location = New System.Drawing.Point(5, 170)
        Me.Licensed.Name = "Licensed"
        Me.Licensed.Size = New System.Drawing.Size(230, 20)
        Me.Licensed.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Customer
        '
        Me.Customer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Customer.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Customer.Location = New System.Drawing.Point(5, 195)
        Me.Customer.Name = "Customer"
        Me.Customer.Size = New System.Drawing.Size(230, 20)
        Me.Customer.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Security
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.Customer)
        Me.Controls.Add(Me.Licensed)
        Me.Controls.Add(Me.CopyRight)
        Me.Controls.Add(Me.CR)
        Me.Controls.Add(Me.OKButton)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Security"
        Me.Text = "CalsaVex"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CR As System.Windows.Forms.Label
    Friend WithEvents CopyRight As System.Windows.Forms.Label
    Friend WithEvents Licensed As System.Windows.Forms.Label
    Friend WithEvents Customer As System.Windows.Forms.Label
End Class
