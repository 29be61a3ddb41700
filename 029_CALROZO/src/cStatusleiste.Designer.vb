<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class cStatusleiste
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.picMeldung = New System.Windows.Forms.PictureBox
        Me.picBenutzer = New System.Windows.Forms.PictureBox
        Me.picVKK = New System.Windows.Forms.PictureBox
        Me.picInfoDialog = New System.Windows.Forms.PictureBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.picHardcopy = New System.Windows.Forms.PictureBox
        Me.lblTime = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'picMeldung
        '
        Me.picMeldung.BackColor = System.Drawing.Color.Transparent
        Me.picMeldung.Location = New System.Drawing.Point(0, 0)
        Me.picMeldung.Name = "picMeldung"
        Me.picMeldung.Size = New System.Drawing.Size(22, 22)
        Me.picMeldung.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picMeldung.TabIndex = 0
        Me.picMeldung.TabStop = False
        '
        'picBenutzer
        '
        Me.picBenutzer.Location = New System.Drawing.Point(312, 0)
        Me.picBenutzer.Name = "picBenutzer"
        Me.picBenutzer.Size = New System.Drawing.Size(22, 22)
        Me.picBenutzer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBenutzer.TabIndex = 1
        Me.picBenutzer.TabStop = False
        '
        'picVKK
        '
        Me.picVKK.Location = New System.Drawing.Point(8, 168)
        Me.picVKK.Name = "picVKK"
        Me.picVKK.Size = New System.Drawing.Size(22, 22)
        Me.picVKK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picVKK.TabIndex = 2
        Me.picVKK.TabStop = False
        '
        'picInfoDialog
        '
        Me.picInfoDialog.Location = New System.Drawing.Point(256, 0)
        Me.picInfoDialog.Name = "picInfoDialog"
        Me.picInfoDialog.Size = New System.Drawing.Size(22, 22)
        Me.picInfoDialog.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picInfoDialog.TabIndex = 3
        Me.picInfoDialog.TabStop = False
        '
        'lblUserName
        '
        Me.lblUserName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserName.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblUserName.Location = New System.Drawing.Point(346, 4)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(81, 14)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'picHardcopy
        '
        Me.picHardcopy.Location = New System.Drawing.Point(296, 144)
        Me.picHardcopy.Name = "picHardcopy"
        Me.picHardcopy.Size = New System.Drawing.Size(22, 22)
        Me.picHardcopy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picHardcopy.TabIndex = 4
        Me.picHardcopy.TabStop = False
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.Transparent
        Me.lblTime.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblTime.Location = New System.Drawing.Point(344, 24)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(88, 14)
        Me.lblTime.TabIndex = 0
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.Color.Transparent
        Me.lblDate.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblDate.Location = New System.Drawing.Point(289, 41)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(143, 14)
        Me.lblDate.TabIndex = 0
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cStatusleiste
        '
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.picHardcopy)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.picInfoDialog)
        Me.Controls.Add(Me.picVKK)
        Me.Controls.Add(Me.picBenutzer)
        Me.Controls.Add(Me.picMeldung)
        Me.Name = "cStatusleiste"
        Me.Size = New System.Drawing.Size(436, 61)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picMeldung As System.Windows.Forms.PictureBox
    Friend WithEvents picBenutzer As System.Windows.Forms.PictureBox
    Friend WithEvents picVKK As System.Windows.Forms.PictureBox
    Friend WithEvents picInfoDialog As System.Windows.Forms.PictureBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents picHardcopy As System.Windows.Forms.PictureBox
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label

End Class
