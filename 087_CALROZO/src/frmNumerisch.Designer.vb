Partial Class frmNumerisch
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If _bmpKeyboard IsNot Nothing Then
                _bmpKeyboard.Dispose()
                _bmpKeyboard = Nothing
            End If
        Catch e As Exception
        End Try
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1UnVisible As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.Button1UnVisible = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.SuspendLayout()
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(224, 32)
        Me.VScrollBar1.Maximum = 32767
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(32, 232)
        Me.VScrollBar1.TabIndex = 3
        Me.VScrollBar1.Visible = False
        '
        'Button1UnVisible
        '
        Me.Button1UnVisible.Location = New System.Drawing.Point(48, 136)
        Me.Button1UnVisible.Name = "Button1UnVisible"
        Me.Button1UnVisible.Size = New System.Drawing.Size(16, 16)
        Me.Button1UnVisible.TabIndex = 0
        Me.Button1UnVisible.Text = "Button1UnVisible"
        Me.Button1UnVisible.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'frmNumerisch
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(195, 173)
        Me.Controls.Add(Me.Button1UnVisible)
        Me.Controls.Add(Me.VScrollBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumerisch"
        Me.ResumeLayout(False)

    End Sub

End Class
