using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmEditIniFile : System.Windows.Forms.Form
	{

		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;
		//Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
		//Das Bearbeiten ist mit dem Windows Form-Designer möglich.
		//Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.txtINIFile = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(311, 303);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(193, 303);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// txtINIFile
			// 
			this.txtINIFile.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.txtINIFile.Location = new System.Drawing.Point(0, 0);
			this.txtINIFile.Multiline = true;
			this.txtINIFile.Name = "txtINIFile";
			this.txtINIFile.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.txtINIFile.Size = new System.Drawing.Size(421, 297);
			this.txtINIFile.TabIndex = 5;
			// 
			// frmEditIniFile
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(421, 338);
			this.Controls.Add(this.txtINIFile);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.KeyPreview = true;
			this.Name = "frmEditIniFile";
			this.ShowInTaskbar = false;
			this.Text = "frmEditIniFile";
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		internal virtual Button btnCancel
		{
			get { return _btnCancel; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.btnCancel_Click;
				if (_btnCancel != null)
				{
					_btnCancel.Click -= EventHandler;
				}

				_btnCancel = value;
				if (_btnCancel != null)
				{
					_btnCancel.Click += EventHandler;
				}
			}
		}
		private Button _btnCancel;

		internal virtual Button btnOK
		{
			get { return _btnOK; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler EventHandler = this.btnOK_Click;
				if (_btnOK != null)
				{
					_btnOK.Click -= EventHandler;
				}

				_btnOK = value;
				if (_btnOK != null)
				{
					_btnOK.Click += EventHandler;
				}
			}
		}
		private Button _btnOK;

		internal virtual TextBox txtINIFile
		{
			get { return _txtINIFile; }

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtINIFile = value;
			}
		}
		private TextBox _txtINIFile;
	}
}
