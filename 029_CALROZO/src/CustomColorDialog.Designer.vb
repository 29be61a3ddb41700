Partial Class CustomColorDialog
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            Me._ColorWheelBMP.Dispose()
            Me._linearGradientBMP.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblV = New System.Windows.Forms.Label()
        Me.lblS = New System.Windows.Forms.Label()
        Me.lblH = New System.Windows.Forms.Label()
        Me.lblHSV = New System.Windows.Forms.Label()
        Me.pnlH = New System.Windows.Forms.Panel()
        Me.pnlS = New System.Windows.Forms.Panel()
        Me.pnlV = New System.Windows.Forms.Panel()
        Me.nudH = New System.Windows.Forms.NumericUpDown()
        Me.nudV = New System.Windows.Forms.NumericUpDown()
        Me.nudS = New System.Windows.Forms.NumericUpDown()
        Me.lblB = New System.Windows.Forms.Label()
        Me.lblG = New System.Windows.Forms.Label()
        Me.lblR = New System.Windows.Forms.Label()
        Me.lblA = New System.Windows.Forms.Label()
        Me.lblRGB = New System.Windows.Forms.Label()
        Me.lblAlpha = New System.Windows.Forms.Label()
        Me.pnlR = New System.Windows.Forms.Panel()
        Me.pnlG = New System.Windows.Forms.Panel()
        Me.pnlA = New System.Windows.Forms.Panel()
        Me.pnlB = New System.Windows.Forms.Panel()
        Me.nudA = New System.Windows.Forms.NumericUpDown()
        Me.nudR = New System.Windows.Forms.NumericUpDown()
        Me.nudB = New System.Windows.Forms.NumericUpDown()
        Me.nudG = New System.Windows.Forms.NumericUpDown()
        Me.pnlSelectedColor = New System.Windows.Forms.Panel()
        Me.pnlColorCircle = New System.Windows.Forms.Panel()
        Me.pnlCol22 = New System.Windows.Forms.Panel()
        Me.pnlCol11 = New System.Windows.Forms.Panel()
        Me.pnlCol21 = New System.Windows.Forms.Panel()
        Me.pnlCol10 = New System.Windows.Forms.Panel()
        Me.pnlCol20 = New System.Windows.Forms.Panel()
        Me.pnlCol9 = New System.Windows.Forms.Panel()
        Me.pnlCol19 = New System.Windows.Forms.Panel()
        Me.pnlCol8 = New System.Windows.Forms.Panel()
        Me.pnlCol18 = New System.Windows.Forms.Panel()
        Me.pnlCol7 = New System.Windows.Forms.Panel()
        Me.pnlCol17 = New System.Windows.Forms.Panel()
        Me.pnlCol6 = New System.Windows.Forms.Panel()
        Me.pnlCol16 = New System.Windows.Forms.Panel()
        Me.pnlCol5 = New System.Windows.Forms.Panel()
        Me.pnlCol15 = New System.Windows.Forms.Panel()
        Me.pnlCol4 = New System.Windows.Forms.Panel()
        Me.pnlCol14 = New System.Windows.Forms.Panel()
        Me.pnlCol3 = New System.Windows.Forms.Panel()
        Me.pnlCol13 = New System.Windows.Forms.Panel()
        Me.pnlCol2 = New System.Windows.Forms.Panel()
        Me.pnlCol12 = New System.Windows.Forms.Panel()
        Me.btnEyeDropper = New System.Windows.Forms.Button()
        Me.pnlPalette = New System.Windows.Forms.Panel()
        Me.cmbSysColors = New System.Windows.Forms.ComboBox()
        Me.btnImportPalette = New System.Windows.Forms.Button()
        Me.btnExportPalette = New System.Windows.Forms.Button()
        Me.lblPalette = New System.Windows.Forms.Label()
        Me.btnDefaultPalette = New System.Windows.Forms.Button()
        Me.pnlCol1 = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'nudH
        '
        Me.nudH.Maximum = 360
        '
        'nudS
        '
        Me.nudS.Maximum = 255
        '
        'nudV
        '
        Me.nudV.Maximum = 255
        '
        'nudA
        '
        Me.nudA.Maximum = 255
        '
        'nudR
        '
        Me.nudR.Maximum = 255
        '
        'nudG
        '
        Me.nudG.Maximum = 255
        '
        'nudB
        '
        Me.nudB.Maximum = 255
        '
        'CustomColorDialog
        '
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblV)
        Me.Controls.Add(Me.lblS)
        Me.Controls.Add(Me.lblH)
        Me.Controls.Add(Me.lblHSV)
        Me.Controls.Add(Me.pnlH)
        Me.Controls.Add(Me.pnlS)
        Me.Controls.Add(Me.pnlV)
        Me.Controls.Add(Me.nudH)
        Me.Controls.Add(Me.nudV)
        Me.Controls.Add(Me.nudS)
        Me.Controls.Add(Me.lblB)
        Me.Controls.Add(Me.lblG)
        Me.Controls.Add(Me.lblR)
        Me.Controls.Add(Me.lblA)
        Me.Controls.Add(Me.lblRGB)
        Me.Controls.Add(Me.lblAlpha)
        Me.Controls.Add(Me.pnlR)
        Me.Controls.Add(Me.pnlG)
        Me.Controls.Add(Me.pnlA)
        Me.Controls.Add(Me.pnlB)
        Me.Controls.Add(Me.nudA)
        Me.Controls.Add(Me.nudR)
        Me.Controls.Add(Me.nudB)
        Me.Controls.Add(Me.nudG)
        Me.Controls.Add(Me.pnlSelectedColor)
        Me.Controls.Add(Me.pnlColorCircle)
        Me.Controls.Add(Me.pnlCol22)
        Me.Controls.Add(Me.pnlCol11)
        Me.Controls.Add(Me.pnlCol21)
        Me.Controls.Add(Me.pnlCol10)
        Me.Controls.Add(Me.pnlCol20)
        Me.Controls.Add(Me.pnlCol9)
        Me.Controls.Add(Me.pnlCol19)
        Me.Controls.Add(Me.pnlCol8)
        Me.Controls.Add(Me.pnlCol18)
        Me.Controls.Add(Me.pnlCol7)
        Me.Controls.Add(Me.pnlCol17)
        Me.Controls.Add(Me.pnlCol6)
        Me.Controls.Add(Me.pnlCol16)
        Me.Controls.Add(Me.pnlCol5)
        Me.Controls.Add(Me.pnlCol15)
        Me.Controls.Add(Me.pnlCol4)
        Me.Controls.Add(Me.pnlCol14)
        Me.Controls.Add(Me.pnlCol3)
        Me.Controls.Add(Me.pnlCol13)
        Me.Controls.Add(Me.pnlCol2)
        Me.Controls.Add(Me.pnlCol12)
        Me.Controls.Add(Me.btnEyeDropper)
        Me.Controls.Add(Me.pnlPalette)
        Me.Controls.Add(Me.cmbSysColors)
        Me.Controls.Add(Me.btnImportPalette)
        Me.Controls.Add(Me.btnExportPalette)
        Me.Controls.Add(Me.lblPalette)
        Me.Controls.Add(Me.btnDefaultPalette)
        Me.Controls.Add(Me.pnlCol1)
        Me.Name = "CustomColorDialog"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblV As System.Windows.Forms.Label
    Friend WithEvents lblS As System.Windows.Forms.Label
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents lblHSV As System.Windows.Forms.Label
    Friend WithEvents pnlH As System.Windows.Forms.Panel
    Friend WithEvents pnlS As System.Windows.Forms.Panel
    Friend WithEvents pnlV As System.Windows.Forms.Panel
    Friend WithEvents nudH As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudV As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudS As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents lblG As System.Windows.Forms.Label
    Friend WithEvents lblR As System.Windows.Forms.Label
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents lblRGB As System.Windows.Forms.Label
    Friend WithEvents lblAlpha As System.Windows.Forms.Label
    Friend WithEvents pnlR As System.Windows.Forms.Panel
    Friend WithEvents pnlG As System.Windows.Forms.Panel
    Friend WithEvents pnlA As System.Windows.Forms.Panel
    Friend WithEvents pnlB As System.Windows.Forms.Panel
    Friend WithEvents nudA As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudR As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudB As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudG As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlSelectedColor As System.Windows.Forms.Panel
    Friend WithEvents pnlColorCircle As System.Windows.Forms.Panel
    Friend WithEvents pnlCol22 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol11 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol21 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol10 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol20 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol9 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol19 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol8 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol18 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol7 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol17 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol6 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol16 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol5 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol15 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol4 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol14 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol3 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol13 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol2 As System.Windows.Forms.Panel
    Friend WithEvents pnlCol12 As System.Windows.Forms.Panel
    Friend WithEvents btnEyeDropper As System.Windows.Forms.Button
    Friend WithEvents pnlPalette As System.Windows.Forms.Panel
    Friend WithEvents cmbSysColors As System.Windows.Forms.ComboBox
    Friend WithEvents btnImportPalette As System.Windows.Forms.Button
    Friend WithEvents btnExportPalette As System.Windows.Forms.Button
    Friend WithEvents lblPalette As System.Windows.Forms.Label
    Friend WithEvents btnDefaultPalette As System.Windows.Forms.Button
    Friend WithEvents pnlCol1 As System.Windows.Forms.Panel

End Class
