<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBReportSettings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAxisColor = New System.Windows.Forms.Label
        Me.lblBackColor = New System.Windows.Forms.Label
        Me.dgvSettings = New System.Windows.Forms.DataGridView
        Me.cmbXMarking = New System.Windows.Forms.ComboBox
        Me.btnMaxValuesVisible = New System.Windows.Forms.Button
        Me.clmValue = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.clmColor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmFaktor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmOffset = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmStyle = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.clmMode = New System.Windows.Forms.DataGridViewCheckBoxColumn
        CType(Me.dgvSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAxisColor
        '
        Me.lblAxisColor.BackColor = System.Drawing.Color.Red
        Me.lblAxisColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAxisColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAxisColor.Location = New System.Drawing.Point(364, 32)
        Me.lblAxisColor.Name = "lblAxisColor"
        Me.lblAxisColor.Size = New System.Drawing.Size(48, 24)
        Me.lblAxisColor.TabIndex = 7
        '
        'lblBackColor
        '
        Me.lblBackColor.BackColor = System.Drawing.Color.Yellow
        Me.lblBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBackColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBackColor.Location = New System.Drawing.Point(156, 32)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(112, 24)
        Me.lblBackColor.TabIndex = 5
        '
        'dgvSettings
        '
        Me.dgvSettings.AllowUserToDeleteRows = False
        Me.dgvSettings.AllowUserToResizeColumns = False
        Me.dgvSettings.AllowUserToResizeRows = False
        Me.dgvSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dgvSettings.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvSettings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSettings.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmValue, Me.clmColor, Me.clmFaktor, Me.clmOffset, Me.clmStyle, Me.clmMode})
        Me.dgvSettings.Location = New System.Drawing.Point(8, 88)
        Me.dgvSettings.Name = "dgvSettings"
        Me.dgvSettings.RowHeadersVisible = False
        Me.dgvSettings.Size = New System.Drawing.Size(596, 416)
        Me.dgvSettings.TabIndex = 12
        '
        'cmbXMarking
        '
        Me.cmbXMarking.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbXMarking.Items.AddRange(New Object() {"Jeden Tag", "Jede Woche", "Jedes Monat"})
        Me.cmbXMarking.Location = New System.Drawing.Point(8, 8)
        Me.cmbXMarking.Name = "cmbXMarking"
        Me.cmbXMarking.Size = New System.Drawing.Size(188, 21)
        Me.cmbXMarking.TabIndex = 13
        '
        'btnMaxValuesVisible
        '
        Me.btnMaxValuesVisible.Location = New System.Drawing.Point(216, 8)
        Me.btnMaxValuesVisible.Name = "btnMaxValuesVisible"
        Me.btnMaxValuesVisible.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnMaxValuesVisible.Size = New System.Drawing.Size(216, 23)
        Me.btnMaxValuesVisible.TabIndex = 14
        Me.btnMaxValuesVisible.Text = "Vorgabewert Min/Max bei neuen sichtbar"
        '
        'clmValue
        '
        Me.clmValue.HeaderText = "Weitere Werte"
        Me.clmValue.Name = "clmValue"
        '
        'clmColor
        '
        Me.clmColor.HeaderText = "Linieenfarbe"
        Me.clmColor.Name = "clmColor"
        '
        'clmFaktor
        '
        Me.clmFaktor.HeaderText = "Faktor"
        Me.clmFaktor.Name = "clmFaktor"
        '
        'clmOffset
        '
        Me.clmOffset.HeaderText = "Offset"
        Me.clmOffset.Name = "clmOffset"
        '
        'clmStyle
        '
        Me.clmStyle.HeaderText = "Linienstyle"
        Me.clmStyle.Items.AddRange(New Object() {"Punktliste", "Interpolation"})
        Me.clmStyle.Name = "clmStyle"
        '
        'clmMode
        '
        Me.clmMode.HeaderText = "Linie im Bereich anzeigen"
        Me.clmMode.Name = "clmMode"
        '
        'frmDBReportSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 510)
        Me.Controls.Add(Me.btnMaxValuesVisible)
        Me.Controls.Add(Me.cmbXMarking)
        Me.Controls.Add(Me.lblAxisColor)
        Me.Controls.Add(Me.lblBackColor)
        Me.Controls.Add(Me.dgvSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmDBReportSettings"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Einstellungen"
        CType(Me.dgvSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAxisColor As System.Windows.Forms.Label
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents dgvSettings As System.Windows.Forms.DataGridView
    Friend WithEvents cmbXMarking As System.Windows.Forms.ComboBox
    Friend WithEvents btnMaxValuesVisible As System.Windows.Forms.Button
    Friend WithEvents clmValue As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents clmColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmFaktor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmOffset As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmStyle As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents clmMode As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
