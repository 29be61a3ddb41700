namespace ValvoTra
{
	public partial class frm_FontChange : global::System.Windows.Forms.Form
	{

		public frm_FontChange()
			: base()
		{
			this.FormClosing += this.frm_FontChange_FormClosing;
			this.Load += this.frm_FontChange_Load;

			this.Allesprachen = false;

			// Dieser Aufruf ist für den Windows Form-Designer erforderlich.
			InitializeComponent();
		}

		// Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[global::System.Diagnostics.DebuggerNonUserCode()]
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

		private global::System.ComponentModel.IContainer components;

		// Für den Windows Form-Designer ist die folgende Prozedur erforderlich
		// Kann mit dem Windows Form-Designer modifiziert werden. 
		// Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[global::System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(frm_FontChange));
			this.btnCancel = new global::System.Windows.Forms.Button();
			this.btnOK = new global::System.Windows.Forms.Button();
			this.chk_font_Change_Name = new global::System.Windows.Forms.CheckBox();
			this.chk_font_Change_Size = new global::System.Windows.Forms.CheckBox();
			this.chk_font_Change_Style = new global::System.Windows.Forms.CheckBox();
			this.Button1 = new global::System.Windows.Forms.Button();
			this.NudSprachen = new global::System.Windows.Forms.NumericUpDown();
			this.Label1 = new global::System.Windows.Forms.Label();
			this.CheckBox1 = new global::System.Windows.Forms.CheckBox();
			((global::System.ComponentModel.ISupportInitialize)this.NudSprachen).BeginInit();
			this.SuspendLayout();
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.btnCancel.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new global::System.Drawing.Point(402, 113);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new global::System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 62;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = global::System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.btnOK.DialogResult = global::System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new global::System.Drawing.Point(288, 113);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new global::System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 61;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = global::System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// chk_font_Change_Name
			// 
			this.chk_font_Change_Name.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
			this.chk_font_Change_Name.AutoSize = true;
			this.chk_font_Change_Name.Checked = true;
			this.chk_font_Change_Name.CheckState = global::System.Windows.Forms.CheckState.Checked;
			this.chk_font_Change_Name.Location = new global::System.Drawing.Point(12, 79);
			this.chk_font_Change_Name.Name = "chk_font_Change_Name";
			this.chk_font_Change_Name.Size = new global::System.Drawing.Size(125, 17);
			this.chk_font_Change_Name.TabIndex = 63;
			this.chk_font_Change_Name.Text = "*font_Change_Name";
			this.chk_font_Change_Name.UseVisualStyleBackColor = true;
			// 
			// chk_font_Change_Size
			// 
			this.chk_font_Change_Size.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
			this.chk_font_Change_Size.AutoSize = true;
			this.chk_font_Change_Size.Checked = true;
			this.chk_font_Change_Size.CheckState = global::System.Windows.Forms.CheckState.Checked;
			this.chk_font_Change_Size.Location = new global::System.Drawing.Point(12, 102);
			this.chk_font_Change_Size.Name = "chk_font_Change_Size";
			this.chk_font_Change_Size.Size = new global::System.Drawing.Size(117, 17);
			this.chk_font_Change_Size.TabIndex = 64;
			this.chk_font_Change_Size.Text = "*font_Change_Size";
			this.chk_font_Change_Size.UseVisualStyleBackColor = true;
			// 
			// chk_font_Change_Style
			// 
			this.chk_font_Change_Style.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
			this.chk_font_Change_Style.AutoSize = true;
			this.chk_font_Change_Style.Checked = true;
			this.chk_font_Change_Style.CheckState = global::System.Windows.Forms.CheckState.Checked;
			this.chk_font_Change_Style.Location = new global::System.Drawing.Point(12, 125);
			this.chk_font_Change_Style.Name = "chk_font_Change_Style";
			this.chk_font_Change_Style.Size = new global::System.Drawing.Size(120, 17);
			this.chk_font_Change_Style.TabIndex = 65;
			this.chk_font_Change_Style.Text = "*font_Change_Style";
			this.chk_font_Change_Style.UseVisualStyleBackColor = true;
			// 
			// Button1
			// 
			this.Button1.Location = new global::System.Drawing.Point(12, 7);
			this.Button1.Name = "Button1";
			this.Button1.Size = new global::System.Drawing.Size(498, 60);
			this.Button1.TabIndex = 66;
			this.Button1.Text = "Button1";
			this.Button1.UseVisualStyleBackColor = true;
			// 
			// NudSprachen
			// 
			this.NudSprachen.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.NudSprachen.Location = new global::System.Drawing.Point(358, 81);
			this.NudSprachen.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
			this.NudSprachen.Name = "NudSprachen";
			this.NudSprachen.Size = new global::System.Drawing.Size(38, 20);
			this.NudSprachen.TabIndex = 67;
			this.NudSprachen.Value = new decimal(new int[] { 1, 0, 0, 0 });
			// 
			// Label1
			// 
			this.Label1.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.Label1.Location = new global::System.Drawing.Point(186, 78);
			this.Label1.Name = "Label1";
			this.Label1.Size = new global::System.Drawing.Size(166, 23);
			this.Label1.TabIndex = 68;
			this.Label1.Text = "*Language";
			this.Label1.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
			// 
			// CheckBox1
			// 
			this.CheckBox1.AutoSize = true;
			this.CheckBox1.Location = new global::System.Drawing.Point(402, 82);
			this.CheckBox1.Name = "CheckBox1";
			this.CheckBox1.Size = new global::System.Drawing.Size(167, 17);
			this.CheckBox1.TabIndex = 69;
			this.CheckBox1.Text = "*font_Change_All_Languages";
			this.CheckBox1.UseVisualStyleBackColor = true;
			// 
			// frm_FontChange
			// 
			this.AutoScaleDimensions = new global::System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new global::System.Drawing.Size(514, 149);
			this.Controls.Add(this.CheckBox1);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.NudSprachen);
			this.Controls.Add(this.Button1);
			this.Controls.Add(this.chk_font_Change_Style);
			this.Controls.Add(this.chk_font_Change_Size);
			this.Controls.Add(this.chk_font_Change_Name);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((global::System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frm_FontChange";
			this.Text = "*font_Change";
			((global::System.ComponentModel.ISupportInitialize)this.NudSprachen).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		internal virtual global::System.Windows.Forms.Button btnCancel
		{
			get { return this._btnCancel; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._btnCancel = value; }
		}
		internal virtual global::System.Windows.Forms.Button btnOK
		{
			get { return this._btnOK; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._btnOK = value; }
		}
		internal virtual global::System.Windows.Forms.CheckBox chk_font_Change_Name
		{
			get { return this._chk_font_Change_Name; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._chk_font_Change_Name = value; }
		}
		internal virtual global::System.Windows.Forms.CheckBox chk_font_Change_Size
		{
			get { return this._chk_font_Change_Size; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._chk_font_Change_Size = value; }
		}
		internal virtual global::System.Windows.Forms.CheckBox chk_font_Change_Style
		{
			get { return this._chk_font_Change_Style; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._chk_font_Change_Style = value; }
		}
		internal virtual global::System.Windows.Forms.Button Button1
		{
			get { return this._Button1; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler handler = this.Button1_Click;
				if (this._Button1 != null)
				{
					this._Button1.Click -= handler;
				}
				this._Button1 = value;
				if (this._Button1 != null)
				{
					this._Button1.Click += handler;
				}
			}
		}
		internal virtual global::System.Windows.Forms.NumericUpDown NudSprachen
		{
			get { return this._NudSprachen; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._NudSprachen = value; }
		}
		internal virtual global::System.Windows.Forms.Label Label1
		{
			get { return this._Label1; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { this._Label1 = value; }
		}
		internal virtual global::System.Windows.Forms.CheckBox CheckBox1
		{
			get { return this._CheckBox1; }
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler handler = this.CheckBox1_CheckedChanged;
				if (this._CheckBox1 != null)
				{
					this._CheckBox1.CheckedChanged -= handler;
				}
				this._CheckBox1 = value;
				if (this._CheckBox1 != null)
				{
					this._CheckBox1.CheckedChanged += handler;
				}
			}
		}
		private global::System.Windows.Forms.Button _btnCancel;

		private global::System.Windows.Forms.Button _btnOK;

		private global::System.Windows.Forms.CheckBox _chk_font_Change_Name;

		private global::System.Windows.Forms.CheckBox _chk_font_Change_Size;

		private global::System.Windows.Forms.CheckBox _chk_font_Change_Style;

		public global::System.Drawing.Font Zeichensatz;
		public bool Allesprachen;
		private global::System.Windows.Forms.Button _Button1;

		private global::System.Windows.Forms.NumericUpDown _NudSprachen;

		private global::System.Windows.Forms.Label _Label1;

		private global::System.Windows.Forms.CheckBox _CheckBox1;
	}
}
