Partial Public Class frmColorPicker
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		MyBase.Dispose(Disposing)
	End Sub
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents Panel5 As System.Windows.Forms.Panel
	Friend WithEvents Panel6 As System.Windows.Forms.Panel
	Friend WithEvents Panel7 As System.Windows.Forms.Panel
	Friend WithEvents Panel8 As System.Windows.Forms.Panel
	Friend WithEvents Panel9 As System.Windows.Forms.Panel
	Friend WithEvents Panel10 As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel11 As System.Windows.Forms.Panel
	Friend WithEvents Panel12 As System.Windows.Forms.Panel
	Friend WithEvents Panel13 As System.Windows.Forms.Panel
	Friend WithEvents Panel14 As System.Windows.Forms.Panel
	Friend WithEvents Panel15 As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.Panel4 = New System.Windows.Forms.Panel
		Me.Panel5 = New System.Windows.Forms.Panel
		Me.Panel6 = New System.Windows.Forms.Panel
		Me.Panel7 = New System.Windows.Forms.Panel
		Me.Panel8 = New System.Windows.Forms.Panel
		Me.Panel9 = New System.Windows.Forms.Panel
		Me.Panel10 = New System.Windows.Forms.Panel
		Me.Panel11 = New System.Windows.Forms.Panel
		Me.Panel12 = New System.Windows.Forms.Panel
		Me.Panel13 = New System.Windows.Forms.Panel
		Me.Panel14 = New System.Windows.Forms.Panel
		Me.Panel15 = New System.Windows.Forms.Panel
		Me.Panel1.BackColor = System.Drawing.Color.Firebrick
		Me.Panel1.Location = New System.Drawing.Point(5, 5)
		Me.Panel1.Size = New System.Drawing.Size(40, 40)
		Me.Panel2.BackColor = System.Drawing.Color.Firebrick
		Me.Panel2.Location = New System.Drawing.Point(50, 5)
		Me.Panel2.Size = New System.Drawing.Size(40, 40)
		Me.Panel3.BackColor = System.Drawing.Color.Firebrick
		Me.Panel3.Location = New System.Drawing.Point(95, 5)
		Me.Panel3.Size = New System.Drawing.Size(40, 40)
		Me.Panel4.BackColor = System.Drawing.Color.Firebrick
		Me.Panel4.Location = New System.Drawing.Point(140, 5)
		Me.Panel4.Size = New System.Drawing.Size(40, 40)
		Me.Panel5.BackColor = System.Drawing.Color.Firebrick
		Me.Panel5.Location = New System.Drawing.Point(185, 5)
		Me.Panel5.Size = New System.Drawing.Size(40, 40)
		Me.Panel6.BackColor = System.Drawing.Color.Firebrick
		Me.Panel6.Location = New System.Drawing.Point(5, 50)
		Me.Panel6.Size = New System.Drawing.Size(40, 40)
		Me.Panel7.BackColor = System.Drawing.Color.Firebrick
		Me.Panel7.Location = New System.Drawing.Point(50, 50)
		Me.Panel7.Size = New System.Drawing.Size(40, 40)
		Me.Panel8.BackColor = System.Drawing.Color.Firebrick
		Me.Panel8.Location = New System.Drawing.Point(95, 50)
		Me.Panel8.Size = New System.Drawing.Size(40, 40)
		Me.Panel9.BackColor = System.Drawing.Color.Firebrick
		Me.Panel9.Location = New System.Drawing.Point(140, 50)
		Me.Panel9.Size = New System.Drawing.Size(40, 40)
		Me.Panel10.BackColor = System.Drawing.Color.Firebrick
		Me.Panel10.Location = New System.Drawing.Point(185, 50)
		Me.Panel10.Size = New System.Drawing.Size(40, 40)
		Me.Panel11.BackColor = System.Drawing.Color.Firebrick
		Me.Panel11.Location = New System.Drawing.Point(5, 95)
		Me.Panel11.Size = New System.Drawing.Size(40, 40)
		Me.Panel12.BackColor = System.Drawing.Color.Firebrick
		Me.Panel12.Location = New System.Drawing.Point(50, 95)
		Me.Panel12.Size = New System.Drawing.Size(40, 40)
		Me.Panel13.BackColor = System.Drawing.Color.Firebrick
		Me.Panel13.Location = New System.Drawing.Point(95, 95)
		Me.Panel13.Size = New System.Drawing.Size(40, 40)
		Me.Panel14.BackColor = System.Drawing.Color.Firebrick
		Me.Panel14.Location = New System.Drawing.Point(140, 95)
		Me.Panel14.Size = New System.Drawing.Size(40, 40)
		Me.Panel15.BackColor = System.Drawing.Color.Firebrick
		Me.Panel15.Location = New System.Drawing.Point(185, 95)
		Me.Panel15.Size = New System.Drawing.Size(40, 40)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(229, 140)
		Me.Controls.Add(Panel15)
		Me.Controls.Add(Panel14)
		Me.Controls.Add(Panel13)
		Me.Controls.Add(Panel12)
		Me.Controls.Add(Panel11)
		Me.Controls.Add(Panel10)
		Me.Controls.Add(Panel9)
		Me.Controls.Add(Panel8)
		Me.Controls.Add(Panel7)
		Me.Controls.Add(Panel6)
		Me.Controls.Add(Panel5)
		Me.Controls.Add(Panel4)
		Me.Controls.Add(Panel3)
		Me.Controls.Add(Panel2)
		Me.Controls.Add(Panel1)
		Me.Text = "Farbauswahlfenster"
	End Sub
#End Region
End Class
