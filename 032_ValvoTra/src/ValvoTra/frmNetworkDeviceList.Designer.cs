using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmNetworkDeviceList : Form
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

		//Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
		//Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
		//Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.Button2 = new System.Windows.Forms.Button();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label2 = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.TextBox4 = new System.Windows.Forms.TextBox();
			this.txtIP3 = new System.Windows.Forms.TextBox();
			this.txtIP2 = new System.Windows.Forms.TextBox();
			this.txtIP1 = new System.Windows.Forms.TextBox();
			this.btnStop = new System.Windows.Forms.Button();
			this.pbPing = new System.Windows.Forms.ProgressBar();
			this.btnStart = new System.Windows.Forms.Button();
			this.txtLog = new System.Windows.Forms.TextBox();
			this.TreeView1 = new System.Windows.Forms.TreeView();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.grpAddresses = new System.Windows.Forms.GroupBox();
			this.GroupBox1.SuspendLayout();
			this.grpAddresses.SuspendLayout();
			this.SuspendLayout();
			//
			//GroupBox1
			//
			this.GroupBox1.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			this.GroupBox1.Controls.Add(this.Button2);
			this.GroupBox1.Controls.Add(this.Label3);
			this.GroupBox1.Controls.Add(this.Label2);
			this.GroupBox1.Controls.Add(this.Label1);
			this.GroupBox1.Controls.Add(this.TextBox4);
			this.GroupBox1.Controls.Add(this.txtIP3);
			this.GroupBox1.Controls.Add(this.txtIP2);
			this.GroupBox1.Controls.Add(this.txtIP1);
			this.GroupBox1.Location = new System.Drawing.Point(8, 6);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(310, 50);
			this.GroupBox1.TabIndex = 39;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "*frmNetworkDeviceList_grpIPRange";
			//
			//Button2
			//
			this.Button2.Location = new System.Drawing.Point(266, 20);
			this.Button2.Name = "Button2";
			this.Button2.Size = new System.Drawing.Size(34, 19);
			this.Button2.TabIndex = 32;
			this.Button2.Text = "...";
			this.Button2.UseVisualStyleBackColor = true;
			//
			//Label3
			//
			this.Label3.AutoSize = true;
			this.Label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.Label3.Location = new System.Drawing.Point(188, 19);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(16, 24);
			this.Label3.TabIndex = 31;
			this.Label3.Text = ".";
			//
			//Label2
			//
			this.Label2.AutoSize = true;
			this.Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.Label2.Location = new System.Drawing.Point(125, 19);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(16, 24);
			this.Label2.TabIndex = 30;
			this.Label2.Text = ".";
			//
			//Label1
			//
			this.Label1.AutoSize = true;
			this.Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.Label1.Location = new System.Drawing.Point(56, 19);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(16, 24);
			this.Label1.TabIndex = 29;
			this.Label1.Text = ".";
			//
			//TextBox4
			//
			this.TextBox4.BackColor = System.Drawing.SystemColors.InactiveCaption;
			this.TextBox4.Enabled = false;
			this.TextBox4.Location = new System.Drawing.Point(210, 19);
			this.TextBox4.Name = "TextBox4";
			this.TextBox4.Size = new System.Drawing.Size(40, 20);
			this.TextBox4.TabIndex = 28;
			this.TextBox4.Text = "***";
			//
			//txtIP3
			//
			this.txtIP3.Location = new System.Drawing.Point(142, 19);
			this.txtIP3.Name = "txtIP3";
			this.txtIP3.Size = new System.Drawing.Size(40, 20);
			this.txtIP3.TabIndex = 27;
			//
			//txtIP2
			//
			this.txtIP2.Location = new System.Drawing.Point(78, 19);
			this.txtIP2.Name = "txtIP2";
			this.txtIP2.Size = new System.Drawing.Size(40, 20);
			this.txtIP2.TabIndex = 26;
			//
			//txtIP1
			//
			this.txtIP1.Location = new System.Drawing.Point(10, 19);
			this.txtIP1.Name = "txtIP1";
			this.txtIP1.Size = new System.Drawing.Size(40, 20);
			this.txtIP1.TabIndex = 25;
			//
			//btnStop
			//
			this.btnStop.Image = ValvoTra.My.Resources.Resources.Abort;
			this.btnStop.Location = new System.Drawing.Point(108, 62);
			this.btnStop.Name = "btnStop";
			this.btnStop.Size = new System.Drawing.Size(84, 29);
			this.btnStop.TabIndex = 36;
			this.btnStop.Text = "*frmNetworkDeviceList_btnStop";
			this.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnStop.UseVisualStyleBackColor = true;
			//
			//pbPing
			//
			this.pbPing.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.pbPing.Location = new System.Drawing.Point(10, 198);
			this.pbPing.Maximum = 256;
			this.pbPing.Name = "pbPing";
			this.pbPing.Size = new System.Drawing.Size(290, 23);
			this.pbPing.Step = 1;
			this.pbPing.TabIndex = 35;
			//
			//btnStart
			//
			this.btnStart.Image = ValvoTra.My.Resources.Resources.Lupe;
			this.btnStart.Location = new System.Drawing.Point(18, 62);
			this.btnStart.Name = "btnStart";
			this.btnStart.Size = new System.Drawing.Size(84, 29);
			this.btnStart.TabIndex = 34;
			this.btnStart.Text = "*frmNetworkDeviceList_btnScan";
			this.btnStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnStart.UseVisualStyleBackColor = true;
			//
			//txtLog
			//
			this.txtLog.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.txtLog.Location = new System.Drawing.Point(10, 19);
			this.txtLog.Multiline = true;
			this.txtLog.Name = "txtLog";
			this.txtLog.ReadOnly = true;
			this.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.txtLog.Size = new System.Drawing.Size(290, 175);
			this.txtLog.TabIndex = 41;
			this.txtLog.Visible = false;
			//
			//TreeView1
			//
			this.TreeView1.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.TreeView1.Location = new System.Drawing.Point(10, 19);
			this.TreeView1.Name = "TreeView1";
			this.TreeView1.Size = new System.Drawing.Size(290, 175);
			this.TreeView1.TabIndex = 42;
			//
			//btnOK
			//
			this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Enabled = false;
			this.btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(96, 330);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 44;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//btnCancel
			//
			this.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(210, 330);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 45;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			//
			//grpAddresses
			//
			this.grpAddresses.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.grpAddresses.Controls.Add(this.TreeView1);
			this.grpAddresses.Controls.Add(this.txtLog);
			this.grpAddresses.Controls.Add(this.pbPing);
			this.grpAddresses.Location = new System.Drawing.Point(8, 97);
			this.grpAddresses.Name = "grpAddresses";
			this.grpAddresses.Size = new System.Drawing.Size(310, 227);
			this.grpAddresses.TabIndex = 46;
			this.grpAddresses.TabStop = false;
			this.grpAddresses.Text = "*frmNetworkDeviceList_grpAddresses";
			//
			//frmNetworkDeviceList
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(((int)((byte)222)), ((int)((byte)222)), ((int)((byte)222)));
			this.ClientSize = new System.Drawing.Size(327, 365);
			this.Controls.Add(this.grpAddresses);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.btnStop);
			this.Controls.Add(this.btnStart);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.MinimumSize = new System.Drawing.Size(335, 300);
			this.Name = "frmNetworkDeviceList";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Text = "*frmNetworkDeviceList";
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			this.grpAddresses.ResumeLayout(false);
			this.grpAddresses.PerformLayout();
			this.ResumeLayout(false);
		}

		internal virtual GroupBox GroupBox1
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
		private GroupBox _GroupBox1;
		internal virtual System.Windows.Forms.Button Button2
		{
			get
			{
				return _Button2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_EventHandler = Button2_Click;
				if (_Button2 != null)
				{
					_Button2.Click -= value_EventHandler;
				}
				_Button2 = value;
				if (_Button2 != null)
				{
					_Button2.Click += value_EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _Button2;
		internal virtual Label Label3
		{
			get
			{
				return _Label3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Label3 = value;
			}
		}
		private Label _Label3;
		internal virtual Label Label2
		{
			get
			{
				return _Label2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Label2 = value;
			}
		}
		private Label _Label2;
		internal virtual Label Label1
		{
			get
			{
				return _Label1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Label1 = value;
			}
		}
		private Label _Label1;
		internal virtual TextBox TextBox4
		{
			get
			{
				return _TextBox4;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_TextBox4 = value;
			}
		}
		private TextBox _TextBox4;
		internal virtual TextBox txtIP3
		{
			get
			{
				return _txtIP3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtIP3 = value;
			}
		}
		private TextBox _txtIP3;
		internal virtual TextBox txtIP2
		{
			get
			{
				return _txtIP2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtIP2 = value;
			}
		}
		private TextBox _txtIP2;
		internal virtual TextBox txtIP1
		{
			get
			{
				return _txtIP1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtIP1 = value;
			}
		}
		private TextBox _txtIP1;
		internal virtual System.Windows.Forms.Button btnStop
		{
			get
			{
				return _btnStop;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_EventHandler = btnStop_Click;
				if (_btnStop != null)
				{
					_btnStop.Click -= value_EventHandler;
				}
				_btnStop = value;
				if (_btnStop != null)
				{
					_btnStop.Click += value_EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnStop;
		internal virtual ProgressBar pbPing
		{
			get
			{
				return _pbPing;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_pbPing = value;
			}
		}
		private ProgressBar _pbPing;
		internal virtual System.Windows.Forms.Button btnStart
		{
			get
			{
				return _btnStart;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_EventHandler = btnStart_Click;
				if (_btnStart != null)
				{
					_btnStart.Click -= value_EventHandler;
				}
				_btnStart = value;
				if (_btnStart != null)
				{
					_btnStart.Click += value_EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnStart;
		internal virtual TextBox txtLog
		{
			get
			{
				return _txtLog;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtLog = value;
			}
		}
		private TextBox _txtLog;
		internal virtual TreeView TreeView1
		{
			get
			{
				return _TreeView1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				TreeViewEventHandler value_AfterSelect = TreeView1_AfterSelect;
				if (_TreeView1 != null)
				{
					_TreeView1.AfterSelect -= value_AfterSelect;
				}
				_TreeView1 = value;
				if (_TreeView1 != null)
				{
					_TreeView1.AfterSelect += value_AfterSelect;
				}
			}
		}
		private TreeView _TreeView1;
		internal virtual System.Windows.Forms.Button btnOK
		{
			get
			{
				return _btnOK;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value_EventHandler = btnOK_Click;
				if (_btnOK != null)
				{
					_btnOK.Click -= value_EventHandler;
				}
				_btnOK = value;
				if (_btnOK != null)
				{
					_btnOK.Click += value_EventHandler;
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
				EventHandler value_EventHandler = btnCancel_Click;
				if (_btnCancel != null)
				{
					_btnCancel.Click -= value_EventHandler;
				}
				_btnCancel = value;
				if (_btnCancel != null)
				{
					_btnCancel.Click += value_EventHandler;
				}
			}
		}
		private System.Windows.Forms.Button _btnCancel;
		internal virtual GroupBox grpAddresses
		{
			get
			{
				return _grpAddresses;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_grpAddresses = value;
			}
		}
		private GroupBox _grpAddresses;
	}
}
