<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_ScriptDebug
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.lBoxMeldungen = New System.Windows.Forms.ListBox
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Pause"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'lBoxMeldungen
        '
        Me.lBoxMeldungen.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lBoxMeldungen.Location = New System.Drawing.Point(8, 32)
        Me.lBoxMeldungen.Name = "lBoxMeldungen"
        Me.lBoxMeldungen.Size = New System.Drawing.Size(310, 210)
        Me.lBoxMeldungen.TabIndex = 0
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 3000
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(70, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(25, 22)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "::"
        '
        'frm_ScriptDebug
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 255)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lBoxMeldungen)
        Me.Controls.Add(Me.Button1)
        Me.Name = "frm_ScriptDebug"
        Me.Text = "frm_ScriptDebug"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lBoxMeldungen As System.Windows.Forms.ListBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
