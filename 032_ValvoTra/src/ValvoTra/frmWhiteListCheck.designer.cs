using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
	public partial class frmWhiteListCheck : Form
	{
		private IContainer components;

		[AccessedThroughProperty("Button1")]
		private Button _Button1;

		[AccessedThroughProperty("Button2")]
		private Button _Button2;

		[AccessedThroughProperty("PictureBox1")]
		private PictureBox _PictureBox1;

		[AccessedThroughProperty("Label1")]
		private Label _Label1;

		internal virtual Button Button1
		{
			get
			{
				return _Button1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Button1 = value;
			}
		}

		internal virtual Button Button2
		{
			get
			{
				return _Button2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Button2 = value;
			}
		}

		internal virtual PictureBox PictureBox1
		{
			get
			{
				return _PictureBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_PictureBox1 = value;
			}
		}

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

		[DebuggerNonUserCode]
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

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(frmWhiteListCheck));
			Button1 = new System.Windows.Forms.Button();
			Button2 = new System.Windows.Forms.Button();
			PictureBox1 = new System.Windows.Forms.PictureBox();
			Label1 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
			SuspendLayout();
			Button1.DialogResult = System.Windows.Forms.DialogResult.Yes;
			Button1.Location = new System.Drawing.Point(102, 226);
			Button1.Name = "Button1";
			Button1.Size = new System.Drawing.Size(148, 44);
			Button1.TabIndex = 1;
			Button1.Text = "*WhiteListCheckYes";
			Button1.UseVisualStyleBackColor = true;
			Button2.DialogResult = System.Windows.Forms.DialogResult.No;
			Button2.Location = new System.Drawing.Point(451, 226);
			Button2.Name = "Button2";
			Button2.Size = new System.Drawing.Size(148, 44);
			Button2.TabIndex = 2;
			Button2.Text = "*WhiteListCheckNo";
			Button2.UseVisualStyleBackColor = true;
			PictureBox1.Image = ValvoTra.My.Resources.Resources.firewall21;
			PictureBox1.Location = new System.Drawing.Point(22, 73);
			PictureBox1.Name = "PictureBox1";
			PictureBox1.Size = new System.Drawing.Size(64, 66);
			PictureBox1.TabIndex = 3;
			PictureBox1.TabStop = false;
			Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			Label1.Location = new System.Drawing.Point(99, 23);
			Label1.Name = "Label1";
			Label1.Size = new System.Drawing.Size(500, 190);
			Label1.TabIndex = 4;
			Label1.Text = "Label1";
			Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			ClientSize = new System.Drawing.Size(630, 282);
			ControlBox = false;
			Controls.Add(Label1);
			Controls.Add(PictureBox1);
			Controls.Add(Button2);
			Controls.Add(Button1);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			Icon = (System.Drawing.Icon)componentResourceManager.GetObject("$this.Icon");
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmWhiteListCheck";
			Text = "*frmWhitelist";
			((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
			ResumeLayout(false);
		}

		public frmWhiteListCheck()
		{
			base.Load += new System.EventHandler(frmWhiteListCheck_Load);
			InitializeComponent();
		}
	}
}
