<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBReport_Filter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmbDateTimeFields = New System.Windows.Forms.ComboBox()
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker()
        Me.btnSetFilter = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dtStartTime = New System.Windows.Forms.DateTimePicker()
        Me.dtEndTime = New System.Windows.Forms.DateTimePicker()
        Me.SuspendLayout()
        '
        'cmbDateTimeFields
        '
        Me.cmbDateTimeFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateTimeFields.Location = New System.Drawing.Point(12, 107)
        Me.cmbDateTimeFields.Name = "cmbDateTimeFields"
        Me.cmbDateTimeFields.Size = New System.Drawing.Size(179, 21)
        Me.cmbDateTimeFields.TabIndex = 1
        '
        'dtStartDate
        '
        Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStartDate.Location = New System.Drawing.Point(12, 134)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(124, 20)
        Me.dtStartDate.TabIndex = 2
        '
        'dtEndDate
        '
        Me.dtEndDate.CustomFormat = "dd.MM.yyyy"
        Me.dtEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEndDate.Location = New System.Drawing.Point(12, 182)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(124, 20)
        Me.dtEndDate.TabIndex = 3
        '
        'btnSetFilter
        '
        Me.btnSetFilter.Location = New System.Drawing.Point(91, 229)
        Me.btnSetFilter.Name = "btnSetFilter"
        Me.btnSetFilter.Size = New System.Drawing.Size(100, 20)
        Me.btnSetFilter.TabIndex = 4
        Me.btnSetFilter.Text = "So wars richtig!"
        Me.btnSetFilter.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(191, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(24, 20)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "X"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'dtStartTime
        '
        Me.dtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtStartTime.Location = New System.Drawing.Point(142, 134)
        Me.dtStartTime.Name = "dtStartTime"
        Me.dtStartTime.ShowUpDown = True
        Me.dtStartTime.Size = New System.Drawing.Size(68, 20)
        Me.dtStartTime.TabIndex = 5
        '
        'dtEndTime
        '
        Me.dtEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtEndTime.Location = New System.Drawing.Point(142, 182)
        Me.dtEndTime.Name = "dtEndTime"
        Me.dtEndTime.ShowUpDown = True
        Me.dtEndTime.Size = New System.Drawing.Size(68, 20)
        Me.dtEndTime.TabIndex = 6
        '
        'frmDBReport_Filter
        '
        Me.ClientSize = New System.Drawing.Size(224, 261)
        Me.ControlBox = False
        Me.Controls.Add(Me.dtEndTime)
        Me.Controls.Add(Me.dtStartTime)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSetFilter)
        Me.Controls.Add(Me.dtEndDate)
        Me.Controls.Add(Me.dtStartDate)
        Me.Controls.Add(Me.cmbDateTimeFields)
        Me.Name = "frmDBReport_Filter"
        Me.ShowIcon = False
        Me.Text = "Filter"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbDateTimeFields As System.Windows.Forms.ComboBox
    Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSetFilter As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dtStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtEndTime As System.Windows.Forms.DateTimePicker
End Class
