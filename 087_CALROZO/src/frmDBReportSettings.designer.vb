<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBReportSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If _bmpOff IsNot Nothing Then
                _bmpOff.Dispose()
                _bmpOff = Nothing
            End If
        Catch
        End Try
        If disposing AndAlso (Me.components IsNot Nothing) Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblBackColor = New System.Windows.Forms.Panel
        Me.cmbValue0 = New System.Windows.Forms.ComboBox
        Me.cmbValue1 = New System.Windows.Forms.ComboBox
        Me.cmbValue3 = New System.Windows.Forms.ComboBox
        Me.cmbValue2 = New System.Windows.Forms.ComboBox
        Me.cmbValue5 = New System.Windows.Forms.ComboBox
        Me.cmbValue4 = New System.Windows.Forms.ComboBox
        Me.cmbValue7 = New System.Windows.Forms.ComboBox
        Me.cmbValue6 = New System.Windows.Forms.ComboBox
        Me.cmbValue9 = New System.Windows.Forms.ComboBox
        Me.cmbValue8 = New System.Windows.Forms.ComboBox
        Me.lblColor0 = New System.Windows.Forms.Panel
        Me.lblColor1 = New System.Windows.Forms.Panel
        Me.lblColor2 = New System.Windows.Forms.Panel
        Me.lblColor3 = New System.Windows.Forms.Panel
        Me.lblColor4 = New System.Windows.Forms.Panel
        Me.lblColor5 = New System.Windows.Forms.Panel
        Me.lblColor6 = New System.Windows.Forms.Panel
        Me.lblColor7 = New System.Windows.Forms.Panel
        Me.lblColor8 = New System.Windows.Forms.Panel
        Me.lblColor9 = New System.Windows.Forms.Panel
        Me.btnFactor0 = New System.Windows.Forms.Button
        Me.btnOffset0 = New System.Windows.Forms.Button
        Me.btnOffset1 = New System.Windows.Forms.Button
        Me.btnFactor1 = New System.Windows.Forms.Button
        Me.btnOffset2 = New System.Windows.Forms.Button
        Me.btnFactor2 = New System.Windows.Forms.Button
        Me.btnOffset3 = New System.Windows.Forms.Button
        Me.btnFactor3 = New System.Windows.Forms.Button
        Me.btnOffset4 = New System.Windows.Forms.Button
        Me.btnFactor4 = New System.Windows.Forms.Button
        Me.btnOffset5 = New System.Windows.Forms.Button
        Me.btnFactor5 = New System.Windows.Forms.Button
        Me.btnOffset6 = New System.Windows.Forms.Button
        Me.btnFactor6 = New System.Windows.Forms.Button
        Me.btnOffset7 = New System.Windows.Forms.Button
        Me.btnFactor7 = New System.Windows.Forms.Button
        Me.btnOffset8 = New System.Windows.Forms.Button
        Me.btnFactor8 = New System.Windows.Forms.Button
        Me.btnOffset9 = New System.Windows.Forms.Button
        Me.btnFactor9 = New System.Windows.Forms.Button
        Me.cmbStyle9 = New System.Windows.Forms.ComboBox
        Me.cmbStyle8 = New System.Windows.Forms.ComboBox
        Me.cmbStyle7 = New System.Windows.Forms.ComboBox
        Me.cmbStyle6 = New System.Windows.Forms.ComboBox
        Me.cmbStyle5 = New System.Windows.Forms.ComboBox
        Me.cmbStyle4 = New System.Windows.Forms.ComboBox
        Me.cmbStyle3 = New System.Windows.Forms.ComboBox
        Me.cmbStyle2 = New System.Windows.Forms.ComboBox
        Me.cmbStyle1 = New System.Windows.Forms.ComboBox
        Me.cmbStyle0 = New System.Windows.Forms.ComboBox
        Me.lblAxisColor = New System.Windows.Forms.Panel
        Me.cmbXMarking = New System.Windows.Forms.ComboBox
        Me.pnlValues = New System.Windows.Forms.Panel
        Me.btnMaxValuesVisible = New System.Windows.Forms.Button
        Me.chkMode0 = New System.Windows.Forms.CheckBox
        Me.chkMode1 = New System.Windows.Forms.CheckBox
        Me.chkMode2 = New System.Windows.Forms.CheckBox
        Me.chkMode3 = New System.Windows.Forms.CheckBox
        Me.chkMode4 = New System.Windows.Forms.CheckBox
        Me.chkMode5 = New System.Windows.Forms.CheckBox
        Me.chkMode6 = New System.Windows.Forms.CheckBox
        Me.chkMode7 = New System.Windows.Forms.CheckBox
        Me.chkMode8 = New System.Windows.Forms.CheckBox
        Me.chkMode9 = New System.Windows.Forms.CheckBox
        Me.pnlValues.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBackColor
        '
        Me.lblBackColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblBackColor.Location = New System.Drawing.Point(1, 284)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(71, 23)
        '
        'cmbValue0
        '
        Me.cmbValue0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue0.Location = New System.Drawing.Point(1, 2)
        Me.cmbValue0.Name = "cmbValue0"
        Me.cmbValue0.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue0.TabIndex = 4
        '
        'cmbValue1
        '
        Me.cmbValue1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue1.Location = New System.Drawing.Point(1, 25)
        Me.cmbValue1.Name = "cmbValue1"
        Me.cmbValue1.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue1.TabIndex = 5
        '
        'cmbValue3
        '
        Me.cmbValue3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue3.Location = New System.Drawing.Point(1, 71)
        Me.cmbValue3.Name = "cmbValue3"
        Me.cmbValue3.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue3.TabIndex = 7
        '
        'cmbValue2
        '
        Me.cmbValue2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue2.Location = New System.Drawing.Point(1, 48)
        Me.cmbValue2.Name = "cmbValue2"
        Me.cmbValue2.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue2.TabIndex = 6
        '
        'cmbValue5
        '
        Me.cmbValue5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue5.Location = New System.Drawing.Point(1, 117)
        Me.cmbValue5.Name = "cmbValue5"
        Me.cmbValue5.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue5.TabIndex = 9
        '
        'cmbValue4
        '
        Me.cmbValue4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue4.Location = New System.Drawing.Point(1, 94)
        Me.cmbValue4.Name = "cmbValue4"
        Me.cmbValue4.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue4.TabIndex = 8
        '
        'cmbValue7
        '
        Me.cmbValue7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue7.Location = New System.Drawing.Point(1, 163)
        Me.cmbValue7.Name = "cmbValue7"
        Me.cmbValue7.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue7.TabIndex = 11
        '
        'cmbValue6
        '
        Me.cmbValue6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue6.Location = New System.Drawing.Point(1, 140)
        Me.cmbValue6.Name = "cmbValue6"
        Me.cmbValue6.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue6.TabIndex = 10
        '
        'cmbValue9
        '
        Me.cmbValue9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue9.Location = New System.Drawing.Point(1, 209)
        Me.cmbValue9.Name = "cmbValue9"
        Me.cmbValue9.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue9.TabIndex = 13
        '
        'cmbValue8
        '
        Me.cmbValue8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbValue8.Location = New System.Drawing.Point(1, 186)
        Me.cmbValue8.Name = "cmbValue8"
        Me.cmbValue8.Size = New System.Drawing.Size(185, 23)
        Me.cmbValue8.TabIndex = 12
        '
        'lblColor0
        '
        Me.lblColor0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor0.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor0.Location = New System.Drawing.Point(187, 2)
        Me.lblColor0.Name = "lblColor0"
        Me.lblColor0.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor1
        '
        Me.lblColor1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor1.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor1.Location = New System.Drawing.Point(187, 25)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor2
        '
        Me.lblColor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor2.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor2.Location = New System.Drawing.Point(187, 48)
        Me.lblColor2.Name = "lblColor2"
        Me.lblColor2.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor3
        '
        Me.lblColor3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor3.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor3.Location = New System.Drawing.Point(187, 71)
        Me.lblColor3.Name = "lblColor3"
        Me.lblColor3.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor4
        '
        Me.lblColor4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor4.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor4.Location = New System.Drawing.Point(187, 94)
        Me.lblColor4.Name = "lblColor4"
        Me.lblColor4.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor5
        '
        Me.lblColor5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor5.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor5.Location = New System.Drawing.Point(187, 117)
        Me.lblColor5.Name = "lblColor5"
        Me.lblColor5.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor6
        '
        Me.lblColor6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor6.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor6.Location = New System.Drawing.Point(187, 140)
        Me.lblColor6.Name = "lblColor6"
        Me.lblColor6.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor7
        '
        Me.lblColor7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor7.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor7.Location = New System.Drawing.Point(187, 163)
        Me.lblColor7.Name = "lblColor7"
        Me.lblColor7.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor8
        '
        Me.lblColor8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor8.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor8.Location = New System.Drawing.Point(187, 186)
        Me.lblColor8.Name = "lblColor8"
        Me.lblColor8.Size = New System.Drawing.Size(42, 23)
        '
        'lblColor9
        '
        Me.lblColor9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColor9.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblColor9.Location = New System.Drawing.Point(187, 209)
        Me.lblColor9.Name = "lblColor9"
        Me.lblColor9.Size = New System.Drawing.Size(42, 23)
        '
        'btnFactor0
        '
        Me.btnFactor0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor0.Location = New System.Drawing.Point(229, 2)
        Me.btnFactor0.Name = "btnFactor0"
        Me.btnFactor0.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor0.TabIndex = 34
        Me.btnFactor0.Text = "1"
        '
        'btnOffset0
        '
        Me.btnOffset0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset0.Location = New System.Drawing.Point(267, 2)
        Me.btnOffset0.Name = "btnOffset0"
        Me.btnOffset0.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset0.TabIndex = 35
        Me.btnOffset0.Text = "0"
        '
        'btnOffset1
        '
        Me.btnOffset1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset1.Location = New System.Drawing.Point(267, 25)
        Me.btnOffset1.Name = "btnOffset1"
        Me.btnOffset1.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset1.TabIndex = 37
        Me.btnOffset1.Text = "0"
        '
        'btnFactor1
        '
        Me.btnFactor1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor1.Location = New System.Drawing.Point(229, 25)
        Me.btnFactor1.Name = "btnFactor1"
        Me.btnFactor1.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor1.TabIndex = 36
        Me.btnFactor1.Text = "1"
        '
        'btnOffset2
        '
        Me.btnOffset2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset2.Location = New System.Drawing.Point(267, 48)
        Me.btnOffset2.Name = "btnOffset2"
        Me.btnOffset2.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset2.TabIndex = 39
        Me.btnOffset2.Text = "0"
        '
        'btnFactor2
        '
        Me.btnFactor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor2.Location = New System.Drawing.Point(229, 48)
        Me.btnFactor2.Name = "btnFactor2"
        Me.btnFactor2.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor2.TabIndex = 38
        Me.btnFactor2.Text = "1"
        '
        'btnOffset3
        '
        Me.btnOffset3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset3.Location = New System.Drawing.Point(267, 71)
        Me.btnOffset3.Name = "btnOffset3"
        Me.btnOffset3.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset3.TabIndex = 41
        Me.btnOffset3.Text = "0"
        '
        'btnFactor3
        '
        Me.btnFactor3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor3.Location = New System.Drawing.Point(229, 71)
        Me.btnFactor3.Name = "btnFactor3"
        Me.btnFactor3.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor3.TabIndex = 40
        Me.btnFactor3.Text = "1"
        '
        'btnOffset4
        '
        Me.btnOffset4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset4.Location = New System.Drawing.Point(267, 94)
        Me.btnOffset4.Name = "btnOffset4"
        Me.btnOffset4.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset4.TabIndex = 43
        Me.btnOffset4.Text = "0"
        '
        'btnFactor4
        '
        Me.btnFactor4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor4.Location = New System.Drawing.Point(229, 94)
        Me.btnFactor4.Name = "btnFactor4"
        Me.btnFactor4.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor4.TabIndex = 42
        Me.btnFactor4.Text = "1"
        '
        'btnOffset5
        '
        Me.btnOffset5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset5.Location = New System.Drawing.Point(267, 117)
        Me.btnOffset5.Name = "btnOffset5"
        Me.btnOffset5.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset5.TabIndex = 45
        Me.btnOffset5.Text = "0"
        '
        'btnFactor5
        '
        Me.btnFactor5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor5.Location = New System.Drawing.Point(229, 117)
        Me.btnFactor5.Name = "btnFactor5"
        Me.btnFactor5.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor5.TabIndex = 44
        Me.btnFactor5.Text = "1"
        '
        'btnOffset6
        '
        Me.btnOffset6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset6.Location = New System.Drawing.Point(267, 140)
        Me.btnOffset6.Name = "btnOffset6"
        Me.btnOffset6.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset6.TabIndex = 47
        Me.btnOffset6.Text = "0"
        '
        'btnFactor6
        '
        Me.btnFactor6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor6.Location = New System.Drawing.Point(229, 140)
        Me.btnFactor6.Name = "btnFactor6"
        Me.btnFactor6.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor6.TabIndex = 46
        Me.btnFactor6.Text = "1"
        '
        'btnOffset7
        '
        Me.btnOffset7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset7.Location = New System.Drawing.Point(267, 163)
        Me.btnOffset7.Name = "btnOffset7"
        Me.btnOffset7.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset7.TabIndex = 49
        Me.btnOffset7.Text = "0"
        '
        'btnFactor7
        '
        Me.btnFactor7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor7.Location = New System.Drawing.Point(229, 163)
        Me.btnFactor7.Name = "btnFactor7"
        Me.btnFactor7.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor7.TabIndex = 48
        Me.btnFactor7.Text = "1"
        '
        'btnOffset8
        '
        Me.btnOffset8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset8.Location = New System.Drawing.Point(267, 186)
        Me.btnOffset8.Name = "btnOffset8"
        Me.btnOffset8.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset8.TabIndex = 51
        Me.btnOffset8.Text = "0"
        '
        'btnFactor8
        '
        Me.btnFactor8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor8.Location = New System.Drawing.Point(229, 186)
        Me.btnFactor8.Name = "btnFactor8"
        Me.btnFactor8.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor8.TabIndex = 50
        Me.btnFactor8.Text = "1"
        '
        'btnOffset9
        '
        Me.btnOffset9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOffset9.Location = New System.Drawing.Point(267, 209)
        Me.btnOffset9.Name = "btnOffset9"
        Me.btnOffset9.Size = New System.Drawing.Size(38, 23)
        Me.btnOffset9.TabIndex = 53
        Me.btnOffset9.Text = "0"
        '
        'btnFactor9
        '
        Me.btnFactor9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFactor9.Location = New System.Drawing.Point(229, 209)
        Me.btnFactor9.Name = "btnFactor9"
        Me.btnFactor9.Size = New System.Drawing.Size(38, 23)
        Me.btnFactor9.TabIndex = 52
        Me.btnFactor9.Text = "1"
        '
        'cmbStyle9
        '
        Me.cmbStyle9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle9.Location = New System.Drawing.Point(305, 209)
        Me.cmbStyle9.Name = "cmbStyle9"
        Me.cmbStyle9.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle9.TabIndex = 99
        '
        'cmbStyle8
        '
        Me.cmbStyle8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle8.Location = New System.Drawing.Point(305, 186)
        Me.cmbStyle8.Name = "cmbStyle8"
        Me.cmbStyle8.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle8.TabIndex = 98
        '
        'cmbStyle7
        '
        Me.cmbStyle7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle7.Location = New System.Drawing.Point(305, 163)
        Me.cmbStyle7.Name = "cmbStyle7"
        Me.cmbStyle7.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle7.TabIndex = 97
        '
        'cmbStyle6
        '
        Me.cmbStyle6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle6.Location = New System.Drawing.Point(305, 140)
        Me.cmbStyle6.Name = "cmbStyle6"
        Me.cmbStyle6.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle6.TabIndex = 96
        '
        'cmbStyle5
        '
        Me.cmbStyle5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle5.Location = New System.Drawing.Point(305, 117)
        Me.cmbStyle5.Name = "cmbStyle5"
        Me.cmbStyle5.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle5.TabIndex = 95
        '
        'cmbStyle4
        '
        Me.cmbStyle4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle4.Location = New System.Drawing.Point(305, 94)
        Me.cmbStyle4.Name = "cmbStyle4"
        Me.cmbStyle4.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle4.TabIndex = 94
        '
        'cmbStyle3
        '
        Me.cmbStyle3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle3.Location = New System.Drawing.Point(305, 71)
        Me.cmbStyle3.Name = "cmbStyle3"
        Me.cmbStyle3.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle3.TabIndex = 93
        '
        'cmbStyle2
        '
        Me.cmbStyle2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle2.Location = New System.Drawing.Point(305, 48)
        Me.cmbStyle2.Name = "cmbStyle2"
        Me.cmbStyle2.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle2.TabIndex = 92
        '
        'cmbStyle1
        '
        Me.cmbStyle1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle1.Location = New System.Drawing.Point(305, 25)
        Me.cmbStyle1.Name = "cmbStyle1"
        Me.cmbStyle1.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle1.TabIndex = 91
        '
        'cmbStyle0
        '
        Me.cmbStyle0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStyle0.Location = New System.Drawing.Point(305, 2)
        Me.cmbStyle0.Name = "cmbStyle0"
        Me.cmbStyle0.Size = New System.Drawing.Size(76, 23)
        Me.cmbStyle0.TabIndex = 90
        '
        'lblAxisColor
        '
        Me.lblAxisColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAxisColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblAxisColor.Location = New System.Drawing.Point(73, 284)
        Me.lblAxisColor.Name = "lblAxisColor"
        Me.lblAxisColor.Size = New System.Drawing.Size(71, 23)
        '
        'cmbXMarking
        '
        Me.cmbXMarking.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbXMarking.Location = New System.Drawing.Point(206, 284)
        Me.cmbXMarking.Name = "cmbXMarking"
        Me.cmbXMarking.Size = New System.Drawing.Size(219, 23)
        Me.cmbXMarking.TabIndex = 111
        '
        'pnlValues
        '
        Me.pnlValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlValues.Controls.Add(Me.chkMode9)
        Me.pnlValues.Controls.Add(Me.chkMode8)
        Me.pnlValues.Controls.Add(Me.chkMode7)
        Me.pnlValues.Controls.Add(Me.chkMode6)
        Me.pnlValues.Controls.Add(Me.chkMode5)
        Me.pnlValues.Controls.Add(Me.chkMode4)
        Me.pnlValues.Controls.Add(Me.chkMode3)
        Me.pnlValues.Controls.Add(Me.chkMode2)
        Me.pnlValues.Controls.Add(Me.chkMode1)
        Me.pnlValues.Controls.Add(Me.chkMode0)
        Me.pnlValues.Controls.Add(Me.cmbValue0)
        Me.pnlValues.Controls.Add(Me.cmbValue1)
        Me.pnlValues.Controls.Add(Me.cmbValue2)
        Me.pnlValues.Controls.Add(Me.cmbStyle9)
        Me.pnlValues.Controls.Add(Me.cmbValue3)
        Me.pnlValues.Controls.Add(Me.cmbStyle8)
        Me.pnlValues.Controls.Add(Me.cmbValue4)
        Me.pnlValues.Controls.Add(Me.cmbStyle7)
        Me.pnlValues.Controls.Add(Me.cmbValue5)
        Me.pnlValues.Controls.Add(Me.cmbStyle6)
        Me.pnlValues.Controls.Add(Me.cmbValue6)
        Me.pnlValues.Controls.Add(Me.cmbStyle5)
        Me.pnlValues.Controls.Add(Me.cmbValue7)
        Me.pnlValues.Controls.Add(Me.cmbStyle4)
        Me.pnlValues.Controls.Add(Me.cmbValue8)
        Me.pnlValues.Controls.Add(Me.cmbStyle3)
        Me.pnlValues.Controls.Add(Me.cmbValue9)
        Me.pnlValues.Controls.Add(Me.cmbStyle2)
        Me.pnlValues.Controls.Add(Me.lblColor0)
        Me.pnlValues.Controls.Add(Me.cmbStyle1)
        Me.pnlValues.Controls.Add(Me.lblColor1)
        Me.pnlValues.Controls.Add(Me.cmbStyle0)
        Me.pnlValues.Controls.Add(Me.lblColor2)
        Me.pnlValues.Controls.Add(Me.lblColor3)
        Me.pnlValues.Controls.Add(Me.lblColor4)
        Me.pnlValues.Controls.Add(Me.btnOffset9)
        Me.pnlValues.Controls.Add(Me.lblColor5)
        Me.pnlValues.Controls.Add(Me.btnFactor9)
        Me.pnlValues.Controls.Add(Me.lblColor6)
        Me.pnlValues.Controls.Add(Me.btnOffset8)
        Me.pnlValues.Controls.Add(Me.lblColor7)
        Me.pnlValues.Controls.Add(Me.btnFactor8)
        Me.pnlValues.Controls.Add(Me.lblColor8)
        Me.pnlValues.Controls.Add(Me.btnOffset7)
        Me.pnlValues.Controls.Add(Me.lblColor9)
        Me.pnlValues.Controls.Add(Me.btnFactor7)
        Me.pnlValues.Controls.Add(Me.btnFactor0)
        Me.pnlValues.Controls.Add(Me.btnOffset6)
        Me.pnlValues.Controls.Add(Me.btnOffset0)
        Me.pnlValues.Controls.Add(Me.btnFactor6)
        Me.pnlValues.Controls.Add(Me.btnFactor1)
        Me.pnlValues.Controls.Add(Me.btnOffset5)
        Me.pnlValues.Controls.Add(Me.btnOffset1)
        Me.pnlValues.Controls.Add(Me.btnFactor5)
        Me.pnlValues.Controls.Add(Me.btnFactor2)
        Me.pnlValues.Controls.Add(Me.btnOffset4)
        Me.pnlValues.Controls.Add(Me.btnOffset2)
        Me.pnlValues.Controls.Add(Me.btnFactor4)
        Me.pnlValues.Controls.Add(Me.btnFactor3)
        Me.pnlValues.Controls.Add(Me.btnOffset3)
        Me.pnlValues.Location = New System.Drawing.Point(0, 25)
        Me.pnlValues.Name = "pnlValues"
        Me.pnlValues.Size = New System.Drawing.Size(425, 234)
        '
        'btnMaxValuesVisible
        '
        Me.btnMaxValuesVisible.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMaxValuesVisible.Location = New System.Drawing.Point(145, 284)
        Me.btnMaxValuesVisible.Name = "btnMaxValuesVisible"
        Me.btnMaxValuesVisible.Size = New System.Drawing.Size(60, 23)
        Me.btnMaxValuesVisible.TabIndex = 119
        Me.btnMaxValuesVisible.Text = "0"
        '
        'chkMode0
        '
        Me.chkMode0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode0.Location = New System.Drawing.Point(383, 2)
        Me.chkMode0.Name = "chkMode0"
        Me.chkMode0.Size = New System.Drawing.Size(39, 23)
        Me.chkMode0.TabIndex = 123
        '
        'chkMode1
        '
        Me.chkMode1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode1.Location = New System.Drawing.Point(383, 25)
        Me.chkMode1.Name = "chkMode1"
        Me.chkMode1.Size = New System.Drawing.Size(39, 23)
        Me.chkMode1.TabIndex = 124
        '
        'chkMode2
        '
        Me.chkMode2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode2.Location = New System.Drawing.Point(383, 48)
        Me.chkMode2.Name = "chkMode2"
        Me.chkMode2.Size = New System.Drawing.Size(39, 23)
        Me.chkMode2.TabIndex = 125
        '
        'chkMode3
        '
        Me.chkMode3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode3.Location = New System.Drawing.Point(383, 71)
        Me.chkMode3.Name = "chkMode3"
        Me.chkMode3.Size = New System.Drawing.Size(39, 23)
        Me.chkMode3.TabIndex = 126
        '
        'chkMode4
        '
        Me.chkMode4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode4.Location = New System.Drawing.Point(383, 94)
        Me.chkMode4.Name = "chkMode4"
        Me.chkMode4.Size = New System.Drawing.Size(39, 23)
        Me.chkMode4.TabIndex = 127
        '
        'chkMode5
        '
        Me.chkMode5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode5.Location = New System.Drawing.Point(383, 117)
        Me.chkMode5.Name = "chkMode5"
        Me.chkMode5.Size = New System.Drawing.Size(39, 23)
        Me.chkMode5.TabIndex = 128
        '
        'chkMode6
        '
        Me.chkMode6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode6.Location = New System.Drawing.Point(383, 140)
        Me.chkMode6.Name = "chkMode6"
        Me.chkMode6.Size = New System.Drawing.Size(39, 23)
        Me.chkMode6.TabIndex = 129
        '
        'chkMode7
        '
        Me.chkMode7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode7.Location = New System.Drawing.Point(383, 163)
        Me.chkMode7.Name = "chkMode7"
        Me.chkMode7.Size = New System.Drawing.Size(39, 23)
        Me.chkMode7.TabIndex = 130
        '
        'chkMode8
        '
        Me.chkMode8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode8.Location = New System.Drawing.Point(383, 186)
        Me.chkMode8.Name = "chkMode8"
        Me.chkMode8.Size = New System.Drawing.Size(39, 23)
        Me.chkMode8.TabIndex = 131
        '
        'chkMode9
        '
        Me.chkMode9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMode9.Location = New System.Drawing.Point(383, 209)
        Me.chkMode9.Name = "chkMode9"
        Me.chkMode9.Size = New System.Drawing.Size(39, 23)
        Me.chkMode9.TabIndex = 132
        '
        'frmDBReportSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(426, 308)
        Me.Controls.Add(Me.btnMaxValuesVisible)
        Me.Controls.Add(Me.pnlValues)
        Me.Controls.Add(Me.cmbXMarking)
        Me.Controls.Add(Me.lblAxisColor)
        Me.Controls.Add(Me.lblBackColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBReportSettings"
        Me.Text = "Settings"
        Me.pnlValues.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblBackColor As System.Windows.Forms.Panel
    Friend WithEvents cmbValue0 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue5 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue7 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue6 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue9 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValue8 As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor0 As System.Windows.Forms.Panel
    Friend WithEvents lblColor1 As System.Windows.Forms.Panel
    Friend WithEvents lblColor2 As System.Windows.Forms.Panel
    Friend WithEvents lblColor3 As System.Windows.Forms.Panel
    Friend WithEvents lblColor4 As System.Windows.Forms.Panel
    Friend WithEvents lblColor5 As System.Windows.Forms.Panel
    Friend WithEvents lblColor6 As System.Windows.Forms.Panel
    Friend WithEvents lblColor7 As System.Windows.Forms.Panel
    Friend WithEvents lblColor8 As System.Windows.Forms.Panel
    Friend WithEvents lblColor9 As System.Windows.Forms.Panel
    Friend WithEvents btnFactor0 As System.Windows.Forms.Button
    Friend WithEvents btnOffset0 As System.Windows.Forms.Button
    Friend WithEvents btnOffset1 As System.Windows.Forms.Button
    Friend WithEvents btnFactor1 As System.Windows.Forms.Button
    Friend WithEvents btnOffset2 As System.Windows.Forms.Button
    Friend WithEvents btnFactor2 As System.Windows.Forms.Button
    Friend WithEvents btnOffset3 As System.Windows.Forms.Button
    Friend WithEvents btnFactor3 As System.Windows.Forms.Button
    Friend WithEvents btnOffset4 As System.Windows.Forms.Button
    Friend WithEvents btnFactor4 As System.Windows.Forms.Button
    Friend WithEvents btnOffset5 As System.Windows.Forms.Button
    Friend WithEvents btnFactor5 As System.Windows.Forms.Button
    Friend WithEvents btnOffset6 As System.Windows.Forms.Button
    Friend WithEvents btnFactor6 As System.Windows.Forms.Button
    Friend WithEvents btnOffset7 As System.Windows.Forms.Button
    Friend WithEvents btnFactor7 As System.Windows.Forms.Button
    Friend WithEvents btnOffset8 As System.Windows.Forms.Button
    Friend WithEvents btnFactor8 As System.Windows.Forms.Button
    Friend WithEvents btnOffset9 As System.Windows.Forms.Button
    Friend WithEvents btnFactor9 As System.Windows.Forms.Button
    Friend WithEvents cmbStyle9 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle8 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle7 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle6 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle5 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStyle0 As System.Windows.Forms.ComboBox
    Friend WithEvents lblAxisColor As System.Windows.Forms.Panel
    Friend WithEvents cmbXMarking As System.Windows.Forms.ComboBox
    Friend WithEvents pnlValues As System.Windows.Forms.Panel
    Friend WithEvents btnMaxValuesVisible As System.Windows.Forms.Button
    Friend WithEvents chkMode0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMode1 As System.Windows.Forms.CheckBox
End Class
