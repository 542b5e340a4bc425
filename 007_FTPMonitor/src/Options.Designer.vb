<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents StocksPath As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Options))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.CloseButton = New System.Windows.Forms.Button
        Me.StocksPath = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'Options
        '
        Me.Text = "Options"
        Me.ClientSize = New System.Drawing.Size(310, 157)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Icon = CType(resources.GetObject("Options.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "Options"
        '
        'CloseButton
        '
        Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CloseButton.Text = "Close"
        Me.CloseButton.Size = New System.Drawing.Size(131, 40)
        Me.CloseButton.Location = New System.Drawing.Point(78, 91)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.CausesValidation = True
        Me.CloseButton.Enabled = True
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.TabStop = True
        Me.CloseButton.Name = "CloseButton"
        '
        'StocksPath
        '
        Me.StocksPath.AutoSize = False
        Me.StocksPath.Size = New System.Drawing.Size(253, 29)
        Me.StocksPath.Location = New System.Drawing.Point(26, 39)
        Me.StocksPath.TabIndex = 0
        Me.StocksPath.AcceptsReturn = True
        Me.StocksPath.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.StocksPath.BackColor = System.Drawing.SystemColors.Window
        Me.StocksPath.CausesValidation = True
        Me.StocksPath.Enabled = True
        Me.StocksPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StocksPath.HideSelection = True
        Me.StocksPath.ReadOnly = False
        Me.StocksPath.MaxLength = 0
        Me.StocksPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StocksPath.Multiline = False
        Me.StocksPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StocksPath.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.StocksPath.TabStop = True
        Me.StocksPath.Visible = True
        Me.StocksPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StocksPath.Name = "StocksPath"
        '
        'Label1
        '
        Me.Label1.Text = "Stocks Path"
        Me.Label1.Size = New System.Drawing.Size(183, 21)
        Me.Label1.Location = New System.Drawing.Point(26, 19)
        Me.Label1.TabIndex = 1
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        Me.Controls.Add(CloseButton)
        Me.Controls.Add(StocksPath)
        Me.Controls.Add(Label1)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
