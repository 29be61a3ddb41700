Partial Class frmMeldungsliste
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            MyBase.Dispose(disposing)
            ' The timers belong to no container; Timer2 would tick on after the list is closed.
            If disposing Then
                Timer1.Dispose()
                Timer2.Dispose()
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Friend WithEvents lvMeldungen As System.Windows.Forms.ListView
    Friend WithEvents colMeldung As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColInfo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColPictureLink As System.Windows.Forms.ColumnHeader
    Friend WithEvents colZeit As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

    ' NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvMeldungen = New System.Windows.Forms.ListView
        Me.colZeit = New System.Windows.Forms.ColumnHeader
        Me.colIndex = New System.Windows.Forms.ColumnHeader
        Me.colMeldung = New System.Windows.Forms.ColumnHeader
        Me.ColInfo = New System.Windows.Forms.ColumnHeader
        Me.ColPictureLink = New System.Windows.Forms.ColumnHeader
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'lvMeldungen
        '
        Me.lvMeldungen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvMeldungen.Columns.Add(Me.colZeit)
        Me.lvMeldungen.Columns.Add(Me.colIndex)
        Me.lvMeldungen.Columns.Add(Me.colMeldung)
        Me.lvMeldungen.Columns.Add(Me.ColInfo)
        Me.lvMeldungen.Columns.Add(Me.ColPictureLink)
        Me.lvMeldungen.FullRowSelect = True
        Me.lvMeldungen.Location = New System.Drawing.Point(0, 0)
        Me.lvMeldungen.Name = "lvMeldungen"
        Me.lvMeldungen.Size = New System.Drawing.Size(346, 263)
        Me.lvMeldungen.TabIndex = 0
        Me.lvMeldungen.View = System.Windows.Forms.View.Details
        '
        'colZeit
        '
        Me.colZeit.Text = "Zeit"
        Me.colZeit.Width = 80
        '
        'colIndex
        '
        Me.colIndex.Text = "SQ"
        Me.colIndex.Width = 30
        '
        'colMeldung
        '
        Me.colMeldung.Text = "Meldung45"
        Me.colMeldung.Width = 320
        '
        'ColInfo
        '
        Me.ColInfo.Text = "ColInfo"
        Me.ColInfo.Width = 20
        '
        'ColPictureLink
        '
        Me.ColPictureLink.Text = "ColPictureLink"
        Me.ColPictureLink.Width = 15
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 10000
        '
        'frmMeldungsliste
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(346, 263)
        Me.Controls.Add(Me.lvMeldungen)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmMeldungsliste"
        Me.Text = "Meldungsliste"
        If sLocale(33) <> "sLoc(" Then Me.Text = sLocale(33)
        Me.ResumeLayout(False)

    End Sub

End Class
