<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMeldungsliste
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lvMeldungen As System.Windows.Forms.ListView
    Friend WithEvents colMeldung As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColInfo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColPictureLink As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer_MousePosition As System.Windows.Forms.Timer
    Private imlMeldungen As System.Windows.Forms.ImageList
    Friend WithEvents colZeit As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvMeldungen = New System.Windows.Forms.ListView()
        Me.colMeldung = New System.Windows.Forms.ColumnHeader()
        Me.colZeit = New System.Windows.Forms.ColumnHeader()
        Me.colIndex = New System.Windows.Forms.ColumnHeader()
        Me.ColInfo = New System.Windows.Forms.ColumnHeader()
        Me.ColPictureLink = New System.Windows.Forms.ColumnHeader()
        Me.Timer_MousePosition = New System.Windows.Forms.Timer()
        Me.imlMeldungen = New System.Windows.Forms.ImageList()
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.Timer2 = New System.Windows.Forms.Timer()
        Me.SuspendLayout()
        '
        'lvMeldungen
        '
        Me.lvMeldungen.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMeldung, Me.colZeit, Me.colIndex})
        Me.lvMeldungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvMeldungen.FullRowSelect = True
        Me.lvMeldungen.Name = "lvMeldungen"
        Me.lvMeldungen.SmallImageList = Me.imlMeldungen
        Me.lvMeldungen.UseCompatibleStateImageBehavior = False
        Me.lvMeldungen.View = System.Windows.Forms.View.Details
        '
        'imlMeldungen
        '
        Me.imlMeldungen.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlMeldungen.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlMeldungen.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmMeldungsliste
        '
        Me.Controls.Add(Me.lvMeldungen)
        Me.KeyPreview = True
        Me.Name = "frmMeldungsliste"
        Me.ResumeLayout(False)

    End Sub
End Class
