<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Uncounted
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
        Me.Product_List = New System.Windows.Forms.ListBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.LiveButton = New System.Windows.Forms.Button
        Me.SortCodeButton = New System.Windows.Forms.Button
        Me.SortDescButton = New System.Windows.Forms.Button
        Me.DetailsButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Product_List
        '
        Me.Product_List.Location = New System.Drawing.Point(5, 5)
        Me.Product_List.Name = "Product_List"
        Me.Product_List.Size = New System.Drawing.Size(230, 226)
        Me.Product_List.TabIndex = 0
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(185, 235)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(52, 25)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Close"
        '
        'LiveButton
        '
        Me.LiveButton.Location = New System.Drawing.Point(140, 235)
        Me.LiveButton.Name = "LiveButton"
        Me.LiveButton.Size = New System.Drawing.Size(40, 25)
        Me.LiveButton.TabIndex = 81
        Me.LiveButton.TabStop = False
        Me.LiveButton.Text = "L/A"
        '
        'SortCodeButton
        '
        Me.SortCodeButton.Location = New System.Drawing.Point(50, 235)
        Me.SortCodeButton.Name = "SortCodeButton"
        Me.SortCodeButton.Size = New System.Drawing.Size(40, 25)
        Me.SortCodeButton.TabIndex = 80
        Me.SortCodeButton.TabStop = False
        Me.SortCodeButton.Text = "Code"
        '
        'SortDescButton
        '
        Me.SortDescButton.Location = New System.Drawing.Point(5, 235)
        Me.SortDescButton.Name = "SortDescButton"
        Me.SortDescButton.Size = New System.Drawing.Size(40, 25)
        Me.SortDescButton.TabIndex = 79
        Me.SortDescButton.TabStop = False
        Me.SortDescButton.Text = "Desc"
        '
        'DetailsButton
        '
        Me.DetailsButton.Location = New System.Drawing.Point(95, 235)
        Me.DetailsButton.Name = "DetailsButton"
        Me.DetailsButton.Size = New System.Drawing.Size(40, 25)
        Me.DetailsButton.TabIndex = 82
        Me.DetailsButton.TabStop = False
        Me.DetailsButton.Text = "Det"
        '
        'Uncounted
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 264)
        Me.Controls.Add(Me.DetailsButton)
        Me.Controls.Add(Me.LiveButton)
        Me.Controls.Add(Me.SortCodeButton)
        Me.Controls.Add(Me.SortDescButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Product_List)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Uncounted"
        Me.Text = "Uncounted Products"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Product_List As System.Windows.Forms.ListBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents LiveButton As System.Windows.Forms.Button
    Friend WithEvents SortCodeButton As System.Windows.Forms.Button
    Friend WithEvents SortDescButton As System.Windows.Forms.Button
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
End Class
