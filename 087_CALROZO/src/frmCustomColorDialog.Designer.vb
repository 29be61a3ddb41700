<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomColorDialog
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
        Me.pnlPalette = New System.Windows.Forms.Panel
        Me.btnDefaultPalette = New System.Windows.Forms.Button
        Me.btnImportPalette = New System.Windows.Forms.Button
        Me.btnExportPalette = New System.Windows.Forms.Button
        Me.pnlCol1 = New System.Windows.Forms.Panel
        Me.pnlCol12 = New System.Windows.Forms.Panel
        Me.pnlCol2 = New System.Windows.Forms.Panel
        Me.pnlCol13 = New System.Windows.Forms.Panel
        Me.pnlCol3 = New System.Windows.Forms.Panel
        Me.pnlCol14 = New System.Windows.Forms.Panel
        Me.pnlCol4 = New System.Windows.Forms.Panel
        Me.pnlCol15 = New System.Windows.Forms.Panel
        Me.pnlCol5 = New System.Windows.Forms.Panel
        Me.pnlCol16 = New System.Windows.Forms.Panel
        Me.pnlCol6 = New System.Windows.Forms.Panel
        Me.pnlCol22 = New System.Windows.Forms.Panel
        Me.pnlCol17 = New System.Windows.Forms.Panel
        Me.pnlCol11 = New System.Windows.Forms.Panel
        Me.pnlCol7 = New System.Windows.Forms.Panel
        Me.pnlCol21 = New System.Windows.Forms.Panel
        Me.pnlCol18 = New System.Windows.Forms.Panel
        Me.pnlCol10 = New System.Windows.Forms.Panel
        Me.pnlCol8 = New System.Windows.Forms.Panel
        Me.pnlCol20 = New System.Windows.Forms.Panel
        Me.pnlCol19 = New System.Windows.Forms.Panel
        Me.pnlCol9 = New System.Windows.Forms.Panel
        Me.cmbSysColors = New System.Windows.Forms.ComboBox
        Me.lblPalette = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblV = New System.Windows.Forms.Label
        Me.lblS = New System.Windows.Forms.Label
        Me.lblH = New System.Windows.Forms.Label
        Me.lblHSV = New System.Windows.Forms.Label
        Me.nudH = New System.Windows.Forms.NumericUpDown
        Me.nudV = New System.Windows.Forms.NumericUpDown
        Me.nudS = New System.Windows.Forms.NumericUpDown
        Me.lblB = New System.Windows.Forms.Label
        Me.lblG = New System.Windows.Forms.Label
        Me.lblR = New System.Windows.Forms.Label
        Me.lblRGB = New System.Windows.Forms.Label
        Me.nudR = New System.Windows.Forms.NumericUpDown
        Me.nudB = New System.Windows.Forms.NumericUpDown
        Me.nudG = New System.Windows.Forms.NumericUpDown
        Me.pnlSelectedColor = New System.Windows.Forms.Panel
        Me.tbR = New System.Windows.Forms.TrackBar
        Me.tbG = New System.Windows.Forms.TrackBar
        Me.tbB = New System.Windows.Forms.TrackBar
        Me.tbH = New System.Windows.Forms.TrackBar
        Me.tbS = New System.Windows.Forms.TrackBar
        Me.tbV = New System.Windows.Forms.TrackBar
        Me.pnlPalette.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPalette
        '
        Me.pnlPalette.Controls.Add(Me.pnlCol1)
        Me.pnlPalette.Controls.Add(Me.pnlCol12)
        Me.pnlPalette.Controls.Add(Me.pnlCol2)
        Me.pnlPalette.Controls.Add(Me.pnlCol13)
        Me.pnlPalette.Controls.Add(Me.pnlCol3)
        Me.pnlPalette.Controls.Add(Me.pnlCol14)
        Me.pnlPalette.Controls.Add(Me.pnlCol4)
        Me.pnlPalette.Controls.Add(Me.pnlCol15)
        Me.pnlPalette.Controls.Add(Me.pnlCol5)
        Me.pnlPalette.Controls.Add(Me.pnlCol16)
        Me.pnlPalette.Controls.Add(Me.pnlCol6)
        Me.pnlPalette.Controls.Add(Me.pnlCol22)
        Me.pnlPalette.Controls.Add(Me.pnlCol17)
        Me.pnlPalette.Controls.Add(Me.pnlCol11)
        Me.pnlPalette.Controls.Add(Me.pnlCol7)
        Me.pnlPalette.Controls.Add(Me.pnlCol21)
        Me.pnlPalette.Controls.Add(Me.pnlCol18)
        Me.pnlPalette.Controls.Add(Me.pnlCol10)
        Me.pnlPalette.Controls.Add(Me.pnlCol8)
        Me.pnlPalette.Controls.Add(Me.pnlCol20)
        Me.pnlPalette.Controls.Add(Me.pnlCol19)
        Me.pnlPalette.Controls.Add(Me.pnlCol9)
        Me.pnlPalette.Location = New System.Drawing.Point(51, 20)
        Me.pnlPalette.Name = "pnlPalette"
        Me.pnlPalette.Size = New System.Drawing.Size(185, 39)
        '
        'btnDefaultPalette
        '
        Me.btnDefaultPalette.Location = New System.Drawing.Point(262, 58)
        Me.btnDefaultPalette.Name = "btnDefaultPalette"
        Me.btnDefaultPalette.Size = New System.Drawing.Size(51, 20)
        Me.btnDefaultPalette.TabIndex = 66
        Me.btnDefaultPalette.Text = "&Default"
        '
        'btnImportPalette
        '
        Me.btnImportPalette.Location = New System.Drawing.Point(262, 20)
        Me.btnImportPalette.Name = "btnImportPalette"
        Me.btnImportPalette.Size = New System.Drawing.Size(51, 20)
        Me.btnImportPalette.TabIndex = 65
        Me.btnImportPalette.Text = "&Import"
        '
        'btnExportPalette
        '
        Me.btnExportPalette.Location = New System.Drawing.Point(262, 39)
        Me.btnExportPalette.Name = "btnExportPalette"
        Me.btnExportPalette.Size = New System.Drawing.Size(51, 20)
        Me.btnExportPalette.TabIndex = 64
        Me.btnExportPalette.Text = "&Export"
        '
        'pnlCol1
        '
        Me.pnlCol1.Location = New System.Drawing.Point(5, 5)
        Me.pnlCol1.Name = "pnlCol1"
        Me.pnlCol1.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol12
        '
        Me.pnlCol12.Location = New System.Drawing.Point(5, 20)
        Me.pnlCol12.Name = "pnlCol12"
        Me.pnlCol12.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol2
        '
        Me.pnlCol2.Location = New System.Drawing.Point(20, 5)
        Me.pnlCol2.Name = "pnlCol2"
        Me.pnlCol2.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol13
        '
        Me.pnlCol13.Location = New System.Drawing.Point(20, 20)
        Me.pnlCol13.Name = "pnlCol13"
        Me.pnlCol13.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol3
        '
        Me.pnlCol3.Location = New System.Drawing.Point(35, 5)
        Me.pnlCol3.Name = "pnlCol3"
        Me.pnlCol3.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol14
        '
        Me.pnlCol14.Location = New System.Drawing.Point(35, 20)
        Me.pnlCol14.Name = "pnlCol14"
        Me.pnlCol14.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol4
        '
        Me.pnlCol4.Location = New System.Drawing.Point(50, 5)
        Me.pnlCol4.Name = "pnlCol4"
        Me.pnlCol4.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol15
        '
        Me.pnlCol15.Location = New System.Drawing.Point(50, 20)
        Me.pnlCol15.Name = "pnlCol15"
        Me.pnlCol15.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol5
        '
        Me.pnlCol5.Location = New System.Drawing.Point(65, 5)
        Me.pnlCol5.Name = "pnlCol5"
        Me.pnlCol5.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol16
        '
        Me.pnlCol16.Location = New System.Drawing.Point(65, 20)
        Me.pnlCol16.Name = "pnlCol16"
        Me.pnlCol16.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol6
        '
        Me.pnlCol6.Location = New System.Drawing.Point(80, 5)
        Me.pnlCol6.Name = "pnlCol6"
        Me.pnlCol6.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol22
        '
        Me.pnlCol22.Location = New System.Drawing.Point(155, 20)
        Me.pnlCol22.Name = "pnlCol22"
        Me.pnlCol22.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol17
        '
        Me.pnlCol17.Location = New System.Drawing.Point(80, 20)
        Me.pnlCol17.Name = "pnlCol17"
        Me.pnlCol17.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol11
        '
        Me.pnlCol11.Location = New System.Drawing.Point(155, 5)
        Me.pnlCol11.Name = "pnlCol11"
        Me.pnlCol11.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol7
        '
        Me.pnlCol7.Location = New System.Drawing.Point(95, 5)
        Me.pnlCol7.Name = "pnlCol7"
        Me.pnlCol7.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol21
        '
        Me.pnlCol21.Location = New System.Drawing.Point(140, 20)
        Me.pnlCol21.Name = "pnlCol21"
        Me.pnlCol21.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol18
        '
        Me.pnlCol18.Location = New System.Drawing.Point(95, 20)
        Me.pnlCol18.Name = "pnlCol18"
        Me.pnlCol18.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol10
        '
        Me.pnlCol10.Location = New System.Drawing.Point(140, 5)
        Me.pnlCol10.Name = "pnlCol10"
        Me.pnlCol10.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol8
        '
        Me.pnlCol8.Location = New System.Drawing.Point(110, 5)
        Me.pnlCol8.Name = "pnlCol8"
        Me.pnlCol8.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol20
        '
        Me.pnlCol20.Location = New System.Drawing.Point(125, 20)
        Me.pnlCol20.Name = "pnlCol20"
        Me.pnlCol20.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol19
        '
        Me.pnlCol19.Location = New System.Drawing.Point(110, 20)
        Me.pnlCol19.Name = "pnlCol19"
        Me.pnlCol19.Size = New System.Drawing.Size(15, 15)
        '
        'pnlCol9
        '
        Me.pnlCol9.Location = New System.Drawing.Point(125, 5)
        Me.pnlCol9.Name = "pnlCol9"
        Me.pnlCol9.Size = New System.Drawing.Size(15, 15)
        '
        'cmbSysColors
        '
        Me.cmbSysColors.Location = New System.Drawing.Point(56, 61)
        Me.cmbSysColors.Name = "cmbSysColors"
        Me.cmbSysColors.Size = New System.Drawing.Size(165, 23)
        Me.cmbSysColors.TabIndex = 84
        '
        'lblPalette
        '
        Me.lblPalette.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline)
        Me.lblPalette.Location = New System.Drawing.Point(11, 4)
        Me.lblPalette.Name = "lblPalette"
        Me.lblPalette.Size = New System.Drawing.Size(40, 13)
        Me.lblPalette.Text = "Palette"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(244, 187)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 25)
        Me.btnCancel.TabIndex = 94
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(167, 187)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(69, 25)
        Me.btnOK.TabIndex = 93
        Me.btnOK.Text = "&OK"
        '
        'lblV
        '
        Me.lblV.Location = New System.Drawing.Point(167, 154)
        Me.lblV.Name = "lblV"
        Me.lblV.Size = New System.Drawing.Size(19, 20)
        Me.lblV.Text = "V:"
        '
        'lblS
        '
        Me.lblS.Location = New System.Drawing.Point(167, 128)
        Me.lblS.Name = "lblS"
        Me.lblS.Size = New System.Drawing.Size(19, 20)
        Me.lblS.Text = "S:"
        '
        'lblH
        '
        Me.lblH.Location = New System.Drawing.Point(167, 102)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(19, 20)
        Me.lblH.Text = "H:"
        '
        'lblHSV
        '
        Me.lblHSV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline)
        Me.lblHSV.Location = New System.Drawing.Point(167, 86)
        Me.lblHSV.Name = "lblHSV"
        Me.lblHSV.Size = New System.Drawing.Size(29, 13)
        Me.lblHSV.Text = "HSV"
        '
        'nudH
        '
        Me.nudH.Location = New System.Drawing.Point(269, 104)
        Me.nudH.Maximum = New Decimal(New Integer() {359, 0, 0, 0})
        Me.nudH.Name = "nudH"
        Me.nudH.Size = New System.Drawing.Size(44, 24)
        Me.nudH.TabIndex = 90
        '
        'nudV
        '
        Me.nudV.Location = New System.Drawing.Point(269, 156)
        Me.nudV.Name = "nudV"
        Me.nudV.Size = New System.Drawing.Size(44, 24)
        Me.nudV.TabIndex = 92
        '
        'nudS
        '
        Me.nudS.Location = New System.Drawing.Point(269, 130)
        Me.nudS.Name = "nudS"
        Me.nudS.Size = New System.Drawing.Size(44, 24)
        Me.nudS.TabIndex = 91
        '
        'lblB
        '
        Me.lblB.ForeColor = System.Drawing.Color.Blue
        Me.lblB.Location = New System.Drawing.Point(11, 154)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(23, 20)
        Me.lblB.Text = "B:"
        '
        'lblG
        '
        Me.lblG.ForeColor = System.Drawing.Color.Green
        Me.lblG.Location = New System.Drawing.Point(11, 128)
        Me.lblG.Name = "lblG"
        Me.lblG.Size = New System.Drawing.Size(23, 20)
        Me.lblG.Text = "G:"
        '
        'lblR
        '
        Me.lblR.ForeColor = System.Drawing.Color.Red
        Me.lblR.Location = New System.Drawing.Point(11, 102)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(23, 20)
        Me.lblR.Text = "R:"
        '
        'lblRGB
        '
        Me.lblRGB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline)
        Me.lblRGB.Location = New System.Drawing.Point(11, 86)
        Me.lblRGB.Name = "lblRGB"
        Me.lblRGB.Size = New System.Drawing.Size(30, 13)
        Me.lblRGB.Text = "RGB"
        '
        'nudR
        '
        Me.nudR.ForeColor = System.Drawing.Color.Red
        Me.nudR.Location = New System.Drawing.Point(117, 102)
        Me.nudR.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudR.Name = "nudR"
        Me.nudR.Size = New System.Drawing.Size(44, 24)
        Me.nudR.TabIndex = 87
        '
        'nudB
        '
        Me.nudB.ForeColor = System.Drawing.Color.Blue
        Me.nudB.Location = New System.Drawing.Point(117, 154)
        Me.nudB.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudB.Name = "nudB"
        Me.nudB.Size = New System.Drawing.Size(44, 24)
        Me.nudB.TabIndex = 89
        '
        'nudG
        '
        Me.nudG.ForeColor = System.Drawing.Color.Green
        Me.nudG.Location = New System.Drawing.Point(117, 128)
        Me.nudG.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudG.Name = "nudG"
        Me.nudG.Size = New System.Drawing.Size(44, 24)
        Me.nudG.TabIndex = 88
        '
        'pnlSelectedColor
        '
        Me.pnlSelectedColor.Location = New System.Drawing.Point(11, 20)
        Me.pnlSelectedColor.Name = "pnlSelectedColor"
        Me.pnlSelectedColor.Size = New System.Drawing.Size(32, 32)
        '
        'tbR
        '
        Me.tbR.Location = New System.Drawing.Point(27, 104)
        Me.tbR.Maximum = 255
        Me.tbR.Name = "tbR"
        Me.tbR.Size = New System.Drawing.Size(89, 18)
        Me.tbR.TabIndex = 115
        Me.tbR.TickFrequency = 10
        Me.tbR.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'tbG
        '
        Me.tbG.Location = New System.Drawing.Point(27, 130)
        Me.tbG.Maximum = 255
        Me.tbG.Name = "tbG"
        Me.tbG.Size = New System.Drawing.Size(89, 18)
        Me.tbG.TabIndex = 116
        Me.tbG.TickFrequency = 10
        Me.tbG.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'tbB
        '
        Me.tbB.Location = New System.Drawing.Point(27, 156)
        Me.tbB.Maximum = 255
        Me.tbB.Name = "tbB"
        Me.tbB.Size = New System.Drawing.Size(89, 18)
        Me.tbB.TabIndex = 117
        Me.tbB.TickFrequency = 10
        Me.tbB.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'tbH
        '
        Me.tbH.Location = New System.Drawing.Point(183, 104)
        Me.tbH.Maximum = 359
        Me.tbH.Name = "tbH"
        Me.tbH.Size = New System.Drawing.Size(86, 18)
        Me.tbH.TabIndex = 118
        Me.tbH.TickFrequency = 10
        Me.tbH.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'tbS
        '
        Me.tbS.Location = New System.Drawing.Point(183, 130)
        Me.tbS.Maximum = 100
        Me.tbS.Name = "tbS"
        Me.tbS.Size = New System.Drawing.Size(86, 18)
        Me.tbS.TabIndex = 119
        Me.tbS.TickFrequency = 10
        Me.tbS.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'tbV
        '
        Me.tbV.Location = New System.Drawing.Point(183, 154)
        Me.tbV.Maximum = 100
        Me.tbV.Name = "tbV"
        Me.tbV.Size = New System.Drawing.Size(86, 18)
        Me.tbV.TabIndex = 120
        Me.tbV.TickFrequency = 10
        Me.tbV.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'frmCustomColorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(318, 215)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnDefaultPalette)
        Me.Controls.Add(Me.tbV)
        Me.Controls.Add(Me.btnImportPalette)
        Me.Controls.Add(Me.btnExportPalette)
        Me.Controls.Add(Me.tbS)
        Me.Controls.Add(Me.tbH)
        Me.Controls.Add(Me.tbB)
        Me.Controls.Add(Me.tbG)
        Me.Controls.Add(Me.tbR)
        Me.Controls.Add(Me.pnlPalette)
        Me.Controls.Add(Me.cmbSysColors)
        Me.Controls.Add(Me.lblPalette)
        Me.Controls.Add(Me.lblV)
        Me.Controls.Add(Me.lblS)
        Me.Controls.Add(Me.lblH)
        Me.Controls.Add(Me.lblHSV)
        Me.Controls.Add(Me.nudH)
        Me.Controls.Add(Me.nudV)
        Me.Controls.Add(Me.nudS)
        Me.Controls.Add(Me.lblB)
        Me.Controls.Add(Me.lblG)
        Me.Controls.Add(Me.lblR)
        Me.Controls.Add(Me.lblRGB)
        Me.Controls.Add(Me.nudR)
        Me.Controls.Add(Me.nudB)
        Me.Controls.Add(Me.nudG)
        Me.Controls.Add(Me.pnlSelectedColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomColorDialog"
        Me.Text = "ColorPicker"
        Me.pnlPalette.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPalette As System.Windows.Forms.Panel
    Friend WithEvents btnDefaultPalette As System.Windows.Forms.Button
    Friend WithEvents btnImportPalette As System.Windows.Forms.Button
    Friend WithEvents btnExportPalette As System.Windows.Forms.Button
    Friend WithEvents pnlCol1 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol12 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol2 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol13 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol3 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol14 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol4 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol15 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol5 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol16 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol6 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol22 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol17 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol11 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol7 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol21 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol18 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol10 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol8 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol20 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol19 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol9 As System.Windows.Forms.Panel
    Friend WithEvents cmbSysColors As System.Windows.Forms.ComboBox
    Friend WithEvents lblPalette As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblV As System.Windows.Forms.Label
    Friend WithEvents lblS As System.Windows.Forms.Label
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents lblHSV As System.Windows.Forms.Label
    Friend WithEvents nudH As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudV As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudS As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents lblG As System.Windows.Forms.Label
    Friend WithEvents lblR As System.Windows.Forms.Label
    Friend WithEvents lblRGB As System.Windows.Forms.Label
    Friend WithEvents nudR As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudB As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudG As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlSelectedColor As System.Windows.Forms.Panel
    Friend WithEvents tbR As System.Windows.Forms.TrackBar
    Friend WithEvents tbG As System.Windows.Forms.TrackBar
    Friend WithEvents tbB As System.Windows.Forms.TrackBar
    Friend WithEvents tbH As System.Windows.Forms.TrackBar
    Friend WithEvents tbS As System.Windows.Forms.TrackBar
    Friend WithEvents tbV As System.Windows.Forms.TrackBar

End Class
