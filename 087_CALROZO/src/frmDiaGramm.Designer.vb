Partial Class frmDiaGramm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not Me.Timer2 Is Nothing Then
            Me.Timer2.Enabled = False
            Me.Timer2.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents DateiZurueck As System.Windows.Forms.Button
    Friend WithEvents DateiVor As System.Windows.Forms.Button
    Friend WithEvents PicBoxKonf As System.Windows.Forms.PictureBox
    Friend WithEvents PicBoxOpen As System.Windows.Forms.PictureBox
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents PicBoxExit As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    Private Sub InitializeComponent()
        Me.DateiZurueck = New System.Windows.Forms.Button
        Me.DateiVor = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PicBoxKonf = New System.Windows.Forms.PictureBox
        Me.PicBoxOpen = New System.Windows.Forms.PictureBox
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.PicBoxExit = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'DateiZurueck
        '
        Me.DateiZurueck.Location = New System.Drawing.Point(115, 95)
        Me.DateiZurueck.Name = "DateiZurueck"
        Me.DateiZurueck.Size = New System.Drawing.Size(20, 16)
        Me.DateiZurueck.TabIndex = 2
        Me.DateiZurueck.Text = "<"
        '
        'DateiVor
        '
        Me.DateiVor.Location = New System.Drawing.Point(160, 95)
        Me.DateiVor.Name = "DateiVor"
        Me.DateiVor.Size = New System.Drawing.Size(20, 16)
        Me.DateiVor.TabIndex = 1
        Me.DateiVor.Text = ">"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(30, 10)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(225, 75)
        '
        'PicBoxKonf
        '
        Me.PicBoxKonf.Location = New System.Drawing.Point(226, 95)
        Me.PicBoxKonf.Name = "PicBoxKonf"
        Me.PicBoxKonf.Size = New System.Drawing.Size(19, 20)
        Me.PicBoxKonf.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PicBoxOpen
        '
        Me.PicBoxOpen.Location = New System.Drawing.Point(135, 92)
        Me.PicBoxOpen.Name = "PicBoxOpen"
        Me.PicBoxOpen.Size = New System.Drawing.Size(19, 20)
        Me.PicBoxOpen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 3000
        '
        'PicBoxExit
        '
        Me.PicBoxExit.Location = New System.Drawing.Point(186, 95)
        Me.PicBoxExit.Name = "PicBoxExit"
        Me.PicBoxExit.Size = New System.Drawing.Size(19, 20)
        Me.PicBoxExit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'frmDiaGramm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(289, 205)
        Me.Controls.Add(Me.PicBoxExit)
        Me.Controls.Add(Me.PicBoxOpen)
        Me.Controls.Add(Me.PicBoxKonf)
        Me.Controls.Add(Me.DateiVor)
        Me.Controls.Add(Me.DateiZurueck)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "frmDiaGramm"
        Me.Text = "loading"
        Me.ResumeLayout(False)

    End Sub

End Class
