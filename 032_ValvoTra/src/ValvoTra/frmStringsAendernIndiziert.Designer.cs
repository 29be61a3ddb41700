using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmStringsAendernIndiziert : Form
	{
		public frmStringsAendernIndiziert()
		{
			FormClosed += frmStringsAendernIndiziert_FormClosed;
			Load += frmStringsAendernIndiziert_Load;
			NewIndex = 1;
			SearchName = "";
			NewName = "";
			InitializeComponent();
		}

		//Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
		private IContainer components;

		//Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
		//Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
		//Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmStringsAendernIndiziert));
			btnChancelOID = new Button();
			btnOK = new Button();
			GroupBox1 = new GroupBox();
			TextBox1 = new TextBox();
			GroupBox2 = new GroupBox();
			TextBox2 = new TextBox();
			GroupBox3 = new GroupBox();
			TextBox3 = new TextBox();
			Label1 = new Label();
			GroupBox1.SuspendLayout();
			GroupBox2.SuspendLayout();
			GroupBox3.SuspendLayout();
			SuspendLayout();

			btnChancelOID.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			btnChancelOID.Image = My.Resources.Resources.btnCancel_24;
			btnChancelOID.Location = new Point(18, 193);
			btnChancelOID.Name = "btnChancelOID";
			btnChancelOID.Size = new Size(139, 30);
			btnChancelOID.TabIndex = 42;
			btnChancelOID.Text = "*btnCancel";
			btnChancelOID.TextAlign = ContentAlignment.MiddleRight;
			btnChancelOID.TextImageRelation = TextImageRelation.ImageBeforeText;
			btnChancelOID.UseVisualStyleBackColor = true;

			btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			btnOK.DialogResult = DialogResult.OK;
			btnOK.Image = My.Resources.Resources.btnOK_24;
			btnOK.Location = new Point(172, 193);
			btnOK.Name = "btnOK";
			btnOK.Size = new Size(125, 30);
			btnOK.TabIndex = 41;
			btnOK.Text = "*btnOK";
			btnOK.TextAlign = ContentAlignment.MiddleRight;
			btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
			btnOK.UseVisualStyleBackColor = true;

			GroupBox1.Controls.Add(TextBox1);
			GroupBox1.Location = new Point(12, 12);
			GroupBox1.Name = "GroupBox1";
			GroupBox1.Size = new Size(268, 48);
			GroupBox1.TabIndex = 43;
			GroupBox1.TabStop = false;
			GroupBox1.Text = "*field_name_change_musthave";

			TextBox1.Location = new Point(6, 19);
			TextBox1.Name = "TextBox1";
			TextBox1.Size = new Size(256, 20);
			TextBox1.TabIndex = 0;

			GroupBox2.Controls.Add(TextBox2);
			GroupBox2.Location = new Point(12, 66);
			GroupBox2.Name = "GroupBox2";
			GroupBox2.Size = new Size(268, 48);
			GroupBox2.TabIndex = 44;
			GroupBox2.TabStop = false;
			GroupBox2.Text = "*field_name_change_newname";

			TextBox2.Location = new Point(6, 19);
			TextBox2.Name = "TextBox2";
			TextBox2.Size = new Size(256, 20);
			TextBox2.TabIndex = 0;

			GroupBox3.Controls.Add(TextBox3);
			GroupBox3.Location = new Point(18, 120);
			GroupBox3.Name = "GroupBox3";
			GroupBox3.Size = new Size(126, 48);
			GroupBox3.TabIndex = 45;
			GroupBox3.TabStop = false;
			GroupBox3.Text = "*field_name_change_Index";

			TextBox3.Location = new Point(6, 16);
			TextBox3.Name = "TextBox3";
			TextBox3.Size = new Size(110, 20);
			TextBox3.TabIndex = 0;
			TextBox3.Text = "1";
			TextBox3.TextAlign = HorizontalAlignment.Right;

			Label1.Location = new Point(150, 124);
			Label1.Name = "Label1";
			Label1.Size = new Size(147, 56);
			Label1.TabIndex = 46;
			Label1.Text = "*field_name_change_index_Doku";

			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new Size(309, 235);
			Controls.Add(Label1);
			Controls.Add(GroupBox3);
			Controls.Add(GroupBox2);
			Controls.Add(GroupBox1);
			Controls.Add(btnChancelOID);
			Controls.Add(btnOK);
			Icon = (Icon)resources.GetObject("$this.Icon");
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

		private Button _btnChancelOID;

		internal virtual Button btnChancelOID
		{
			get { return _btnChancelOID; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = btnChancelOID_Click;
				if (_btnChancelOID != null)
				{
					_btnChancelOID.Click -= value1;
				}
				_btnChancelOID = value;
				if (_btnChancelOID != null)
				{
					_btnChancelOID.Click += value1;
				}
			}
		}
		private Button _btnOK;

		internal virtual Button btnOK
		{
			get { return _btnOK; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = btnOK_Click;
				if (_btnOK != null)
				{
					_btnOK.Click -= value1;
				}
				_btnOK = value;
				if (_btnOK != null)
				{
					_btnOK.Click += value1;
				}
			}
		}
		private GroupBox _GroupBox1;

		internal virtual GroupBox GroupBox1
		{
			get { return _GroupBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_GroupBox1 = value;
			}
		}
		private TextBox _TextBox1;

		internal virtual TextBox TextBox1
		{
			get { return _TextBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_TextBox1 = value;
			}
		}
		private GroupBox _GroupBox2;

		internal virtual GroupBox GroupBox2
		{
			get { return _GroupBox2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_GroupBox2 = value;
			}
		}
		private TextBox _TextBox2;

		internal virtual TextBox TextBox2
		{
			get { return _TextBox2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_TextBox2 = value;
			}
		}
		private GroupBox _GroupBox3;

		internal virtual GroupBox GroupBox3
		{
			get { return _GroupBox3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_GroupBox3 = value;
			}
		}
		private TextBox _TextBox3;

		internal virtual TextBox TextBox3
		{
			get { return _TextBox3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_TextBox3 = value;
			}
		}
		private Label _Label1;

		internal virtual Label Label1
		{
			get { return _Label1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Label1 = value;
			}
		}
	}
}
