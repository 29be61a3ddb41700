<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Debug
  Inherits System.Windows.Forms.Form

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
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Debug))
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.Label3 = New System.Windows.Forms.Label()
    Me.CheckBox1 = New System.Windows.Forms.CheckBox()
    Me.Button8 = New System.Windows.Forms.Button()
    Me.Button7 = New System.Windows.Forms.Button()
    Me.Button6 = New System.Windows.Forms.Button()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Button5 = New System.Windows.Forms.Button()
    Me.TB_DRANETRA_Debug = New System.Windows.Forms.TextBox()
    Me.Button4 = New System.Windows.Forms.Button()
    Me.Button3 = New System.Windows.Forms.Button()
    Me.TB_ExLog = New System.Windows.Forms.TextBox()
    Me.TB_Debug = New System.Windows.Forms.TextBox()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.TextBoxKanalNR = New System.Windows.Forms.TextBox()
    Me.TextBoxLZ = New System.Windows.Forms.TextBox()
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.Button1 = New System.Windows.Forms.Button()
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SplitContainer1.Panel1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Timer1
    '
    Me.Timer1.Enabled = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(3, 7)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(45, 13)
    Me.Label3.TabIndex = 50
    Me.Label3.Text = "DEBUG"
    '
    'CheckBox1
    '
    Me.CheckBox1.AutoSize = True
    Me.CheckBox1.Location = New System.Drawing.Point(505, 20)
    Me.CheckBox1.Name = "CheckBox1"
    Me.CheckBox1.Size = New System.Drawing.Size(58, 17)
    Me.CheckBox1.TabIndex = 70
    Me.CheckBox1.Text = "Debug"
    Me.CheckBox1.UseVisualStyleBackColor = True
    '
    'Button8
    '
    Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button8.Location = New System.Drawing.Point(580, 96)
    Me.Button8.Name = "Button8"
    Me.Button8.Size = New System.Drawing.Size(69, 21)
    Me.Button8.TabIndex = 69
    Me.Button8.Text = "copy"
    Me.Button8.UseVisualStyleBackColor = True
    '
    'Button7
    '
    Me.Button7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button7.Location = New System.Drawing.Point(157, 3)
    Me.Button7.Name = "Button7"
    Me.Button7.Size = New System.Drawing.Size(68, 21)
    Me.Button7.TabIndex = 68
    Me.Button7.Text = "copy"
    Me.Button7.UseVisualStyleBackColor = True
    '
    'Button6
    '
    Me.Button6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button6.Location = New System.Drawing.Point(112, 3)
    Me.Button6.Name = "Button6"
    Me.Button6.Size = New System.Drawing.Size(68, 21)
    Me.Button6.TabIndex = 67
    Me.Button6.Text = "copy"
    Me.Button6.UseVisualStyleBackColor = True
    '
    'Label4
    '
    Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(443, 100)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(76, 13)
    Me.Label4.TabIndex = 66
    Me.Label4.Text = "DRANETRA_Aufträge"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(3, 7)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(36, 13)
    Me.Label2.TabIndex = 65
    Me.Label2.Text = "exLog"
    '
    'Button5
    '
    Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button5.Location = New System.Drawing.Point(583, 339)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(69, 23)
    Me.Button5.TabIndex = 64
    Me.Button5.Text = "Clear"
    Me.Button5.UseVisualStyleBackColor = True
    '
    'TB_DRANETRA_Debug
    '
    Me.TB_DRANETRA_Debug.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TB_DRANETRA_Debug.Location = New System.Drawing.Point(443, 122)
    Me.TB_DRANETRA_Debug.Multiline = True
    Me.TB_DRANETRA_Debug.Name = "TB_DRANETRA_Debug"
    Me.TB_DRANETRA_Debug.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TB_DRANETRA_Debug.Size = New System.Drawing.Size(206, 211)
    Me.TB_DRANETRA_Debug.TabIndex = 63
    '
    'Button4
    '
    Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button4.Location = New System.Drawing.Point(138, 242)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(42, 23)
    Me.Button4.TabIndex = 62
    Me.Button4.Text = "Clear"
    Me.Button4.UseVisualStyleBackColor = True
    '
    'Button3
    '
    Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button3.Location = New System.Drawing.Point(183, 239)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(42, 23)
    Me.Button3.TabIndex = 61
    Me.Button3.Text = "Clear"
    Me.Button3.UseVisualStyleBackColor = True
    '
    'TB_ExLog
    '
    Me.TB_ExLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TB_ExLog.Location = New System.Drawing.Point(6, 29)
    Me.TB_ExLog.Multiline = True
    Me.TB_ExLog.Name = "TB_ExLog"
    Me.TB_ExLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TB_ExLog.Size = New System.Drawing.Size(219, 207)
    Me.TB_ExLog.TabIndex = 60
    '
    'TB_Debug
    '
    Me.TB_Debug.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TB_Debug.Location = New System.Drawing.Point(0, 29)
    Me.TB_Debug.Multiline = True
    Me.TB_Debug.Name = "TB_Debug"
    Me.TB_Debug.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TB_Debug.Size = New System.Drawing.Size(180, 207)
    Me.TB_Debug.TabIndex = 59
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(15, 70)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(297, 20)
    Me.TextBox1.TabIndex = 58
    Me.TextBox1.Text = "3"
    '
    'TextBoxKanalNR
    '
    Me.TextBoxKanalNR.Location = New System.Drawing.Point(228, 18)
    Me.TextBoxKanalNR.Name = "TextBoxKanalNR"
    Me.TextBoxKanalNR.Size = New System.Drawing.Size(84, 20)
    Me.TextBoxKanalNR.TabIndex = 57
    Me.TextBoxKanalNR.Text = "-1"
    '
    'TextBoxLZ
    '
    Me.TextBoxLZ.Location = New System.Drawing.Point(228, 44)
    Me.TextBoxLZ.Name = "TextBoxLZ"
    Me.TextBoxLZ.Size = New System.Drawing.Size(84, 20)
    Me.TextBoxLZ.TabIndex = 56
    Me.TextBoxLZ.Text = "3"
    '
    'SplitContainer1
    '
    Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SplitContainer1.Location = New System.Drawing.Point(15, 97)
    Me.SplitContainer1.Name = "SplitContainer1"
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.Controls.Add(Me.TB_Debug)
    Me.SplitContainer1.Panel1.Controls.Add(Me.Button4)
    Me.SplitContainer1.Panel1.Controls.Add(Me.Button6)
    Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
    Me.SplitContainer1.Panel2.Controls.Add(Me.Button7)
    Me.SplitContainer1.Panel2.Controls.Add(Me.Button3)
    Me.SplitContainer1.Panel2.Controls.Add(Me.TB_ExLog)
    Me.SplitContainer1.Size = New System.Drawing.Size(422, 265)
    Me.SplitContainer1.SplitterDistance = 190
    Me.SplitContainer1.TabIndex = 71
    '
    'Button1
    '
    Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button1.Location = New System.Drawing.Point(580, 3)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(69, 61)
    Me.Button1.TabIndex = 72
    Me.Button1.Text = "copy all"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'frm_Debug
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoScroll = True
    Me.ClientSize = New System.Drawing.Size(664, 374)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.SplitContainer1)
    Me.Controls.Add(Me.CheckBox1)
    Me.Controls.Add(Me.Button8)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Button5)
    Me.Controls.Add(Me.TB_DRANETRA_Debug)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.TextBoxKanalNR)
    Me.Controls.Add(Me.TextBoxLZ)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.MinimumSize = New System.Drawing.Size(680, 413)
    Me.Name = "frm_Debug"
    Me.Text = "DRANETRA_EXE 76_BMS"
    Me.TopMost = True
    Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    Me.SplitContainer1.Panel1.ResumeLayout(False)
    Me.SplitContainer1.Panel1.PerformLayout()
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    Me.SplitContainer1.Panel2.PerformLayout()
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SplitContainer1.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub

  Friend WithEvents Timer1 As System.Windows.Forms.Timer
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
  Friend WithEvents Button8 As System.Windows.Forms.Button
  Friend WithEvents Button7 As System.Windows.Forms.Button
  Friend WithEvents Button6 As System.Windows.Forms.Button
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Button5 As System.Windows.Forms.Button
  Friend WithEvents TB_DRANETRA_Debug As System.Windows.Forms.TextBox
  Friend WithEvents Button4 As System.Windows.Forms.Button
  Friend WithEvents Button3 As System.Windows.Forms.Button
  Friend WithEvents TB_ExLog As System.Windows.Forms.TextBox
  Friend WithEvents TB_Debug As System.Windows.Forms.TextBox
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxKanalNR As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxLZ As System.Windows.Forms.TextBox
  Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
  Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
