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
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmFeldtexte_Verschieben : System.Windows.Forms.Form
	{
		
		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null) {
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
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFeldtexte_Verschieben));
			this.btnOK = new System.Windows.Forms.Button();
			this.dgvFeldTexte_Source = new System.Windows.Forms.DataGridView();
			this.dgvFeldTexte_Destination = new System.Windows.Forms.DataGridView();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.TextBox2 = new System.Windows.Forms.TextBox();
			this.TextBox1 = new System.Windows.Forms.TextBox();
			this.Label2 = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.GroupBox2 = new System.Windows.Forms.GroupBox();
			this.TextBox3 = new System.Windows.Forms.TextBox();
			this.TextBox4 = new System.Windows.Forms.TextBox();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label4 = new System.Windows.Forms.Label();
			this.btnClose = new System.Windows.Forms.Button();
			this.Label5 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)this.dgvFeldTexte_Source).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.dgvFeldTexte_Destination).BeginInit();
			this.GroupBox1.SuspendLayout();
			this.GroupBox2.SuspendLayout();
			this.SuspendLayout();
			//
			//btnOK
			//
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(444, 452);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(159, 29);
			this.btnOK.TabIndex = 26;
			this.btnOK.Text = "*btnMove";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//dgvFeldTexte_Source
			//
			this.dgvFeldTexte_Source.AllowDrop = true;
			this.dgvFeldTexte_Source.AllowUserToResizeRows = false;
			this.dgvFeldTexte_Source.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.dgvFeldTexte_Source.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.dgvFeldTexte_Source.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
			this.dgvFeldTexte_Source.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvFeldTexte_Source.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
			this.dgvFeldTexte_Source.Location = new System.Drawing.Point(8, 89);
			this.dgvFeldTexte_Source.Name = "dgvFeldTexte_Source";
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
			dataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0);
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dgvFeldTexte_Source.RowHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.dgvFeldTexte_Source.RowHeadersWidth = 70;
			this.dgvFeldTexte_Source.RowTemplate.Height = 17;
			this.dgvFeldTexte_Source.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dgvFeldTexte_Source.Size = new System.Drawing.Size(350, 349);
			this.dgvFeldTexte_Source.StandardTab = true;
			this.dgvFeldTexte_Source.TabIndex = 28;

			//
			//dgvFeldTexte_Destination
			//
			this.dgvFeldTexte_Destination.AllowDrop = true;
			this.dgvFeldTexte_Destination.AllowUserToResizeRows = false;
			this.dgvFeldTexte_Destination.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.dgvFeldTexte_Destination.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.dgvFeldTexte_Destination.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
			this.dgvFeldTexte_Destination.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvFeldTexte_Destination.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
			this.dgvFeldTexte_Destination.Location = new System.Drawing.Point(378, 89);
			this.dgvFeldTexte_Destination.Name = "dgvFeldTexte_Destination";
			this.dgvFeldTexte_Destination.RowHeadersWidth = 60;
			this.dgvFeldTexte_Destination.RowTemplate.Height = 17;
			this.dgvFeldTexte_Destination.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dgvFeldTexte_Destination.Size = new System.Drawing.Size(349, 349);
			this.dgvFeldTexte_Destination.StandardTab = true;
			this.dgvFeldTexte_Destination.TabIndex = 29;

			//
			//GroupBox1
			//
			this.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.GroupBox1.Controls.Add(this.TextBox2);
			this.GroupBox1.Controls.Add(this.TextBox1);
			this.GroupBox1.Controls.Add(this.Label2);
			this.GroupBox1.Controls.Add(this.Label1);
			this.GroupBox1.Location = new System.Drawing.Point(8, 4);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(354, 63);
			this.GroupBox1.TabIndex = 30;
			this.GroupBox1.TabStop = false;

			//
			//TextBox2
			//
			this.TextBox2.Location = new System.Drawing.Point(288, 29);
			this.TextBox2.Name = "TextBox2";
			this.TextBox2.Size = new System.Drawing.Size(60, 20);
			this.TextBox2.TabIndex = 3;

			//
			//TextBox1
			//
			this.TextBox1.Location = new System.Drawing.Point(105, 30);
			this.TextBox1.Name = "TextBox1";
			this.TextBox1.Size = new System.Drawing.Size(60, 20);
			this.TextBox1.TabIndex = 2;

			//
			//Label2
			//
			this.Label2.AutoSize = true;
			this.Label2.Location = new System.Drawing.Point(184, 33);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(88, 13);
			this.Label2.TabIndex = 1;
			this.Label2.Text = "*txt_move_Count";

			//
			//Label1
			//
			this.Label1.AutoSize = true;
			this.Label1.Location = new System.Drawing.Point(19, 33);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(80, 13);
			this.Label1.TabIndex = 0;
			this.Label1.Text = "*txt_move_from";

			//
			//GroupBox2
			//
			this.GroupBox2.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.GroupBox2.Controls.Add(this.TextBox3);
			this.GroupBox2.Controls.Add(this.TextBox4);
			this.GroupBox2.Controls.Add(this.Label3);
			this.GroupBox2.Controls.Add(this.Label4);
			this.GroupBox2.Location = new System.Drawing.Point(374, 4);
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.Size = new System.Drawing.Size(357, 63);
			this.GroupBox2.TabIndex = 31;
			this.GroupBox2.TabStop = false;

			//
			//TextBox3
			//
			this.TextBox3.Location = new System.Drawing.Point(94, 29);
			this.TextBox3.Name = "TextBox3";
			this.TextBox3.Size = new System.Drawing.Size(60, 20);
			this.TextBox3.TabIndex = 3;

			//
			//TextBox4
			//
			this.TextBox4.Enabled = false;
			this.TextBox4.Location = new System.Drawing.Point(283, 29);
			this.TextBox4.Name = "TextBox4";
			this.TextBox4.Size = new System.Drawing.Size(60, 20);
			this.TextBox4.TabIndex = 2;

			//
			//Label3
			//
			this.Label3.AutoSize = true;
			this.Label3.Location = new System.Drawing.Point(175, 33);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(102, 13);
			this.Label3.TabIndex = 1;
			this.Label3.Text = "*txt_move_to_count";

			//
			//Label4
			//
			this.Label4.AutoSize = true;
			this.Label4.Location = new System.Drawing.Point(19, 33);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(69, 13);
			this.Label4.TabIndex = 0;
			this.Label4.Text = "*txt_move_to";

			//
			//btnClose
			//
			this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnClose.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnClose.Location = new System.Drawing.Point(619, 452);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(108, 29);
			this.btnClose.TabIndex = 32;
			this.btnClose.Text = "*btnclose";
			this.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnClose.UseVisualStyleBackColor = true;
			//
			//Label5
			//
			this.Label5.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.Label5.AutoSize = true;
			this.Label5.Location = new System.Drawing.Point(336, 460);
			this.Label5.Name = "Label5";
			this.Label5.Size = new System.Drawing.Size(102, 13);

			this.Label5.TabIndex = 33;
			this.Label5.Text = "*txtChange_Hinweis";
			this.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//frmFeldtexte_Verschieben
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(756, 493);
			this.Controls.Add(this.Label5);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.GroupBox2);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.dgvFeldTexte_Destination);
			this.Controls.Add(this.dgvFeldTexte_Source);
			this.Controls.Add(this.btnOK);
			this.Icon = ((System.Drawing.Icon)resources.GetObject("$this.Icon"));
			this.Name = "frmFeldtexte_Verschieben";
			this.Text = "'frmFeldtexte_Verschieben";
			((System.ComponentModel.ISupportInitialize)this.dgvFeldTexte_Source).EndInit();
			((System.ComponentModel.ISupportInitialize)this.dgvFeldTexte_Destination).EndInit();
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			this.GroupBox2.ResumeLayout(false);
			this.GroupBox2.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		private Button _btnOK;

		internal virtual Button btnOK {
			get { return this._btnOK; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value1 = btnOK_Click;
				if (this._btnOK != null) {
					this._btnOK.Click -= value1;
				}
				this._btnOK = value;
				if (this._btnOK != null) {
					this._btnOK.Click += value1;
				}
			}
		}

		private DataGridView _dgvFeldTexte_Source;

		internal virtual DataGridView dgvFeldTexte_Source {
			get { return this._dgvFeldTexte_Source; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				DataGridViewCellEventHandler value1 = dgvFeldTexte_Source_CellContentClick;
				KeyEventHandler value3 = dgvFeldTexte_Source_KeyUp;
				MouseEventHandler value5 = dgvFeldTexte_Source_MouseUp;
				if (this._dgvFeldTexte_Source != null) {
					this._dgvFeldTexte_Source.CellContentClick -= value1;
					this._dgvFeldTexte_Source.MouseUp -= value5;
					this._dgvFeldTexte_Source.KeyUp -= value3;
				}
				this._dgvFeldTexte_Source = value;
				if (this._dgvFeldTexte_Source != null) {
					this._dgvFeldTexte_Source.CellContentClick += value1;
					this._dgvFeldTexte_Source.MouseUp += value5;
					this._dgvFeldTexte_Source.KeyUp += value3;
				}
			}
		}

		private DataGridView _dgvFeldTexte_Destination;

		internal virtual DataGridView dgvFeldTexte_Destination {
			get { return this._dgvFeldTexte_Destination; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				DataGridViewCellEventHandler value2 = dgvFeldTexte_Destination_CellContentClick;
				DataGridViewCellMouseEventHandler value4 = dgvFeldTexte_Destination_CellMouseUp;
				KeyEventHandler value6 = dgvFeldTexte_Destination_KeyUp;
				if (this._dgvFeldTexte_Destination != null) {
					this._dgvFeldTexte_Destination.CellContentClick -= value2;
					this._dgvFeldTexte_Destination.KeyUp -= value6;
					this._dgvFeldTexte_Destination.CellMouseUp -= value4;
				}
				this._dgvFeldTexte_Destination = value;
				if (this._dgvFeldTexte_Destination != null) {
					this._dgvFeldTexte_Destination.CellContentClick += value2;
					this._dgvFeldTexte_Destination.KeyUp += value6;
					this._dgvFeldTexte_Destination.CellMouseUp += value4;
				}
			}
		}

		private GroupBox _GroupBox1;

		internal virtual GroupBox GroupBox1 {
			get { return this._GroupBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._GroupBox1 = value; }
		}

		private Label _Label1;

		internal virtual Label Label1 {
			get { return this._Label1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._Label1 = value; }
		}

		private TextBox _TextBox2;

		internal virtual TextBox TextBox2 {
			get { return this._TextBox2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value1 = TextBox2_TextChanged;
				KeyPressEventHandler value3 = TextBox2_KeyPress;
				EventHandler value5 = TextBox2_LostFocus;
				if (this._TextBox2 != null) {
					this._TextBox2.TextChanged -= value1;
					this._TextBox2.KeyPress -= value3;
					this._TextBox2.LostFocus -= value5;
				}
				this._TextBox2 = value;
				if (this._TextBox2 != null) {
					this._TextBox2.TextChanged += value1;
					this._TextBox2.KeyPress += value3;
					this._TextBox2.LostFocus += value5;
				}
			}
		}

		private TextBox _TextBox1;

		internal virtual TextBox TextBox1 {
			get { return this._TextBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value2 = TextBox1_LostFocus;
				KeyPressEventHandler value4 = TextBox1_KeyPress;
				if (this._TextBox1 != null) {
					this._TextBox1.LostFocus -= value2;
					this._TextBox1.KeyPress -= value4;
				}
				this._TextBox1 = value;
				if (this._TextBox1 != null) {
					this._TextBox1.LostFocus += value2;
					this._TextBox1.KeyPress += value4;
				}
			}
		}

		private Label _Label2;

		internal virtual Label Label2 {
			get { return this._Label2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._Label2 = value; }
		}

		private GroupBox _GroupBox2;

		internal virtual GroupBox GroupBox2 {
			get { return this._GroupBox2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._GroupBox2 = value; }
		}

		private TextBox _TextBox3;

		internal virtual TextBox TextBox3 {
			get { return this._TextBox3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value1 = TextBox3_LostFocus;
				KeyPressEventHandler value3 = TextBox3_KeyPress;
				if (this._TextBox3 != null) {
					this._TextBox3.LostFocus -= value1;
					this._TextBox3.KeyPress -= value3;
				}
				this._TextBox3 = value;
				if (this._TextBox3 != null) {
					this._TextBox3.LostFocus += value1;
					this._TextBox3.KeyPress += value3;
				}
			}
		}

		private TextBox _TextBox4;

		internal virtual TextBox TextBox4 {
			get { return this._TextBox4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._TextBox4 = value; }
		}

		private Label _Label3;

		internal virtual Label Label3 {
			get { return this._Label3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._Label3 = value; }
		}

		private Label _Label4;

		internal virtual Label Label4 {
			get { return this._Label4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._Label4 = value; }
		}

		private Button _btnClose;

		internal virtual Button btnClose {
			get { return this._btnClose; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._btnClose = value; }
		}

		private Label _Label5;

		internal virtual Label Label5 {
			get { return this._Label5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { this._Label5 = value; }
		}
	}
}
