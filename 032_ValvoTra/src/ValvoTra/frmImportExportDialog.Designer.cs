using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmImportExportDialog : System.Windows.Forms.Form
	{
		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.NumericUpDown2 = new System.Windows.Forms.NumericUpDown();
            this.Label1 = new System.Windows.Forms.Label();
            this.NumericUpDown1 = new System.Windows.Forms.NumericUpDown();
            this.RadioButton4 = new System.Windows.Forms.RadioButton();
            this.RadioButton3 = new System.Windows.Forms.RadioButton();
            this.Button2 = new System.Windows.Forms.Button();
            this.TextBox1 = new System.Windows.Forms.TextBox();
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.NumericUpDown3 = new System.Windows.Forms.NumericUpDown();
            this.RadioButton1 = new System.Windows.Forms.RadioButton();
            this.RadioButton2 = new System.Windows.Forms.RadioButton();
            this.CheckBox1 = new System.Windows.Forms.CheckBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.GroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.NumericUpDown2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.NumericUpDown1).BeginInit();
            this.GroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.NumericUpDown3).BeginInit();
            this.SuspendLayout();
            //
            //GroupBox1
            //
            this.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.GroupBox1.Controls.Add(this.NumericUpDown2);
            this.GroupBox1.Controls.Add(this.Label1);
            this.GroupBox1.Controls.Add(this.NumericUpDown1);
            this.GroupBox1.Controls.Add(this.RadioButton4);
            this.GroupBox1.Controls.Add(this.RadioButton3);
            this.GroupBox1.Location = new System.Drawing.Point(12, 12);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(182, 100);
            this.GroupBox1.TabIndex = 2;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "*frmVDFExcelExport_GroupSelection";
            //
            //NumericUpDown2
            //
            this.NumericUpDown2.Location = new System.Drawing.Point(95, 74);
            this.NumericUpDown2.Maximum = new decimal(new int[] {
        255,
        0,
        0,
        0});
            this.NumericUpDown2.Name = "NumericUpDown2";
            this.NumericUpDown2.Size = new System.Drawing.Size(53, 20);
            this.NumericUpDown2.TabIndex = 350;
            this.NumericUpDown2.Value = new decimal(new int[] {
        255,
        0,
        0,
        0});
            //
            //Label1
            //
            this.Label1.AutoSize = true;
            this.Label1.Location = new System.Drawing.Point(23, 76);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(156, 13);
            this.Label1.TabIndex = 300;
            this.Label1.Text = "*frmVDFExcelExport_EndGroup";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //NumericUpDown1
            //
            this.NumericUpDown1.Location = new System.Drawing.Point(94, 41);
            this.NumericUpDown1.Maximum = new decimal(new int[] {
        255,
        0,
        0,
        0});
            this.NumericUpDown1.Name = "NumericUpDown1";
            this.NumericUpDown1.Size = new System.Drawing.Size(53, 20);
            this.NumericUpDown1.TabIndex = 250;
            //
            //RadioButton4
            //
            this.RadioButton4.AutoSize = true;
            this.RadioButton4.Location = new System.Drawing.Point(6, 41);
            this.RadioButton4.Name = "RadioButton4";
            this.RadioButton4.Size = new System.Drawing.Size(177, 17);
            this.RadioButton4.TabIndex = 200;
            this.RadioButton4.TabStop = true;
            this.RadioButton4.Text = "*frmVDFExcelExport_StartGroup";
            this.RadioButton4.UseVisualStyleBackColor = true;
            //
            //RadioButton3
            //
            this.RadioButton3.AutoSize = true;
            this.RadioButton3.Checked = true;
            this.RadioButton3.Location = new System.Drawing.Point(6, 18);
            this.RadioButton3.Name = "RadioButton3";
            this.RadioButton3.Size = new System.Drawing.Size(171, 17);
            this.RadioButton3.TabIndex = 100;
            this.RadioButton3.TabStop = true;
            this.RadioButton3.Text = "*frmVDFExcelExport_AllGroups";
            this.RadioButton3.UseVisualStyleBackColor = true;
            //
            //Button2
            //
            this.Button2.Location = new System.Drawing.Point(355, 118);
            this.Button2.Name = "Button2";
            this.Button2.Size = new System.Drawing.Size(26, 23);
            this.Button2.TabIndex = 700;
            this.Button2.Text = "...";
            this.Button2.UseVisualStyleBackColor = true;
            //
            //TextBox1
            //
            this.TextBox1.Location = new System.Drawing.Point(12, 120);
            this.TextBox1.Name = "TextBox1";
            this.TextBox1.Size = new System.Drawing.Size(337, 20);
            this.TextBox1.TabIndex = 600;
            //
            //GroupBox2
            //
            this.GroupBox2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.GroupBox2.Controls.Add(this.NumericUpDown3);
            this.GroupBox2.Controls.Add(this.RadioButton1);
            this.GroupBox2.Controls.Add(this.RadioButton2);
            this.GroupBox2.Location = new System.Drawing.Point(197, 12);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(182, 100);
            this.GroupBox2.TabIndex = 12;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "*frmImportExportDialog_GruppenVerschiebung";
            //
            //NumericUpDown3
            //
            this.NumericUpDown3.Location = new System.Drawing.Point(94, 41);
            this.NumericUpDown3.Maximum = new decimal(new int[] {
        255,
        0,
        0,
        0});
            this.NumericUpDown3.Name = "NumericUpDown3";
            this.NumericUpDown3.Size = new System.Drawing.Size(53, 20);
            this.NumericUpDown3.TabIndex = 550;
            //
            //RadioButton1
            //
            this.RadioButton1.AutoSize = true;
            this.RadioButton1.Location = new System.Drawing.Point(6, 41);
            this.RadioButton1.Name = "RadioButton1";
            this.RadioButton1.Size = new System.Drawing.Size(203, 17);
            this.RadioButton1.TabIndex = 500;
            this.RadioButton1.TabStop = true;
            this.RadioButton1.Text = "*frmImportExportDialog_Verschiebung";
            this.RadioButton1.UseVisualStyleBackColor = true;
            //
            //RadioButton2
            //
            this.RadioButton2.AutoSize = true;
            this.RadioButton2.Checked = true;
            this.RadioButton2.Location = new System.Drawing.Point(6, 18);
            this.RadioButton2.Name = "RadioButton2";
            this.RadioButton2.Size = new System.Drawing.Size(234, 17);
            this.RadioButton2.TabIndex = 400;
            this.RadioButton2.TabStop = true;
            this.RadioButton2.Text = "**frmImportExportDialog_KeineVerschiebung";
            this.RadioButton2.UseVisualStyleBackColor = true;
            //
            //CheckBox1
            //
            this.CheckBox1.AutoSize = true;
            this.CheckBox1.Checked = true;
            this.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.CheckBox1.Location = new System.Drawing.Point(212, 179);
            this.CheckBox1.Name = "CheckBox1";
            this.CheckBox1.Size = new System.Drawing.Size(167, 17);
            this.CheckBox1.TabIndex = 701;
            this.CheckBox1.Text = "Fenster nach Ok verstecken?";
            this.CheckBox1.UseVisualStyleBackColor = true;
            this.CheckBox1.Visible = false;
            //
            //btnCancel
            //
            this.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(273, 206);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 703;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(18, 206);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 702;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            //frmImportExportDialog
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(391, 247);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.CheckBox1);
            this.Controls.Add(this.GroupBox2);
            this.Controls.Add(this.TextBox1);
            this.Controls.Add(this.Button2);
            this.Controls.Add(this.GroupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmImportExportDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "*frmVDFExcelExport_Header";
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.frmImportExportDialog_HelpRequested);
            this.Load += new System.EventHandler(this.frmImportExportDialog_Load);
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.NumericUpDown2).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.NumericUpDown1).EndInit();
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.NumericUpDown3).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		private System.Windows.Forms.GroupBox _GroupBox1;

        internal virtual System.Windows.Forms.GroupBox GroupBox1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _GroupBox1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _GroupBox1 = value; }
        }
        private System.Windows.Forms.NumericUpDown _NumericUpDown2;

        internal virtual System.Windows.Forms.NumericUpDown NumericUpDown2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _NumericUpDown2; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.NumericUpDown_Enter;
                if (_NumericUpDown2 != null)
                {
                    _NumericUpDown2.Enter -= EventHandler1;
                }
                _NumericUpDown2 = value;
                if (_NumericUpDown2 != null)
                {
                    _NumericUpDown2.Enter += EventHandler1;
                }
            }
        }
        private System.Windows.Forms.Label _Label1;

        internal virtual System.Windows.Forms.Label Label1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _Label1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _Label1 = value; }
        }
        private System.Windows.Forms.NumericUpDown _NumericUpDown1;

        internal virtual System.Windows.Forms.NumericUpDown NumericUpDown1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _NumericUpDown1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.NumericUpDown_Enter;
                if (_NumericUpDown1 != null)
                {
                    _NumericUpDown1.Enter -= EventHandler1;
                }
                _NumericUpDown1 = value;
                if (_NumericUpDown1 != null)
                {
                    _NumericUpDown1.Enter += EventHandler1;
                }
            }
        }
        private System.Windows.Forms.RadioButton _RadioButton4;

        internal virtual System.Windows.Forms.RadioButton RadioButton4
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _RadioButton4; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _RadioButton4 = value; }
        }
        private System.Windows.Forms.RadioButton _RadioButton3;

        internal virtual System.Windows.Forms.RadioButton RadioButton3
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _RadioButton3; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.RadioButton3_CheckedChanged;
                if (_RadioButton3 != null)
                {
                    _RadioButton3.CheckedChanged -= EventHandler1;
                }
                _RadioButton3 = value;
                if (_RadioButton3 != null)
                {
                    _RadioButton3.CheckedChanged += EventHandler1;
                }
            }
        }
        private System.Windows.Forms.Button _Button2;

        internal virtual System.Windows.Forms.Button Button2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _Button2; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.Button2_Click;
                if (_Button2 != null)
                {
                    _Button2.Click -= EventHandler1;
                }
                _Button2 = value;
                if (_Button2 != null)
                {
                    _Button2.Click += EventHandler1;
                }
            }
        }
        private System.Windows.Forms.TextBox _TextBox1;

        internal virtual System.Windows.Forms.TextBox TextBox1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _TextBox1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.TextBox1_TextChanged;
                if (_TextBox1 != null)
                {
                    _TextBox1.TextChanged -= EventHandler1;
                }
                _TextBox1 = value;
                if (_TextBox1 != null)
                {
                    _TextBox1.TextChanged += EventHandler1;
                }
            }
        }
        private System.Windows.Forms.GroupBox _GroupBox2;

        internal virtual System.Windows.Forms.GroupBox GroupBox2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _GroupBox2; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _GroupBox2 = value; }
        }
        private System.Windows.Forms.NumericUpDown _NumericUpDown3;

        internal virtual System.Windows.Forms.NumericUpDown NumericUpDown3
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _NumericUpDown3; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.NumericUpDown3_Enter;
                System.EventHandler EventHandler2 = this.NumericUpDown3_ValueChanged;
                if (_NumericUpDown3 != null)
                {
                    _NumericUpDown3.Enter -= EventHandler1;
                    _NumericUpDown3.ValueChanged -= EventHandler2;
                }
                _NumericUpDown3 = value;
                if (_NumericUpDown3 != null)
                {
                    _NumericUpDown3.Enter += EventHandler1;
                    _NumericUpDown3.ValueChanged += EventHandler2;
                }
            }
        }
        private System.Windows.Forms.RadioButton _RadioButton1;

        internal virtual System.Windows.Forms.RadioButton RadioButton1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _RadioButton1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _RadioButton1 = value; }
        }
        private System.Windows.Forms.RadioButton _RadioButton2;

        internal virtual System.Windows.Forms.RadioButton RadioButton2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _RadioButton2; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _RadioButton2 = value; }
        }
        private System.Windows.Forms.CheckBox _CheckBox1;

        internal virtual System.Windows.Forms.CheckBox CheckBox1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _CheckBox1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _CheckBox1 = value; }
        }
        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.Button btnCancel
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _btnCancel; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= EventHandler1;
                }
                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += EventHandler1;
                }
            }
        }
        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnOK
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _btnOK; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.EventHandler EventHandler1 = this.btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= EventHandler1;
                }
                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += EventHandler1;
                }
            }
        }
	}
}
