<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatusleiste
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Timer1 IsNot Nothing Then
            Timer1.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatusleiste))
        Me.btnMeldung2 = New System.Windows.Forms.PictureBox
        Me.btnMeldung = New System.Windows.Forms.PictureBox
        Me.picFehler = New System.Windows.Forms.PictureBox
        Me.btnBenutzer = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblDatumUhrzeit = New System.Windows.Forms.Label
        Me.picFehler2 = New System.Windows.Forms.PictureBox
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'btnMeldung2
        '
        Me.btnMeldung2.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnMeldung2.Image = CType(resources.GetObject("btnMeldung2.Image"), System.Drawing.Image)
        Me.btnMeldung2.Location = New System.Drawing.Point(20, 0)
        Me.btnMeldung2.Name = "btnMeldung2"
        Me.btnMeldung2.Size = New System.Drawing.Size(20, 16)
        Me.btnMeldung2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnMeldung2.TabIndex = 4
        Me.btnMeldung2.TabStop = False
        '
        'btnMeldung
        '
        Me.btnMeldung.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnMeldung.Image = CType(resources.GetObject("btnMeldung.Image"), System.Drawing.Image)
        Me.btnMeldung.Location = New System.Drawing.Point(0, 0)
        Me.btnMeldung.Name = "btnMeldung"
        Me.btnMeldung.Size = New System.Drawing.Size(20, 16)
        Me.btnMeldung.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnMeldung.TabIndex = 3
        Me.btnMeldung.TabStop = False
        '
        'picFehler
        '
        Me.picFehler.Image = CType(resources.GetObject("picFehler.Image"), System.Drawing.Image)
        Me.picFehler.Location = New System.Drawing.Point(0, 0)
        Me.picFehler.Name = "picFehler"
        Me.picFehler.Size = New System.Drawing.Size(20, 16)
        Me.picFehler.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFehler.TabIndex = 2
        Me.picFehler.TabStop = False
        '
        'btnBenutzer
        '
        Me.btnBenutzer.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnBenutzer.Image = CType(resources.GetObject("btnBenutzer.Image"), System.Drawing.Image)
        Me.btnBenutzer.Location = New System.Drawing.Point(40, 0)
        Me.btnBenutzer.Name = "btnBenutzer"
        Me.btnBenutzer.Size = New System.Drawing.Size(24, 16)
        Me.btnBenutzer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnBenutzer.TabIndex = 9
        Me.btnBenutzer.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblUserName.Location = New System.Drawing.Point(94, 1)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(55, 13)
        Me.lblUserName.TabIndex = 22
        Me.lblUserName.Text = "BenutzerID"
        '
        'lblDatumUhrzeit
        '
        Me.lblDatumUhrzeit.AutoSize = True
        Me.lblDatumUhrzeit.BackColor = System.Drawing.Color.Transparent
        Me.lblDatumUhrzeit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatumUhrzeit.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDatumUhrzeit.Location = New System.Drawing.Point(218, 1)
        Me.lblDatumUhrzeit.Name = "lblDatumUhrzeit"
        Me.lblDatumUhrzeit.Size = New System.Drawing.Size(79, 13)
        Me.lblDatumUhrzeit.TabIndex = 21
        Me.lblDatumUhrzeit.Text = "Datum / Uhrzeit"
        '
        'picFehler2
        '
        Me.picFehler2.Image = CType(resources.GetObject("picFehler2.Image"), System.Drawing.Image)
        Me.picFehler2.Location = New System.Drawing.Point(0, 0)
        Me.picFehler2.Name = "picFehler2"
        Me.picFehler2.Size = New System.Drawing.Size(20, 16)
        Me.picFehler2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFehler2.TabIndex = 23
        Me.picFehler2.TabStop = False
        '
        'picInfo
        '
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.Location = New System.Drawing.Point(0, 0)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(20, 16)
        Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picInfo.TabIndex = 24
        Me.picInfo.TabStop = False
        '
        'frmStatusleiste
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 16)
        Me.ControlBox = False
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.picFehler2)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.lblDatumUhrzeit)
        Me.Controls.Add(Me.btnBenutzer)
        Me.Controls.Add(Me.btnMeldung2)
        Me.Controls.Add(Me.btnMeldung)
        Me.Controls.Add(Me.picFehler)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(200, 16)
        Me.Name = "frmStatusleiste"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnMeldung2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnMeldung As System.Windows.Forms.PictureBox
    Friend WithEvents picFehler As System.Windows.Forms.PictureBox
    Friend WithEvents btnBenutzer As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblDatumUhrzeit As System.Windows.Forms.Label
    Friend WithEvents picFehler2 As System.Windows.Forms.PictureBox
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
End Class
