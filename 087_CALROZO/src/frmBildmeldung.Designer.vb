Partial Class frmBildmeldung
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents pbBildmeldung As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pbBildmeldung = New System.Windows.Forms.PictureBox
        '
        'pbBildmeldung
        '
        Me.pbBildmeldung.Size = New System.Drawing.Size(320, 240)
        '
        'frmBildmeldung
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ClientSize = New System.Drawing.Size(314, 208)
        Me.Controls.Add(Me.pbBildmeldung)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "Bildmeldung"

    End Sub

End Class
