<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBReportStatistics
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

    Friend WithEvents dgvStatistics As System.Windows.Forms.DataGridView

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBReportStatistics))
        Me.dgvStatistics = New System.Windows.Forms.DataGridView
        Me.clmMEAN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmMIN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmMAX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmSUM = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvStatistics
        '
        Me.dgvStatistics.AllowUserToAddRows = False
        Me.dgvStatistics.AllowUserToDeleteRows = False
        Me.dgvStatistics.AllowUserToResizeColumns = False
        Me.dgvStatistics.AllowUserToResizeRows = False
        Me.dgvStatistics.BackgroundColor = System.Drawing.Color.White
        Me.dgvStatistics.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvStatistics.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Single
        Me.dgvStatistics.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        Me.dgvStatistics.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStatistics.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmMEAN, Me.clmMIN, Me.clmMAX, Me.clmSUM})
        Me.dgvStatistics.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvStatistics.Location = New System.Drawing.Point(0, 0)
        Me.dgvStatistics.MultiSelect = False
        Me.dgvStatistics.Name = "dgvStatistics"
        Me.dgvStatistics.ReadOnly = True
        Me.dgvStatistics.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgvStatistics.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStatistics.ShowCellErrors = False
        Me.dgvStatistics.ShowRowErrors = False
        Me.dgvStatistics.Size = New System.Drawing.Size(686, 46)
        Me.dgvStatistics.TabIndex = 2
        '
        'clmMEAN
        '
        Me.clmMEAN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmMEAN.HeaderText = "MEAN"
        Me.clmMEAN.Name = "clmMEAN"
        Me.clmMEAN.ReadOnly = True
        '
        'clmMIN
        '
        Me.clmMIN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmMIN.HeaderText = "MIN"
        Me.clmMIN.Name = "clmMIN"
        Me.clmMIN.ReadOnly = True
        '
        'clmMAX
        '
        Me.clmMAX.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmMAX.HeaderText = "MAX"
        Me.clmMAX.Name = "clmMAX"
        Me.clmMAX.ReadOnly = True
        '
        'clmSUM
        '
        Me.clmSUM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmSUM.HeaderText = "SUM"
        Me.clmSUM.Name = "clmSUM"
        Me.clmSUM.ReadOnly = True
        '
        'frmDBReportStatistics
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(686, 46)
        Me.Controls.Add(Me.dgvStatistics)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(200, 80)
        Me.Name = "frmDBReportStatistics"
        Me.Text = "Statistics"
        Me.TopMost = True
        CType(Me.dgvStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents clmMEAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmMIN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmMAX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmSUM As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
