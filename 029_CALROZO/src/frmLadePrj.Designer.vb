<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLadePrj
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lvPrj As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnLaden As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvPrj = New System.Windows.Forms.ListView
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnLaden = New System.Windows.Forms.Button
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvPrj
        '
        Me.lvPrj.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvPrj.Location = New System.Drawing.Point(8, 8)
        Me.lvPrj.Name = "lvPrj"
        Me.lvPrj.Size = New System.Drawing.Size(440, 96)
        Me.lvPrj.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(360, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Abbruch"
        '
        'btnLaden
        '
        Me.btnLaden.Location = New System.Drawing.Point(280, 112)
        Me.btnLaden.Name = "btnLaden"
        Me.btnLaden.TabIndex = 2
        Me.btnLaden.Text = "Laden"
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 420
        '
        'frmLadePrj
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 142)
        Me.Controls.Add(Me.btnLaden)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lvPrj)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLadePrj"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Projekt laden"
        Me.ResumeLayout(False)

    End Sub

End Class
