using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmSearchBacNet : System.Windows.Forms.Form
	{
		
		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;

        //Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        //Sie kann mit dem Windows Form-Designer modifiziert werden.  
        //Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.txtSearch = new System.Windows.Forms.TextBox();
			this.btnSearch = new System.Windows.Forms.Button();
			this.grpSearch = new System.Windows.Forms.GroupBox();
			this.grpSearch.SuspendLayout();
			this.SuspendLayout();
			//
			//txtSearch
			//
			this.txtSearch.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.txtSearch.Location = new System.Drawing.Point(6, 19);
			this.txtSearch.Name = "txtSearch";
			this.txtSearch.Size = new System.Drawing.Size(209, 20);
			this.txtSearch.TabIndex = 0;
			//
			//btnSearch
			//
			this.btnSearch.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnSearch.Enabled = false;
			this.btnSearch.Location = new System.Drawing.Point(125, 55);
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Size = new System.Drawing.Size(96, 20);
			this.btnSearch.TabIndex = 1;
			this.btnSearch.Text = "*frmSearch_btnContinueSearch";
			this.btnSearch.UseVisualStyleBackColor = true;
			//
			//grpSearch
			//
			this.grpSearch.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.grpSearch.Controls.Add(this.txtSearch);
			this.grpSearch.Location = new System.Drawing.Point(6, 6);
			this.grpSearch.Name = "grpSearch";
			this.grpSearch.Size = new System.Drawing.Size(221, 52);
			this.grpSearch.TabIndex = 10;
			this.grpSearch.TabStop = false;
			this.grpSearch.Text = "*frmSearch_grpSearch";
			//
			//frmSearch
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(234, 87);
			this.Controls.Add(this.grpSearch);
			this.Controls.Add(this.btnSearch);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.KeyPreview = true;
			this.MaximumSize = new System.Drawing.Size(800, 126);
			this.MinimumSize = new System.Drawing.Size(250, 126);
			this.Name = "frmSearch";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.Text = "*frmSearch";
			this.TopMost = true;
			this.grpSearch.ResumeLayout(false);
			this.grpSearch.PerformLayout();
			this.ResumeLayout(false);
		}

		[AccessedThroughProperty("txtSearch")]
		private TextBox _txtSearch;
		[AccessedThroughProperty("btnSearch")]
		private Button _btnSearch;
		[AccessedThroughProperty("grpSearch")]
		private GroupBox _grpSearch;

		internal virtual TextBox txtSearch
		{
			get { return _txtSearch; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = txtSearch_TextChanged;
				if (_txtSearch != null) {
					_txtSearch.TextChanged -= handler;
				}
				_txtSearch = value;
				if (_txtSearch != null) {
					_txtSearch.TextChanged += handler;
				}
			}
		}

		internal virtual Button btnSearch
		{
			get { return _btnSearch; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = btnSearch_Click;
				if (_btnSearch != null) {
					_btnSearch.Click -= handler;
				}
				_btnSearch = value;
				if (_btnSearch != null) {
					_btnSearch.Click += handler;
				}
			}
		}

		internal virtual GroupBox grpSearch
		{
			get { return _grpSearch; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpSearch = value; }
		}
	}
	
}
