<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblVer As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblVer = New System.Windows.Forms.Label()
        Me.btnSchließen = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PicInfo = New System.Windows.Forms.PictureBox()
        Me.btnFreischalten = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'lblVer
        '
        Me.lblVer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblVer.Location = New System.Drawing.Point(1, 1)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(207, 71)
        Me.lblVer.Text = ModGlobal.ProductName & " Version:"
        '
        'btnSchließen
        '
        Me.btnSchließen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSchließen.Location = New System.Drawing.Point(128, 184)
        Me.btnSchließen.Name = "btnSchließen"
        Me.btnSchließen.Size = New System.Drawing.Size(96, 24)
        Me.btnSchließen.Text = "Close"
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(0, 80)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(234, 96)
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TextBox1.WordWrap = False
        '
        'PicInfo
        '
        Me.PicInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicInfo.Location = New System.Drawing.Point(200, 8)
        Me.PicInfo.Name = "PicInfo"
        Me.PicInfo.Size = New System.Drawing.Size(32, 32)
        '
        'btnFreischalten
        '
        Me.btnFreischalten.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFreischalten.Location = New System.Drawing.Point(8, 184)
        Me.btnFreischalten.Name = "btnFreischalten"
        Me.btnFreischalten.Size = New System.Drawing.Size(96, 24)
        Me.btnFreischalten.Text = "Freischalten"
        Me.btnFreischalten.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Location = New System.Drawing.Point(200, 48)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        '
        'frmVerInfo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(234, 215)
        Me.ControlBox = False
        Me.Controls.Add(Me.PicInfo)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.btnFreischalten)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnSchließen)
        Me.Controls.Add(Me.lblVer)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmVerInfo"
        Me.Text = "Info"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSchließen As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnFreischalten As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PicInfo As System.Windows.Forms.PictureBox
End Class
