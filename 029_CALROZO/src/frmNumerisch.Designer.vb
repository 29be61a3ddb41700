<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNumerisch
    Inherits System.Windows.Forms.Form

    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        'MyBase.Dispose() nicht ausführen, da bei der Erstellung des Bildschirms
        ' es zu einem Fehler kommt. Wird verursacht durch die Verlagerung des
        ' Mainthreads aud die ConfigToolGui entsprechend: MyBase.Dispose wäre
        ' aufgrund des Threadings nicht korekt.
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1UnVisible As System.Windows.Forms.Button
    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNumerisch))
        Me.Button1UnVisible = New System.Windows.Forms.Button
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Button1UnVisible
        '
        Me.Button1UnVisible.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.Button1UnVisible.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1UnVisible.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Button1UnVisible.Location = New System.Drawing.Point(232, 298)
        Me.Button1UnVisible.Name = "Button1UnVisible"
        Me.Button1UnVisible.Size = New System.Drawing.Size(50, 50)
        Me.Button1UnVisible.TabIndex = 17
        Me.Button1UnVisible.Visible = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(1136, 46)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(15, 300)
        Me.VScrollBar1.TabIndex = 38
        '
        'Timer1
        '
        '
        'VonAussenSchliessenUeberwachung
        '
        Me.VonAussenSchliessenUeberwachung.Enabled = True
        Me.VonAussenSchliessenUeberwachung.Interval = 2000
        '
        'frmNumerisch
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(370, 677)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1UnVisible)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmNumerisch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form3"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
