<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaxÄnd
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnESC = New System.Windows.Forms.Button
        Me.lblWert = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Red
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.btnESC)
        Me.Panel1.Controls.Add(Me.lblWert)
        Me.Panel1.Location = New System.Drawing.Point(29, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(519, 219)
        Me.Panel1.TabIndex = 62
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.Red
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.Location = New System.Drawing.Point(9, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(204, 66)
        Me.btnOK.TabIndex = 65
        Me.btnOK.Text = "&Ok"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnESC
        '
        Me.btnESC.BackColor = System.Drawing.Color.Red
        Me.btnESC.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnESC.ForeColor = System.Drawing.Color.White
        Me.btnESC.Location = New System.Drawing.Point(222, 144)
        Me.btnESC.Name = "btnESC"
        Me.btnESC.Size = New System.Drawing.Size(288, 66)
        Me.btnESC.TabIndex = 64
        Me.btnESC.Text = "E&sc"
        Me.btnESC.UseVisualStyleBackColor = False
        '
        'lblWert
        '
        Me.lblWert.BackColor = System.Drawing.Color.Red
        Me.lblWert.Font = New System.Drawing.Font("Microsoft Sans Serif", 45.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWert.ForeColor = System.Drawing.Color.White
        Me.lblWert.Location = New System.Drawing.Point(-4, 21)
        Me.lblWert.Name = "lblWert"
        Me.lblWert.Size = New System.Drawing.Size(514, 100)
        Me.lblWert.TabIndex = 63
        Me.lblWert.Text = "Label1"
        Me.lblWert.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmMaxÄnd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(584, 221)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmMaxÄnd"
        Me.Text = "Form1"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnESC As System.Windows.Forms.Button
    Friend WithEvents lblWert As System.Windows.Forms.Label
End Class
