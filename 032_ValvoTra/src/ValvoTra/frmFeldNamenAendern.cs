/*
 * A dialog that collects a field name to search for, a new name and a whole-number index, and
 * hands them back through three public fields. On load, the form caption and the texts of its
 * controls two levels deep are passed through GlobalFile.Language, and saved form state is
 * restored. Closing always saves that state. OK parses the index first, and only a valid number
 * lets the names be copied and the form close.
 */
namespace ValvoTra
{
    public class frmFeldNamenAendern 
		: System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.Button btnChancelOID;
		internal System.Windows.Forms.Button btnOK;
		internal System.Windows.Forms.GroupBox GroupBox1;
		internal System.Windows.Forms.TextBox TextBox1;
		internal System.Windows.Forms.GroupBox GroupBox2;
		internal System.Windows.Forms.TextBox TextBox2;
		internal System.Windows.Forms.GroupBox GroupBox3;
		internal System.Windows.Forms.TextBox TextBox3;
		internal System.Windows.Forms.Label Label1;

		public frmFeldNamenAendern()
		{
			FormClosed += frmFeldNamenAendern_FormClosed;
			Load += frmFeldNamenAendern_Load;
			// These defaults match TextBox3's initial text "1", and they stay in place until OK
			// succeeds.
			NewIndex = 1;
			SearchName = "";
			NewName = "";
			InitializeComponent();
		}
		public int NewIndex;
		public string SearchName;
		public string NewName;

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

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFeldNamenAendern));
			btnChancelOID = new System.Windows.Forms.Button();
			btnOK = new System.Windows.Forms.Button();
			GroupBox1 = new System.Windows.Forms.GroupBox();
			TextBox1 = new System.Windows.Forms.TextBox();
			GroupBox2 = new System.Windows.Forms.GroupBox();
			TextBox2 = new System.Windows.Forms.TextBox();
			GroupBox3 = new System.Windows.Forms.GroupBox();
			TextBox3 = new System.Windows.Forms.TextBox();
			Label1 = new System.Windows.Forms.Label();
			GroupBox1.SuspendLayout();
			GroupBox2.SuspendLayout();
			GroupBox3.SuspendLayout();
			SuspendLayout();
			// 
			// btnChancelOID
			// 
			btnChancelOID.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			btnChancelOID.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
			btnChancelOID.Location = new System.Drawing.Point(18, 193);
			btnChancelOID.Name = "btnChancelOID";
			btnChancelOID.Size = new System.Drawing.Size(139, 30);
			btnChancelOID.TabIndex = 42;
			btnChancelOID.Text = "*btnCancel";
			btnChancelOID.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			btnChancelOID.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			btnChancelOID.UseVisualStyleBackColor = true;
			btnChancelOID.Click += btnChancelOID_Click;
			// 
			// btnOK
			// 
			btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
			btnOK.Location = new System.Drawing.Point(172, 193);
			btnOK.Name = "btnOK";
			btnOK.Size = new System.Drawing.Size(125, 30);
			btnOK.TabIndex = 41;
			btnOK.Text = "*btnOK";
			btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			btnOK.UseVisualStyleBackColor = true;
			btnOK.Click += btnOK_Click;
			// 
			// GroupBox1
			// 
			GroupBox1.Controls.Add(TextBox1);
			GroupBox1.Location = new System.Drawing.Point(12, 12);
			GroupBox1.Name = "GroupBox1";
			GroupBox1.Size = new System.Drawing.Size(268, 48);
			GroupBox1.TabIndex = 43;
			GroupBox1.TabStop = false;
			GroupBox1.Text = "*field_name_change_musthave";
			// 
			// TextBox1
			// 
			TextBox1.Location = new System.Drawing.Point(6, 19);
			TextBox1.Name = "TextBox1";
			TextBox1.Size = new System.Drawing.Size(256, 20);
			TextBox1.TabIndex = 0;
			// 
			// GroupBox2
			// 
			GroupBox2.Controls.Add(TextBox2);
			GroupBox2.Location = new System.Drawing.Point(12, 66);
			GroupBox2.Name = "GroupBox2";
			GroupBox2.Size = new System.Drawing.Size(268, 48);
			GroupBox2.TabIndex = 44;
			GroupBox2.TabStop = false;
			GroupBox2.Text = "*field_name_change_newname";
			// 
			// TextBox2
			// 
			TextBox2.Location = new System.Drawing.Point(6, 19);
			TextBox2.Name = "TextBox2";
			TextBox2.Size = new System.Drawing.Size(256, 20);
			TextBox2.TabIndex = 0;
			// 
			// GroupBox3
			// 
			GroupBox3.Controls.Add(TextBox3);
			GroupBox3.Location = new System.Drawing.Point(18, 120);
			GroupBox3.Name = "GroupBox3";
			GroupBox3.Size = new System.Drawing.Size(126, 48);
			GroupBox3.TabIndex = 45;
			GroupBox3.TabStop = false;
			GroupBox3.Text = "*field_name_change_Index";
			// 
			// TextBox3
			// 
			TextBox3.Location = new System.Drawing.Point(6, 16);
			TextBox3.Name = "TextBox3";
			TextBox3.Size = new System.Drawing.Size(110, 20);
			TextBox3.TabIndex = 0;
			TextBox3.Text = "1";
			TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// Label1
			// 
			Label1.Location = new System.Drawing.Point(150, 124);
			Label1.Name = "Label1";
			Label1.Size = new System.Drawing.Size(147, 56);
			Label1.TabIndex = 46;
			Label1.Text = "*field_name_change_index_Doku";
			Label1.Click += Label1_Click;
			// 
			// frmFeldNamenAendern
			// 
			AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			ClientSize = new System.Drawing.Size(309, 235);
			Controls.Add(Label1);
			Controls.Add(GroupBox3);
			Controls.Add(GroupBox2);
			Controls.Add(GroupBox1);
			Controls.Add(btnChancelOID);
			Controls.Add(btnOK);
			Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmFeldNamenAendern";
			Text = "*field_name_change";
			GroupBox1.ResumeLayout(false);
			GroupBox1.PerformLayout();
			GroupBox2.ResumeLayout(false);
			GroupBox2.PerformLayout();
			GroupBox3.ResumeLayout(false);
			GroupBox3.PerformLayout();
			ResumeLayout(false);
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// Non-numeric text is rejected before any field is assigned, so a failure leaves all
			// three fields at their previous values.
			try {
				NewIndex = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(TextBox3.Text);
			} catch (System.Exception ex) when (ex is System.InvalidCastException || ex is System.OverflowException) {
				// Setting None replaces the button's OK result, so a modal dialog stays open after
				// this handler returns.
				DialogResult = System.Windows.Forms.DialogResult.None;
				System.Windows.Forms.MessageBox.Show(this, Label1.Text, Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
				TextBox3.Focus();
				return;
			}
			SearchName = TextBox1.Text;
			NewName = TextBox2.Text;
			Close();
		}

		private void btnChancelOID_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void frmFeldNamenAendern_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		private void frmFeldNamenAendern_Load(object sender, System.EventArgs e)
		{
			Text = GlobalFile.Language.GetString(Text);
			// Only direct children and their own children are translated, so TextBox1 inside
			// GroupBox1 is reached, but anything nested deeper is not.
			foreach (System.Windows.Forms.Control ctr in Controls) {
				ctr.Text = GlobalFile.Language.GetString(ctr.Text);
				foreach (System.Windows.Forms.Control ctr2 in ctr.Controls) {
					ctr2.Text = GlobalFile.Language.GetString(ctr2.Text);
				}
			}

			GlobalFile.LoadFormState(this, "");
		}

		private void Label1_Click(object sender, System.EventArgs e)
		{

		}
	}
}
