Partial Class frmAlpha
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TextAnzeige = New System.Windows.Forms.TextBox
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer(Me.components)
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 10
        '
        'TextAnzeige
        '
        Me.TextAnzeige.Location = New System.Drawing.Point(24, 24)
        Me.TextAnzeige.Name = "TextAnzeige"
        Me.TextAnzeige.Size = New System.Drawing.Size(100, 20)
        Me.TextAnzeige.TabIndex = 1
        Me.TextAnzeige.Tag = "ZC"
        Me.TextAnzeige.Text = "TextAnzeige"
        Me.TextAnzeige.Visible = False
        '
        'VonAussenSchliessenUeberwachung
        '
        Me.VonAussenSchliessenUeberwachung.Interval = 250
        '
        'frmAlpha
        '
        Me.ClientSize = New System.Drawing.Size(240, 222)
        Me.Controls.Add(Me.TextAnzeige)
        Me.KeyPreview = True
        Me.Name = "frmAlpha"
        Me.Text = "frmAlpha"

    End Sub

	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Private WithEvents TextAnzeige As System.Windows.Forms.TextBox
    Private WithEvents VonAussenSchliessenUeberwachung As System.Windows.Forms.Timer

End Class
