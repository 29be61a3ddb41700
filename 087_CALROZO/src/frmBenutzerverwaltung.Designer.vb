Partial Class frmBenutzerverwaltung
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form-Designer generierter Code "

    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        scriptDebugNode = Nothing
        dranetraDebugNode = Nothing
        DDDebugNode = Nothing

        If Not tmr Is Nothing Then
            tmr.Dispose()
            tmr = Nothing
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist nur mit dem Windows Form-Designer möglich.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(308, 208)
        Me.TreeView1.TabIndex = 0
        '
        'frmBenutzerverwaltung
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(309, 208)
        Me.Controls.Add(Me.TreeView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MinimizeBox = False
        Me.Name = "frmBenutzerverwaltung"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
