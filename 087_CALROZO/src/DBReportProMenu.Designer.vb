Partial Class DBReportProMenu
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnTable As System.Windows.Forms.PictureBox
    Friend WithEvents btnScrollForward As System.Windows.Forms.PictureBox
    Friend WithEvents btnScrollBack As System.Windows.Forms.PictureBox
    Friend WithEvents btnAutoRefresh As System.Windows.Forms.PictureBox
    Friend WithEvents btnFiles As System.Windows.Forms.PictureBox
    Friend WithEvents btnZoom As System.Windows.Forms.PictureBox
    Friend WithEvents btnGrid As System.Windows.Forms.PictureBox
    Friend WithEvents btnFilter As System.Windows.Forms.PictureBox
    Friend WithEvents btnSettings As System.Windows.Forms.PictureBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try

            _dbReport = Nothing
            For Each p As Control In Me.Controls
                If TypeOf (p) Is PictureBox Then
                    RemoveHandler p.Click, AddressOf btnClicked
                End If
            Next

            RemoveHandler Me.MouseDown, AddressOf DBReportProMenu_MouseDown
            RemoveHandler Me.MouseMove, AddressOf DBReportProMenu_MouseMove
            RemoveHandler Me.MouseUp, AddressOf DBReportProMenu_MouseUp
            RemoveHandler Me.Paint, AddressOf DBReportProMenu_Paint

        Catch

        End Try

        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAutoRefresh = New System.Windows.Forms.PictureBox()
        Me.btnScrollBack = New System.Windows.Forms.PictureBox()
        Me.btnScrollForward = New System.Windows.Forms.PictureBox()
        Me.btnSettings = New System.Windows.Forms.PictureBox()
        Me.btnTable = New System.Windows.Forms.PictureBox()
        Me.btnFiles = New System.Windows.Forms.PictureBox()
        Me.btnZoom = New System.Windows.Forms.PictureBox()
        Me.btnGrid = New System.Windows.Forms.PictureBox()
        Me.btnFilter = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'btnAutoRefresh
        '
        Me.btnAutoRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnAutoRefresh.Location = New System.Drawing.Point(333, 5)
        Me.btnAutoRefresh.Name = "btnAutoRefresh"
        Me.btnAutoRefresh.Size = New System.Drawing.Size(38, 38)
        Me.btnAutoRefresh.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnScrollBack
        '
        Me.btnScrollBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnScrollBack.Location = New System.Drawing.Point(2, 2)
        Me.btnScrollBack.Name = "btnScrollBack"
        Me.btnScrollBack.Size = New System.Drawing.Size(33, 44)
        Me.btnScrollBack.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnScrollForward
        '
        Me.btnScrollForward.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnScrollForward.Location = New System.Drawing.Point(381, 2)
        Me.btnScrollForward.Name = "btnScrollForward"
        Me.btnScrollForward.Size = New System.Drawing.Size(33, 44)
        Me.btnScrollForward.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnSettings
        '
        Me.btnSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnSettings.Location = New System.Drawing.Point(141, 5)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(38, 38)
        Me.btnSettings.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnTable
        '
        Me.btnTable.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnTable.Location = New System.Drawing.Point(45, 5)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.Size = New System.Drawing.Size(38, 38)
        Me.btnTable.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnFiles
        '
        Me.btnFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnFiles.Location = New System.Drawing.Point(93, 5)
        Me.btnFiles.Name = "btnFiles"
        Me.btnFiles.Size = New System.Drawing.Size(38, 38)
        Me.btnFiles.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnZoom
        '
        Me.btnZoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnZoom.Location = New System.Drawing.Point(237, 5)
        Me.btnZoom.Name = "btnZoom"
        Me.btnZoom.Size = New System.Drawing.Size(38, 38)
        Me.btnZoom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnGrid
        '
        Me.btnGrid.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnGrid.Location = New System.Drawing.Point(189, 5)
        Me.btnGrid.Name = "btnGrid"
        Me.btnGrid.Size = New System.Drawing.Size(38, 38)
        Me.btnGrid.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'btnFilter
        '
        Me.btnFilter.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.btnFilter.Location = New System.Drawing.Point(285, 5)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(38, 38)
        Me.btnFilter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'DBReportProMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(416, 50)
        Me.Controls.Add(Me.btnFilter)
        Me.Controls.Add(Me.btnGrid)
        Me.Controls.Add(Me.btnZoom)
        Me.Controls.Add(Me.btnFiles)
        Me.Controls.Add(Me.btnAutoRefresh)
        Me.Controls.Add(Me.btnScrollBack)
        Me.Controls.Add(Me.btnScrollForward)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnTable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "DBReportProMenu"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
