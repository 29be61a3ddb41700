using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;


namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmPrjExists : System.Windows.Forms.Form
	{

		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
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
			this.picImage = new System.Windows.Forms.PictureBox();
			this.lblQuestion = new System.Windows.Forms.Label();
			this.btnYes = new System.Windows.Forms.Button();
			this.btnNo = new System.Windows.Forms.Button();
			this.btnRename = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.picImage)).BeginInit();
			this.SuspendLayout();
			// 
			// picImage
			// 
			this.picImage.Image = global::ValvoTra.My.Resources.Resources._32x32_0031_Hilfe;
			this.picImage.InitialImage = null;
			this.picImage.Location = new System.Drawing.Point(12, 10);
			this.picImage.Name = "picImage";
			this.picImage.Size = new System.Drawing.Size(34, 35);
			this.picImage.TabIndex = 0;
			this.picImage.TabStop = false;
			// 
			// lblQuestion
			// 
			this.lblQuestion.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.lblQuestion.Location = new System.Drawing.Point(52, 10);
			this.lblQuestion.Name = "lblQuestion";
			this.lblQuestion.Size = new System.Drawing.Size(446, 35);
			this.lblQuestion.TabIndex = 1;
			this.lblQuestion.Text = "Label1";
			// 
			// btnYes
			// 
			this.btnYes.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
			this.btnYes.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnYes.Location = new System.Drawing.Point(48, 55);
			this.btnYes.Name = "btnYes";
			this.btnYes.Size = new System.Drawing.Size(108, 29);
			this.btnYes.TabIndex = 1;
			this.btnYes.Text = "*Yes";
			this.btnYes.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnYes.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnYes.UseVisualStyleBackColor = true;
			// 
			// btnNo
			// 
			this.btnNo.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.btnNo.DialogResult = System.Windows.Forms.DialogResult.No;
			this.btnNo.Image = global::ValvoTra.My.Resources.Resources.no;
			this.btnNo.Location = new System.Drawing.Point(162, 55);
			this.btnNo.Name = "btnNo";
			this.btnNo.Size = new System.Drawing.Size(108, 29);
			this.btnNo.TabIndex = 2;
			this.btnNo.Text = "*No";
			this.btnNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnNo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnNo.UseVisualStyleBackColor = true;
			// 
			// btnRename
			// 
			this.btnRename.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.btnRename.Image = global::ValvoTra.My.Resources.Resources.rename;
			this.btnRename.Location = new System.Drawing.Point(276, 55);
			this.btnRename.Name = "btnRename";
			this.btnRename.Size = new System.Drawing.Size(108, 29);
			this.btnRename.TabIndex = 3;
			this.btnRename.Text = "*Rename";
			this.btnRename.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnRename.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnRename.UseVisualStyleBackColor = true;
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(390, 55);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// frmPrjExists
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(505, 90);
			this.Controls.Add(this.btnRename);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnYes);
			this.Controls.Add(this.btnNo);
			this.Controls.Add(this.lblQuestion);
			this.Controls.Add(this.picImage);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(511, 122);
			this.Name = "frmPrjExists";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "frmPrjExists";
			((System.ComponentModel.ISupportInitialize)(this.picImage)).EndInit();
			this.ResumeLayout(false);
		}
		internal virtual System.Windows.Forms.PictureBox picImage {
			get { return _picImage; }
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _picImage = value; }
		}
		private System.Windows.Forms.PictureBox _picImage;
		internal virtual System.Windows.Forms.Label lblQuestion {
			get { return _lblQuestion; }
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblQuestion = value; }
		}
		private System.Windows.Forms.Label _lblQuestion;
		internal virtual System.Windows.Forms.Button btnYes {
			get { return _btnYes; }
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnYes_Click;
				if (_btnYes != null) {
					_btnYes.Click -= eventHandler;
				}
				_btnYes = value;
				if (_btnYes != null) {
					_btnYes.Click += eventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnYes;
		internal virtual System.Windows.Forms.Button btnNo {
			get { return _btnNo; }
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnNo_Click;
				if (_btnNo != null) {
					_btnNo.Click -= eventHandler;
				}
				_btnNo = value;
				if (_btnNo != null) {
					_btnNo.Click += eventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnNo;
		internal virtual System.Windows.Forms.Button btnRename {
			get { return _btnRename; }
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnRename_Click;
				if (_btnRename != null) {
					_btnRename.Click -= eventHandler;
				}
				_btnRename = value;
				if (_btnRename != null) {
					_btnRename.Click += eventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnRename;
		internal virtual System.Windows.Forms.Button btnCancel {
			get { return _btnCancel; }
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnCancel_Click;
				if (_btnCancel != null) {
					_btnCancel.Click -= eventHandler;
				}
				_btnCancel = value;
				if (_btnCancel != null) {
					_btnCancel.Click += eventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnCancel;
	}
}
