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
        Me.P_SellingPrice = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.AddButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.CodeButton = New System.Windows.Forms.Button
        Me.DescButton = New System.Windows.Forms.Button
        Me.SizeButton = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Items = New System.Windows.Forms.TextBox
        Me.ItemsLabel = New System.Windows.Forms.Label
        Me.Units = New System.Windows.Forms.TextBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.SubsectionComboBox = New System.Windows.Forms.ComboBox
        Me.SectionComboBox = New System.Windows.Forms.ComboBox
        Me.ImportButton = New System.Windows.Forms.Button
        Me.SubsectionLabel = New System.Windows.Forms.Label
        Me.LabelCodeSearch = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'P_Code
        '
        Me.P_Code.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_Code.Location = New System.Drawing.Point(15, 52)
        Me.P_Code.Name = "P_Code"
        Me.P_Code.Size = New System.Drawing.Size(100, 19)
        Me.P_Code.TabIndex = 2
        '
        'P_Desc
        '
        Me.P_Desc.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_Desc.Location = New System.Drawing.Point(15, 88)
        Me.P_Desc.Name = "P_Desc"
        Me.P_Desc.Size = New System.Drawing.Size(180, 19)
        Me.P_Desc.TabIndex = 3
        '
        'P_SizeDesc
        '
        Me.P_SizeDesc.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_SizeDesc.Location = New System.Drawing.Point(15, 125)
        Me.P_SizeDesc.Name = "P_SizeDesc"
        Me.P_SizeDesc.Size = New System.Drawing.Size(100, 19)
        Me.P_SizeDesc.TabIndex = 4
        '
        'P_SizeNumber
        '
        Me.P_SizeNumber.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_SizeNumber.Location = New System.Drawing.Point(15, 166)
        Me.P_SizeNumber.Name = "P_SizeNumber"
        Me.P_SizeNumber.Size = New System.Drawing.Size(100, 19)
        Me.P_SizeNumber.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 18)
        Me.Label1.Text = "Code"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 18)
        Me.Label2.Text = "Description"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 18)
        Me.Label3.Text = "Size Description, e.g. Gall"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 18)
        Me.Label4.Text = "Count, e.g. 1 or 12"
        '
        'P_SellingPrice
        '
        Me.P_SellingPrice.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.P_SellingPrice.Location = New System.Drawing.Point(15, 207)
        Me.P_SellingPrice.Name = "P_SellingPrice"
        Me.P_SellingPrice.Size = New System.Drawing.Size(100, 19)
        Me.P_SellingPrice.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(15, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 18)
        Me.Label5.Text = "Selling Price"
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(160, 196)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(72, 30)
        Me.AddButton.TabIndex = 9
        Me.AddButton.Text = "Add"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(160, 233)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(72, 30)
        Me.CloseButton.TabIndex = 11
        Me.CloseButton.Text = "Close"
        '
        'CodeButton
        '
        Me.CodeButton.Location = New System.Drawing.Point(205, 50)
        Me.CodeButton.Name = "CodeButton"
        Me.CodeButton.Size = New System.Drawing.Size(25, 23)
        Me.CodeButton.TabIndex = 20
        Me.CodeButton.TabStop = False
        Me.CodeButton.Text = "..."
        '
        'DescButton
        '
        Me.DescButton.Location = New System.Drawing.Point(205, 86)
        Me.DescButton.Name = "DescButton"
        Me.DescButton.Size = New System.Drawing.Size(25, 23)
        Me.DescButton.TabIndex = 21
        Me.DescButton.TabStop = False
        Me.DescButton.Text = "..."
        '
        'SizeButton
        '
        Me.SizeButton.Location = New System.Drawing.Point(205, 123)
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
        Me.Label6.Size = New System.Drawing.Size(109, 18)
        Me.Label6.Tag = "245, 295"
        Me.Label6.Text = "Section"
        '
        'Items
        '
        Me.Items.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Items.Location = New System.Drawing.Point(15, 245)
        Me.Items.Name = "Items"
        Me.Items.Size = New System.Drawing.Size(50, 19)
        Me.Items.TabIndex = 7
        '
        'ItemsLabel
        '
        Me.ItemsLabel.Location = New System.Drawing.Point(15, 227)
        Me.ItemsLabel.Name = "ItemsLabel"
        Me.ItemsLabel.Size = New System.Drawing.Size(50, 18)
        Me.ItemsLabel.Text = "Items"
        '
        'Units
        '
        Me.Units.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Units.Location = New System.Drawing.Point(80, 245)
        Me.Units.Name = "Units"
        Me.Units.Size = New System.Drawing.Size(50, 19)
        Me.Units.TabIndex = 8
        Me.Units.Visible = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Location = New System.Drawing.Point(80, 227)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(50, 18)
        Me.UnitsLabel.Text = "Units"
        Me.UnitsLabel.Visible = False
        '
        'SubsectionComboBox
        '
        Me.SubsectionComboBox.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.SubsectionComboBox.Location = New System.Drawing.Point(130, 17)
        Me.SubsectionComboBox.Name = "SubsectionComboBox"
        Me.SubsectionComboBox.Size = New System.Drawing.Size(100, 19)
        Me.SubsectionComboBox.TabIndex = 1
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
        Me.ImportButton.Location = New System.Drawing.Point(160, 157)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(72, 30)
        Me.ImportButton.TabIndex = 10
        Me.ImportButton.Text = "Import"
        '
        'SubsectionLabel
        '
        Me.SubsectionLabel.Location = New System.Drawing.Point(130, 0)
        Me.SubsectionLabel.Name = "SubsectionLabel"
        Me.SubsectionLabel.Size = New System.Drawing.Size(70, 18)
        Me.SubsectionLabel.Tag = "245, 295"
        Me.SubsectionLabel.Text = "Subsection"
        '
        'LabelCodeSearch
        '
        Me.LabelCodeSearch.ForeColor = System.Drawing.Color.Red
        Me.LabelCodeSearch.Location = New System.Drawing.Point(121, 42)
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
        Me.Controls.Add(Me.SubsectionLabel)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.SectionComboBox)
        Me.Controls.Add(Me.SubsectionComboBox)
        Me.Controls.Add(Me.Units)
        Me.Controls.Add(Me.Items)
        Me.Controls.Add(Me.P_SellingPrice)
        Me.Controls.Add(Me.P_SizeNumber)
        Me.Controls.Add(Me.P_SizeDesc)
        Me.Controls.Add(Me.P_Desc)
        Me.Controls.Add(Me.P_Code)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.ItemsLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.SizeButton)
        Me.Controls.Add(Me.DescButton)
        Me.Controls.Add(Me.CodeButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.Label5)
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
    Friend WithEvents P_SellingPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents CodeButton As System.Windows.Forms.Button
    Friend WithEvents DescButton As System.Windows.Forms.Button
    Friend WithEvents SizeButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Items As System.Windows.Forms.TextBox
    Friend WithEvents ItemsLabel As System.Windows.Forms.Label
    Friend WithEvents Units As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents SubsectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents SubsectionLabel As System.Windows.Forms.Label
    Friend WithEvents LabelCodeSearch As System.Windows.Forms.Label
End Class
