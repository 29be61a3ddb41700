using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmColorPaletteManager : Form
	{
		// Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		// Required by the Windows Form Designer
		private IContainer components;

		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmColorPaletteManager));
            this.lstPalettes = new System.Windows.Forms.ListBox();
            this.txtPaletteName = new System.Windows.Forms.TextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lstPalettes
            // 
            this.lstPalettes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lstPalettes.Location = new System.Drawing.Point(0, 20);
            this.lstPalettes.Name = "lstPalettes";
            this.lstPalettes.Size = new System.Drawing.Size(273, 108);
            this.lstPalettes.TabIndex = 0;
            // 
            // txtPaletteName
            // 
            this.txtPaletteName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtPaletteName.Location = new System.Drawing.Point(0, 0);
            this.txtPaletteName.Name = "txtPaletteName";
            this.txtPaletteName.Size = new System.Drawing.Size(273, 20);
            this.txtPaletteName.TabIndex = 1;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources._24_em_cross;
            this.btnCancel.Location = new System.Drawing.Point(136, 134);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(137, 40);
            this.btnCancel.TabIndex = 66;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(-1, 134);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(137, 40);
            this.btnOK.TabIndex = 65;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // frmColorPaletteManager
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(273, 175);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtPaletteName);
            this.Controls.Add(this.lstPalettes);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmColorPaletteManager";
            this.Text = "*frmColorPaletteManager";
            this.TopMost = true;
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		internal virtual System.Windows.Forms.ListBox lstPalettes {
			get { return _lstPalettes; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler obj = this.lstPalettes_SelectedIndexChanged;
				if (_lstPalettes != null) {
					_lstPalettes.SelectedIndexChanged -= obj;
				}
				_lstPalettes = value;
				if (_lstPalettes != null) {
					_lstPalettes.SelectedIndexChanged += obj;
				}
			}
		}
		private System.Windows.Forms.ListBox _lstPalettes;

		internal virtual System.Windows.Forms.TextBox txtPaletteName {
			get { return _txtPaletteName; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler obj = this.txtPaletteName_TextChanged;
				if (_txtPaletteName != null) {
					_txtPaletteName.TextChanged -= obj;
				}
				_txtPaletteName = value;
				if (_txtPaletteName != null) {
					_txtPaletteName.TextChanged += obj;
				}
			}
		}
		private System.Windows.Forms.TextBox _txtPaletteName;
		internal virtual System.Windows.Forms.Button btnCancel {
			get { return _btnCancel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_btnCancel = value;
			}
		}
		private System.Windows.Forms.Button _btnCancel;
		internal virtual System.Windows.Forms.Button btnOK {
			get { return _btnOK; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_btnOK = value;
			}
		}
		private System.Windows.Forms.Button _btnOK;
	}
}
