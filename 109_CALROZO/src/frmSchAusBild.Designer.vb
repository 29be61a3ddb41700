Partial Public Class frmSchAusBild
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form-Designer verwendet die folgende Prozedur
    'Sie kann mit dem Windows Form-Designer modifiziert werden.
    'Die Verwendung des Code-Editors kann dabei zu Fehlern führen.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer

        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(216, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 64)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(96, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 24)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(96, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 48)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(240, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 48)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 64)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(144, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 48)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 32)
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(320, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(168, 32)
        '
        'VonAussenSchliessenUeberwachung
        '
        Me.VonAussenSchliessenUeberwachung.Enabled = True
        Me.VonAussenSchliessenUeberwachung.Interval = 15000
    End Sub

End Class
