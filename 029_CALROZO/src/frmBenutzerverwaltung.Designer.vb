<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBenutzerverwaltung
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBenutzerverwaltung))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeactivateAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetAllUserPasswordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetAllUserNamesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeView1.LabelEdit = True
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(482, 493)
        Me.TreeView1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeactivateAllToolStripMenuItem, Me.ResetAllUserPasswordsToolStripMenuItem, Me.ResetAllUserNamesToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(196, 92)
        '
        'DeactivateAllToolStripMenuItem
        '
        Me.DeactivateAllToolStripMenuItem.Name = "DeactivateAllToolStripMenuItem"
        Me.DeactivateAllToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.DeactivateAllToolStripMenuItem.Text = "Deactivate all Users"
        '
        'ResetAllUserPasswordsToolStripMenuItem
        '
        Me.ResetAllUserPasswordsToolStripMenuItem.Name = "ResetAllUserPasswordsToolStripMenuItem"
        Me.ResetAllUserPasswordsToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.ResetAllUserPasswordsToolStripMenuItem.Text = "Reset all User Passwords"
        '
        'ResetAllUserNamesToolStripMenuItem
        '
        Me.ResetAllUserNamesToolStripMenuItem.Name = "ResetAllUserNamesToolStripMenuItem"
        Me.ResetAllUserNamesToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.ResetAllUserNamesToolStripMenuItem.Text = "Reset all User Names"
        '
        'frmBenutzerverwaltung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(482, 493)
        Me.Controls.Add(Me.TreeView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmBenutzerverwaltung"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeactivateAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetAllUserPasswordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetAllUserNamesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
