Partial Class DBReportProMenu
    Inherits Form

    Friend WithEvents btnTable As PictureBox
    Friend WithEvents btnScrollForward As PictureBox
    Friend WithEvents btnScrollBack As PictureBox
    Friend WithEvents btnAutoRefresh As PictureBox
    Friend WithEvents btnFiles As PictureBox
    Friend WithEvents btnZoom As PictureBox
    Friend WithEvents btnGrid As PictureBox
    Friend WithEvents btnCrossHair As PictureBox
    Friend WithEvents btnPrint As PictureBox
    Friend WithEvents btnFilter As PictureBox
    Friend WithEvents btnSettings As PictureBox

    ' Dispose on Close
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnTable = New System.Windows.Forms.PictureBox()
        Me.btnScrollForward = New System.Windows.Forms.PictureBox()
        Me.btnScrollBack = New System.Windows.Forms.PictureBox()
        Me.btnAutoRefresh = New System.Windows.Forms.PictureBox()
        Me.btnFiles = New System.Windows.Forms.PictureBox()
        Me.btnZoom = New System.Windows.Forms.PictureBox()
        Me.btnGrid = New System.Windows.Forms.PictureBox()
        Me.btnCrossHair = New System.Windows.Forms.PictureBox()
        Me.btnPrint = New System.Windows.Forms.PictureBox()
        Me.btnFilter = New System.Windows.Forms.PictureBox()
        Me.btnSettings = New System.Windows.Forms.PictureBox()
        CType(Me.btnTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnScrollForward, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnScrollBack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAutoRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCrossHair, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnTable
        '
        Me.btnTable.Location = New System.Drawing.Point(1, 1)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.Size = New System.Drawing.Size(24, 24)
        Me.btnTable.TabIndex = 0
        Me.btnTable.TabStop = False
        '
        'btnScrollForward
        '
        Me.btnScrollForward.Location = New System.Drawing.Point(49, 49)
        Me.btnScrollForward.Name = "btnScrollForward"
        Me.btnScrollForward.Size = New System.Drawing.Size(24, 24)
        Me.btnScrollForward.TabIndex = 1
        Me.btnScrollForward.TabStop = False
        '
        'btnScrollBack
        '
        Me.btnScrollBack.Location = New System.Drawing.Point(25, 49)
        Me.btnScrollBack.Name = "btnScrollBack"
        Me.btnScrollBack.Size = New System.Drawing.Size(24, 24)
        Me.btnScrollBack.TabIndex = 2
        Me.btnScrollBack.TabStop = False
        '
        'btnAutoRefresh
        '
        Me.btnAutoRefresh.Location = New System.Drawing.Point(218, 1)
        Me.btnAutoRefresh.Name = "btnAutoRefresh"
        Me.btnAutoRefresh.Size = New System.Drawing.Size(24, 24)
        Me.btnAutoRefresh.TabIndex = 3
        Me.btnAutoRefresh.TabStop = False
        '
        'btnFiles
        '
        Me.btnFiles.Location = New System.Drawing.Point(194, 1)
        Me.btnFiles.Name = "btnFiles"
        Me.btnFiles.Size = New System.Drawing.Size(24, 24)
        Me.btnFiles.TabIndex = 4
        Me.btnFiles.TabStop = False
        '
        'btnZoom
        '
        Me.btnZoom.Location = New System.Drawing.Point(218, 25)
        Me.btnZoom.Name = "btnZoom"
        Me.btnZoom.Size = New System.Drawing.Size(24, 24)
        Me.btnZoom.TabIndex = 5
        Me.btnZoom.TabStop = False
        '
        'btnGrid
        '
        Me.btnGrid.Location = New System.Drawing.Point(218, 49)
        Me.btnGrid.Name = "btnGrid"
        Me.btnGrid.Size = New System.Drawing.Size(24, 24)
        Me.btnGrid.TabIndex = 6
        Me.btnGrid.TabStop = False
        '
        'btnCrossHair
        '
        Me.btnCrossHair.Location = New System.Drawing.Point(194, 49)
        Me.btnCrossHair.Name = "btnCrossHair"
        Me.btnCrossHair.Size = New System.Drawing.Size(24, 24)
        Me.btnCrossHair.TabIndex = 7
        Me.btnCrossHair.TabStop = False
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(194, 25)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(24, 24)
        Me.btnPrint.TabIndex = 8
        Me.btnPrint.TabStop = False
        '
        'btnFilter
        '
        Me.btnFilter.Location = New System.Drawing.Point(1, 25)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(24, 24)
        Me.btnFilter.TabIndex = 9
        Me.btnFilter.TabStop = False
        '
        'btnSettings
        '
        Me.btnSettings.Location = New System.Drawing.Point(26, 25)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(24, 24)
        Me.btnSettings.TabIndex = 10
        Me.btnSettings.TabStop = False
        '
        'DBReportProMenu
        '
        Me.ClientSize = New System.Drawing.Size(243, 96)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnFilter)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnCrossHair)
        Me.Controls.Add(Me.btnGrid)
        Me.Controls.Add(Me.btnZoom)
        Me.Controls.Add(Me.btnFiles)
        Me.Controls.Add(Me.btnAutoRefresh)
        Me.Controls.Add(Me.btnScrollBack)
        Me.Controls.Add(Me.btnScrollForward)
        Me.Controls.Add(Me.btnTable)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "DBReportProMenu"
        Me.ShowInTaskbar = False
        CType(Me.btnTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnScrollForward, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnScrollBack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAutoRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCrossHair, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
