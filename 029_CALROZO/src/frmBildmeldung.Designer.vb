Partial Class frmBildmeldung
    Inherits System.Windows.Forms.Form

    Friend WithEvents pbBildmeldung As PictureBox
    Private WithEvents VonAussenSchliessenUeberwachung As Timer

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'wird vom Windows Form-Designer benötigt
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBildmeldung))
        Me.pbBildmeldung = New System.Windows.Forms.PictureBox()
        Me.VonAussenSchliessenUeberwachung = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pbBildmeldung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbBildmeldung
        '
        Me.pbBildmeldung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBildmeldung.Image = CType(resources.GetObject("pbBildmeldung.Image"), System.Drawing.Image)
        Me.pbBildmeldung.Location = New System.Drawing.Point(0, 0)
        Me.pbBildmeldung.Name = "pbBildmeldung"
        Me.pbBildmeldung.Size = New System.Drawing.Size(516, 314)
        Me.pbBildmeldung.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbBildmeldung.TabIndex = 0
        Me.pbBildmeldung.TabStop = False
        '
        'VonAussenSchliessenUeberwachung
        '
        '
        'frmBildmeldung
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
        Me.ClientSize = New System.Drawing.Size(516, 314)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbBildmeldung)
        Me.MinimumSize = New System.Drawing.Size(516, 314)
        Me.Name = "frmBildmeldung"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bildmeldung"
        CType(Me.pbBildmeldung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
