<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddProduct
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
        Me.P_Code = New System.Windows.Forms.TextBox
        Me.P_Desc = New System.Windows.Forms.TextBox
        Me.P_SizeDesc = New System.Windows.Forms.TextBox
        Me.P_SizeNumber = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.AddButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.CodeButton = New System.Windows.Forms.Button
        Me.DescButton = New System.Windows.Forms.Button
        Me.SizeButton = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.SectionComboBox = New System.Windows.Forms.ComboBox
        Me.ImportButton = New System.Windows.Forms.Button
        Me.Units = New System.Windows.Forms.TextBox
        Me.Items = New System.Windows.Forms.TextBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ItemsLabel = New System.Windows.Forms.Label
        Me.LabelCodeSearch = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'P_Code
        '
        Me.P_Code.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_Code.Location = New System.Drawing.Point(15, 55)
        Me.P_Code.Name = "P_Code"
        Me.P_Code.Size = New System.Drawing.Size(100, 19)
        Me.P_Code.TabIndex = 1
        '
        'P_Desc
        '
        Me.P_Desc.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_Desc.Location = New System.Drawing.Point(15, 91)
        Me.P_Desc.Name = "P_Desc"
        Me.P_Desc.Size = New System.Drawing.Size(180, 19)
        Me.P_Desc.TabIndex = 2
        '
        'P_SizeDesc
        '
        Me.P_SizeDesc.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_SizeDesc.Location = New System.Drawing.Point(15, 128)
        Me.P_SizeDesc.Name = "P_SizeDesc"
        Me.P_SizeDesc.Size = New System.Drawing.Size(100, 19)
        Me.P_SizeDesc.TabIndex = 3
        '
        'P_SizeNumber
        '
        Me.P_SizeNumber.Location = New System.Drawing.Point(15, 177)
        Me.P_SizeNumber.Name = "P_SizeNumber"
        Me.P_SizeNumber.Size = New System.Drawing.Size(100, 23)
        Me.P_SizeNumber.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 20)
        Me.Label1.Text = "Code"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 20)
        Me.Label2.Text = "Description"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 20)
        Me.Label3.Text = "Size Description, e.g. Kg"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 159)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 20)
        Me.Label4.Text = "Count, e.g. 1 or 12"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(160, 197)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(72, 30)
        Me.AddButton.TabIndex = 8
        Me.AddButton.Text = "Add"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(160, 234)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 30)
        Me.CloseButton.TabIndex = 12
        Me.CloseButton.Text = "Close"
        '
        'CodeButton
        '
        Me.CodeButton.Location = New System.Drawing.Point(205, 53)
        Me.CodeButton.Name = "CodeButton"
        Me.CodeButton.Size = New System.Drawing.Size(25, 23)
        Me.CodeButton.TabIndex = 20
        Me.CodeButton.TabStop = False
        Me.CodeButton.Text = "..."
        '
        'DescButton
        '
        Me.DescButton.Location = New System.Drawing.Point(205, 89)
        Me.DescButton.Name = "DescButton"
        Me.DescButton.Size = New System.Drawing.Size(25, 23)
        Me.DescButton.TabIndex = 21
        Me.DescButton.TabStop = False
        Me.DescButton.Text = "..."
        '
        'SizeButton
        '
        Me.SizeButton.Location = New System.Drawing.Point(205, 126)
        Me.SizeButton.Name = "SizeButton"
        Me.SizeButton.Size = New System.Drawing.Size(25, 23)
        Me.SizeButton.TabIndex = 22
        Me.SizeButton.TabStop = False
        Me.SizeButton.Text = "..."
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(15, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(135, 20)
        Me.Label6.Text = "Section Number"
        '
        'SectionComboBox
        '
        Me.SectionComboBox.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.SectionComboBox.Location = New System.Drawing.Point(15, 17)
        Me.SectionComboBox.Name = "SectionComboBox"
        Me.SectionComboBox.Size = New System.Drawing.Size(109, 19)
        Me.SectionComboBox.TabIndex = 0
        '
        'ImportButton
        '
        Me.ImportButton.Location = New System.Drawing.Point(160, 160)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(72, 30)
        Me.ImportButton.TabIndex = 9
        Me.ImportButton.Text = "Import"
        '
        'Units
        '
        Me.Units.Location = New System.Drawing.Point(86, 233)
        Me.Units.Name = "Units"
        Me.Units.Size = New System.Drawing.Size(50, 23)
        Me.Units.TabIndex = 6
        Me.Units.Visible = False
        '
        'Items
        '
        Me.Items.Location = New System.Drawing.Point(15, 233)
        Me.Items.Name = "Items"
        Me.Items.Size = New System.Drawing.Size(50, 23)
        Me.Items.TabIndex = 5
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Location = New System.Drawing.Point(86, 214)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(50, 20)
        Me.UnitsLabel.Text = "Units"
        Me.UnitsLabel.Visible = False
        '
        'ItemsLabel
        '
        Me.ItemsLabel.Location = New System.Drawing.Point(15, 214)
        Me.ItemsLabel.Name = "ItemsLabel"
        Me.ItemsLabel.Size = New System.Drawing.Size(50, 20)
        Me.ItemsLabel.Text = "Items"
        '
        'LabelCodeSearch
        '
        Me.LabelCodeSearch.ForeColor = System.Drawing.Color.Red
        Me.LabelCodeSearch.Location = New System.Drawing.Point(119, 42)
        Me.LabelCodeSearch.Name = "LabelCodeSearch"
        Me.LabelCodeSearch.Size = New System.Drawing.Size(79, 40)
        Me.LabelCodeSearch.Text = "Code"
        Me.LabelCodeSearch.Visible = False
        '
        'AddProduct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 270)
        Me.Controls.Add(Me.LabelCodeSearch)
        Me.Controls.Add(Me.Units)
        Me.Controls.Add(Me.Items)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.ItemsLabel)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.SectionComboBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.P_SizeNumber)
        Me.Controls.Add(Me.P_SizeDesc)
        Me.Controls.Add(Me.P_Desc)
        Me.Controls.Add(Me.P_Code)
        Me.Controls.Add(Me.SizeButton)
        Me.Controls.Add(Me.DescButton)
        Me.Controls.Add(Me.CodeButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddProduct"
        Me.Text = "Add Product"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents P_Code As System.Windows.Forms.TextBox
    Friend WithEvents P_Desc As System.Windows.Forms.TextBox
    Friend WithEvents P_SizeDesc As System.Windows.Forms.TextBox
    Friend WithEvents P_SizeNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents CodeButton As System.Windows.Forms.Button
    Friend WithEvents DescButton As System.Windows.Forms.Button
    Friend WithEvents SizeButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents Units As System.Windows.Forms.TextBox
    Friend WithEvents Items As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsLabel As System.Windows.Forms.Label
    Friend WithEvents LabelCodeSearch As System.Windows.Forms.Label
End Class
