Partial Class frmDateiAuswahl
    Inherits System.Windows.Forms.Form

    'Treten ‹berlagerungen in der untenstehenden Prozedur “Dispose” auf, kann dies von einem Komponentenprojekt herr¸hren. Ihr Projekt muss die neue Version von Komponenten ¸bernehmen. Klicken Sie dazu im Fenster “Projektmappen-Explorer” auf “Kontext”, dann klicken Sie auf “‹berlagerte Komponenten verarbeiten”.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnESC As System.Windows.Forms.Button
    Friend WithEvents lbDateien As System.Windows.Forms.ListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbDateien = New System.Windows.Forms.ListBox
        Me.btnESC = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbDateien
        '
        Me.lbDateien.Location = New System.Drawing.Point(0, 0)
        Me.lbDateien.Name = "lbDateien"
        Me.lbDateien.Size = New System.Drawing.Size(320, 162)
        Me.lbDateien.TabIndex = 1
        '
        'btnESC
        '
        Me.btnESC.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular)
        Me.btnESC.Location = New System.Drawing.Point(1, 170)
        Me.btnESC.Name = "btnESC"
        Me.btnESC.Size = New System.Drawing.Size(150, 36)
        Me.btnESC.TabIndex = 0
        Me.btnESC.Text = "ESC"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular)
        Me.btnOK.Location = New System.Drawing.Point(161, 170)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(150, 36)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'frmDateiAuswahl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(314, 207)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnESC)
        Me.Controls.Add(Me.lbDateien)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDateiAuswahl"
        Me.Text = "File"
        Me.ResumeLayout(False)

    End Sub
End Class
