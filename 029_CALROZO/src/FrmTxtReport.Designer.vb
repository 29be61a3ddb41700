<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTxtReport
#Region "Vom Windows Form-Designer generierter Code"
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Linie1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ButtonVor = New System.Windows.Forms.Button
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.ButtonZuRueck = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ListBox1 = New System.Windows.Forms.ListView
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(8, 0)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(176, 16)
        Me.TextBox2.TabIndex = 18
        Me.TextBox2.Visible = False
        '
        'Linie1
        '
        Me.Linie1.BackColor = System.Drawing.SystemColors.ControlDark
        '
        '
        '
        Me.Linie1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Linie1.Location = New System.Drawing.Point(8, 128)
        Me.Linie1.Name = "Linie1"
        Me.Linie1.Size = New System.Drawing.Size(264, 4)
        Me.Linie1.TabIndex = 12
        Me.Linie1.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(8, 0)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(176, 16)
        Me.TextBox1.TabIndex = 11
        '
        'ButtonVor
        '
        Me.ButtonVor.BackColor = System.Drawing.Color.White
        Me.ButtonVor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonVor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonVor.ForeColor = System.Drawing.Color.Black
        Me.ButtonVor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonVor.Location = New System.Drawing.Point(179, 136)
        Me.ButtonVor.Name = "ButtonVor"
        Me.ButtonVor.Size = New System.Drawing.Size(96, 32)
        Me.ButtonVor.TabIndex = 10
        Me.ButtonVor.Text = "Vor >>"
        Me.ButtonVor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonExit
        '
        Me.ButtonExit.BackColor = System.Drawing.Color.White
        Me.ButtonExit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonExit.ForeColor = System.Drawing.Color.Black
        Me.ButtonExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonExit.Location = New System.Drawing.Point(72, 136)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(96, 32)
        Me.ButtonExit.TabIndex = 9
        Me.ButtonExit.Text = "Ende"
        Me.ButtonExit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonZuRueck
        '
        Me.ButtonZuRueck.BackColor = System.Drawing.Color.White
        Me.ButtonZuRueck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZuRueck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonZuRueck.ForeColor = System.Drawing.Color.Black
        Me.ButtonZuRueck.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonZuRueck.Location = New System.Drawing.Point(-40, 136)
        Me.ButtonZuRueck.Name = "ButtonZuRueck"
        Me.ButtonZuRueck.Size = New System.Drawing.Size(96, 32)
        Me.ButtonZuRueck.TabIndex = 8
        Me.ButtonZuRueck.Text = "<< Zurück"
        Me.ButtonZuRueck.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.InitialDirectory = "c:\"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(8, 16)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(256, 96)
        Me.ListBox1.TabIndex = 19
        Me.ListBox1.View = System.Windows.Forms.View.List
        '
        'Timer1
        '
        '
        'FrmTxtReport
        '
        Me.ClientSize = New System.Drawing.Size(272, 173)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Linie1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ButtonVor)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonZuRueck)
        Me.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(1, 3)
        Me.Name = "FrmTxtReport"
        Me.Text = "Textbericht"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Linie1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonVor As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents ButtonZuRueck As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ListBox1 As System.Windows.Forms.ListView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
#End Region

End Class
