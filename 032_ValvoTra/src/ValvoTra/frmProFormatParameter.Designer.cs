using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmProFormatParameter : System.Windows.Forms.Form
	{
		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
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

		private System.ComponentModel.IContainer components;
		
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.lblDescription = new System.Windows.Forms.Label();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.nudValue = new System.Windows.Forms.NumericUpDown();
			this.txtValue = new System.Windows.Forms.TextBox();
			this.GroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudValue).BeginInit();
			this.SuspendLayout();
			// 
			//lblDescription
			// 
			this.lblDescription.Location = new System.Drawing.Point(6, 16);
			this.lblDescription.Name = "lblDescription";
			this.lblDescription.Size = new System.Drawing.Size(263, 33);
			this.lblDescription.TabIndex = 0;
			this.lblDescription.Text = "desc";
			// 
			//btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Enabled = false;
			this.btnOK.Image = My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(53, 87);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			//btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(167, 87);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			//GroupBox1
			// 
			this.GroupBox1.Controls.Add(this.nudValue);
			this.GroupBox1.Controls.Add(this.txtValue);
			this.GroupBox1.Controls.Add(this.lblDescription);
			this.GroupBox1.Location = new System.Drawing.Point(3, 3);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(272, 78);
			this.GroupBox1.TabIndex = 5;
			this.GroupBox1.TabStop = false;
			// 
			//nudValue
			// 
			this.nudValue.Location = new System.Drawing.Point(9, 52);
			this.nudValue.Name = "nudValue";
			this.nudValue.Size = new System.Drawing.Size(79, 20);
			this.nudValue.TabIndex = 3;
			this.nudValue.Visible = false;
			// 
			//txtValue
			// 
			this.txtValue.Location = new System.Drawing.Point(9, 51);
			this.txtValue.Name = "txtValue";
			this.txtValue.Size = new System.Drawing.Size(257, 20);
			this.txtValue.TabIndex = 4;
			this.txtValue.Visible = false;
			// 
			//frmProFormatParameter
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(284, 121);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "frmProFormatParameter";
			this.Text = "frmProFormatParameter";
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.nudValue).EndInit();
			this.ResumeLayout(false);
		}
		internal virtual System.Windows.Forms.Label lblDescription
		{
			get
			{
				return _lblDescription;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblDescription = value;
			}
		}
		private System.Windows.Forms.Label _lblDescription;
		
		internal virtual System.Windows.Forms.Button btnOK
		{
			get
			{
				return _btnOK;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler __btnOK_Click = this.btnOK_Click;
				if (_btnOK != null)
				{
					_btnOK.Click -= __btnOK_Click;
				}

				_btnOK = value;

				if (_btnOK != null)
				{
					_btnOK.Click += __btnOK_Click;
				}
			}
		}
		private System.Windows.Forms.Button _btnOK;
		
		internal virtual System.Windows.Forms.Button btnCancel
		{
			get
			{
				return _btnCancel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_btnCancel = value;
			}
		}
		private System.Windows.Forms.Button _btnCancel;
		
		internal virtual System.Windows.Forms.GroupBox GroupBox1
		{
			get
			{
				return _GroupBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_GroupBox1 = value;
			}
		}
		private System.Windows.Forms.GroupBox _GroupBox1;
		
		internal virtual System.Windows.Forms.NumericUpDown nudValue
		{
			get
			{
				return _nudValue;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_nudValue = value;
			}
		}
		private System.Windows.Forms.NumericUpDown _nudValue;
		
		internal virtual System.Windows.Forms.TextBox txtValue
		{
			get
			{
				return _txtValue;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler __txtValue_TextChanged = this.txtValue_TextChanged;
				KeyPressEventHandler __txtValue_KeyPress = this.txtValue_KeyPress;
				if (_txtValue != null)
				{
					_txtValue.TextChanged -= __txtValue_TextChanged;
					_txtValue.KeyPress -= __txtValue_KeyPress;
				}

				_txtValue = value;

				if (_txtValue != null)
				{
					_txtValue.TextChanged += __txtValue_TextChanged;
					_txtValue.KeyPress += __txtValue_KeyPress;
				}
			}
		}
		private System.Windows.Forms.TextBox _txtValue;
	}
}
