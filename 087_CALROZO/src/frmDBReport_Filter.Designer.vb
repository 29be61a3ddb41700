<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBReport_Filter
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
        Me.cmbDateTimeFields = New System.Windows.Forms.ComboBox
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.btnSetFilter = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.dtStartTime = New System.Windows.Forms.DateTimePicker
        Me.dtEndTime = New System.Windows.Forms.DateTimePicker
        Me.SuspendLayout()
        '
        'cmbDateTimeFields
        '
        Me.cmbDateTimeFields.Location = New System.Drawing.Point(3, 0)
        Me.cmbDateTimeFields.Name = "cmbDateTimeFields"
        Me.cmbDateTimeFields.Size = New System.Drawing.Size(275, 21)
        Me.cmbDateTimeFields.TabIndex = 0
        '
        'dtStartDate
        '
        Me.dtStartDate.Location = New System.Drawing.Point(3, 24)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(161, 20)
        Me.dtStartDate.TabIndex = 1
        '
        'dtEndDate
        '
        Me.dtEndDate.Location = New System.Drawing.Point(3, 48)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(161, 20)
        Me.dtEndDate.TabIndex = 2
        '
        'btnSetFilter
        '
        Me.btnSetFilter.Enabled = False
        Me.btnSetFilter.Location = New System.Drawing.Point(122, 78)
        Me.btnSetFilter.Name = "btnSetFilter"
        Me.btnSetFilter.Size = New System.Drawing.Size(75, 24)
        Me.btnSetFilter.TabIndex = 4
        Me.btnSetFilter.Text = "Set Filter"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(203, 78)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 24)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Close"
        '
        'dtStartTime
        '
        Me.dtStartTime.Location = New System.Drawing.Point(170, 24)
        Me.dtStartTime.Name = "dtStartTime"
        Me.dtStartTime.Size = New System.Drawing.Size(108, 20)
        Me.dtStartTime.TabIndex = 11
        '
        'dtEndTime
        '
        Me.dtEndTime.Location = New System.Drawing.Point(170, 48)
        Me.dtEndTime.Name = "dtEndTime"
        Me.dtEndTime.Size = New System.Drawing.Size(108, 20)
        Me.dtEndTime.TabIndex = 12
        '
        'frmDBReport_Filter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(282, 107)
        Me.Controls.Add(Me.dtEndTime)
        Me.Controls.Add(Me.dtStartTime)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSetFilter)
        Me.Controls.Add(Me.dtEndDate)
        Me.Controls.Add(Me.dtStartDate)
        Me.Controls.Add(Me.cmbDateTimeFields)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBReport_Filter"
        Me.TopMost = True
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
