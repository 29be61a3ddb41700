Partial Class frmOnlineStatus
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lBoxMeldungen As System.Windows.Forms.ListBox
    Friend WithEvents lboxStatus As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.lBoxMeldungen = New System.Windows.Forms.ListBox
        Me.lboxStatus = New System.Windows.Forms.ListBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'lBoxMeldungen
        '
        Me.lBoxMeldungen.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lBoxMeldungen.Location = New System.Drawing.Point(0, 96)
        Me.lBoxMeldungen.Name = "lBoxMeldungen"
        Me.lBoxMeldungen.Size = New System.Drawing.Size(310, 106)
        Me.lBoxMeldungen.TabIndex = 3
        '
        'lboxStatus
        '
        Me.lboxStatus.Location = New System.Drawing.Point(0, 0)
        Me.lboxStatus.Name = "lboxStatus"
        Me.lboxStatus.Size = New System.Drawing.Size(310, 82)
        Me.lboxStatus.TabIndex = 2
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(248, 0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(64, 16)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Debug"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(256, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 20)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Script"
        '
        'frmOnlineStatus
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(312, 213)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.lboxStatus)
        Me.Controls.Add(Me.lBoxMeldungen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MinimizeBox = False
        Me.Name = "frmOnlineStatus"
        Me.Text = "VKK-Info"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
