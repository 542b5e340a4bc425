<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Renamed
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents GroupProductsButton As System.Windows.Forms.Button
	Public WithEvents MultiToolsButton As System.Windows.Forms.Button
	Public WithEvents GroupToolsButton As System.Windows.Forms.Button
	Public WithEvents GroupButton As System.Windows.Forms.Button
	Public WithEvents CompareButton As System.Windows.Forms.Button
	Public WithEvents RDButton As System.Windows.Forms.Button
	Public WithEvents RLButton As System.Windows.Forms.Button
	Public WithEvents ARButton As System.Windows.Forms.Button
	Public WithEvents SMButton As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Renamed))
        Me.GroupProductsButton = New System.Windows.Forms.Button()
        Me.MultiToolsButton = New System.Windows.Forms.Button()
        Me.GroupToolsButton = New System.Windows.Forms.Button()
        Me.GroupButton = New System.Windows.Forms.Button()
        Me.CompareButton = New System.Windows.Forms.Button()
        Me.RDButton = New System.Windows.Forms.Button()
        Me.RLButton = New System.Windows.Forms.Button()
        Me.ARButton = New System.Windows.Forms.Button()
        Me.SMButton = New System.Windows.Forms.Button()
        Me.TVButton = New System.Windows.Forms.Button()
        Me.MinimiseButton = New System.Windows.Forms.Button()
        Me.UpdateButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'GroupProductsButton
        '
        Me.GroupProductsButton.BackColor = System.Drawing.SystemColors.Control
        Me.GroupProductsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupProductsButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupProductsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupProductsButton.Location = New System.Drawing.Point(0, 150)
        Me.GroupProductsButton.Name = "GroupProductsButton"
        Me.GroupProductsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupProductsButton.Size = New System.Drawing.Size(125, 30)
        Me.GroupProductsButton.TabIndex = 6
        Me.GroupProductsButton.Text = "Group Products"
        Me.GroupProductsButton.UseVisualStyleBackColor = False
        '
        'MultiToolsButton
        '
        Me.MultiToolsButton.BackColor = System.Drawing.SystemColors.Control
        Me.MultiToolsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.MultiToolsButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiToolsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MultiToolsButton.Location = New System.Drawing.Point(0, 180)
        Me.MultiToolsButton.Name = "MultiToolsButton"
        Me.MultiToolsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MultiToolsButton.Size = New System.Drawing.Size(125, 30)
        Me.MultiToolsButton.TabIndex = 7
        Me.MultiToolsButton.Text = "Multi-Bar Tools"
        Me.MultiToolsButton.UseVisualStyleBackColor = False
        '
        'GroupToolsButton
        '
        Me.GroupToolsButton.BackColor = System.Drawing.SystemColors.Control
        Me.GroupToolsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupToolsButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupToolsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupToolsButton.Location = New System.Drawing.Point(0, 120)
        Me.GroupToolsButton.Name = "GroupToolsButton"
        Me.GroupToolsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupToolsButton.Size = New System.Drawing.Size(125, 30)
        Me.GroupToolsButton.TabIndex = 5
        Me.GroupToolsButton.Text = "Group Tools"
        Me.GroupToolsButton.UseVisualStyleBackColor = False
        '
        'GroupButton
        '
        Me.GroupButton.BackColor = System.Drawing.SystemColors.Control
        Me.GroupButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupButton.Location = New System.Drawing.Point(0, 90)
        Me.GroupButton.Name = "GroupButton"
        Me.GroupButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupButton.Size = New System.Drawing.Size(125, 30)
        Me.GroupButton.TabIndex = 4
        Me.GroupButton.Text = "Group Reports"
        Me.GroupButton.UseVisualStyleBackColor = False
        '
        'CompareButton
        '
        Me.CompareButton.BackColor = System.Drawing.SystemColors.Control
        Me.CompareButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CompareButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompareButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CompareButton.Location = New System.Drawing.Point(0, 240)
        Me.CompareButton.Name = "CompareButton"
        Me.CompareButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompareButton.Size = New System.Drawing.Size(125, 30)
        Me.CompareButton.TabIndex = 10
        Me.CompareButton.Text = "Compare && Update"
        Me.CompareButton.UseVisualStyleBackColor = False
        '
        'RDButton
        '
        Me.RDButton.BackColor = System.Drawing.SystemColors.Control
        Me.RDButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RDButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RDButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RDButton.Location = New System.Drawing.Point(0, 210)
        Me.RDButton.Name = "RDButton"
        Me.RDButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RDButton.Size = New System.Drawing.Size(125, 30)
        Me.RDButton.TabIndex = 8
        Me.RDButton.Text = "Reports Distributor"
        Me.RDButton.UseVisualStyleBackColor = False
        '
        'RLButton
        '
        Me.RLButton.BackColor = System.Drawing.SystemColors.Control
        Me.RLButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RLButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RLButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RLButton.Location = New System.Drawing.Point(0, 60)
        Me.RLButton.Name = "RLButton"
        Me.RLButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RLButton.Size = New System.Drawing.Size(125, 30)
        Me.RLButton.TabIndex = 3
        Me.RLButton.Text = "Remote Links"
        Me.RLButton.UseVisualStyleBackColor = False
        '
        'ARButton
        '
        Me.ARButton.BackColor = System.Drawing.SystemColors.Control
        Me.ARButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ARButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ARButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ARButton.Location = New System.Drawing.Point(0, 30)
        Me.ARButton.Name = "ARButton"
        Me.ARButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ARButton.Size = New System.Drawing.Size(125, 30)
        Me.ARButton.TabIndex = 2
        Me.ARButton.Text = "Additional Reports"
        Me.ARButton.UseVisualStyleBackColor = False
        '
        'SMButton
        '
        Me.SMButton.BackColor = System.Drawing.SystemColors.Control
        Me.SMButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SMButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.SMButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SMButton.Location = New System.Drawing.Point(0, 0)
        Me.SMButton.Name = "SMButton"
        Me.SMButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SMButton.Size = New System.Drawing.Size(107, 30)
        Me.SMButton.TabIndex = 1
        Me.SMButton.Text = "Stock Manager"
        Me.SMButton.UseVisualStyleBackColor = False
        '
        'TVButton
        '
        Me.TVButton.BackColor = System.Drawing.SystemColors.Control
        Me.TVButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.TVButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TVButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TVButton.Location = New System.Drawing.Point(0, 270)
        Me.TVButton.Name = "TVButton"
        Me.TVButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TVButton.Size = New System.Drawing.Size(125, 30)
        Me.TVButton.TabIndex = 11
        Me.TVButton.Text = "Remote Support"
        Me.TVButton.UseVisualStyleBackColor = False
        '
        'MinimiseButton
        '
        Me.MinimiseButton.BackColor = System.Drawing.SystemColors.Control
        Me.MinimiseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.MinimiseButton.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.MinimiseButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimiseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MinimiseButton.Location = New System.Drawing.Point(106, 0)
        Me.MinimiseButton.Name = "MinimiseButton"
        Me.MinimiseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MinimiseButton.Size = New System.Drawing.Size(19, 30)
        Me.MinimiseButton.TabIndex = 12
        Me.MinimiseButton.Text = "_"
        Me.MinimiseButton.UseVisualStyleBackColor = False
        '
        'UpdateButton
        '
        Me.UpdateButton.BackColor = System.Drawing.SystemColors.Control
        Me.UpdateButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdateButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdateButton.Location = New System.Drawing.Point(0, 300)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdateButton.Size = New System.Drawing.Size(125, 30)
        Me.UpdateButton.TabIndex = 13
        Me.UpdateButton.Text = "Update Programs"
        Me.UpdateButton.UseVisualStyleBackColor = False
        '
        'Main_Renamed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(125, 333)
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.MinimiseButton)
        Me.Controls.Add(Me.TVButton)
        Me.Controls.Add(Me.GroupProductsButton)
        Me.Controls.Add(Me.MultiToolsButton)
        Me.Controls.Add(Me.GroupToolsButton)
        Me.Controls.Add(Me.GroupButton)
        Me.Controls.Add(Me.CompareButton)
        Me.Controls.Add(Me.RDButton)
        Me.Controls.Add(Me.RLButton)
        Me.Controls.Add(Me.ARButton)
        Me.Controls.Add(Me.SMButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(11, 30)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(141, 372)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(141, 68)
        Me.Name = "Main_Renamed"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = " Welvenex"
        Me.ResumeLayout(False)

    End Sub
#End Region

    Public WithEvents TVButton As System.Windows.Forms.Button
    Public WithEvents MinimiseButton As System.Windows.Forms.Button
    Public WithEvents UpdateButton As System.Windows.Forms.Button
End Class
