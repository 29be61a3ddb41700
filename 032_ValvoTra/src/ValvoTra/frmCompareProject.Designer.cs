using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmCompareProject : global::System.Windows.Forms.Form
	{
		//Form overrides dispose to clean up the component list.
		[global::System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components is not null) {
					components.Dispose();
				}
			}
			finally {
				base.Dispose(disposing);
			}
		}

		//Required by the Windows Form Designer
		private global::System.ComponentModel.IContainer components;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[global::System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			var dataGridViewCellStyle1 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle2 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle3 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle4 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle5 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle6 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle7 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle8 = new global::System.Windows.Forms.DataGridViewCellStyle();
			var dataGridViewCellStyle9 = new global::System.Windows.Forms.DataGridViewCellStyle();
			dgvFiles = new global::System.Windows.Forms.DataGridView();
			clmFilename = new global::System.Windows.Forms.DataGridViewTextBoxColumn();
			clmRemoteSize = new global::System.Windows.Forms.DataGridViewTextBoxColumn();
			clmLocalSize = new global::System.Windows.Forms.DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn1 = new global::System.Windows.Forms.DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn2 = new global::System.Windows.Forms.DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn3 = new global::System.Windows.Forms.DataGridViewTextBoxColumn();
			((global::System.ComponentModel.ISupportInitialize)dgvFiles).BeginInit();
			SuspendLayout();
			// 
			// dgvFiles
			// 
			dgvFiles.AllowUserToAddRows = false;
			dgvFiles.AllowUserToDeleteRows = false;
			dgvFiles.AllowUserToResizeRows = false;
			dgvFiles.Anchor = ((global::System.Windows.Forms.AnchorStyles)((((global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom) | global::System.Windows.Forms.AnchorStyles.Left) | global::System.Windows.Forms.AnchorStyles.Right)));
			dgvFiles.AutoSizeColumnsMode = global::System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
			dataGridViewCellStyle1.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle1.BackColor = global::System.Drawing.SystemColors.Control;
			dataGridViewCellStyle1.Font = new global::System.Drawing.Font("Microsoft Sans Serif", 8.25f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
			dataGridViewCellStyle1.ForeColor = global::System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle1.SelectionBackColor = global::System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle1.SelectionForeColor = global::System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = global::System.Windows.Forms.DataGridViewTriState.False;
			dgvFiles.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			dgvFiles.ColumnHeadersHeightSizeMode = global::System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dgvFiles.Columns.AddRange(new global::System.Windows.Forms.DataGridViewColumn[] { clmFilename, clmRemoteSize, clmLocalSize });
			dgvFiles.Location = new global::System.Drawing.Point(0, 0);
			dgvFiles.MultiSelect = false;
			dgvFiles.Name = "dgvFiles";
			dgvFiles.ReadOnly = true;
			dataGridViewCellStyle2.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
			dataGridViewCellStyle2.BackColor = global::System.Drawing.SystemColors.Control;
			dataGridViewCellStyle2.Font = new global::System.Drawing.Font("Microsoft Sans Serif", 8.25f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
			dataGridViewCellStyle2.ForeColor = global::System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle2.SelectionBackColor = global::System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle2.SelectionForeColor = global::System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle2.WrapMode = global::System.Windows.Forms.DataGridViewTriState.True;
			dgvFiles.RowHeadersDefaultCellStyle = dataGridViewCellStyle2;
			dgvFiles.RowHeadersWidthSizeMode = global::System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
			dataGridViewCellStyle3.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dgvFiles.RowsDefaultCellStyle = dataGridViewCellStyle3;
			dgvFiles.RowTemplate.DefaultCellStyle.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dgvFiles.RowTemplate.DefaultCellStyle.SelectionBackColor = global::System.Drawing.Color.White;
			dgvFiles.RowTemplate.DefaultCellStyle.SelectionForeColor = global::System.Drawing.SystemColors.ControlText;
			dgvFiles.SelectionMode = global::System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
			dgvFiles.Size = new global::System.Drawing.Size(470, 269);
			dgvFiles.StandardTab = true;
			dgvFiles.TabIndex = 0;
			// 
			// clmFilename
			// 
			dataGridViewCellStyle4.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle4.WrapMode = global::System.Windows.Forms.DataGridViewTriState.False;
			clmFilename.DefaultCellStyle = dataGridViewCellStyle4;
			clmFilename.HeaderText = "*frmCompareProject_colFilename";
			clmFilename.Name = "clmFilename";
			clmFilename.ReadOnly = true;
			clmFilename.Width = 187;
			// 
			// clmRemoteSize
			// 
			dataGridViewCellStyle5.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle5.WrapMode = global::System.Windows.Forms.DataGridViewTriState.False;
			clmRemoteSize.DefaultCellStyle = dataGridViewCellStyle5;
			clmRemoteSize.HeaderText = "*frmCompareProject_colRemoteSize";
			clmRemoteSize.Name = "clmRemoteSize";
			clmRemoteSize.ReadOnly = true;
			clmRemoteSize.Width = 202;
			// 
			// clmLocalSize
			// 
			dataGridViewCellStyle6.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle6.WrapMode = global::System.Windows.Forms.DataGridViewTriState.False;
			clmLocalSize.DefaultCellStyle = dataGridViewCellStyle6;
			clmLocalSize.HeaderText = "*frmCompareProject_colLocalSize";
			clmLocalSize.Name = "clmLocalSize";
			clmLocalSize.ReadOnly = true;
			clmLocalSize.Width = 191;
			// 
			// DataGridViewTextBoxColumn1
			// 
			dataGridViewCellStyle7.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn1.DefaultCellStyle = dataGridViewCellStyle7;
			DataGridViewTextBoxColumn1.HeaderText = "Filename";
			DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			DataGridViewTextBoxColumn1.ReadOnly = true;
			DataGridViewTextBoxColumn1.Width = 74;
			// 
			// DataGridViewTextBoxColumn2
			// 
			dataGridViewCellStyle8.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle8;
			DataGridViewTextBoxColumn2.HeaderText = "clmRemoteSize";
			DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
			DataGridViewTextBoxColumn2.ReadOnly = true;
			DataGridViewTextBoxColumn2.Width = 105;
			// 
			// DataGridViewTextBoxColumn3
			// 
			dataGridViewCellStyle9.Alignment = global::System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn3.DefaultCellStyle = dataGridViewCellStyle9;
			DataGridViewTextBoxColumn3.HeaderText = "LocalSize";
			DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
			DataGridViewTextBoxColumn3.ReadOnly = true;
			DataGridViewTextBoxColumn3.Width = 78;
			// 
			// frmCompareProject
			// 
			AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
			AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
			BackColor = global::System.Drawing.Color.FromArgb(Conversions.ToInteger(Conversions.ToByte(222)), Conversions.ToInteger(Conversions.ToByte(222)), Conversions.ToInteger(Conversions.ToByte(222)));
			ClientSize = new global::System.Drawing.Size(470, 268);
			Controls.Add(dgvFiles);
			KeyPreview = true;
			Name = "frmCompareProject";
			ShowIcon = false;
			ShowInTaskbar = false;
			StartPosition = global::System.Windows.Forms.FormStartPosition.Manual;
			Text = "*frmCompareProject";
			((global::System.ComponentModel.ISupportInitialize)dgvFiles).EndInit();
			ResumeLayout(false);
		}

		internal virtual global::System.Windows.Forms.DataGridView dgvFiles { get; set; }
		internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 { get; set; }
		internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2 { get; set; }
		internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn3 { get; set; }
		internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn clmFilename { get; set; }
		internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn clmRemoteSize { get; set; }
		internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn clmLocalSize { get; set; }
	}
}
