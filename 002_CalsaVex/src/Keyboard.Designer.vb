<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Keyboard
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
        Me.LetterB = New System.Windows.Forms.Label
        Me.LetterC = New System.Windows.Forms.Label
        Me.LetterD = New System.Windows.Forms.Label
        Me.LetterE = New System.Windows.Forms.Label
        Me.LetterF = New System.Windows.Forms.Label
        Me.LetterG = New System.Windows.Forms.Label
        Me.LetterH = New System.Windows.Forms.Label
        Me.LetterI = New System.Windows.Forms.Label
        Me.LetterJ = New System.Windows.Forms.Label
        Me.LetterK = New System.Windows.Forms.Label
        Me.LetterL = New System.Windows.Forms.Label
        Me.LetterM = New System.Windows.Forms.Label
        Me.LetterN = New System.Windows.Forms.Label
        Me.LetterO = New System.Windows.Forms.Label
        Me.LetterP = New System.Windows.Forms.Label
        Me.LetterQ = New System.Windows.Forms.Label
        Me.LetterR = New System.Windows.Forms.Label
        Me.LetterSS = New System.Windows.Forms.Label
        Me.LetterT = New System.Windows.Forms.Label
        Me.LetterU = New System.Windows.Forms.Label
        Me.LetterV = New System.Windows.Forms.Label
        Me.LetterW = New System.Windows.Forms.Label
        Me.LetterX = New System.Windows.Forms.Label
        Me.LetterY = New System.Windows.Forms.Label
        Me.LetterZ = New System.Windows.Forms.Label
        Me.LetterA = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.LetterSP = New System.Windows.Forms.Label
        Me.Enter = New System.Windows.Forms.Label
        Me.ShiftButton = New System.Windows.Forms.Button
        Me.CodeButton = New System.Windows.Forms.Button
        Me.DescButton = New System.Windows.Forms.Button
        Me.BinButton = New System.Windows.Forms.Button
        Me.SecButton = New System.Windows.Forms.Button
        Me.CountOrderButton = New System.Windows.Forms.Button
        Me.LetterDot = New System.Windows.Forms.Label
        Me.BS = New System.Windows.Forms.Label
        Me.SecDescButton = New System.Windows.Forms.Button
        Me.KBTextBox = New System.Windows.Forms.TextBox
        Me.Clear = New System.Windows.Forms.Label
        Me.NoBarcodesButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LetterB
        '
        Me.LetterB.BackColor = System.Drawing.Color.Lime
        Me.LetterB.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterB.Location = New System.Drawing.Point(34, 88)
        Me.LetterB.Name = "LetterB"
        Me.LetterB.Size = New System.Drawing.Size(25, 25)
        Me.LetterB.Text = "B"
        Me.LetterB.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterC
        '
        Me.LetterC.BackColor = System.Drawing.Color.Lime
        Me.LetterC.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterC.Location = New System.Drawing.Point(64, 88)
        Me.LetterC.Name = "LetterC"
        Me.LetterC.Size = New System.Drawing.Size(25, 25)
        Me.LetterC.Text = "C"
        Me.LetterC.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterD
        '
        Me.LetterD.BackColor = System.Drawing.Color.Lime
        Me.LetterD.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterD.Location = New System.Drawing.Point(94, 88)
        Me.LetterD.Name = "LetterD"
        Me.LetterD.Size = New System.Drawing.Size(25, 25)
        Me.LetterD.Text = "D"
        Me.LetterD.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterE
        '
        Me.LetterE.BackColor = System.Drawing.Color.Lime
        Me.LetterE.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterE.Location = New System.Drawing.Point(124, 88)
        Me.LetterE.Name = "LetterE"
        Me.LetterE.Size = New System.Drawing.Size(25, 25)
        Me.LetterE.Text = "E"
        Me.LetterE.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterF
        '
        Me.LetterF.BackColor = System.Drawing.Color.Lime
        Me.LetterF.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterF.Location = New System.Drawing.Point(154, 88)
        Me.LetterF.Name = "LetterF"
        Me.LetterF.Size = New System.Drawing.Size(25, 25)
        Me.LetterF.Text = "F"
        Me.LetterF.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterG
        '
        Me.LetterG.BackColor = System.Drawing.Color.Lime
        Me.LetterG.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterG.Location = New System.Drawing.Point(184, 88)
        Me.LetterG.Name = "LetterG"
        Me.LetterG.Size = New System.Drawing.Size(25, 25)
        Me.LetterG.Text = "G"
        Me.LetterG.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterH
        '
        Me.LetterH.BackColor = System.Drawing.Color.Lime
        Me.LetterH.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterH.Location = New System.Drawing.Point(4, 117)
        Me.LetterH.Name = "LetterH"
        Me.LetterH.Size = New System.Drawing.Size(25, 25)
        Me.LetterH.Text = "H"
        Me.LetterH.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterI
        '
        Me.LetterI.BackColor = System.Drawing.Color.Lime
        Me.LetterI.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterI.Location = New System.Drawing.Point(34, 117)
        Me.LetterI.Name = "LetterI"
        Me.LetterI.Size = New System.Drawing.Size(25, 25)
        Me.LetterI.Text = "I"
        Me.LetterI.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterJ
        '
        Me.LetterJ.BackColor = System.Drawing.Color.Lime
        Me.LetterJ.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterJ.Location = New System.Drawing.Point(64, 117)
        Me.LetterJ.Name = "LetterJ"
        Me.LetterJ.Size = New System.Drawing.Size(25, 25)
        Me.LetterJ.Text = "J"
        Me.LetterJ.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterK
        '
        Me.LetterK.BackColor = System.Drawing.Color.Lime
        Me.LetterK.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterK.Location = New System.Drawing.Point(94, 117)
        Me.LetterK.Name = "LetterK"
        Me.LetterK.Size = New System.Drawing.Size(25, 25)
        Me.LetterK.Text = "K"
        Me.LetterK.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterL
        '
        Me.LetterL.BackColor = System.Drawing.Color.Lime
        Me.LetterL.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterL.Location = New System.Drawing.Point(124, 117)
        Me.LetterL.Name = "LetterL"
        Me.LetterL.Size = New System.Drawing.Size(25, 25)
        Me.LetterL.Text = "L"
        Me.LetterL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterM
        '
        Me.LetterM.BackColor = System.Drawing.Color.Lime
        Me.LetterM.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterM.Location = New System.Drawing.Point(154, 117)
        Me.LetterM.Name = "LetterM"
        Me.LetterM.Size = New System.Drawing.Size(25, 25)
        Me.LetterM.Text = "M"
        Me.LetterM.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterN
        '
        Me.LetterN.BackColor = System.Drawing.Color.Lime
        Me.LetterN.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterN.Location = New System.Drawing.Point(184, 117)
        Me.LetterN.Name = "LetterN"
        Me.LetterN.Size = New System.Drawing.Size(25, 25)
        Me.LetterN.Text = "N"
        Me.LetterN.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterO
        '
        Me.LetterO.BackColor = System.Drawing.Color.Lime
        Me.LetterO.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterO.Location = New System.Drawing.Point(4, 146)
        Me.LetterO.Name = "LetterO"
        Me.LetterO.Size = New System.Drawing.Size(25, 25)
        Me.LetterO.Text = "O"
        Me.LetterO.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterP
        '
        Me.LetterP.BackColor = System.Drawing.Color.Lime
        Me.LetterP.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterP.Location = New System.Drawing.Point(34, 146)
        Me.LetterP.Name = "LetterP"
        Me.LetterP.Size = New System.Drawing.Size(25, 25)
        Me.LetterP.Text = "P"
        Me.LetterP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterQ
        '
        Me.LetterQ.BackColor = System.Drawing.Color.Lime
        Me.LetterQ.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterQ.Location = New System.Drawing.Point(64, 146)
        Me.LetterQ.Name = "LetterQ"
        Me.LetterQ.Size = New System.Drawing.Size(25, 25)
        Me.LetterQ.Text = "Q"
        Me.LetterQ.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterR
        '
        Me.LetterR.BackColor = System.Drawing.Color.Lime
        Me.LetterR.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterR.Location = New System.Drawing.Point(94, 146)
        Me.LetterR.Name = "LetterR"
        Me.LetterR.Size = New System.Drawing.Size(25, 25)
        Me.LetterR.Text = "R"
        Me.LetterR.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterSS
        '
        Me.LetterSS.BackColor = System.Drawing.Color.Lime
        Me.LetterSS.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterSS.Location = New System.Drawing.Point(124, 146)
        Me.LetterSS.Name = "LetterSS"
        Me.LetterSS.Size = New System.Drawing.Size(25, 25)
        Me.LetterSS.Text = "S"
        Me.LetterSS.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterT
        '
        Me.LetterT.BackColor = System.Drawing.Color.Lime
        Me.LetterT.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterT.Location = New System.Drawing.Point(154, 146)
        Me.LetterT.Name = "LetterT"
        Me.LetterT.Size = New System.Drawing.Size(25, 25)
        Me.LetterT.Text = "T"
        Me.LetterT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterU
        '
        Me.LetterU.BackColor = System.Drawing.Color.Lime
        Me.LetterU.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterU.Location = New System.Drawing.Point(184, 146)
        Me.LetterU.Name = "LetterU"
        Me.LetterU.Size = New System.Drawing.Size(25, 25)
        Me.LetterU.Text = "U"
        Me.LetterU.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterV
        '
        Me.LetterV.BackColor = System.Drawing.Color.Lime
        Me.LetterV.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterV.Location = New System.Drawing.Point(4, 175)
        Me.LetterV.Name = "LetterV"
        Me.LetterV.Size = New System.Drawing.Size(25, 25)
        Me.LetterV.Text = "V"
        Me.LetterV.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterW
        '
        Me.LetterW.BackColor = System.Drawing.Color.Lime
        Me.LetterW.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterW.Location = New System.Drawing.Point(34, 175)
        Me.LetterW.Name = "LetterW"
        Me.LetterW.Size = New System.Drawing.Size(25, 25)
        Me.LetterW.Text = "W"
        Me.LetterW.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterX
        '
        Me.LetterX.BackColor = System.Drawing.Color.Lime
        Me.LetterX.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterX.Location = New System.Drawing.Point(64, 175)
        Me.LetterX.Name = "LetterX"
        Me.LetterX.Size = New System.Drawing.Size(25, 25)
        Me.LetterX.Text = "X"
        Me.LetterX.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterY
        '
        Me.LetterY.BackColor = System.Drawing.Color.Lime
        Me.LetterY.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterY.Location = New System.Drawing.Point(94, 175)
        Me.LetterY.Name = "LetterY"
        Me.LetterY.Size = New System.Drawing.Size(25, 25)
        Me.LetterY.Text = "Y"
        Me.LetterY.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterZ
        '
        Me.LetterZ.BackColor = System.Drawing.Color.Lime
        Me.LetterZ.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterZ.Location = New System.Drawing.Point(124, 175)
        Me.LetterZ.Name = "LetterZ"
        Me.LetterZ.Size = New System.Drawing.Size(25, 25)
        Me.LetterZ.Text = "Z"
        Me.LetterZ.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterA
        '
        Me.LetterA.BackColor = System.Drawing.Color.Lime
        Me.LetterA.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterA.Location = New System.Drawing.Point(4, 88)
        Me.LetterA.Name = "LetterA"
        Me.LetterA.Size = New System.Drawing.Size(25, 25)
        Me.LetterA.Text = "A"
        Me.LetterA.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(124, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 25)
        Me.Label2.Text = "0"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(94, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 25)
        Me.Label3.Text = "9"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(64, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 25)
        Me.Label4.Text = "8"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(34, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 25)
        Me.Label5.Text = "7"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(4, 59)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(25, 25)
        Me.Label6.Text = "6"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(124, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 25)
        Me.Label7.Text = "5"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label8.Location = New System.Drawing.Point(94, 30)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 25)
        Me.Label8.Text = "4"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(64, 30)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 25)
        Me.Label9.Text = "3"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label26.Location = New System.Drawing.Point(34, 30)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(25, 25)
        Me.Label26.Text = "2"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label27.Location = New System.Drawing.Point(4, 30)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(25, 25)
        Me.Label27.Text = "1"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LetterSP
        '
        Me.LetterSP.BackColor = System.Drawing.Color.Lime
        Me.LetterSP.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.LetterSP.Location = New System.Drawing.Point(4, 204)
        Me.LetterSP.Name = "LetterSP"
        Me.LetterSP.Size = New System.Drawing.Size(60, 25)
        Me.LetterSP.Text = "Space"
        Me.LetterSP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Enter
        '
        Me.Enter.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Enter.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.Enter.Location = New System.Drawing.Point(148, 204)
        Me.Enter.Name = "Enter"
        Me.Enter.Size = New System.Drawing.Size(61, 25)
        Me.Enter.Text = "Enter"
        Me.Enter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ShiftButton
        '
        Me.ShiftButton.Location = New System.Drawing.Point(5, 235)
        Me.ShiftButton.Name = "ShiftButton"
        Me.ShiftButton.Size = New System.Drawing.Size(55, 30)
        Me.ShiftButton.TabIndex = 41
        Me.ShiftButton.Text = "Shift"
        '
        'CodeButton
        '
        Me.CodeButton.Location = New System.Drawing.Point(5, 233)
        Me.CodeButton.Name = "CodeButton"
        Me.CodeButton.Size = New System.Drawing.Size(25, 30)
        Me.CodeButton.TabIndex = 84
        Me.CodeButton.Text = "C"
        '
        'DescButton
        '
        Me.DescButton.Location = New System.Drawing.Point(35, 233)
        Me.DescButton.Name = "DescButton"
        Me.DescButton.Size = New System.Drawing.Size(25, 30)
        Me.DescButton.TabIndex = 85
        Me.DescButton.Text = "D"
        '
        'BinButton
        '
        Me.BinButton.Location = New System.Drawing.Point(66, 233)
        Me.BinButton.Name = "BinButton"
        Me.BinButton.Size = New System.Drawing.Size(25, 30)
        Me.BinButton.TabIndex = 86
        Me.BinButton.Text = "B"
        '
        'SecButton
        '
        Me.SecButton.Location = New System.Drawing.Point(94, 233)
        Me.SecButton.Name = "SecButton"
        Me.SecButton.Size = New System.Drawing.Size(25, 30)
        Me.SecButton.TabIndex = 87
        Me.SecButton.Text = "S"
        '
        'CountOrderButton
        '
        Me.CountOrderButton.Location = New System.Drawing.Point(155, 233)
        Me.CountOrderButton.Name = "CountOrderButton"
        Me.CountOrderButton.Size = New System.Drawing.Size(25, 30)
        Me.CountOrderButton.TabIndex = 126
        Me.CountOrderButton.Text = "CO"
        '
        'LetterDot
        '
        Me.LetterDot.BackColor = System.Drawing.Color.Lime
        Me.LetterDot.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LetterDot.Location = New System.Drawing.Point(184, 175)
        Me.LetterDot.Name = "LetterDot"
        Me.LetterDot.Size = New System.Drawing.Size(25, 25)
        Me.LetterDot.Text = "."
        Me.LetterDot.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BS
        '
        Me.BS.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BS.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.BS.Location = New System.Drawing.Point(154, 31)
        Me.BS.Name = "BS"
        Me.BS.Size = New System.Drawing.Size(54, 25)
        Me.BS.Text = "BKSP"
        Me.BS.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SecDescButton
        '
        Me.SecDescButton.Location = New System.Drawing.Point(124, 233)
        Me.SecDescButton.Name = "SecDescButton"
        Me.SecDescButton.Size = New System.Drawing.Size(25, 30)
        Me.SecDescButton.TabIndex = 165
        Me.SecDescButton.Text = "SD"
        '
        'KBTextBox
        '
        Me.KBTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.KBTextBox.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.KBTextBox.Location = New System.Drawing.Point(3, 5)
        Me.KBTextBox.Name = "KBTextBox"
        Me.KBTextBox.Size = New System.Drawing.Size(206, 23)
        Me.KBTextBox.TabIndex = 206
        '
        'Clear
        '
        Me.Clear.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Clear.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.Clear.Location = New System.Drawing.Point(154, 59)
        Me.Clear.Name = "Clear"
        Me.Clear.Size = New System.Drawing.Size(54, 25)
        Me.Clear.Text = "CLR"
        Me.Clear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'NoBarcodesButton
        '
        Me.NoBarcodesButton.Location = New System.Drawing.Point(184, 233)
        Me.NoBarcodesButton.Name = "NoBarcodesButton"
        Me.NoBarcodesButton.Size = New System.Drawing.Size(25, 30)
        Me.NoBarcodesButton.TabIndex = 247
        Me.NoBarcodesButton.Text = "NB"
        '
        'Keyboard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(214, 268)
        Me.Controls.Add(Me.NoBarcodesButton)
        Me.Controls.Add(Me.Clear)
        Me.Controls.Add(Me.KBTextBox)
        Me.Controls.Add(Me.SecDescButton)
        Me.Controls.Add(Me.BS)
        Me.Controls.Add(Me.LetterDot)
        Me.Controls.Add(Me.CountOrderButton)
        Me.Controls.Add(Me.SecButton)
        Me.Controls.Add(Me.BinButton)
        Me.Controls.Add(Me.DescButton)
        Me.Controls.Add(Me.CodeButton)
        Me.Controls.Add(Me.ShiftButton)
        Me.Controls.Add(Me.Enter)
        Me.Controls.Add(Me.LetterSP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.LetterY)
        Me.Controls.Add(Me.LetterX)
        Me.Controls.Add(Me.LetterW)
        Me.Controls.Add(Me.LetterU)
        Me.Controls.Add(Me.LetterT)
        Me.Controls.Add(Me.LetterSS)
        Me.Controls.Add(Me.LetterR)
        Me.Controls.Add(Me.LetterQ)
        Me.Controls.Add(Me.LetterP)
        Me.Controls.Add(Me.LetterO)
        Me.Controls.Add(Me.LetterN)
        Me.Controls.Add(Me.LetterM)
        Me.Controls.Add(Me.LetterL)
        Me.Controls.Add(Me.LetterK)
        Me.Controls.Add(Me.LetterJ)
        Me.Controls.Add(Me.LetterI)
        Me.Controls.Add(Me.LetterH)
        Me.Controls.Add(Me.LetterG)
        Me.Controls.Add(Me.LetterF)
        Me.Controls.Add(Me.LetterE)
        Me.Controls.Add(Me.LetterD)
        Me.Controls.Add(Me.LetterC)
        Me.Controls.Add(Me.LetterB)
        Me.Controls.Add(Me.LetterA)
        Me.Controls.Add(Me.LetterZ)
        Me.Controls.Add(Me.LetterV)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(13, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Keyboard"
        Me.Text = "Keyboard"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents LetterB As System.Windows.Forms.Label
    Protected WithEvents LetterC As System.Windows.Forms.Label
    Protected WithEvents LetterD As System.Windows.Forms.Label
    Protected WithEvents LetterE As System.Windows.Forms.Label
    Protected WithEvents LetterF As System.Windows.Forms.Label
    Protected WithEvents LetterG As System.Windows.Forms.Label
    Protected WithEvents LetterH As System.Windows.Forms.Label
    Protected WithEvents LetterI As System.Windows.Forms.Label
    Protected WithEvents LetterJ As System.Windows.Forms.Label
    Protected WithEvents LetterK As System.Windows.Forms.Label
    Protected WithEvents LetterL As System.Windows.Forms.Label
    Protected WithEvents LetterM As System.Windows.Forms.Label
    Protected WithEvents LetterN As System.Windows.Forms.Label
    Protected WithEvents LetterO As System.Windows.Forms.Label
    Protected WithEvents LetterP As System.Windows.Forms.Label
    Protected WithEvents LetterQ As System.Windows.Forms.Label
    Protected WithEvents LetterR As System.Windows.Forms.Label
    Protected WithEvents LetterSS As System.Windows.Forms.Label
    Protected WithEvents LetterT As System.Windows.Forms.Label
    Protected WithEvents LetterU As System.Windows.Forms.Label
    Protected WithEvents LetterV As System.Windows.Forms.Label
    Protected WithEvents LetterW As System.Windows.Forms.Label
    Protected WithEvents LetterX As System.Windows.Forms.Label
    Protected WithEvents LetterY As System.Windows.Forms.Label
    Protected WithEvents LetterZ As System.Windows.Forms.Label
    Protected WithEvents LetterA As System.Windows.Forms.Label
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents Label4 As System.Windows.Forms.Label
    Protected WithEvents Label5 As System.Windows.Forms.Label
    Protected WithEvents Label6 As System.Windows.Forms.Label
    Protected WithEvents Label7 As System.Windows.Forms.Label
    Protected WithEvents Label8 As System.Windows.Forms.Label
    Protected WithEvents Label9 As System.Windows.Forms.Label
    Protected WithEvents Label26 As System.Windows.Forms.Label
    Protected WithEvents Label27 As System.Windows.Forms.Label
    Protected WithEvents LetterSP As System.Windows.Forms.Label
    Protected WithEvents Enter As System.Windows.Forms.Label
    Protected WithEvents ShiftButton As System.Windows.Forms.Button
    Protected WithEvents CodeButton As System.Windows.Forms.Button
    Protected WithEvents DescButton As System.Windows.Forms.Button
    Protected WithEvents BinButton As System.Windows.Forms.Button
    Protected WithEvents SecButton As System.Windows.Forms.Button
    Protected WithEvents CountOrderButton As System.Windows.Forms.Button
    Protected WithEvents LetterDot As System.Windows.Forms.Label
    Protected WithEvents BS As System.Windows.Forms.Label
    Protected WithEvents SecDescButton As System.Windows.Forms.Button
    Protected WithEvents Clear As System.Windows.Forms.Label
    Protected WithEvents KBTextBox As System.Windows.Forms.TextBox
    Protected WithEvents NoBarcodesButton As System.Windows.Forms.Button
End Class
