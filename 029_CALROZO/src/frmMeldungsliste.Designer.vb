<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMeldungsliste
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvMeldungen As System.Windows.Forms.ListView
    Friend WithEvents colMeldung As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColInfo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColPictureLink As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer_MousePosition As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents colZeit As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMeldungsliste))
        Me.colMeldung = New System.Windows.Forms.ColumnHeader
        Me.ColInfo = New System.Windows.Forms.ColumnHeader
        Me.ColPictureLink = New System.Windows.Forms.ColumnHeader
        Me.lvMeldungen = New System.Windows.Forms.ListView
        Me.colZeit = New System.Windows.Forms.ColumnHeader
        Me.colIndex = New System.Windows.Forms.ColumnHeader
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_MousePosition = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'colMeldung
        '
        resources.ApplyResources(Me.colMeldung, "colMeldung")
        '
        'ColInfo
        '
        resources.ApplyResources(Me.ColInfo, "ColInfo")
        '
        'ColPictureLink
        '
        resources.ApplyResources(Me.ColPictureLink, "ColPictureLink")
        '
        'lvMeldungen
        '
        Me.lvMeldungen.BackColor = System.Drawing.Color.SteelBlue
        Me.lvMeldungen.BackgroundImageTiled = True
        Me.lvMeldungen.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colZeit, Me.colIndex, Me.colMeldung, Me.ColInfo, Me.ColPictureLink})
        resources.ApplyResources(Me.lvMeldungen, "lvMeldungen")
        Me.lvMeldungen.ForeColor = System.Drawing.Color.White
        Me.lvMeldungen.FullRowSelect = True
        Me.lvMeldungen.MultiSelect = False
        Me.lvMeldungen.Name = "lvMeldungen"
        Me.lvMeldungen.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lvMeldungen.View = System.Windows.Forms.View.Details
        '
        'colZeit
        '
        resources.ApplyResources(Me.colZeit, "colZeit")
        '
        'colIndex
        '
        resources.ApplyResources(Me.colIndex, "colIndex")
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer_MousePosition
        '
        Me.Timer_MousePosition.Interval = 300
        '
        'frmMeldungsliste
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Controls.Add(Me.lvMeldungen)
        Me.KeyPreview = True
        Me.Name = "frmMeldungsliste"
        Me.ResumeLayout(False)

    End Sub

End Class
