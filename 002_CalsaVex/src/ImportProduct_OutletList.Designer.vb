<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportProduct_OutletList
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OutletsCB = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'SearchButton
        '
        Me.SearchButton.Location = New System.Drawing.Point(32, 207)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(72, 33)
        Me.SearchButton.TabIndex = 12
        Me.SearchButton.Text = "Search"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(143, 207)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 33)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "Cancel"
        '
        'OutletsCB
        '
        Me.OutletsCB.Location = New System.Drawing.Point(50, 80)
        Me.OutletsCB.Name = "OutletsCB"
        Me.OutletsCB.Size = New System.Drawing.Size(151, 23)
        Me.OutletsCB.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(59, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 20)
        Me.Label1.Text = "Select outlet to search"
        '
        'ImportProduct_OutletList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(243, 270)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OutletsCB)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImportProduct_OutletList"
        Me.Text = "Select outlet"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OutletsCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
