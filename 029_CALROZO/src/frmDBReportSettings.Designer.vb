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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBReportSettings))
        Me.lblAxisColor = New System.Windows.Forms.Label()
        Me.lblBackColor = New System.Windows.Forms.Label()
        Me.dgvSettings = New System.Windows.Forms.DataGridView()
        Me.cmbXMarking = New System.Windows.Forms.ComboBox()
        Me.btnMaxValuesVisible = New System.Windows.Forms.Button()
        Me.clmValue = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.clmColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmFaktor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmOffset = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmStyle = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.clmMode = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dgvSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAxisColor
        '
        Me.lblAxisColor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAxisColor.Location = New System.Drawing.Point(224, 248)
        Me.lblAxisColor.Name = "lblAxisColor"
        Me.lblAxisColor.Size = New System.Drawing.Size(16, 16)
        Me.lblAxisColor.TabIndex = 80
        '
        'lblBackColor
        '
        Me.lblBackColor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBackColor.Location = New System.Drawing.Point(224, 216)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(16, 16)
        Me.lblBackColor.TabIndex = 76
        '
        'dgvSettings
        '
        Me.dgvSettings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvSettings.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.dgvSettings.ColumnHeadersHeight = 19
        Me.dgvSettings.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmValue, Me.clmColor, Me.clmFaktor, Me.clmOffset, Me.clmStyle, Me.clmMode})
        Me.dgvSettings.DataMember = "dtSettings"
        Me.dgvSettings.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSettings.Location = New System.Drawing.Point(13, 12)
        Me.dgvSettings.MultiSelect = False
        Me.dgvSettings.Name = "dgvSettings"
        Me.dgvSettings.RowHeadersWidth = 14
        Me.dgvSettings.RowTemplate.Height = 15
        Me.dgvSettings.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSettings.Size = New System.Drawing.Size(739, 201)
        Me.dgvSettings.TabIndex = 83
        '
        'cmbXMarking
        '
        Me.cmbXMarking.DisplayMember = "Stunde"
        Me.cmbXMarking.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbXMarking.Location = New System.Drawing.Point(224, 282)
        Me.cmbXMarking.Name = "cmbXMarking"
        Me.cmbXMarking.Size = New System.Drawing.Size(73, 21)
        Me.cmbXMarking.TabIndex = 85
        Me.cmbXMarking.ValueMember = "Stunde"
        '
        'btnMaxValuesVisible
        '
        Me.btnMaxValuesVisible.Location = New System.Drawing.Point(224, 251)
        Me.btnMaxValuesVisible.Name = "btnMaxValuesVisible"
        Me.btnMaxValuesVisible.Size = New System.Drawing.Size(73, 23)
        Me.btnMaxValuesVisible.TabIndex = 89
        Me.btnMaxValuesVisible.Text = "Click"
        Me.btnMaxValuesVisible.UseVisualStyleBackColor = True
        '
        'clmValue
        '
        Me.clmValue.HeaderText = "Grösse"
        Me.clmValue.Name = "clmValue"
        Me.clmValue.Width = 120
        '
        'clmColor
        '
        Me.clmColor.HeaderText = "Farbe"
        Me.clmColor.Name = "clmColor"
        Me.clmColor.ReadOnly = True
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
        Me.clmStyle.HeaderText = "Stil"
        Me.clmStyle.Name = "clmStyle"
        Me.clmStyle.Width = 120
        '
        'clmMode
        '
        Me.clmMode.HeaderText = "Invertieren"
        Me.clmMode.Name = "clmMode"
        '
        'frmDBReportSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(125.0!, 125.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(762, 307)
        Me.Controls.Add(Me.btnMaxValuesVisible)
        Me.Controls.Add(Me.cmbXMarking)
        Me.Controls.Add(Me.dgvSettings)
        Me.Controls.Add(Me.lblBackColor)
        Me.Controls.Add(Me.lblAxisColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmDBReportSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Anzeigeeinstellungen"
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
