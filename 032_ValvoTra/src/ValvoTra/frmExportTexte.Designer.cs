using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Microsoft.VisualBasic.CompilerServices.ProjectData;
using static Microsoft.VisualBasic.CompilerServices.Utils;
using System.Collections.Generic;
using System.ComponentModel;
using JalneLia;
using static JalneLia.Structs;


namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmExportTexte : System.Windows.Forms.Form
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

		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;

		//Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
		//Das Bearbeiten ist mit dem Windows Form-Designer möglich.
		//Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.DataGridView1 = new System.Windows.Forms.DataGridView();
			this.TableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.Cancel_Button = new System.Windows.Forms.Button();
			this.OK_Button = new System.Windows.Forms.Button();
			this.RadioButton2 = new System.Windows.Forms.RadioButton();
			this.Button1 = new System.Windows.Forms.Button();
			this.RadioButton1 = new System.Windows.Forms.RadioButton();
			this.TextBox1 = new System.Windows.Forms.TextBox();
			this.CheckedListBox1 = new System.Windows.Forms.CheckedListBox();
			this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.PreviewColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.GroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.DataGridView1).BeginInit();
			this.TableLayoutPanel1.SuspendLayout();
			this.SuspendLayout();
			//
			//GroupBox1
			//
			this.GroupBox1.Controls.Add(this.DataGridView1);
			this.GroupBox1.Controls.Add(this.TableLayoutPanel1);
			this.GroupBox1.Controls.Add(this.RadioButton2);
			this.GroupBox1.Controls.Add(this.Button1);
			this.GroupBox1.Controls.Add(this.RadioButton1);
			this.GroupBox1.Controls.Add(this.TextBox1);
			this.GroupBox1.Controls.Add(this.CheckedListBox1);
			this.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.GroupBox1.Location = new System.Drawing.Point(0, 0);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(630, 279);
			this.GroupBox1.TabIndex = 0;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "GroupBox1";
			//
			//DataGridView1
			//
			this.DataGridView1.AllowUserToAddRows = false;
			this.DataGridView1.AllowUserToDeleteRows = false;
			this.DataGridView1.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader;
			this.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.DataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.PreviewColumn });
			this.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
			this.DataGridView1.Location = new System.Drawing.Point(392, 17);
			this.DataGridView1.Name = "DataGridView1";
			this.DataGridView1.ReadOnly = true;
			this.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
			this.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.DataGridView1.Size = new System.Drawing.Size(226, 251);
			this.DataGridView1.TabIndex = 1;
			this.DataGridView1.Visible = false;
			//
			//TableLayoutPanel1
			//
			this.TableLayoutPanel1.ColumnCount = 2;
			this.TableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0F));
			this.TableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0F));
			this.TableLayoutPanel1.Controls.Add(this.Cancel_Button, 1, 0);
			this.TableLayoutPanel1.Controls.Add(this.OK_Button, 0, 0);
			this.TableLayoutPanel1.Location = new System.Drawing.Point(12, 225);
			this.TableLayoutPanel1.Name = "TableLayoutPanel1";
			this.TableLayoutPanel1.RowCount = 1;
			this.TableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0F));
			this.TableLayoutPanel1.Size = new System.Drawing.Size(369, 33);
			this.TableLayoutPanel1.TabIndex = 5;
			//
			//Cancel_Button
			//
			this.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Cancel_Button.Location = new System.Drawing.Point(243, 5);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.Size = new System.Drawing.Size(67, 23);
			this.Cancel_Button.TabIndex = 900;
			this.Cancel_Button.Text = "*frmVDFExcelExport_CancelBtn";
			//
			//OK_Button
			//
			this.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.OK_Button.Location = new System.Drawing.Point(58, 5);
			this.OK_Button.Name = "OK_Button";
			this.OK_Button.Size = new System.Drawing.Size(67, 23);
			this.OK_Button.TabIndex = 800;
			this.OK_Button.Text = "*frmVDFExcelExport_OkBtn";
			//
			//RadioButton2
			//
			this.RadioButton2.AutoSize = true;
			this.RadioButton2.Location = new System.Drawing.Point(6, 43);
			this.RadioButton2.Name = "RadioButton2";
			this.RadioButton2.Size = new System.Drawing.Size(90, 17);
			this.RadioButton2.TabIndex = 2;
			this.RadioButton2.TabStop = true;
			this.RadioButton2.Text = "RadioButton2";
			this.RadioButton2.UseVisualStyleBackColor = true;
			//
			//Button1
			//
			this.Button1.Location = new System.Drawing.Point(355, 196);
			this.Button1.Name = "Button1";
			this.Button1.Size = new System.Drawing.Size(26, 23);
			this.Button1.TabIndex = 2;
			this.Button1.Text = "...";
			this.Button1.UseVisualStyleBackColor = true;
			//
			//RadioButton1
			//
			this.RadioButton1.AutoSize = true;
			this.RadioButton1.Location = new System.Drawing.Point(7, 20);
			this.RadioButton1.Name = "RadioButton1";
			this.RadioButton1.Size = new System.Drawing.Size(90, 17);
			this.RadioButton1.TabIndex = 1;
			this.RadioButton1.TabStop = true;
			this.RadioButton1.Text = "RadioButton1";
			this.RadioButton1.UseVisualStyleBackColor = true;
			//
			//TextBox1
			//
			this.TextBox1.Location = new System.Drawing.Point(12, 196);
			this.TextBox1.Name = "TextBox1";
			this.TextBox1.Size = new System.Drawing.Size(337, 20);
			this.TextBox1.TabIndex = 1;
			//
			//CheckedListBox1
			//
			this.CheckedListBox1.FormattingEnabled = true;
			this.CheckedListBox1.Items.AddRange(new object[] { "" });
			this.CheckedListBox1.Location = new System.Drawing.Point(161, 17);
			this.CheckedListBox1.Name = "CheckedListBox1";
			this.CheckedListBox1.Size = new System.Drawing.Size(220, 169);
			this.CheckedListBox1.TabIndex = 0;
			//
			//DataGridViewTextBoxColumn1
			//
			this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.DataGridViewTextBoxColumn1.Frozen = true;
			this.DataGridViewTextBoxColumn1.HeaderText = "Vorschau";
			this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			this.DataGridViewTextBoxColumn1.ReadOnly = true;
			//
			//PreviewColumn
			//
			this.PreviewColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.PreviewColumn.HeaderText = "Vorschau";
			this.PreviewColumn.Name = "PreviewColumn";
			this.PreviewColumn.ReadOnly = true;
			//
			//frmExportTexte
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(630, 279);
			this.Controls.Add(this.GroupBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.Name = "frmExportTexte";
			this.ShowIcon = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "frmExportTexte";
			this.TopMost = true;
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.DataGridView1).EndInit();
			this.TableLayoutPanel1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		internal virtual System.Windows.Forms.GroupBox GroupBox1
		{
			get { return _GroupBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GroupBox1 = value; }
		}
		private System.Windows.Forms.GroupBox _GroupBox1;

		internal virtual System.Windows.Forms.CheckedListBox CheckedListBox1
		{
			get { return _CheckedListBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_ = this.CheckedListBox1_SelectedIndexChanged;
				if (_CheckedListBox1 != null)
				{
					_CheckedListBox1.SelectedIndexChanged -= value_;
				}
				_CheckedListBox1 = value;
				if (_CheckedListBox1 != null)
				{
					_CheckedListBox1.SelectedIndexChanged += value_;
				}
			}
		}
		private System.Windows.Forms.CheckedListBox _CheckedListBox1;
		internal virtual System.Windows.Forms.RadioButton RadioButton2
		{
			get { return _RadioButton2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_ = this.RadioButton2_CheckedChanged;
				if (_RadioButton2 != null)
				{
					_RadioButton2.CheckedChanged -= value_;
				}
				_RadioButton2 = value;
				if (_RadioButton2 != null)
				{
					_RadioButton2.CheckedChanged += value_;
				}
			}
		}
		private System.Windows.Forms.RadioButton _RadioButton2;
		internal virtual System.Windows.Forms.RadioButton RadioButton1
		{
			get { return _RadioButton1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _RadioButton1 = value; }
		}
		private System.Windows.Forms.RadioButton _RadioButton1;
		internal virtual System.Windows.Forms.TextBox TextBox1
		{
			get { return _TextBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_ = this.TextBox1_TextChanged;
				if (_TextBox1 != null)
				{
					_TextBox1.TextChanged -= value_;
				}
				_TextBox1 = value;
				if (_TextBox1 != null)
				{
					_TextBox1.TextChanged += value_;
				}
			}
		}
		private System.Windows.Forms.TextBox _TextBox1;
		internal virtual System.Windows.Forms.Button Button1
		{
			get { return _Button1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_ = this.Button1_Click;
				if (_Button1 != null)
				{
					_Button1.Click -= value_;
				}
				_Button1 = value;
				if (_Button1 != null)
				{
					_Button1.Click += value_;
				}
			}
		}
		private System.Windows.Forms.Button _Button1;
		internal virtual System.Windows.Forms.TableLayoutPanel TableLayoutPanel1
		{
			get { return _TableLayoutPanel1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _TableLayoutPanel1 = value; }
		}
		private System.Windows.Forms.TableLayoutPanel _TableLayoutPanel1;
		internal virtual System.Windows.Forms.Button Cancel_Button
		{
			get { return _Cancel_Button; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_ = this.Cancel_Button_Click;
				if (_Cancel_Button != null)
				{
					_Cancel_Button.Click -= value_;
				}
				_Cancel_Button = value;
				if (_Cancel_Button != null)
				{
					_Cancel_Button.Click += value_;
				}
			}
		}
		private System.Windows.Forms.Button _Cancel_Button;
		internal virtual System.Windows.Forms.Button OK_Button
		{
			get { return _OK_Button; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_ = this.OK_Button_Click;
				if (_OK_Button != null)
				{
					_OK_Button.Click -= value_;
				}
				_OK_Button = value;
				if (_OK_Button != null)
				{
					_OK_Button.Click += value_;
				}
			}
		}
		private System.Windows.Forms.Button _OK_Button;
		internal virtual System.Windows.Forms.DataGridView DataGridView1
		{
			get { return _DataGridView1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridView1 = value; }
		}
		private System.Windows.Forms.DataGridView _DataGridView1;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
		{
			get { return _DataGridViewTextBoxColumn1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn1 = value; }
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn PreviewColumn
		{
			get { return _PreviewColumn; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _PreviewColumn = value; }
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _PreviewColumn;
	}
}
