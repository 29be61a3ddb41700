<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagrammSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Faktor1 As System.Windows.Forms.Button
    Friend WithEvents Faktor2 As System.Windows.Forms.Button
    Friend WithEvents Faktor3 As System.Windows.Forms.Button
    Friend WithEvents Faktor4 As System.Windows.Forms.Button
    Friend WithEvents Faktor5 As System.Windows.Forms.Button
    Friend WithEvents Faktor6 As System.Windows.Forms.Button
    Friend WithEvents Faktor7 As System.Windows.Forms.Button
    Friend WithEvents Faktor8 As System.Windows.Forms.Button
    Friend WithEvents Faktor9 As System.Windows.Forms.Button
    Friend WithEvents Offset1 As System.Windows.Forms.Button
    Friend WithEvents Offset2 As System.Windows.Forms.Button
    Friend WithEvents Offset3 As System.Windows.Forms.Button
    Friend WithEvents offset4 As System.Windows.Forms.Button
    Friend WithEvents offset5 As System.Windows.Forms.Button
    Friend WithEvents Offset6 As System.Windows.Forms.Button
    Friend WithEvents Offset7 As System.Windows.Forms.Button
    Friend WithEvents Offset8 As System.Windows.Forms.Button
    Friend WithEvents Offset9 As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ComboBoxyachse = New System.Windows.Forms.ComboBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PicBoxOpen = New System.Windows.Forms.PictureBox
        Me.ZurückButton = New System.Windows.Forms.PictureBox
        Me.Color9 = New System.Windows.Forms.Panel
        Me.Color8 = New System.Windows.Forms.Panel
        Me.Color7 = New System.Windows.Forms.Panel
        Me.Color6 = New System.Windows.Forms.Panel
        Me.Color4 = New System.Windows.Forms.Panel
        Me.Color3 = New System.Windows.Forms.Panel
        Me.Color2 = New System.Windows.Forms.Panel
        Me.Color1 = New System.Windows.Forms.Panel
        Me.CBoxAuswahl9 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl8 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl7 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl6 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl5 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl4 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl3 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl2 = New System.Windows.Forms.ComboBox
        Me.CBoxAuswahl1 = New System.Windows.Forms.ComboBox
        Me.Color5 = New System.Windows.Forms.Panel
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer(Me.components)
        Me.Faktor1 = New System.Windows.Forms.Button
        Me.Faktor2 = New System.Windows.Forms.Button
        Me.Faktor3 = New System.Windows.Forms.Button
        Me.Faktor4 = New System.Windows.Forms.Button
        Me.Faktor5 = New System.Windows.Forms.Button
        Me.Faktor6 = New System.Windows.Forms.Button
        Me.Faktor7 = New System.Windows.Forms.Button
        Me.Faktor8 = New System.Windows.Forms.Button
        Me.Faktor9 = New System.Windows.Forms.Button
        Me.Offset1 = New System.Windows.Forms.Button
        Me.Offset2 = New System.Windows.Forms.Button
        Me.Offset3 = New System.Windows.Forms.Button
        Me.offset4 = New System.Windows.Forms.Button
        Me.offset5 = New System.Windows.Forms.Button
        Me.Offset6 = New System.Windows.Forms.Button
        Me.Offset7 = New System.Windows.Forms.Button
        Me.Offset8 = New System.Windows.Forms.Button
        Me.Offset9 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ComboBoxyachse
        '
        Me.ComboBoxyachse.FormattingEnabled = True
        Me.ComboBoxyachse.Location = New System.Drawing.Point(458, 36)
        Me.ComboBoxyachse.Name = "ComboBoxyachse"
        Me.ComboBoxyachse.Size = New System.Drawing.Size(153, 21)
        Me.ComboBoxyachse.TabIndex = 154
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PictureBox4.Image = Global.CALROZO.My.Resources.Resources.ErrorText
        Me.PictureBox4.Location = New System.Drawing.Point(12, 103)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(89, 28)
        Me.PictureBox4.TabIndex = 150
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PictureBox3.Image = Global.CALROZO.My.Resources.Resources.ErrorText
        Me.PictureBox3.Location = New System.Drawing.Point(453, 65)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(125, 28)
        Me.PictureBox3.TabIndex = 149
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.CALROZO.My.Resources.Resources.DiagrammSetup
        Me.PictureBox2.Location = New System.Drawing.Point(107, 6)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(332, 48)
        Me.PictureBox2.TabIndex = 148
        Me.PictureBox2.TabStop = False
        '
        'PicBoxOpen
        '
        Me.PicBoxOpen.Location = New System.Drawing.Point(6, 6)
        Me.PicBoxOpen.Name = "PicBoxOpen"
        Me.PicBoxOpen.Size = New System.Drawing.Size(95, 91)
        Me.PicBoxOpen.TabIndex = 147
        Me.PicBoxOpen.TabStop = False
        '
        'ZurückButton
        '
        Me.ZurückButton.BackColor = System.Drawing.Color.Transparent
        Me.ZurückButton.Image = Global.CALROZO.My.Resources.Resources.Logout1
        Me.ZurückButton.Location = New System.Drawing.Point(868, 489)
        Me.ZurückButton.Name = "ZurückButton"
        Me.ZurückButton.Size = New System.Drawing.Size(42, 36)
        Me.ZurückButton.TabIndex = 146
        Me.ZurückButton.TabStop = False
        '
        'Color9
        '
        Me.Color9.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color9.Location = New System.Drawing.Point(855, 323)
        Me.Color9.Name = "Color9"
        Me.Color9.Size = New System.Drawing.Size(30, 18)
        Me.Color9.TabIndex = 129
        '
        'Color8
        '
        Me.Color8.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color8.Location = New System.Drawing.Point(855, 283)
        Me.Color8.Name = "Color8"
        Me.Color8.Size = New System.Drawing.Size(30, 18)
        Me.Color8.TabIndex = 128
        '
        'Color7
        '
        Me.Color7.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color7.Location = New System.Drawing.Point(855, 243)
        Me.Color7.Name = "Color7"
        Me.Color7.Size = New System.Drawing.Size(30, 18)
        Me.Color7.TabIndex = 127
        '
        'Color6
        '
        Me.Color6.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color6.Location = New System.Drawing.Point(855, 203)
        Me.Color6.Name = "Color6"
        Me.Color6.Size = New System.Drawing.Size(30, 18)
        Me.Color6.TabIndex = 126
        '
        'Color4
        '
        Me.Color4.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color4.Location = New System.Drawing.Point(855, 114)
        Me.Color4.Name = "Color4"
        Me.Color4.Size = New System.Drawing.Size(30, 18)
        Me.Color4.TabIndex = 125
        '
        'Color3
        '
        Me.Color3.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color3.Location = New System.Drawing.Point(855, 94)
        Me.Color3.Name = "Color3"
        Me.Color3.Size = New System.Drawing.Size(30, 18)
        Me.Color3.TabIndex = 124
        '
        'Color2
        '
        Me.Color2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color2.Location = New System.Drawing.Point(855, 74)
        Me.Color2.Name = "Color2"
        Me.Color2.Size = New System.Drawing.Size(30, 18)
        Me.Color2.TabIndex = 123
        '
        'Color1
        '
        Me.Color1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color1.Location = New System.Drawing.Point(855, 54)
        Me.Color1.Name = "Color1"
        Me.Color1.Size = New System.Drawing.Size(30, 18)
        Me.Color1.TabIndex = 122
        '
        'CBoxAuswahl9
        '
        Me.CBoxAuswahl9.FormattingEnabled = True
        Me.CBoxAuswahl9.Location = New System.Drawing.Point(6, 322)
        Me.CBoxAuswahl9.Name = "CBoxAuswahl9"
        Me.CBoxAuswahl9.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl9.TabIndex = 106
        '
        'CBoxAuswahl8
        '
        Me.CBoxAuswahl8.FormattingEnabled = True
        Me.CBoxAuswahl8.Location = New System.Drawing.Point(6, 282)
        Me.CBoxAuswahl8.Name = "CBoxAuswahl8"
        Me.CBoxAuswahl8.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl8.TabIndex = 105
        '
        'CBoxAuswahl7
        '
        Me.CBoxAuswahl7.FormattingEnabled = True
        Me.CBoxAuswahl7.Location = New System.Drawing.Point(6, 242)
        Me.CBoxAuswahl7.Name = "CBoxAuswahl7"
        Me.CBoxAuswahl7.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl7.TabIndex = 104
        '
        'CBoxAuswahl6
        '
        Me.CBoxAuswahl6.FormattingEnabled = True
        Me.CBoxAuswahl6.Location = New System.Drawing.Point(6, 202)
        Me.CBoxAuswahl6.Name = "CBoxAuswahl6"
        Me.CBoxAuswahl6.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl6.TabIndex = 103
        '
        'CBoxAuswahl5
        '
        Me.CBoxAuswahl5.FormattingEnabled = True
        Me.CBoxAuswahl5.Location = New System.Drawing.Point(6, 161)
        Me.CBoxAuswahl5.Name = "CBoxAuswahl5"
        Me.CBoxAuswahl5.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl5.TabIndex = 102
        '
        'CBoxAuswahl4
        '
        Me.CBoxAuswahl4.FormattingEnabled = True
        Me.CBoxAuswahl4.Location = New System.Drawing.Point(6, 121)
        Me.CBoxAuswahl4.Name = "CBoxAuswahl4"
        Me.CBoxAuswahl4.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl4.TabIndex = 101
        '
        'CBoxAuswahl3
        '
        Me.CBoxAuswahl3.FormattingEnabled = True
        Me.CBoxAuswahl3.Location = New System.Drawing.Point(6, 81)
        Me.CBoxAuswahl3.Name = "CBoxAuswahl3"
        Me.CBoxAuswahl3.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl3.TabIndex = 100
        '
        'CBoxAuswahl2
        '
        Me.CBoxAuswahl2.FormattingEnabled = True
        Me.CBoxAuswahl2.Location = New System.Drawing.Point(6, 40)
        Me.CBoxAuswahl2.Name = "CBoxAuswahl2"
        Me.CBoxAuswahl2.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl2.TabIndex = 99
        '
        'CBoxAuswahl1
        '
        Me.CBoxAuswahl1.FormattingEnabled = True
        Me.CBoxAuswahl1.Location = New System.Drawing.Point(6, 0)
        Me.CBoxAuswahl1.Name = "CBoxAuswahl1"
        Me.CBoxAuswahl1.Size = New System.Drawing.Size(240, 21)
        Me.CBoxAuswahl1.TabIndex = 98
        '
        'Color5
        '
        Me.Color5.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Color5.Location = New System.Drawing.Point(855, 160)
        Me.Color5.Name = "Color5"
        Me.Color5.Size = New System.Drawing.Size(30, 18)
        Me.Color5.TabIndex = 120
        '
        'VonAussenSchliessenUeberwachung
        '
        Me.VonAussenSchliessenUeberwachung.Enabled = True
        Me.VonAussenSchliessenUeberwachung.Interval = 500
        '
        'Faktor1
        '
        Me.Faktor1.Location = New System.Drawing.Point(741, 0)
        Me.Faktor1.Name = "Faktor1"
        Me.Faktor1.Size = New System.Drawing.Size(75, 21)
        Me.Faktor1.TabIndex = 110
        Me.Faktor1.Text = "Faktor 1"
        Me.Faktor1.UseVisualStyleBackColor = True
        '
        'Faktor2
        '
        Me.Faktor2.Location = New System.Drawing.Point(741, 40)
        Me.Faktor2.Name = "Faktor2"
        Me.Faktor2.Size = New System.Drawing.Size(75, 21)
        Me.Faktor2.TabIndex = 111
        Me.Faktor2.Text = "Faktor 2"
        Me.Faktor2.UseVisualStyleBackColor = True
        '
        'Faktor3
        '
        Me.Faktor3.Location = New System.Drawing.Point(741, 81)
        Me.Faktor3.Name = "Faktor3"
        Me.Faktor3.Size = New System.Drawing.Size(75, 21)
        Me.Faktor3.TabIndex = 112
        Me.Faktor3.Text = "Faktor 3"
        Me.Faktor3.UseVisualStyleBackColor = True
        '
        'Faktor4
        '
        Me.Faktor4.Location = New System.Drawing.Point(741, 121)
        Me.Faktor4.Name = "Faktor4"
        Me.Faktor4.Size = New System.Drawing.Size(75, 21)
        Me.Faktor4.TabIndex = 113
        Me.Faktor4.Text = "Faktor 4"
        Me.Faktor4.UseVisualStyleBackColor = True
        '
        'Faktor5
        '
        Me.Faktor5.Location = New System.Drawing.Point(741, 161)
        Me.Faktor5.Name = "Faktor5"
        Me.Faktor5.Size = New System.Drawing.Size(75, 21)
        Me.Faktor5.TabIndex = 114
        Me.Faktor5.Text = "Faktor 5"
        Me.Faktor5.UseVisualStyleBackColor = True
        '
        'Faktor6
        '
        Me.Faktor6.Location = New System.Drawing.Point(741, 202)
        Me.Faktor6.Name = "Faktor6"
        Me.Faktor6.Size = New System.Drawing.Size(75, 21)
        Me.Faktor6.TabIndex = 115
        Me.Faktor6.Text = "Faktor 6"
        Me.Faktor6.UseVisualStyleBackColor = True
        '
        'Faktor7
        '
        Me.Faktor7.Location = New System.Drawing.Point(741, 242)
        Me.Faktor7.Name = "Faktor7"
        Me.Faktor7.Size = New System.Drawing.Size(75, 21)
        Me.Faktor7.TabIndex = 116
        Me.Faktor7.Text = "Faktor 7"
        Me.Faktor7.UseVisualStyleBackColor = True
        '
        'Faktor8
        '
        Me.Faktor8.Location = New System.Drawing.Point(741, 282)
        Me.Faktor8.Name = "Faktor8"
        Me.Faktor8.Size = New System.Drawing.Size(75, 21)
        Me.Faktor8.TabIndex = 117
        Me.Faktor8.Text = "Faktor 8"
        Me.Faktor8.UseVisualStyleBackColor = True
        '
        'Faktor9
        '
        Me.Faktor9.Location = New System.Drawing.Point(741, 322)
        Me.Faktor9.Name = "Faktor9"
        Me.Faktor9.Size = New System.Drawing.Size(75, 21)
        Me.Faktor9.TabIndex = 118
        Me.Faktor9.Text = "Faktor 9"
        Me.Faktor9.UseVisualStyleBackColor = True
        '
        'Offset1
        '
        Me.Offset1.Location = New System.Drawing.Point(612, 0)
        Me.Offset1.Name = "Offset1"
        Me.Offset1.Size = New System.Drawing.Size(81, 21)
        Me.Offset1.TabIndex = 119
        Me.Offset1.Text = "Offset 1"
        Me.Offset1.UseVisualStyleBackColor = True
        '
        'Offset2
        '
        Me.Offset2.Location = New System.Drawing.Point(612, 40)
        Me.Offset2.Name = "Offset2"
        Me.Offset2.Size = New System.Drawing.Size(81, 21)
        Me.Offset2.TabIndex = 120
        Me.Offset2.Text = "Offset 2"
        Me.Offset2.UseVisualStyleBackColor = True
        '
        'Offset3
        '
        Me.Offset3.Location = New System.Drawing.Point(612, 81)
        Me.Offset3.Name = "Offset3"
        Me.Offset3.Size = New System.Drawing.Size(81, 21)
        Me.Offset3.TabIndex = 121
        Me.Offset3.Text = "Offset 3"
        Me.Offset3.UseVisualStyleBackColor = True
        '
        'offset4
        '
        Me.offset4.Location = New System.Drawing.Point(612, 121)
        Me.offset4.Name = "offset4"
        Me.offset4.Size = New System.Drawing.Size(81, 21)
        Me.offset4.TabIndex = 122
        Me.offset4.Text = "Offset 4"
        Me.offset4.UseVisualStyleBackColor = True
        '
        'offset5
        '
        Me.offset5.Location = New System.Drawing.Point(612, 161)
        Me.offset5.Name = "offset5"
        Me.offset5.Size = New System.Drawing.Size(81, 21)
        Me.offset5.TabIndex = 123
        Me.offset5.Text = "Offset 5"
        Me.offset5.UseVisualStyleBackColor = True
        '
        'Offset6
        '
        Me.Offset6.Location = New System.Drawing.Point(612, 202)
        Me.Offset6.Name = "Offset6"
        Me.Offset6.Size = New System.Drawing.Size(81, 21)
        Me.Offset6.TabIndex = 124
        Me.Offset6.Text = "Offset 6"
        Me.Offset6.UseVisualStyleBackColor = True
        '
        'Offset7
        '
        Me.Offset7.Location = New System.Drawing.Point(612, 242)
        Me.Offset7.Name = "Offset7"
        Me.Offset7.Size = New System.Drawing.Size(81, 21)
        Me.Offset7.TabIndex = 125
        Me.Offset7.Text = "Offset 7"
        Me.Offset7.UseVisualStyleBackColor = True
        '
        'Offset8
        '
        Me.Offset8.Location = New System.Drawing.Point(612, 282)
        Me.Offset8.Name = "Offset8"
        Me.Offset8.Size = New System.Drawing.Size(81, 21)
        Me.Offset8.TabIndex = 126
        Me.Offset8.Text = "Offset 8"
        Me.Offset8.UseVisualStyleBackColor = True
        '
        'Offset9
        '
        Me.Offset9.Location = New System.Drawing.Point(612, 322)
        Me.Offset9.Name = "Offset9"
        Me.Offset9.Size = New System.Drawing.Size(81, 21)
        Me.Offset9.TabIndex = 127
        Me.Offset9.Text = "Offset 9"
        Me.Offset9.UseVisualStyleBackColor = True
        '
        'frmDiagrammSetup
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(922, 537)
        Me.Controls.Add(Me.ComboBoxyachse)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PicBoxOpen)
        Me.Controls.Add(Me.ZurückButton)
        Me.Controls.Add(Me.Color9)
        Me.Controls.Add(Me.Color8)
        Me.Controls.Add(Me.Color7)
        Me.Controls.Add(Me.Color6)
        Me.Controls.Add(Me.Color4)
        Me.Controls.Add(Me.Color3)
        Me.Controls.Add(Me.Color2)
        Me.Controls.Add(Me.Color1)
        Me.Controls.Add(Me.CBoxAuswahl9)
        Me.Controls.Add(Me.CBoxAuswahl8)
        Me.Controls.Add(Me.CBoxAuswahl7)
        Me.Controls.Add(Me.CBoxAuswahl6)
        Me.Controls.Add(Me.CBoxAuswahl5)
        Me.Controls.Add(Me.CBoxAuswahl4)
        Me.Controls.Add(Me.CBoxAuswahl3)
        Me.Controls.Add(Me.CBoxAuswahl2)
        Me.Controls.Add(Me.CBoxAuswahl1)
        Me.Controls.Add(Me.Color5)
        Me.Controls.Add(Me.Offset9)
        Me.Controls.Add(Me.Offset8)
        Me.Controls.Add(Me.Offset7)
        Me.Controls.Add(Me.Offset6)
        Me.Controls.Add(Me.offset5)
        Me.Controls.Add(Me.offset4)
        Me.Controls.Add(Me.Offset3)
        Me.Controls.Add(Me.Offset2)
        Me.Controls.Add(Me.Offset1)
        Me.Controls.Add(Me.Faktor9)
        Me.Controls.Add(Me.Faktor8)
        Me.Controls.Add(Me.Faktor7)
        Me.Controls.Add(Me.Faktor6)
        Me.Controls.Add(Me.Faktor5)
        Me.Controls.Add(Me.Faktor4)
        Me.Controls.Add(Me.Faktor3)
        Me.Controls.Add(Me.Faktor2)
        Me.Controls.Add(Me.Faktor1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmDiagrammSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxyachse As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PicBoxOpen As System.Windows.Forms.PictureBox
    Friend WithEvents ZurückButton As System.Windows.Forms.PictureBox
    Friend WithEvents Color9 As System.Windows.Forms.Panel
    Friend WithEvents Color8 As System.Windows.Forms.Panel
    Friend WithEvents Color7 As System.Windows.Forms.Panel
    Friend WithEvents Color6 As System.Windows.Forms.Panel
    Friend WithEvents Color4 As System.Windows.Forms.Panel
    Friend WithEvents Color3 As System.Windows.Forms.Panel
    Friend WithEvents Color2 As System.Windows.Forms.Panel
    Friend WithEvents Color1 As System.Windows.Forms.Panel
    Friend WithEvents CBoxAuswahl9 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl8 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl7 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl6 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl5 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl4 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl3 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl2 As System.Windows.Forms.ComboBox
    Friend WithEvents CBoxAuswahl1 As System.Windows.Forms.ComboBox
    Friend WithEvents Color5 As System.Windows.Forms.Panel
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer
End Class
