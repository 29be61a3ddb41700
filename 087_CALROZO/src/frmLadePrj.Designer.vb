Partial Class frmLadePrj
	Inherits System.Windows.Forms.Form
	Friend WithEvents lvPrj As System.Windows.Forms.ListView
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents btnLaden As System.Windows.Forms.Button
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		MyBase.Dispose(Disposing)
	End Sub

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnLaden = New System.Windows.Forms.Button
        Me.lvPrj = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnLaden
        '
        Me.btnLaden.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnLaden.Location = New System.Drawing.Point(2, 150)
        Me.btnLaden.Name = "btnLaden"
        Me.btnLaden.Size = New System.Drawing.Size(165, 32)
        Me.btnLaden.TabIndex = 1
        Me.btnLaden.Text = "OK"
        '
        'lvPrj
        '
        Me.lvPrj.Columns.Add(Me.ColumnHeader1)
        Me.lvPrj.FullRowSelect = True
        Me.lvPrj.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvPrj.Location = New System.Drawing.Point(1, 1)
        Me.lvPrj.Name = "lvPrj"
        Me.lvPrj.Size = New System.Drawing.Size(312, 143)
        Me.lvPrj.TabIndex = 0
        Me.lvPrj.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "-"
        Me.ColumnHeader1.Width = 270
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button1.Location = New System.Drawing.Point(173, 150)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(138, 32)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "CHANCEL"
        '
        'frmLadePrj
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(314, 185)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lvPrj)
        Me.Controls.Add(Me.btnLaden)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLadePrj"
        Me.Text = "Projekt"
        Me.ResumeLayout(False)

    End Sub
End Class
