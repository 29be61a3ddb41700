Partial Class frmDiagrammSetup
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        MyBase.Dispose(disposing)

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
        Me.ComboBoxyachse.Location = New System.Drawing.Point(145, 215)
        Me.ComboBoxyachse.Name = "ComboBoxyachse"
        Me.ComboBoxyachse.Size = New System.Drawing.Size(130, 23)
        Me.ComboBoxyachse.TabIndex = 18
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(232, 1)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(22, 22)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(176, 1)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(22, 22)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(144, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(21, 21)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PicBoxOpen
        '
        Me.PicBoxOpen.Location = New System.Drawing.Point(280, 120)
        Me.PicBoxOpen.Name = "PicBoxOpen"
        Me.PicBoxOpen.Size = New System.Drawing.Size(32, 32)
        '
        'ZurückButton
        '
        Me.ZurückButton.Location = New System.Drawing.Point(280, 160)
        Me.ZurückButton.Name = "ZurückButton"
        Me.ZurückButton.Size = New System.Drawing.Size(32, 32)
        '
        'Color9
        '
        Me.Color9.BackColor = System.Drawing.Color.DarkGray
        Me.Color9.Location = New System.Drawing.Point(144, 192)
        Me.Color9.Name = "Color9"
        Me.Color9.Size = New System.Drawing.Size(21, 20)
        '
        'Color8
        '
        Me.Color8.BackColor = System.Drawing.Color.DarkGray
        Me.Color8.Location = New System.Drawing.Point(144, 171)
        Me.Color8.Name = "Color8"
        Me.Color8.Size = New System.Drawing.Size(21, 20)
        '
        'Color7
        '
        Me.Color7.BackColor = System.Drawing.Color.DarkGray
        Me.Color7.Location = New System.Drawing.Point(144, 150)
        Me.Color7.Name = "Color7"
        Me.Color7.Size = New System.Drawing.Size(21, 20)
        '
        'Color6
        '
        Me.Color6.BackColor = System.Drawing.Color.DarkGray
        Me.Color6.Location = New System.Drawing.Point(144, 129)
        Me.Color6.Name = "Color6"
        Me.Color6.Size = New System.Drawing.Size(21, 20)
        '
        'Color4
        '
        Me.Color4.BackColor = System.Drawing.Color.DarkGray
        Me.Color4.Location = New System.Drawing.Point(144, 87)
        Me.Color4.Name = "Color4"
        Me.Color4.Size = New System.Drawing.Size(21, 20)
        '
        'Color3
        '
        Me.Color3.BackColor = System.Drawing.Color.DarkGray
        Me.Color3.Location = New System.Drawing.Point(144, 66)
        Me.Color3.Name = "Color3"
        Me.Color3.Size = New System.Drawing.Size(21, 20)
        '
        'Color2
        '
        Me.Color2.BackColor = System.Drawing.Color.DarkGray
        Me.Color2.Location = New System.Drawing.Point(144, 45)
        Me.Color2.Name = "Color2"
        Me.Color2.Size = New System.Drawing.Size(21, 20)
        '
        'Color1
        '
        Me.Color1.BackColor = System.Drawing.Color.DarkGray
        Me.Color1.Location = New System.Drawing.Point(144, 24)
        Me.Color1.Name = "Color1"
        Me.Color1.Size = New System.Drawing.Size(21, 20)
        '
        'CBoxAuswahl9
        '
        Me.CBoxAuswahl9.Location = New System.Drawing.Point(5, 192)
        Me.CBoxAuswahl9.Name = "CBoxAuswahl9"
        Me.CBoxAuswahl9.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl9.TabIndex = 32
        '
        'CBoxAuswahl8
        '
        Me.CBoxAuswahl8.Location = New System.Drawing.Point(5, 171)
        Me.CBoxAuswahl8.Name = "CBoxAuswahl8"
        Me.CBoxAuswahl8.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl8.TabIndex = 33
        '
        'CBoxAuswahl7
        '
        Me.CBoxAuswahl7.Location = New System.Drawing.Point(5, 150)
        Me.CBoxAuswahl7.Name = "CBoxAuswahl7"
        Me.CBoxAuswahl7.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl7.TabIndex = 34
        '
        'CBoxAuswahl6
        '
        Me.CBoxAuswahl6.Location = New System.Drawing.Point(5, 129)
        Me.CBoxAuswahl6.Name = "CBoxAuswahl6"
        Me.CBoxAuswahl6.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl6.TabIndex = 35
        '
        'CBoxAuswahl5
        '
        Me.CBoxAuswahl5.Location = New System.Drawing.Point(5, 108)
        Me.CBoxAuswahl5.Name = "CBoxAuswahl5"
        Me.CBoxAuswahl5.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl5.TabIndex = 36
        '
        'CBoxAuswahl4
        '
        Me.CBoxAuswahl4.Location = New System.Drawing.Point(5, 87)
        Me.CBoxAuswahl4.Name = "CBoxAuswahl4"
        Me.CBoxAuswahl4.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl4.TabIndex = 37
        '
        'CBoxAuswahl3
        '
        Me.CBoxAuswahl3.Location = New System.Drawing.Point(5, 66)
        Me.CBoxAuswahl3.Name = "CBoxAuswahl3"
        Me.CBoxAuswahl3.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl3.TabIndex = 38
        '
        'CBoxAuswahl2
        '
        Me.CBoxAuswahl2.Location = New System.Drawing.Point(5, 45)
        Me.CBoxAuswahl2.Name = "CBoxAuswahl2"
        Me.CBoxAuswahl2.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl2.TabIndex = 39
        '
        'CBoxAuswahl1
        '
        Me.CBoxAuswahl1.Location = New System.Drawing.Point(5, 24)
        Me.CBoxAuswahl1.Name = "CBoxAuswahl1"
        Me.CBoxAuswahl1.Size = New System.Drawing.Size(130, 23)
        Me.CBoxAuswahl1.TabIndex = 40
        '
        'Color5
        '
        Me.Color5.BackColor = System.Drawing.Color.DarkGray
        Me.Color5.Location = New System.Drawing.Point(144, 108)
        Me.Color5.Name = "Color5"
        Me.Color5.Size = New System.Drawing.Size(21, 20)
        '
        'Faktor1
        '
        Me.Faktor1.Location = New System.Drawing.Point(170, 24)
        Me.Faktor1.Name = "Faktor1"
        Me.Faktor1.Size = New System.Drawing.Size(40, 20)
        Me.Faktor1.TabIndex = 17
        Me.Faktor1.Text = "1.0"
        '
        'Faktor2
        '
        Me.Faktor2.Location = New System.Drawing.Point(170, 45)
        Me.Faktor2.Name = "Faktor2"
        Me.Faktor2.Size = New System.Drawing.Size(40, 20)
        Me.Faktor2.TabIndex = 16
        Me.Faktor2.Text = "1.0"
        '
        'Faktor3
        '
        Me.Faktor3.Location = New System.Drawing.Point(170, 66)
        Me.Faktor3.Name = "Faktor3"
        Me.Faktor3.Size = New System.Drawing.Size(40, 20)
        Me.Faktor3.TabIndex = 15
        Me.Faktor3.Text = "1.0"
        '
        'Faktor4
        '
        Me.Faktor4.Location = New System.Drawing.Point(170, 87)
        Me.Faktor4.Name = "Faktor4"
        Me.Faktor4.Size = New System.Drawing.Size(40, 20)
        Me.Faktor4.TabIndex = 14
        Me.Faktor4.Text = "1.0"
        '
        'Faktor5
        '
        Me.Faktor5.Location = New System.Drawing.Point(170, 108)
        Me.Faktor5.Name = "Faktor5"
        Me.Faktor5.Size = New System.Drawing.Size(40, 20)
        Me.Faktor5.TabIndex = 13
        Me.Faktor5.Text = "1.0"
        '
        'Faktor6
        '
        Me.Faktor6.Location = New System.Drawing.Point(170, 129)
        Me.Faktor6.Name = "Faktor6"
        Me.Faktor6.Size = New System.Drawing.Size(40, 20)
        Me.Faktor6.TabIndex = 12
        Me.Faktor6.Text = "1.0"
        '
        'Faktor7
        '
        Me.Faktor7.Location = New System.Drawing.Point(170, 150)
        Me.Faktor7.Name = "Faktor7"
        Me.Faktor7.Size = New System.Drawing.Size(40, 20)
        Me.Faktor7.TabIndex = 11
        Me.Faktor7.Text = "1.0"
        '
        'Faktor8
        '
        Me.Faktor8.Location = New System.Drawing.Point(170, 171)
        Me.Faktor8.Name = "Faktor8"
        Me.Faktor8.Size = New System.Drawing.Size(40, 20)
        Me.Faktor8.TabIndex = 10
        Me.Faktor8.Text = "1.0"
        '
        'Faktor9
        '
        Me.Faktor9.Location = New System.Drawing.Point(170, 192)
        Me.Faktor9.Name = "Faktor9"
        Me.Faktor9.Size = New System.Drawing.Size(40, 20)
        Me.Faktor9.TabIndex = 9
        Me.Faktor9.Text = "1.0"
        '
        'Offset1
        '
        Me.Offset1.Location = New System.Drawing.Point(220, 24)
        Me.Offset1.Name = "Offset1"
        Me.Offset1.Size = New System.Drawing.Size(40, 20)
        Me.Offset1.TabIndex = 8
        Me.Offset1.Text = "1"
        '
        'Offset2
        '
        Me.Offset2.Location = New System.Drawing.Point(220, 45)
        Me.Offset2.Name = "Offset2"
        Me.Offset2.Size = New System.Drawing.Size(40, 20)
        Me.Offset2.TabIndex = 7
        Me.Offset2.Text = "1"
        '
        'Offset3
        '
        Me.Offset3.Location = New System.Drawing.Point(220, 66)
        Me.Offset3.Name = "Offset3"
        Me.Offset3.Size = New System.Drawing.Size(40, 20)
        Me.Offset3.TabIndex = 6
        Me.Offset3.Text = "1"
        '
        'offset4
        '
        Me.offset4.Location = New System.Drawing.Point(220, 87)
        Me.offset4.Name = "offset4"
        Me.offset4.Size = New System.Drawing.Size(40, 20)
        Me.offset4.TabIndex = 5
        Me.offset4.Text = "1"
        '
        'offset5
        '
        Me.offset5.Location = New System.Drawing.Point(220, 108)
        Me.offset5.Name = "offset5"
        Me.offset5.Size = New System.Drawing.Size(40, 20)
        Me.offset5.TabIndex = 4
        Me.offset5.Text = "1"
        '
        'Offset6
        '
        Me.Offset6.Location = New System.Drawing.Point(220, 129)
        Me.Offset6.Name = "Offset6"
        Me.Offset6.Size = New System.Drawing.Size(40, 20)
        Me.Offset6.TabIndex = 3
        Me.Offset6.Text = "1"
        '
        'Offset7
        '
        Me.Offset7.Location = New System.Drawing.Point(220, 150)
        Me.Offset7.Name = "Offset7"
        Me.Offset7.Size = New System.Drawing.Size(40, 20)
        Me.Offset7.TabIndex = 2
        Me.Offset7.Text = "1"
        '
        'Offset8
        '
        Me.Offset8.Location = New System.Drawing.Point(220, 171)
        Me.Offset8.Name = "Offset8"
        Me.Offset8.Size = New System.Drawing.Size(40, 20)
        Me.Offset8.TabIndex = 1
        Me.Offset8.Text = "1"
        '
        'Offset9
        '
        Me.Offset9.Location = New System.Drawing.Point(220, 192)
        Me.Offset9.Name = "Offset9"
        Me.Offset9.Size = New System.Drawing.Size(40, 20)
        Me.Offset9.TabIndex = 0
        Me.Offset9.Text = "1"
        '
        'frmDiagrammSetup
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(320, 240)
        Me.ControlBox = False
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
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDiagrammSetup"
        Me.Text = "Diagramm Setup"
        Me.ResumeLayout(False)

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

End Class
