<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBoxLZ = New System.Windows.Forms.TextBox()
        Me.TextBoxKanalNR = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'TextBoxLZ
        '
        Me.TextBoxLZ.Location = New System.Drawing.Point(313, 49)
        Me.TextBoxLZ.Name = "TextBoxLZ"
        Me.TextBoxLZ.Size = New System.Drawing.Size(113, 20)
        Me.TextBoxLZ.TabIndex = 14
        Me.TextBoxLZ.Text = "3"
        '
        'TextBoxKanalNR
        '
        Me.TextBoxKanalNR.Location = New System.Drawing.Point(313, 23)
        Me.TextBoxKanalNR.Name = "TextBoxKanalNR"
        Me.TextBoxKanalNR.Size = New System.Drawing.Size(113, 20)
        Me.TextBoxKanalNR.TabIndex = 15
        Me.TextBoxKanalNR.Text = "-1"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(34, 75)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(392, 20)
        Me.TextBox1.TabIndex = 17
        Me.TextBox1.Text = "3"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(842, 7)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(86, 43)
        Me.Button10.TabIndex = 19
        Me.Button10.Text = "CB löschen"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(934, 7)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(86, 43)
        Me.Button11.TabIndex = 20
        Me.Button11.Text = "CB lesen"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(34, 128)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(392, 216)
        Me.TextBox2.TabIndex = 21
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(460, 12)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(151, 32)
        Me.Button12.TabIndex = 22
        Me.Button12.Text = "AddDebugmeldung"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(461, 56)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Size = New System.Drawing.Size(558, 287)
        Me.TextBox3.TabIndex = 23
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1197, 393)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBoxKanalNR)
        Me.Controls.Add(Me.TextBoxLZ)
        Me.MinimumSize = New System.Drawing.Size(729, 429)
        Me.Name = "Form1"
        Me.Text = "frm DRANETRA_EXE 93 SOLDERA CALVATIX REST"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Timer1 As Timer
    Friend WithEvents TextBoxLZ As TextBox
    Friend WithEvents TextBoxKanalNR As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Button12 As Button
    Friend WithEvents TextBox3 As TextBox
End Class
