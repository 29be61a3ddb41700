using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;

namespace ValvoTra
{
	[DesignerGenerated]
	public partial class frmSearchField : Form
	{
		private IContainer components;

		[AccessedThroughProperty("grpScope")]
		private GroupBox _grpScope;

		[AccessedThroughProperty("rdbProject")]
		private RadioButton _rdbProject;

		[AccessedThroughProperty("rdbPicture")]
		private RadioButton _rdbPicture;

		[AccessedThroughProperty("grpAttribute")]
		private GroupBox _grpAttribute;

		[AccessedThroughProperty("chkTyp")]
		private CheckBox _chkTyp;

		[AccessedThroughProperty("chkNummer")]
		private CheckBox _chkNummer;

		[AccessedThroughProperty("chkName")]
		private CheckBox _chkName;

		[AccessedThroughProperty("txtNumber")]
		private TextBox _txtNumber;

		[AccessedThroughProperty("txtName")]
		private TextBox _txtName;

		[AccessedThroughProperty("btnSearch")]
		private Button _btnSearch;

		[AccessedThroughProperty("dgvMatches")]
		private DataGridView _dgvMatches;

		[AccessedThroughProperty("cmbType")]
		private ComboBox _cmbType;

		[AccessedThroughProperty("grpMatches")]
		private GroupBox _grpMatches;

		[AccessedThroughProperty("clmField")]
		private DataGridViewTextBoxColumn _clmField;

		[AccessedThroughProperty("clmNameMatch")]
		private DataGridViewImageColumn _clmNameMatch;

		[AccessedThroughProperty("clmNumberMatch")]
		private DataGridViewImageColumn _clmNumberMatch;

		[AccessedThroughProperty("clmTypeMatch")]
		private DataGridViewImageColumn _clmTypeMatch;

		private Image imgMatch;

		private Image imgNoMatch;

		private FrmBild currentPicture;

		internal virtual GroupBox grpScope
		{
			get
			{
				return _grpScope;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_grpScope = value;
			}
		}

		internal virtual RadioButton rdbProject
		{
			get
			{
				return _rdbProject;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_rdbProject = value;
			}
		}

		internal virtual RadioButton rdbPicture
		{
			get
			{
				return _rdbPicture;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_rdbPicture = value;
			}
		}

		internal virtual GroupBox grpAttribute
		{
			get
			{
				return _grpAttribute;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_grpAttribute = value;
			}
		}

		internal virtual CheckBox chkTyp
		{
			get
			{
				return _chkTyp;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = chkTyp_CheckedChanged;
				if (_chkTyp != null)
				{
					_chkTyp.CheckedChanged -= value2;
				}
				_chkTyp = value;
				if (_chkTyp != null)
				{
					_chkTyp.CheckedChanged += value2;
				}
			}
		}

		internal virtual CheckBox chkNummer
		{
			get
			{
				return _chkNummer;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = chkNummer_CheckedChanged;
				if (_chkNummer != null)
				{
					_chkNummer.CheckedChanged -= value2;
				}
				_chkNummer = value;
				if (_chkNummer != null)
				{
					_chkNummer.CheckedChanged += value2;
				}
			}
		}

		internal virtual CheckBox chkName
		{
			get
			{
				return _chkName;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = chkName_CheckedChanged;
				if (_chkName != null)
				{
					_chkName.CheckedChanged -= value2;
				}
				_chkName = value;
				if (_chkName != null)
				{
					_chkName.CheckedChanged += value2;
				}
			}
		}

		internal virtual TextBox txtNumber
		{
			get
			{
				return _txtNumber;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtNumber = value;
			}
		}

		internal virtual TextBox txtName
		{
			get
			{
				return _txtName;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_txtName = value;
			}
		}

		internal virtual Button btnSearch
		{
			get
			{
				return _btnSearch;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = btnSearch_Click;
				if (_btnSearch != null)
				{
					_btnSearch.Click -= value2;
				}
				_btnSearch = value;
				if (_btnSearch != null)
				{
					_btnSearch.Click += value2;
				}
			}
		}

		internal virtual DataGridView dgvMatches
		{
			get
			{
				return _dgvMatches;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = dgvMatches_GotFocus;
				DataGridViewCellMouseEventHandler value3 = dgvMatches_CellMouseClick;
				EventHandler value4 = dgvMatches_LostFocus;
				if (_dgvMatches != null)
				{
					_dgvMatches.GotFocus -= value2;
					_dgvMatches.CellMouseClick -= value3;
					_dgvMatches.LostFocus -= value4;
				}
				_dgvMatches = value;
				if (_dgvMatches != null)
				{
					_dgvMatches.GotFocus += value2;
					_dgvMatches.CellMouseClick += value3;
					_dgvMatches.LostFocus += value4;
				}
			}
		}

		internal virtual ComboBox cmbType
		{
			get
			{
				return _cmbType;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_cmbType = value;
			}
		}

		internal virtual GroupBox grpMatches
		{
			get
			{
				return _grpMatches;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_grpMatches = value;
			}
		}

		internal virtual DataGridViewTextBoxColumn clmField
		{
			get
			{
				return _clmField;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmField = value;
			}
		}

		internal virtual DataGridViewImageColumn clmNameMatch
		{
			get
			{
				return _clmNameMatch;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmNameMatch = value;
			}
		}

		internal virtual DataGridViewImageColumn clmNumberMatch
		{
			get
			{
				return _clmNumberMatch;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmNumberMatch = value;
			}
		}

		internal virtual DataGridViewImageColumn clmTypeMatch
		{
			get
			{
				return _clmTypeMatch;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmTypeMatch = value;
			}
		}

		public frmSearchField()
		{
			base.FormClosing += frmSearchField_FormClosing;
			base.KeyUp += frmSearchField_KeyUp;
			base.Load += frmSearchField_Load;
			imgMatch = null;
			imgNoMatch = null;
			InitializeComponent();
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
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(frmSearchField));
			grpScope = new GroupBox();
			rdbProject = new RadioButton();
			rdbPicture = new RadioButton();
			grpAttribute = new GroupBox();
			cmbType = new ComboBox();
			txtNumber = new TextBox();
			txtName = new TextBox();
			chkTyp = new CheckBox();
			chkNummer = new CheckBox();
			chkName = new CheckBox();
			btnSearch = new Button();
			dgvMatches = new DataGridView();
			clmField = new DataGridViewTextBoxColumn();
			clmNameMatch = new DataGridViewImageColumn();
			clmNumberMatch = new DataGridViewImageColumn();
			clmTypeMatch = new DataGridViewImageColumn();
			grpMatches = new GroupBox();
			grpScope.SuspendLayout();
			grpAttribute.SuspendLayout();
			((ISupportInitialize)dgvMatches).BeginInit();
			grpMatches.SuspendLayout();
			SuspendLayout();
			grpScope.Controls.Add(rdbProject);
			grpScope.Controls.Add(rdbPicture);
			grpScope.Location = new Point(9, 1);
			grpScope.Name = "grpScope";
			grpScope.Size = new Size(186, 69);
			grpScope.TabIndex = 0;
			grpScope.TabStop = false;
			rdbProject.AutoSize = true;
			rdbProject.Location = new Point(6, 18);
			rdbProject.Name = "rdbProject";
			rdbProject.Size = new Size(169, 17);
			rdbProject.TabIndex = 1;
			rdbProject.TabStop = true;
			rdbProject.Text = "*frmSearchField_rdbFullProject";
			rdbProject.UseVisualStyleBackColor = true;
			rdbPicture.AutoSize = true;
			rdbPicture.Location = new Point(6, 41);
			rdbPicture.Name = "rdbPicture";
			rdbPicture.Size = new Size(153, 17);
			rdbPicture.TabIndex = 0;
			rdbPicture.TabStop = true;
			rdbPicture.Text = "*frmSearchField_rdbPicture";
			rdbPicture.UseVisualStyleBackColor = true;
			grpAttribute.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			grpAttribute.Controls.Add(cmbType);
			grpAttribute.Controls.Add(txtNumber);
			grpAttribute.Controls.Add(txtName);
			grpAttribute.Controls.Add(chkTyp);
			grpAttribute.Controls.Add(chkNummer);
			grpAttribute.Controls.Add(chkName);
			grpAttribute.Location = new Point(211, 1);
			grpAttribute.Name = "grpAttribute";
			grpAttribute.Size = new Size(282, 101);
			grpAttribute.TabIndex = 1;
			grpAttribute.TabStop = false;
			cmbType.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			cmbType.Enabled = false;
			cmbType.FormattingEnabled = true;
			cmbType.Location = new Point(102, 66);
			cmbType.Name = "cmbType";
			cmbType.Size = new Size(173, 21);
			cmbType.TabIndex = 6;
			txtNumber.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			txtNumber.Enabled = false;
			txtNumber.Location = new Point(102, 42);
			txtNumber.Name = "txtNumber";
			txtNumber.Size = new Size(173, 20);
			txtNumber.TabIndex = 5;
			txtName.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			txtName.Enabled = false;
			txtName.Location = new Point(102, 19);
			txtName.Name = "txtName";
			txtName.Size = new Size(173, 20);
			txtName.TabIndex = 4;
			chkTyp.AutoSize = true;
			chkTyp.Location = new Point(9, 68);
			chkTyp.Name = "chkTyp";
			chkTyp.Size = new Size(75, 17);
			chkTyp.TabIndex = 3;
			chkTyp.Text = "*field_type";
			chkTyp.UseVisualStyleBackColor = true;
			chkNummer.AutoSize = true;
			chkNummer.Location = new Point(9, 42);
			chkNummer.Name = "chkNummer";
			chkNummer.Size = new Size(87, 17);
			chkNummer.TabIndex = 1;
			chkNummer.Text = "*Feldnummer";
			chkNummer.UseVisualStyleBackColor = true;
			chkName.AutoSize = true;
			chkName.Location = new Point(9, 19);
			chkName.Name = "chkName";
			chkName.Size = new Size(76, 17);
			chkName.TabIndex = 0;
			chkName.Text = "*Feldname";
			chkName.UseVisualStyleBackColor = true;
			btnSearch.Enabled = false;
			btnSearch.Image = Resources._16x16_0012_Feld_suchen_3;
			btnSearch.Location = new Point(9, 76);
			btnSearch.Name = "btnSearch";
			btnSearch.Size = new Size(186, 26);
			btnSearch.TabIndex = 2;
			btnSearch.Text = "*frmSearch_btnSearch";
			btnSearch.TextAlign = ContentAlignment.MiddleRight;
			btnSearch.TextImageRelation = TextImageRelation.ImageBeforeText;
			btnSearch.UseVisualStyleBackColor = true;
			dgvMatches.AllowUserToAddRows = false;
			dgvMatches.AllowUserToDeleteRows = false;
			dgvMatches.AllowUserToResizeColumns = false;
			dgvMatches.AllowUserToResizeRows = false;
			dgvMatches.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			dgvMatches.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			dgvMatches.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells;
			dgvMatches.BorderStyle = BorderStyle.Fixed3D;
			dgvMatches.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dgvMatches.Columns.AddRange(clmField, clmNameMatch, clmNumberMatch, clmTypeMatch);
			dgvMatches.Location = new Point(10, 19);
			dgvMatches.MultiSelect = false;
			dgvMatches.Name = "dgvMatches";
			dgvMatches.ReadOnly = true;
			dgvMatches.RowHeadersVisible = false;
			dgvMatches.Size = new Size(467, 276);
			dgvMatches.TabIndex = 4;
			clmField.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
			clmField.FillWeight = 282.1932f;
			clmField.HeaderText = "*Field_Generell";
			clmField.MinimumWidth = 2;
			clmField.Name = "clmField";
			clmField.ReadOnly = true;
			clmField.Resizable = DataGridViewTriState.True;
			clmField.Width = 238;
			clmNameMatch.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
			clmNameMatch.FillWeight = 8.474853f;
			clmNameMatch.HeaderText = "*Feldname";
			clmNameMatch.MinimumWidth = 2;
			clmNameMatch.Name = "clmNameMatch";
			clmNameMatch.ReadOnly = true;
			clmNameMatch.SortMode = DataGridViewColumnSortMode.Automatic;
			clmNameMatch.Width = 75;
			clmNumberMatch.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
			clmNumberMatch.FillWeight = 7.809099f;
			clmNumberMatch.HeaderText = "*Feldnummer";
			clmNumberMatch.MinimumWidth = 2;
			clmNumberMatch.Name = "clmNumberMatch";
			clmNumberMatch.ReadOnly = true;
			clmNumberMatch.SortMode = DataGridViewColumnSortMode.Automatic;
			clmNumberMatch.Width = 75;
			clmTypeMatch.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
			clmTypeMatch.FillWeight = 101.5228f;
			clmTypeMatch.HeaderText = "*field_type";
			clmTypeMatch.MinimumWidth = 2;
			clmTypeMatch.Name = "clmTypeMatch";
			clmTypeMatch.ReadOnly = true;
			clmTypeMatch.SortMode = DataGridViewColumnSortMode.Automatic;
			clmTypeMatch.Width = 75;
			grpMatches.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			grpMatches.Controls.Add(dgvMatches);
			grpMatches.Location = new Point(9, 112);
			grpMatches.Name = "grpMatches";
			grpMatches.Size = new Size(484, 301);
			grpMatches.TabIndex = 5;
			grpMatches.TabStop = false;
			grpMatches.Text = "*frmSearchField_lblMatches";
			base.AutoScaleDimensions = new SizeF(6f, 13f);
			base.AutoScaleMode = AutoScaleMode.Font;
			BackColor = Color.FromArgb(222, 222, 222);
			base.ClientSize = new Size(502, 422);
			base.Controls.Add(grpMatches);
			base.Controls.Add(btnSearch);
			base.Controls.Add(grpAttribute);
			base.Controls.Add(grpScope);
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.KeyPreview = true;
			base.MinimumSize = new Size(510, 456);
			base.Name = "frmSearchField";
			base.ShowInTaskbar = false;
			Text = "*frmSearchField";
			grpScope.ResumeLayout(false);
			grpScope.PerformLayout();
			grpAttribute.ResumeLayout(false);
			grpAttribute.PerformLayout();
			((ISupportInitialize)dgvMatches).EndInit();
			grpMatches.ResumeLayout(false);
			ResumeLayout(false);
		}
	}
}
