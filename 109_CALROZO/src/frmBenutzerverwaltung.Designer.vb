<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBenutzerverwaltung
    Inherits System.Windows.Forms.Form

    ' Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows-Formular-Designer wird benötigt.
    Private components As System.ComponentModel.IContainer

    ' Kann mit dem Windows-Formular-Designer geändert werden.  
    ' Das Bearbeiten mit dem Code-Editor ist nicht möglich.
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
        resources.ApplyResources(Me.TreeView1, "TreeView1")
        Me.TreeView1.Name = "TreeView1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeactivateAllToolStripMenuItem, Me.ResetAllUserPasswordsToolStripMenuItem, Me.ResetAllUserNamesToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'DeactivateAllToolStripMenuItem
        '
        Me.DeactivateAllToolStripMenuItem.Name = "DeactivateAllToolStripMenuItem"
        resources.ApplyResources(Me.DeactivateAllToolStripMenuItem, "DeactivateAllToolStripMenuItem")
        '
        'ResetAllUserPasswordsToolStripMenuItem
        '
        Me.ResetAllUserPasswordsToolStripMenuItem.Name = "ResetAllUserPasswordsToolStripMenuItem"
        resources.ApplyResources(Me.ResetAllUserPasswordsToolStripMenuItem, "ResetAllUserPasswordsToolStripMenuItem")
        '
        'ResetAllUserNamesToolStripMenuItem
        '
        Me.ResetAllUserNamesToolStripMenuItem.Name = "ResetAllUserNamesToolStripMenuItem"
        resources.ApplyResources(Me.ResetAllUserNamesToolStripMenuItem, "ResetAllUserNamesToolStripMenuItem")
        '
        'frmBenutzerverwaltung
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TreeView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmBenutzerverwaltung"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeactivateAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetAllUserPasswordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetAllUserNamesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tmr As System.Windows.Forms.Timer
End Class
