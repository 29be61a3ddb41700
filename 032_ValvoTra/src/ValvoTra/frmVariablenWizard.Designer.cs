using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmVariablenWizard : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		#region Windows Form Designer generated code

		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		//Wird vom Windows Form-Designer benötigt.
		//Entfernen, es muss über den Windows Form-Designer geändert werden.
		//Das Ändern mit dem Code-Editor ist nicht möglich.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmVariablenWizard));
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.Label3 = new System.Windows.Forms.Label();
			this.TextBox4 = new System.Windows.Forms.TextBox();
			this.TextBox4.LostFocus += new EventHandler(TextBox4_LostFocus);
			this.TextBox4.KeyUp += new KeyEventHandler(TextBox4_KeyUp);
			this.LblStation = new System.Windows.Forms.Label();
			this.ComboBox1 = new System.Windows.Forms.ComboBox();
			this.ComboBox1.SelectedIndexChanged += new EventHandler(ComboBox1_SelectedIndexChanged);
			this.ComboBox1.Click += new EventHandler(ComboBox1_Click);
			this.TextBox3 = new System.Windows.Forms.TextBox();
			this.TextBox3.KeyUp += new KeyEventHandler(TextBox3_KeyUp);
			this.LblBezeichnung = new System.Windows.Forms.Label();
			this.Label2 = new System.Windows.Forms.Label();
			this.TextBox2 = new System.Windows.Forms.TextBox();
			this.TextBox2.KeyUp += new KeyEventHandler(TextBox2_KeyUp);
			this.TextBox2.LostFocus += new EventHandler(TextBox2_LostFocus);
			this.LblOffset = new System.Windows.Forms.Label();
			this.TextBox1 = new System.Windows.Forms.TextBox();
			this.TextBox1.KeyUp += new KeyEventHandler(TextBox1_KeyUp);
			this.TextBox1.KeyPress += new KeyPressEventHandler(TextBox1_KeyPress);
			this.lblPV = new System.Windows.Forms.Label();
			this.lblGroup = new System.Windows.Forms.Label();
			this.nudPV = new System.Windows.Forms.NumericUpDown();
			this.nudGroup = new System.Windows.Forms.NumericUpDown();
			this.Button4 = new System.Windows.Forms.Button();
			this.Button4.Click += new EventHandler(Button4_Click);
			this.lblVarType = new System.Windows.Forms.Label();
			this.ListBox3 = new System.Windows.Forms.ListBox();
			this.ListBox2 = new System.Windows.Forms.ListBox();
			this.Button3 = new System.Windows.Forms.Button();
			this.Button3.Click += new EventHandler(Button3_Click);
			this.ListView1 = new System.Windows.Forms.ListView();
			this.ListView1.SelectedIndexChanged += new EventHandler(ListView1_SelectedIndexChanged);
			this.ListView1.DoubleClick += new EventHandler(ListView1_DoubleClick);
			this.btnClose = new System.Windows.Forms.Button();
			this.btnClose.Click += new EventHandler(btnClose_Click);
			this.btnOK = new System.Windows.Forms.Button();
			this.btnOK.Click += new EventHandler(btnOK_Click);
			this.grpVDF = new System.Windows.Forms.GroupBox();
			this.GroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudPV).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudGroup).BeginInit();
			this.grpVDF.SuspendLayout();
			this.SuspendLayout();
			//
			//GroupBox1
			//
			this.GroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.GroupBox1.Controls.Add(this.Label3);
			this.GroupBox1.Controls.Add(this.TextBox4);
			this.GroupBox1.Controls.Add(this.LblStation);
			this.GroupBox1.Controls.Add(this.ComboBox1);
			this.GroupBox1.Controls.Add(this.TextBox3);
			this.GroupBox1.Controls.Add(this.LblBezeichnung);
			this.GroupBox1.Controls.Add(this.Label2);
			this.GroupBox1.Controls.Add(this.TextBox2);
			this.GroupBox1.Controls.Add(this.LblOffset);
			this.GroupBox1.Controls.Add(this.TextBox1);
			this.GroupBox1.Location = new System.Drawing.Point(5, 3);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(549, 49);
			this.GroupBox1.TabIndex = 1;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "S7-300/400";
			//
			//Label3
			//
			this.Label3.AutoSize = true;
			this.Label3.Location = new System.Drawing.Point(10, 24);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(106, 13);
			this.Label3.TabIndex = 24;
			this.Label3.Text = "*VDFHeader_Station";
			//
			//TextBox4
			//
			this.TextBox4.Location = new System.Drawing.Point(142, 21);
			this.TextBox4.Name = "TextBox4";
			this.TextBox4.Size = new System.Drawing.Size(31, 20);
			this.TextBox4.TabIndex = 23;
			this.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//LblStation
			//
			this.LblStation.Location = new System.Drawing.Point(70, 21);
			this.LblStation.Name = "LblStation";
			this.LblStation.Size = new System.Drawing.Size(71, 18);
			this.LblStation.TabIndex = 22;
			this.LblStation.Text = "LblStation";
			this.LblStation.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//ComboBox1
			//
			this.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ComboBox1.DropDownWidth = 200;
			this.ComboBox1.FormattingEnabled = true;
			this.ComboBox1.Location = new System.Drawing.Point(188, 21);
			this.ComboBox1.Name = "ComboBox1";
			this.ComboBox1.Size = new System.Drawing.Size(118, 21);
			this.ComboBox1.TabIndex = 21;
			//
			//TextBox3
			//
			this.TextBox3.Location = new System.Drawing.Point(509, 20);
			this.TextBox3.Name = "TextBox3";
			this.TextBox3.Size = new System.Drawing.Size(27, 20);
			this.TextBox3.TabIndex = 8;
			this.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//LblBezeichnung
			//
			this.LblBezeichnung.AutoSize = true;
			this.LblBezeichnung.Location = new System.Drawing.Point(391, 1);
			this.LblBezeichnung.Name = "LblBezeichnung";
			this.LblBezeichnung.Size = new System.Drawing.Size(39, 13);
			this.LblBezeichnung.TabIndex = 9;
			this.LblBezeichnung.Text = "Label3";
			this.LblBezeichnung.Visible = false;
			//
			//Label2
			//
			this.Label2.Location = new System.Drawing.Point(431, 20);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(77, 20);
			this.Label2.TabIndex = 7;
			this.Label2.Text = "*Anzahlworte";
			this.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//TextBox2
			//
			this.TextBox2.Location = new System.Drawing.Point(386, 21);
			this.TextBox2.Name = "TextBox2";
			this.TextBox2.Size = new System.Drawing.Size(40, 20);
			this.TextBox2.TabIndex = 6;
			this.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//LblOffset
			//
			this.LblOffset.Location = new System.Drawing.Point(347, 20);
			this.LblOffset.Name = "LblOffset";
			this.LblOffset.Size = new System.Drawing.Size(37, 20);
			this.LblOffset.TabIndex = 5;
			this.LblOffset.Text = "*offset";
			this.LblOffset.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//TextBox1
			//
			this.TextBox1.Location = new System.Drawing.Point(312, 21);
			this.TextBox1.Name = "TextBox1";
			this.TextBox1.Size = new System.Drawing.Size(31, 20);
			this.TextBox1.TabIndex = 4;
			this.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//lblPV
			//
			this.lblPV.Location = new System.Drawing.Point(99, 19);
			this.lblPV.Name = "lblPV";
			this.lblPV.Size = new System.Drawing.Size(24, 20);
			this.lblPV.TabIndex = 28;
			this.lblPV.Text = "*VDFPV";
			this.lblPV.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//lblGroup
			//
			this.lblGroup.Location = new System.Drawing.Point(4, 19);
			this.lblGroup.Name = "lblGroup";
			this.lblGroup.Size = new System.Drawing.Size(46, 20);
			this.lblGroup.TabIndex = 27;
			this.lblGroup.Text = "*VDFGruppe";
			this.lblGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//nudPV
			//
			this.nudPV.Location = new System.Drawing.Point(123, 19);
			this.nudPV.Maximum = new decimal(new int[] {
				255,
				0,
				0,
				0
			});
			this.nudPV.Name = "nudPV";
			this.nudPV.Size = new System.Drawing.Size(44, 20);
			this.nudPV.TabIndex = 26;
			this.nudPV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//nudGroup
			//
			this.nudGroup.Location = new System.Drawing.Point(52, 19);
			this.nudGroup.Maximum = new decimal(new int[] {
				255,
				0,
				0,
				0
			});
			this.nudGroup.Name = "nudGroup";
			this.nudGroup.Size = new System.Drawing.Size(44, 20);
			this.nudGroup.TabIndex = 25;
			this.nudGroup.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			//
			//Button4
			//
			this.Button4.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.Button4.FlatAppearance.BorderSize = 0;
			this.Button4.Image = My.Resources.Resources.VarWiz_Add2;
			this.Button4.Location = new System.Drawing.Point(560, 9);
			this.Button4.Name = "Button4";
			this.Button4.Size = new System.Drawing.Size(32, 43);
			this.Button4.TabIndex = 15;
			this.Button4.UseVisualStyleBackColor = true;
			//
			//lblVarType
			//
			this.lblVarType.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.lblVarType.AutoSize = true;
			this.lblVarType.Location = new System.Drawing.Point(392, 392);
			this.lblVarType.Name = "lblVarType";
			this.lblVarType.Size = new System.Drawing.Size(39, 13);
			this.lblVarType.TabIndex = 10;
			this.lblVarType.Text = "Label3";
			this.lblVarType.Visible = false;
			//
			//ListBox3
			//
			this.ListBox3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ListBox3.FormattingEnabled = true;
			this.ListBox3.Location = new System.Drawing.Point(307, 392);
			this.ListBox3.Name = "ListBox3";
			this.ListBox3.Size = new System.Drawing.Size(79, 30);
			this.ListBox3.TabIndex = 20;
			this.ListBox3.Visible = false;
			//
			//ListBox2
			//
			this.ListBox2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ListBox2.FormattingEnabled = true;
			this.ListBox2.Location = new System.Drawing.Point(173, 392);
			this.ListBox2.Name = "ListBox2";
			this.ListBox2.Size = new System.Drawing.Size(128, 30);
			this.ListBox2.TabIndex = 19;
			this.ListBox2.Visible = false;
			//
			//Button3
			//
			this.Button3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.Button3.Enabled = false;
			this.Button3.Image = My.Resources.Resources.Delete;
			this.Button3.Location = new System.Drawing.Point(5, 393);
			this.Button3.Name = "Button3";
			this.Button3.Size = new System.Drawing.Size(108, 29);
			this.Button3.TabIndex = 14;
			this.Button3.Text = "*btnDeleteRow";
			this.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.Button3.UseVisualStyleBackColor = true;
			//
			//ListView1
			//
			this.ListView1.Activation = System.Windows.Forms.ItemActivation.OneClick;
			this.ListView1.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.ListView1.AutoArrange = false;
			this.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.ListView1.FullRowSelect = true;
			this.ListView1.GridLines = true;
			this.ListView1.Location = new System.Drawing.Point(5, 58);
			this.ListView1.Name = "ListView1";
			this.ListView1.RightToLeftLayout = true;
			this.ListView1.Size = new System.Drawing.Size(766, 329);
			this.ListView1.TabIndex = 16;
			this.ListView1.UseCompatibleStateImageBehavior = false;
			this.ListView1.View = System.Windows.Forms.View.Details;
			//
			//btnClose
			//
			this.btnClose.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnClose.Image = My.Resources.Resources.btnCancel_24;
			this.btnClose.Location = new System.Drawing.Point(663, 393);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(108, 29);
			this.btnClose.TabIndex = 21;
			this.btnClose.Text = "*btnCancel";
			this.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnClose.UseVisualStyleBackColor = true;
			//
			//btnOK
			//
			this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(549, 393);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 22;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//grpVDF
			//
			this.grpVDF.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.grpVDF.Controls.Add(this.lblPV);
			this.grpVDF.Controls.Add(this.nudGroup);
			this.grpVDF.Controls.Add(this.nudPV);
			this.grpVDF.Controls.Add(this.lblGroup);
			this.grpVDF.Location = new System.Drawing.Point(598, 3);
			this.grpVDF.Name = "grpVDF";
			this.grpVDF.Size = new System.Drawing.Size(173, 49);
			this.grpVDF.TabIndex = 23;
			this.grpVDF.TabStop = false;
			this.grpVDF.Text = "*frmVariablenWizard_grpVDF";
			//
			//frmVariablenWizard
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(776, 426);
			this.Controls.Add(this.grpVDF);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.ListView1);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this.Button4);
			this.Controls.Add(this.Button3);
			this.Controls.Add(this.ListBox2);
			this.Controls.Add(this.ListBox3);
			this.Controls.Add(this.lblVarType);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(650, 200);
			this.Name = "frmVariablenWizard";
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "*frmVariablenWizard";
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.nudPV).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudGroup).EndInit();
			this.grpVDF.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		internal virtual GroupBox GroupBox1 { get; set; }
		internal virtual TextBox TextBox3 { get; set; }
		internal virtual Label Label2 { get; set; }
		internal virtual TextBox TextBox2 { get; set; }
		internal virtual Label LblOffset { get; set; }
		internal virtual TextBox TextBox1 { get; set; }
		internal virtual Label LblBezeichnung { get; set; }
		internal virtual Label lblVarType { get; set; }
		internal virtual Button Button3 { get; set; }
		internal virtual Button Button4 { get; set; }
		internal virtual ListView ListView1 { get; set; }
		internal virtual ListBox ListBox2 { get; set; }
		internal virtual ListBox ListBox3 { get; set; }
		internal virtual Button btnClose { get; set; }
		internal virtual Button btnOK { get; set; }
		internal virtual ComboBox ComboBox1 { get; set; }
		internal virtual TextBox TextBox4 { get; set; }
		internal virtual Label LblStation { get; set; }
		internal virtual Label Label3 { get; set; }
		internal virtual NumericUpDown nudPV { get; set; }
		internal virtual NumericUpDown nudGroup { get; set; }
		internal virtual System.Windows.Forms.Label lblPV { get; set; }
		internal virtual System.Windows.Forms.Label lblGroup { get; set; }
		internal virtual System.Windows.Forms.GroupBox grpVDF { get; set; }
		#endregion
	}
}
