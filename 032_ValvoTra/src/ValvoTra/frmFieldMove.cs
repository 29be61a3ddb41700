/*
 * Shows a small dialog that collects either a move, as relative or absolute values, or a duplicate
 * count with spacing, and hands the result back through public fields. The caller passes a mode
 * and a screen position to the constructor. Load then translates every caption through
 * GlobalFile.Language, shows the panel that matches Mode and places the form at that position.
 * Pressing OK copies the spinner values into X, Y and Count; for moves it also sets Mode to 0 or 1
 * from the radio buttons. The buttons' DialogResult values close the form, and the control
 * properties hook and unhook the event handlers whenever InitializeComponent assigns a control.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;


namespace ValvoTra
{
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
	public class frmFieldMove : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button _btnCancel;
		private System.Windows.Forms.Button _btnOK;
		private System.Windows.Forms.NumericUpDown _upd_x;
		private System.Windows.Forms.NumericUpDown _upd_Y;
		private System.Windows.Forms.GroupBox _GroupBox1;
		private System.Windows.Forms.Label _Label3;
		private System.Windows.Forms.Label _Label1;
		private System.Windows.Forms.PictureBox _PictureBox3;
		private System.Windows.Forms.PictureBox _PictureBox2;
		private System.Windows.Forms.PictureBox _PictureBox1;
		private System.Windows.Forms.Label _Label2;
		private System.Windows.Forms.NumericUpDown _txtCount;
		private System.Windows.Forms.GroupBox _GroupBox0;
		private System.Windows.Forms.PictureBox _PictureBox4;
		private System.Windows.Forms.Label _lbl_Y;
		private System.Windows.Forms.Label _lbl_X;
		private System.Windows.Forms.RadioButton _RadioButton2;
		private System.Windows.Forms.RadioButton _RadioButton1;
		private System.Windows.Forms.NumericUpDown _upd_MoveX;
		private System.Windows.Forms.NumericUpDown _upd_MoveY;
		private System.Windows.Forms.Label _lblDistance;
		
		#region  Vom Windows Form Designer generierter Code 
		
		/// <summary>
		/// Disposes the component container first; the finally block makes sure the base form is
		/// still disposed if that throws.
		/// </summary>
		[System.Diagnostics.DebuggerNonUserCode]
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
		/// <summary>
		/// Builds both panels at the same size, 290x240. upd_MoveX and upd_MoveY start at Minimum
		/// -1024, because the last decimal element carries the sign bit, and Maximum 4096. upd_x
		/// and upd_Y run from 0 to 1024. txtCount starts at 1 and cannot go below 1.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFieldMove));
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.upd_x = new System.Windows.Forms.NumericUpDown();
			this.upd_Y = new System.Windows.Forms.NumericUpDown();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.PictureBox3 = new System.Windows.Forms.PictureBox();
			this.PictureBox2 = new System.Windows.Forms.PictureBox();
			this.PictureBox1 = new System.Windows.Forms.PictureBox();
			this.Label2 = new System.Windows.Forms.Label();
			this.txtCount = new System.Windows.Forms.NumericUpDown();
			this.GroupBox0 = new System.Windows.Forms.GroupBox();
			this.upd_MoveY = new System.Windows.Forms.NumericUpDown();
			this.upd_MoveX = new System.Windows.Forms.NumericUpDown();
			this.PictureBox4 = new System.Windows.Forms.PictureBox();
			this.lbl_Y = new System.Windows.Forms.Label();
			this.lbl_X = new System.Windows.Forms.Label();
			this.RadioButton2 = new System.Windows.Forms.RadioButton();
			this.RadioButton1 = new System.Windows.Forms.RadioButton();
			this.lblDistance = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize) this.upd_x).BeginInit();
			((System.ComponentModel.ISupportInitialize) this.upd_Y).BeginInit();
			this.GroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize) this.PictureBox3).BeginInit();
			((System.ComponentModel.ISupportInitialize) this.PictureBox2).BeginInit();
			((System.ComponentModel.ISupportInitialize) this.PictureBox1).BeginInit();
			((System.ComponentModel.ISupportInitialize) this.txtCount).BeginInit();
			this.GroupBox0.SuspendLayout();
			((System.ComponentModel.ISupportInitialize) this.upd_MoveY).BeginInit();
			((System.ComponentModel.ISupportInitialize) this.upd_MoveX).BeginInit();
			((System.ComponentModel.ISupportInitialize) this.PictureBox4).BeginInit();
			this.SuspendLayout();
            //
            //btnCancel
            //
            this.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles) (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(188, 252);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 6;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles) (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(6, 252);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 5;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
            //
            //upd_x
            //
            this.upd_x.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.upd_x.Location = new System.Drawing.Point(124, 115);
			this.upd_x.Maximum = new decimal(new int[]{1024, 0, 0, 0});
			this.upd_x.Name = "upd_x";
			this.upd_x.Size = new System.Drawing.Size(36, 22);
			this.upd_x.TabIndex = 15;
			this.upd_x.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            //
            //upd_Y
            //
            this.upd_Y.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.upd_Y.Location = new System.Drawing.Point(86, 151);
			this.upd_Y.Maximum = new decimal(new int[]{1024, 0, 0, 0});
			this.upd_Y.Name = "upd_Y";
			this.upd_Y.Size = new System.Drawing.Size(36, 22);
			this.upd_Y.TabIndex = 16;
			this.upd_Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            //
            //GroupBox1
            //
            this.GroupBox1.Controls.Add(this.lblDistance);
			this.GroupBox1.Controls.Add(this.Label3);
			this.GroupBox1.Controls.Add(this.Label1);
			this.GroupBox1.Controls.Add(this.PictureBox3);
			this.GroupBox1.Controls.Add(this.upd_Y);
			this.GroupBox1.Controls.Add(this.PictureBox2);
			this.GroupBox1.Controls.Add(this.upd_x);
			this.GroupBox1.Controls.Add(this.PictureBox1);
			this.GroupBox1.Controls.Add(this.Label2);
			this.GroupBox1.Controls.Add(this.txtCount);
			this.GroupBox1.Location = new System.Drawing.Point(300, 2);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(290, 240);
			this.GroupBox1.TabIndex = 17;
			this.GroupBox1.TabStop = false;
            //
            //Label3
            //
            this.Label3.AutoSize = true;
			this.Label3.BackColor = System.Drawing.Color.Transparent;
			this.Label3.Font = new System.Drawing.Font("Wingdings", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(2));
			this.Label3.Location = new System.Drawing.Point(56, 149);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(26, 21);
			this.Label3.TabIndex = 19;
			this.Label3.Text = "ô";
            //
            //Label1
            //
            this.Label1.AutoSize = true;
			this.Label1.Font = new System.Drawing.Font("Wingdings", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(2));
			this.Label1.Location = new System.Drawing.Point(125, 91);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(31, 21);
			this.Label1.TabIndex = 18;
			this.Label1.Text = "ó";
            //
            //PictureBox3
            //
            this.PictureBox3.Image = ((System.Drawing.Image) (resources.GetObject("PictureBox3.Image")));
			this.PictureBox3.Location = new System.Drawing.Point(166, 115);
			this.PictureBox3.Name = "PictureBox3";
			this.PictureBox3.Size = new System.Drawing.Size(32, 32);
			this.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.PictureBox3.TabIndex = 17;
			this.PictureBox3.TabStop = false;
            //
            //PictureBox2
            //
            this.PictureBox2.Image = ((System.Drawing.Image) (resources.GetObject("PictureBox2.Image")));
			this.PictureBox2.Location = new System.Drawing.Point(86, 179);
			this.PictureBox2.Name = "PictureBox2";
			this.PictureBox2.Size = new System.Drawing.Size(32, 32);
			this.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.PictureBox2.TabIndex = 16;
			this.PictureBox2.TabStop = false;
            //
            //PictureBox1
            //
            this.PictureBox1.Image = ((System.Drawing.Image) (resources.GetObject("PictureBox1.Image")));
			this.PictureBox1.Location = new System.Drawing.Point(86, 115);
			this.PictureBox1.Name = "PictureBox1";
			this.PictureBox1.Size = new System.Drawing.Size(32, 32);
			this.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.PictureBox1.TabIndex = 15;
			this.PictureBox1.TabStop = false;
            //
            //Label2
            //
            this.Label2.AutoSize = true;
			this.Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.Label2.Location = new System.Drawing.Point(106, 26);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(140, 16);
			this.Label2.TabIndex = 12;
			this.Label2.Text = "*frmFieldMove_xtimes";
            //
            //txtCount
            //
            this.txtCount.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.txtCount.Location = new System.Drawing.Point(55, 19);
			this.txtCount.Minimum = new decimal(new int[]{1, 0, 0, 0});
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(45, 29);
			this.txtCount.TabIndex = 11;
			this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.txtCount.Value = new decimal(new int[]{1, 0, 0, 0});
            //
            //GroupBox0
            //
            this.GroupBox0.Controls.Add(this.upd_MoveY);
			this.GroupBox0.Controls.Add(this.upd_MoveX);
			this.GroupBox0.Controls.Add(this.PictureBox4);
			this.GroupBox0.Controls.Add(this.lbl_Y);
			this.GroupBox0.Controls.Add(this.lbl_X);
			this.GroupBox0.Controls.Add(this.RadioButton2);
			this.GroupBox0.Controls.Add(this.RadioButton1);
			this.GroupBox0.Location = new System.Drawing.Point(6, 2);
			this.GroupBox0.Name = "GroupBox0";
			this.GroupBox0.Size = new System.Drawing.Size(290, 240);
			this.GroupBox0.TabIndex = 18;
			this.GroupBox0.TabStop = false;
            //
            //upd_MoveY
            //
            this.upd_MoveY.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.upd_MoveY.Location = new System.Drawing.Point(44, 158);
			this.upd_MoveY.Maximum = new decimal(new int[]{4096, 0, 0, 0});
			this.upd_MoveY.Minimum = new decimal(new int[]{1024, 0, 0, (int) -2147483648L});
			this.upd_MoveY.Name = "upd_MoveY";
			this.upd_MoveY.Size = new System.Drawing.Size(66, 22);
			this.upd_MoveY.TabIndex = 22;
			this.upd_MoveY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            //
            //upd_MoveX
            //
            this.upd_MoveX.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.upd_MoveX.Location = new System.Drawing.Point(145, 105);
			this.upd_MoveX.Maximum = new decimal(new int[]{4096, 0, 0, 0});
			this.upd_MoveX.Minimum = new decimal(new int[]{1024, 0, 0, (int) -2147483648L});
			this.upd_MoveX.Name = "upd_MoveX";
			this.upd_MoveX.Size = new System.Drawing.Size(66, 22);
			this.upd_MoveX.TabIndex = 21;
			this.upd_MoveX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            //
            //PictureBox4
            //
            this.PictureBox4.Image = ((System.Drawing.Image) (resources.GetObject("PictureBox4.Image")));
			this.PictureBox4.Location = new System.Drawing.Point(78, 103);
			this.PictureBox4.Name = "PictureBox4";
			this.PictureBox4.Size = new System.Drawing.Size(32, 32);
			this.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.PictureBox4.TabIndex = 20;
			this.PictureBox4.TabStop = false;
            //
            //lbl_Y
            //
            this.lbl_Y.AutoSize = true;
			this.lbl_Y.BackColor = System.Drawing.Color.Transparent;
			this.lbl_Y.Font = new System.Drawing.Font("Wingdings", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(2));
			this.lbl_Y.Location = new System.Drawing.Point(74, 134);
			this.lbl_Y.Name = "lbl_Y";
			this.lbl_Y.Size = new System.Drawing.Size(26, 21);
			this.lbl_Y.TabIndex = 19;
			this.lbl_Y.Text = "ô";
            //
            //lbl_X
            //
            this.lbl_X.AutoSize = true;
			this.lbl_X.Font = new System.Drawing.Font("Wingdings", 14.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(2));
			this.lbl_X.Location = new System.Drawing.Point(116, 105);
			this.lbl_X.Name = "lbl_X";
			this.lbl_X.Size = new System.Drawing.Size(31, 21);
			this.lbl_X.TabIndex = 18;
			this.lbl_X.Text = "ó";
            //
            //RadioButton2
            //
            this.RadioButton2.AutoSize = true;
			this.RadioButton2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.RadioButton2.Location = new System.Drawing.Point(6, 49);
			this.RadioButton2.Name = "RadioButton2";
			this.RadioButton2.Size = new System.Drawing.Size(145, 19);
			this.RadioButton2.TabIndex = 15;
			this.RadioButton2.Text = "*frmFieldMoveAbsolut";
			this.RadioButton2.UseVisualStyleBackColor = true;
            //
            //RadioButton1
            //
            this.RadioButton1.AutoSize = true;
			this.RadioButton1.Checked = true;
			this.RadioButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.RadioButton1.Location = new System.Drawing.Point(6, 24);
			this.RadioButton1.Name = "RadioButton1";
			this.RadioButton1.Size = new System.Drawing.Size(142, 19);
			this.RadioButton1.TabIndex = 14;
			this.RadioButton1.TabStop = true;
			this.RadioButton1.Text = "*frmFieldMoveRelativ";
			this.RadioButton1.UseVisualStyleBackColor = true;
            //
            //lblDistance
            //
            this.lblDistance.AutoSize = true;
			this.lblDistance.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.lblDistance.Location = new System.Drawing.Point(60, 75);
			this.lblDistance.Name = "lblDistance";
			this.lblDistance.Size = new System.Drawing.Size(169, 16);
			this.lblDistance.TabIndex = 20;
			this.lblDistance.Text = "*frmFieldMove_lblDistance";
            //
            //frmFieldMove
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(304, 293);
			this.Controls.Add(this.GroupBox0);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon) (resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmFieldMove";
			this.Text = "*frmFieldMove";
			((System.ComponentModel.ISupportInitialize) this.upd_x).EndInit();
			((System.ComponentModel.ISupportInitialize) this.upd_Y).EndInit();
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize) this.PictureBox3).EndInit();
			((System.ComponentModel.ISupportInitialize) this.PictureBox2).EndInit();
			((System.ComponentModel.ISupportInitialize) this.PictureBox1).EndInit();
			((System.ComponentModel.ISupportInitialize) this.txtCount).EndInit();
			this.GroupBox0.ResumeLayout(false);
			this.GroupBox0.PerformLayout();
			((System.ComponentModel.ISupportInitialize) this.upd_MoveY).EndInit();
			((System.ComponentModel.ISupportInitialize) this.upd_MoveX).EndInit();
			((System.ComponentModel.ISupportInitialize) this.PictureBox4).EndInit();
			this.ResumeLayout(false);
		}
		/// <summary>
		/// Assigning a button moves the Click handler: it is removed from the old button and added
		/// to the new one, so it is attached once at most. A fresh delegate still unsubscribes,
		/// because delegates compare equal by target and method. Synchronized makes the setter lock
		/// on the form instance.
		/// </summary>
		internal virtual System.Windows.Forms.Button btnCancel
		{
			get
			{
				return this._btnCancel;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value_a = new System.EventHandler(this.btnCancel_Click);
				if (this._btnCancel != null)
				{
					this._btnCancel.Click -= value_a;
				}
				this._btnCancel = value;
				if (this._btnCancel != null)
				{
					this._btnCancel.Click += value_a;
				}
			}
		}
		internal virtual System.Windows.Forms.Button btnOK
		{
			get
			{
				return this._btnOK;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value_b = new System.EventHandler(this.btnOK_Click);
				if (this._btnOK != null)
				{
					this._btnOK.Click -= value_b;
				}
				this._btnOK = value;
				if (this._btnOK != null)
				{
					this._btnOK.Click += value_b;
				}
			}
		}
		/// <summary>
		/// Controls that need no event handler only store the reference.
		/// </summary>
		internal virtual System.Windows.Forms.NumericUpDown upd_x
		{
			get
			{
				return this._upd_x;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._upd_x = value;
			}
		}
		internal virtual System.Windows.Forms.NumericUpDown upd_Y
		{
			get
			{
				return this._upd_Y;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._upd_Y = value;
			}
		}
		internal virtual System.Windows.Forms.GroupBox GroupBox1
		{
			get
			{
				return this._GroupBox1;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._GroupBox1 = value;
			}
		}
		internal virtual System.Windows.Forms.Label Label3
		{
			get
			{
				return this._Label3;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._Label3 = value;
			}
		}
		internal virtual System.Windows.Forms.Label Label1
		{
			get
			{
				return this._Label1;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._Label1 = value;
			}
		}
		internal virtual System.Windows.Forms.PictureBox PictureBox3
		{
			get
			{
				return this._PictureBox3;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._PictureBox3 = value;
			}
		}
		internal virtual System.Windows.Forms.PictureBox PictureBox2
		{
			get
			{
				return this._PictureBox2;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._PictureBox2 = value;
			}
		}
		internal virtual System.Windows.Forms.PictureBox PictureBox1
		{
			get
			{
				return this._PictureBox1;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._PictureBox1 = value;
			}
		}
		internal virtual System.Windows.Forms.Label Label2
		{
			get
			{
				return this._Label2;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._Label2 = value;
			}
		}
		/// <summary>
		/// Same pattern for ValueChanged, so replacing txtCount keeps the spacing controls in step
		/// with the count.
		/// </summary>
		internal virtual System.Windows.Forms.NumericUpDown txtCount
		{
			get
			{
				return this._txtCount;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value_c = new System.EventHandler(this.txtCount_ValueChanged);
				if (this._txtCount != null)
				{
					this._txtCount.ValueChanged -= value_c;
				}
				this._txtCount = value;
				if (this._txtCount != null)
				{
					this._txtCount.ValueChanged += value_c;
				}
			}
		}
		internal virtual System.Windows.Forms.GroupBox GroupBox0
		{
			get
			{
				return this._GroupBox0;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._GroupBox0 = value;
			}
		}
		internal virtual System.Windows.Forms.PictureBox PictureBox4
		{
			get
			{
				return this._PictureBox4;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._PictureBox4 = value;
			}
		}
		internal virtual System.Windows.Forms.Label lbl_Y
		{
			get
			{
				return this._lbl_Y;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._lbl_Y = value;
			}
		}
		internal virtual System.Windows.Forms.Label lbl_X
		{
			get
			{
				return this._lbl_X;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._lbl_X = value;
			}
		}
		/// <summary>
		/// Only RadioButton2 is hooked: it raises CheckedChanged both when it gets checked and when
		/// RadioButton1 takes the check from it, so one handler sees every switch.
		/// </summary>
		internal virtual System.Windows.Forms.RadioButton RadioButton2
		{
			get
			{
				return this._RadioButton2;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value_d = new System.EventHandler(this.RadioButton2_CheckedChanged);
				if (this._RadioButton2 != null)
				{
					this._RadioButton2.CheckedChanged -= value_d;
				}
				this._RadioButton2 = value;
				if (this._RadioButton2 != null)
				{
					this._RadioButton2.CheckedChanged += value_d;
				}
			}
		}
		internal virtual System.Windows.Forms.RadioButton RadioButton1
		{
			get
			{
				return this._RadioButton1;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._RadioButton1 = value;
			}
		}
		internal virtual System.Windows.Forms.NumericUpDown upd_MoveX
		{
			get
			{
				return this._upd_MoveX;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._upd_MoveX = value;
			}
		}
		internal virtual System.Windows.Forms.NumericUpDown upd_MoveY
		{
			get
			{
				return this._upd_MoveY;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._upd_MoveY = value;
			}
		}
		internal virtual System.Windows.Forms.Label lblDistance
		{
			get
			{
				return this._lblDistance;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				this._lblDistance = value;
			}
		}
		#endregion
			/// <summary>
			/// OK writes X and Y in every mode, as offsets or as absolute values. It writes Count
			/// only in duplicate mode, so Count keeps its earlier value after a move.
			/// </summary>
			public int X;
		public int Y;
		public int Mode; //Mode=0 -> relative verschieben; Mode=1 -> absolut verschieben, Mode=2 -> duplizieren
		public int Count;
		
		//Positionsbehandlung beim anzeigen des Formulars
		private int Xpos;            //Anzeigeposition aus Visual
		private int YPos;            //Anzeigeposition aus Visual
		
		private void frmFieldMove_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
		}
		
		/// <summary>
		/// Chooses a help topic by Mode: move and duplicate each have their own id and anything
		/// else passes 0. After OK has set Mode to 1, later help requests fall to the default.
		/// </summary>
		private void frmFieldMove_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
		{
			switch (Mode)
			{
				case 0 : 
					//Verschieben 
					GlobalFile.CallHelp(this, 20652); 
					break;
				case 2 : 
					//Duplizieren 
					GlobalFile.CallHelp(this, 20651); 
					break;
				default : 
					GlobalFile.CallHelp(this, 0); 
					break;
			}
		}
		
		/// <summary>
		/// Each control's Text is used as a lookup key, such as "*btnOK", and replaced by the
		/// translation. The nested loops reach four levels deep, enough for the group boxes and
		/// their children here.
		/// </summary>
		private void frmFieldMove_Load(Object sender, System.EventArgs e)
		{
			foreach (Control c in this.Controls)
			{
				c.Text = GlobalFile.Language.GetString(c.Text);
				foreach (Control x in c.Controls)
				{
					x.Text = GlobalFile.Language.GetString(x.Text);
					foreach (Control z in x.Controls)
					{
						z.Text = GlobalFile.Language.GetString(z.Text);
						foreach (Control w in z.Controls)
						{
							w.Text = GlobalFile.Language.GetString(w.Text);
						}
					}
				}
			}
			
			// Only mode 2 selects the duplicate panel; modes 0, 1 and any other value show the
			// move panel.
			switch (Mode)
			{
				case 2:  //Duplizieren 
					Text = GlobalFile.Language.GetString("*frmFieldMoveDuplicate");
					// GroupBox1 sits at Left 300 while the client area is only 304 wide, so it can
					// be seen only after it is moved onto GroupBox0's place at (6, 2).
					GroupBox1.Left = GroupBox0.Left;
					GroupBox1.Top = GroupBox0.Top;
					GroupBox0.Visible = false;
					GroupBox1.Visible = true;
					txtCount.Focus();
					break;
				default:  
					Text = GlobalFile.Language.GetString("*frmFieldMove");
					GroupBox0.Visible = true;
					GroupBox1.Visible = false;
					RadioButton1.Focus();
					break;
			}
			//alte Position?
			this.Left = Xpos;
			this.Top = YPos;
		}
		


		/// <summary>
		/// Fills the public fields before the form closes through btnOK's DialogResult.OK. Each
		/// read has its own empty catch, so a failed conversion leaves only that field at its
		/// previous value.
		/// </summary>
		private void btnOK_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			switch (Mode)
			{
				case 2:                 //Duplizieren: kopieren und verschieben um X,Y
					try
					{
                        // The spinners show no decimal places, so Value is a whole number, and
                        // Convert.ToInt32 returns it as is.
                        X = Convert.ToInt32(upd_x.Value);                                 //X-Abstand
					}
					catch (Exception exc)
					{
					}
					
					try
					{
                        Y = Convert.ToInt32(upd_Y.Value);                                 //Y-Abstand
					}
					catch (Exception exc)
					{
					}
					
					
					try
					{
						// Count is parsed from the text rather than Value. With Minimum 1 a parsed
						// count is at least 1.
						Count = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(txtCount.Text);      //Anzahl duplizieren
					}
					catch (Exception exc)
					{
					}
					
					break;
					
				// A Mode of 1 passed to the constructor also lands here, and the radio buttons
				// decide the final Mode.
				default:  //Verschieben default
						
					try
					{
                        X = Convert.ToInt32(upd_MoveX.Value);                        //X-Abstand
					}
					catch (Exception exc)
					{
					}
					
					try
					{
                        Y = Convert.ToInt32(upd_MoveY.Value);                        //Y-Abstand
					}
					catch (Exception exc)
					{
					}
					
					// Both radio buttons live in GroupBox0, so exactly one is checked and Mode
					// ends as 0 or 1.
					try
					{
						if (RadioButton1.Checked)
						{
							Mode = 0;               //relative Verschiebung
						}
					}
					catch (Exception exc)
					{
					}
					
					try
					{
						if (RadioButton2.Checked)
						{
							Mode = 1;               //absolute Verschiebung
						}
					}
					catch (Exception exc)
					{
					}
					
					break;
			}
		}

		/// <summary>
		/// Mode, Xpos and YPos stay 0, so this form opens the move panel at screen position (0, 0).
		/// </summary>
		public frmFieldMove()
		{
			FormClosing += frmFieldMove_FormClosing;
			HelpRequested += frmFieldMove_HelpRequested;
			Load += frmFieldMove_Load;
            InitializeComponent();
		}

		/// <summary>
		/// _x and _y are not applied until Load, which overrides the initial location set by the
		/// form.
		/// </summary>
		public frmFieldMove(int _mode, int _x, int _y)
		{
			FormClosing += frmFieldMove_FormClosing;
			HelpRequested += frmFieldMove_HelpRequested;
			Load += frmFieldMove_Load;
			
            InitializeComponent();

			Mode = _mode;
			Xpos = _x;
			YPos = _y;
		}
		/// <summary>
		/// Closing comes from DialogResult.Cancel on the button, so X, Y, Mode and Count keep
		/// whatever values they had.
		/// </summary>
		private void btnCancel_Click(System.Object eventSender, System.EventArgs eventArgs)
		{

		}
		
		
		/// <summary>
		/// Absolute values cannot be negative, so the minimum becomes 0; NumericUpDown raises a
		/// lower current value to the new minimum, e.g. -50 becomes 0. Switching back to relative
		/// sets the minimum to minus the maximum, -4096, not the -1024 set at start.
		/// </summary>
		private void RadioButton2_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			if (RadioButton2.Checked == true)
			{
				upd_MoveX.Minimum = 0;
				upd_MoveY.Minimum = 0;
			}
			else
			{
				upd_MoveX.Minimum = upd_MoveX.Maximum * -1;
				upd_MoveY.Minimum = upd_MoveY.Maximum * -1;
			}
		}
		/// <summary>
		/// Spacing only matters when more than one copy is made. With a count of 1 the distance
		/// spinners, arrows and label are hidden, and OK still reads the hidden spinners. With 2 or
		/// more they are shown again.
		/// </summary>
		private void txtCount_ValueChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			if (txtCount.Value > 1)
			{
				PictureBox1.Visible = true;
				PictureBox2.Visible = true;
				PictureBox3.Visible = true;
				upd_x.Visible = true;
				upd_Y.Visible = true;
				Label1.Visible = true;
				Label3.Visible = true;
				lblDistance.Visible = true;
			}
			else
			{
				PictureBox1.Visible = false;
				PictureBox2.Visible = false;
				PictureBox3.Visible = false;
				upd_x.Visible = false;
				upd_Y.Visible = false;
				Label1.Visible = false;
				Label3.Visible = false;
				lblDistance.Visible = false;
			}
		}
	}
}
