<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UnknownBarcodeForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.QuestionLabel = New System.Windows.Forms.Label()
        Me.AssignRB = New System.Windows.Forms.RadioButton()
        Me.SearchRB = New System.Windows.Forms.RadioButton()
        Me.SpecifyOutletRB = New System.Windows.Forms.RadioButton()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CurrentProductRB = New System.Windows.Forms.RadioButton()
        Me.CurrentProductLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'QuestionLabel
        '
        Me.QuestionLabel.Location = New System.Drawing.Point(12, 11)
        Me.QuestionLabel.Name = "QuestionLabel"
        Me.QuestionLabel.Size = New System.Drawing.Size(216, 63)
        Me.QuestionLabel.Text = "Unknown barcode. Please select an option below and click Next, or Cancel to ignor" & _
            "e"
        '
        'AssignRB
        '
        Me.AssignRB.Location = New System.Drawing.Point(23, 75)
        Me.AssignRB.Name = "AssignRB"
        Me.AssignRB.Size = New System.Drawing.Size(181, 20)
        Me.AssignRB.TabIndex = 1
        Me.AssignRB.Text = "Assign to a product"
        '
        'SearchRB
        '
        Me.SearchRB.Location = New System.Drawing.Point(23, 101)
        Me.SearchRB.Name = "SearchRB"
        Me.SearchRB.Size = New System.Drawing.Size(181, 20)
        Me.SearchRB.TabIndex = 2
        Me.SearchRB.Text = "Search other outlets"
        '
        'SpecifyOutletRB
        '
        Me.SpecifyOutletRB.Location = New System.Drawing.Point(23, 126)
        Me.SpecifyOutletRB.Name = "SpecifyOutletRB"
        Me.SpecifyOutletRB.Size = New System.Drawing.Size(184, 20)
        Me.SpecifyOutletRB.TabIndex = 3
        Me.SpecifyOutletRB.Text = "Specify outlet to search"
        '
        'NextButton
        '
        Me.NextButton.Enabled = False
        Me.NextButton.Location = New System.Drawing.Point(23, 229)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(72, 32)
        Me.NextButton.TabIndex = 5
        Me.NextButton.Text = "Next"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(145, 229)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 32)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        '
        'CurrentProductRB
        '
        Me.CurrentProductRB.Location = New System.Drawing.Point(23, 152)
        Me.CurrentProductRB.Name = "CurrentProductRB"
        Me.CurrentProductRB.Size = New System.Drawing.Size(181, 20)
        Me.CurrentProductRB.TabIndex = 4
        Me.CurrentProductRB.Text = "Assign to "
        Me.CurrentProductRB.Visible = False
        '
        'CurrentProductLabel
        '
        Me.CurrentProductLabel.Location = New System.Drawing.Point(43, 175)
        Me.CurrentProductLabel.Name = "CurrentProductLabel"
        Me.CurrentProductLabel.Size = New System.Drawing.Size(164, 49)
        Me.CurrentProductLabel.Text = "Label1"
        '
        'UnknownBarcodeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 270)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.CurrentProductLabel)
        Me.Controls.Add(Me.NextButton)
        Me.Controls.Add(Me.CurrentProductRB)
        Me.Controls.Add(Me.AssignRB)
        Me.Controls.Add(Me.QuestionLabel)
        Me.Controls.Add(Me.SearchRB)
        Me.Controls.Add(Me.SpecifyOutletRB)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnknownBarcodeForm"
        Me.Text = "Unknown barcode"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QuestionLabel As System.Windows.Forms.Label
    Friend WithEvents AssignRB As System.Windows.Forms.RadioButton
    Friend WithEvents SearchRB As System.Windows.Forms.RadioButton
    Friend WithEvents SpecifyOutletRB As System.Windows.Forms.RadioButton
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents CurrentProductRB As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentProductLabel As System.Windows.Forms.Label

End Class
