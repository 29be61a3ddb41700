Partial Class frmAlphaCode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private TextAnzeige As System.Windows.Forms.TextBox
    Private cmbUsername As System.Windows.Forms.ComboBox

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextAnzeige = New System.Windows.Forms.TextBox()
        Me.cmbUsername = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'TextAnzeige
        '
        Me.TextAnzeige.Name = "TextAnzeige"
        '
        'cmbUsername
        '
        Me.cmbUsername.Name = "cmbUsername"
        '
        'frmAlpha
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(236, 162)
        Me.Controls.Add(Me.cmbUsername)
        Me.Controls.Add(Me.TextAnzeige)
        Me.Name = "frmAlpha"
        Me.Text = "Tastatur"
        Me.TransparencyKey = System.Drawing.Color.Empty
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
