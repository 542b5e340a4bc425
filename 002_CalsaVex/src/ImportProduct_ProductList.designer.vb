<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportProduct_ProductList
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
        Me.Search_List = New System.Windows.Forms.ListBox
        Me.ImportButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Beeper1 = New datalogic.device.Beeper
        Me.ButtonSearch = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Search_List
        '
        Me.Search_List.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Search_List.Location = New System.Drawing.Point(0, 0)
        Me.Search_List.Name = "Search_List"
        Me.Search_List.Size = New System.Drawing.Size(241, 218)
        Me.Search_List.TabIndex = 75
        '
        'ImportButton
        '
        Me.ImportButton.Location = New System.Drawing.Point(5, 229)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(72, 34)
        Me.ImportButton.TabIndex = 76
        Me.ImportButton.Text = "Import"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(165, 229)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 34)
        Me.CancelButton.TabIndex = 78
        Me.CancelButton.Text = "Cancel"
        '
        'Beeper1
        '
        Me.Beeper1.Frequency = 400
        Me.Beeper1.Time = 100
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Location = New System.Drawing.Point(85, 229)
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(72, 34)
        Me.ButtonSearch.TabIndex = 77
        Me.ButtonSearch.Text = "Search"
        '
        'ImportProduct_ProductList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 270)
        Me.Controls.Add(Me.ButtonSearch)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.Search_List)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportProduct_ProductList"
        Me.Text = "Import Product"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Search_List As System.Windows.Forms.ListBox
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Beeper1 As datalogic.device.Beeper
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
End Class
