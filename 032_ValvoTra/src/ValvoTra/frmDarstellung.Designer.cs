using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;
namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmDarstellung : System.Windows.Forms.Form
	{
		public frmDarstellung(System.Collections.Generic.List<Feld> fList)
		{
			FormClosing += frmDarstellung_FormClosing;
			Load += frmDarstellung_Load;
			ChangedCells = new System.Collections.Generic.List<System.Windows.Forms.DataGridViewCell>();
			InitializeComponent();
			m_Field = fList[0];
			m_fieldList = fList;
			m_transparentFields = CheckForTransparentFields();
			m_Font = new Font[GlobalFile.glbProject.LanguageCount - 1 + 1];
			this.Text = GlobalFile.Language.GetString("*Picture_Generell") + ": " + m_Field.BildNr + ", " + m_fieldList.Count + " " + GlobalFile.Language.GetString("*fieldCount");
			lblTransparentWarning.Text = GlobalFile.Language.GetString("*TransparentFieldsWarning");
			foreach (ToolStripItem subMenuItem in conSet4All.Items)
			{
				subMenuItem.Text = GlobalFile.Language.GetString(subMenuItem.Text);
			}
			setRowsAndCols();
		}

		public frmDarstellung(Feld f)
		{
			FormClosing += frmDarstellung_FormClosing;
			Load += frmDarstellung_Load;
			ChangedCells = new System.Collections.Generic.List<System.Windows.Forms.DataGridViewCell>();
			InitializeComponent();
			m_Field = f;
			m_fieldList = new System.Collections.Generic.List<Feld>();
			m_fieldList.Add(m_Field);
			m_transparentFields = CheckForTransparentFields();
			m_Font = new Font[GlobalFile.glbProject.LanguageCount - 1 + 1];
			this.Text = GlobalFile.Language.GetString("*Picture_Generell") + ": " + m_Field.BildNr + ", " + GlobalFile.Language.GetString("*Feldnummer") + ": " + m_Field.FeldNummer + " - " + m_Field.ToString();
			lblTransparentWarning.Text = GlobalFile.Language.GetString("*TransparentFieldWarning");
			foreach (ToolStripItem subMenuItem in conSet4All.Items)
			{
				subMenuItem.Text = GlobalFile.Language.GetString(subMenuItem.Text);
			}
			setRowsAndCols();
		}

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
			this.components = new System.ComponentModel.Container();
			this.dgvDarstellung = new System.Windows.Forms.DataGridView();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.picTransparentWarning = new System.Windows.Forms.PictureBox();
			this.lblTransparentWarning = new System.Windows.Forms.Label();
			this.conSet4All = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.ForAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.ApplyForFollowingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.ApplyForSelectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			((System.ComponentModel.ISupportInitialize)this.dgvDarstellung).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.picTransparentWarning).BeginInit();
			this.conSet4All.SuspendLayout();
			this.SuspendLayout();
			// 
			// dgvDarstellung
			// 
			this.dgvDarstellung.AllowUserToAddRows = false;
			this.dgvDarstellung.AllowUserToDeleteRows = false;
			this.dgvDarstellung.AllowUserToResizeColumns = false;
			this.dgvDarstellung.AllowUserToResizeRows = false;
			this.dgvDarstellung.Anchor = ((AnchorStyles)(((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right))));
			this.dgvDarstellung.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvDarstellung.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Sunken;
			DataGridViewCellStyle DataGridViewCellStyle1 = new DataGridViewCellStyle();
			DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			DataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
			DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dgvDarstellung.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1;
			this.dgvDarstellung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvDarstellung.ContextMenuStrip = this.conSet4All;
			DataGridViewCellStyle DataGridViewCellStyle2 = new DataGridViewCellStyle();
			DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			DataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
			DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
			DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText;
			DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvDarstellung.DefaultCellStyle = DataGridViewCellStyle2;
			this.dgvDarstellung.Location = new System.Drawing.Point(0, 0);
			this.dgvDarstellung.MultiSelect = false;
			this.dgvDarstellung.Name = "dgvDarstellung";
			this.dgvDarstellung.ReadOnly = true;
			this.dgvDarstellung.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
			this.dgvDarstellung.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.dgvDarstellung.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
			this.dgvDarstellung.ShowEditingIcon = false;
			this.dgvDarstellung.Size = new System.Drawing.Size(712, 215);
			this.dgvDarstellung.TabIndex = 0;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.btnOK.Image = Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(488, 221);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 1;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(599, 221);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 2;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// picTransparentWarning
			// 
			this.picTransparentWarning.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.picTransparentWarning.BackgroundImage = Resources.warning;
			this.picTransparentWarning.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
			this.picTransparentWarning.InitialImage = null;
			this.picTransparentWarning.Location = new System.Drawing.Point(12, 221);
			this.picTransparentWarning.Name = "picTransparentWarning";
			this.picTransparentWarning.Size = new System.Drawing.Size(30, 30);
			this.picTransparentWarning.TabIndex = 3;
			this.picTransparentWarning.TabStop = false;
			this.picTransparentWarning.Visible = false;
			// 
			// lblTransparentWarning
			// 
			this.lblTransparentWarning.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
			this.lblTransparentWarning.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.lblTransparentWarning.ForeColor = System.Drawing.Color.Red;
			this.lblTransparentWarning.Location = new System.Drawing.Point(51, 218);
			this.lblTransparentWarning.Name = "lblTransparentWarning";
			this.lblTransparentWarning.Size = new System.Drawing.Size(431, 40);
			this.lblTransparentWarning.TabIndex = 4;
			this.lblTransparentWarning.Text = "Label1";
			this.lblTransparentWarning.Visible = false;
			// 
			// conSet4All
			// 
			this.conSet4All.Items.AddRange(new ToolStripItem[] {
				this.ForAllToolStripMenuItem,
				this.ApplyForFollowingToolStripMenuItem,
				this.ApplyForSelectionToolStripMenuItem
			});
			this.conSet4All.Name = "conSet4All";
			this.conSet4All.Size = new System.Drawing.Size(181, 92);
			// 
			// ForAllToolStripMenuItem
			// 
			this.ForAllToolStripMenuItem.Name = "ForAllToolStripMenuItem";
			this.ForAllToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
			this.ForAllToolStripMenuItem.Text = "*ApplyForAll";
			// 
			// ApplyForFollowingToolStripMenuItem
			// 
			this.ApplyForFollowingToolStripMenuItem.Name = "ApplyForFollowingToolStripMenuItem";
			this.ApplyForFollowingToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
			this.ApplyForFollowingToolStripMenuItem.Text = "*ApplyForFollowing";
			// 
			// ApplyForSelectionToolStripMenuItem
			// 
			this.ApplyForSelectionToolStripMenuItem.Enabled = false;
			this.ApplyForSelectionToolStripMenuItem.Name = "ApplyForSelectionToolStripMenuItem";
			this.ApplyForSelectionToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
			this.ApplyForSelectionToolStripMenuItem.Text = "*ApplyForSelection";
			// 
			// frmDarstellung
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(712, 257);
			this.Controls.Add(this.lblTransparentWarning);
			this.Controls.Add(this.picTransparentWarning);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.dgvDarstellung);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.KeyPreview = true;
			this.Name = "frmDarstellung";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Text = "frmDarstellung";
			((System.ComponentModel.ISupportInitialize)this.dgvDarstellung).EndInit();
			((System.ComponentModel.ISupportInitialize)this.picTransparentWarning).EndInit();
			this.conSet4All.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		internal virtual DataGridView dgvDarstellung
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _dgvDarstellung;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value1 = dgvDarstellung_MouseDown;
				KeyEventHandler value2 = dgvDarstellung_KeyDown;
				EventHandler value3 = dgvDarstellung_CurrentCellChanged;
				DataGridViewCellMouseEventHandler value4 = dgvDarstellung_CellMouseUp;
				DataGridViewCellMouseEventHandler value5 = dgvDarstellung_CellMouseDown;
				if (_dgvDarstellung != null)
				{
					_dgvDarstellung.MouseDown -= value1;
					_dgvDarstellung.KeyDown -= value2;
					_dgvDarstellung.CurrentCellChanged -= value3;
					_dgvDarstellung.CellMouseUp -= value4;
					_dgvDarstellung.CellMouseDown -= value5;
				}
				_dgvDarstellung = value;
				if (_dgvDarstellung != null)
				{
					_dgvDarstellung.MouseDown += value1;
					_dgvDarstellung.KeyDown += value2;
					_dgvDarstellung.CurrentCellChanged += value3;
					_dgvDarstellung.CellMouseUp += value4;
					_dgvDarstellung.CellMouseDown += value5;
				}
			}
		}

		private DataGridView _dgvDarstellung;
		internal virtual Button btnOK
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnOK;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value1 = btnOK_Click;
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

		private Button _btnOK;
		internal virtual Button btnCancel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnCancel;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value1 = btnCancel_Click;
				if (_btnCancel != null)
				{
					_btnCancel.Click -= value1;
				}
				_btnCancel = value;
				if (_btnCancel != null)
				{
					_btnCancel.Click += value1;
				}
			}
		}

		private Button _btnCancel;
		internal virtual PictureBox picTransparentWarning
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _picTransparentWarning;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_picTransparentWarning = value;
			}
		}

		private PictureBox _picTransparentWarning;
		internal virtual Label lblTransparentWarning
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _lblTransparentWarning;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblTransparentWarning = value;
			}
		}

		private Label _lblTransparentWarning;
		internal virtual ContextMenuStrip conSet4All
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _conSet4All;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.ComponentModel.CancelEventHandler value1 = conSet4All_Opening;
				if (_conSet4All != null)
				{
					_conSet4All.Opening -= value1;
				}
				_conSet4All = value;
				if (_conSet4All != null)
				{
					_conSet4All.Opening += value1;
				}
			}
		}

		private ContextMenuStrip _conSet4All;
		internal virtual ToolStripMenuItem ForAllToolStripMenuItem
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _ForAllToolStripMenuItem;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value1 = ForAllToolStripMenuItem_Click;
				if (_ForAllToolStripMenuItem != null)
				{
					_ForAllToolStripMenuItem.Click -= value1;
				}
				_ForAllToolStripMenuItem = value;
				if (_ForAllToolStripMenuItem != null)
				{
					_ForAllToolStripMenuItem.Click += value1;
				}
			}
		}

		private ToolStripMenuItem _ForAllToolStripMenuItem;
		internal virtual ToolStripMenuItem ApplyForFollowingToolStripMenuItem
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _ApplyForFollowingToolStripMenuItem;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value1 = ApplyForFollowingToolStripMenuItem_Click;
				if (_ApplyForFollowingToolStripMenuItem != null)
				{
					_ApplyForFollowingToolStripMenuItem.Click -= value1;
				}
				_ApplyForFollowingToolStripMenuItem = value;
				if (_ApplyForFollowingToolStripMenuItem != null)
				{
					_ApplyForFollowingToolStripMenuItem.Click += value1;
				}
			}
		}

		private ToolStripMenuItem _ApplyForFollowingToolStripMenuItem;
		internal virtual ToolStripMenuItem ApplyForSelectionToolStripMenuItem
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _ApplyForSelectionToolStripMenuItem;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.EventHandler value1 = ApplyForSelectionToolStripMenuItem_Click;
				if (_ApplyForSelectionToolStripMenuItem != null)
				{
					_ApplyForSelectionToolStripMenuItem.Click -= value1;
				}
				_ApplyForSelectionToolStripMenuItem = value;
				if (_ApplyForSelectionToolStripMenuItem != null)
				{
					_ApplyForSelectionToolStripMenuItem.Click += value1;
				}
			}
		}

		private ToolStripMenuItem _ApplyForSelectionToolStripMenuItem;


		#region Variablen und Konstanten

		Feld m_Field;
		System.Collections.Generic.List<Feld> m_fieldList;
		int[] TextWahl;
		int[] SymbolWahl;
		string[] SymbolName;
		Font[] m_Font;

		int Anzeige;
		int m_lastTextNr;
		bool m_transparentFields;

		System.Collections.Generic.List<DataGridViewCell> ChangedCells;
		DataGridViewCell setAllCell;
		#endregion

		#region Events

		private void frmDarstellung_FormClosing(object sender, FormClosingEventArgs e)
{
	GlobalFile.SaveFormState(this, "");
}

		private void frmDarstellung_Load(object sender, System.EventArgs e)
		{
			foreach (Control c in Controls)
			{
				c.Text = GlobalFile.Language.GetString(c.Text);
			}
			loadSettings();
			dgvDarstellung.CurrentCell.Style.SelectionBackColor = dgvDarstellung.CurrentCell.Style.BackColor;
			GlobalFile.LoadFormState(this, "");
		}
		#endregion
	}
}
