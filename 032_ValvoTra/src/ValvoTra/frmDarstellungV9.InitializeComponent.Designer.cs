using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmDarstellungV9 : System.Windows.Forms.Form
	{

		[DebuggerStepThrough()]private void InitializeComponent()
		{
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.grpPreview = new System.Windows.Forms.GroupBox();
			this.grpStyles = new System.Windows.Forms.GroupBox();
			this.tabDarstellung = new System.Windows.Forms.TabControl();
			this.tabNormal = new System.Windows.Forms.TabPage();
			this.grpTransparentNormal = new System.Windows.Forms.GroupBox();
			this.chkTransparentNormal = new System.Windows.Forms.CheckBox();
			this.grpAusrichtungNormal = new System.Windows.Forms.GroupBox();
			this.cmbAusrichtungNormal = new System.Windows.Forms.ComboBox();
			this.grpWinkelNormal = new System.Windows.Forms.GroupBox();
			this.cmbWinkelNormal = new System.Windows.Forms.ComboBox();
			this.grpShapeNormal = new System.Windows.Forms.GroupBox();
			this.dgvShapeNormal = new System.Windows.Forms.DataGridView();
			this.grpBlinkNormal = new System.Windows.Forms.GroupBox();
			this.dgvBlinkNormal = new System.Windows.Forms.DataGridView();
			this.grpGradientNormal = new System.Windows.Forms.GroupBox();
			this.cmbGradientNormal = new System.Windows.Forms.ComboBox();
			this.grpTextLocationNormal = new System.Windows.Forms.GroupBox();
			this.nudTextYNormal = new System.Windows.Forms.NumericUpDown();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label4 = new System.Windows.Forms.Label();
			this.nudTextXNormal = new System.Windows.Forms.NumericUpDown();
			this.grpSymbolLocationNormal = new System.Windows.Forms.GroupBox();
			this.nudSymbolHNormal = new System.Windows.Forms.NumericUpDown();
			this.Label17 = new System.Windows.Forms.Label();
			this.Label18 = new System.Windows.Forms.Label();
			this.nudSymbolWNormal = new System.Windows.Forms.NumericUpDown();
			this.nudSymbolYNormal = new System.Windows.Forms.NumericUpDown();
			this.Label2 = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.nudSymbolXNormal = new System.Windows.Forms.NumericUpDown();
			this.grpTextImageRelationNormal = new System.Windows.Forms.GroupBox();
			this.cmbTextImageRelationNormal = new System.Windows.Forms.ComboBox();
			this.grpImageLayoutNormal = new System.Windows.Forms.GroupBox();
			this.cmbImageLayoutNormal = new System.Windows.Forms.ComboBox();
			this.grpTextsFontsNormal = new System.Windows.Forms.GroupBox();
			this.dgvTextsFontsNormal = new System.Windows.Forms.DataGridView();
			this.grpSymbolsNormal = new System.Windows.Forms.GroupBox();
			this.dgvSymbolsNormal = new System.Windows.Forms.DataGridView();
			this.grpColorsNormal = new System.Windows.Forms.GroupBox();
			this.dgvColorsNormal = new System.Windows.Forms.DataGridView();
			this.tabMouseOver = new System.Windows.Forms.TabPage();
			this.GroupBox2 = new System.Windows.Forms.GroupBox();
			this.grpAusrichtungMouseDown = new System.Windows.Forms.GroupBox();
			this.cmbAusrichtungMouseDown = new System.Windows.Forms.ComboBox();
			this.grpWinkelMouseDown = new System.Windows.Forms.GroupBox();
			this.cmbWinkelMouseDown = new System.Windows.Forms.ComboBox();
			this.grpTextLocationMouseDown = new System.Windows.Forms.GroupBox();
			this.nudTextYMouseDown = new System.Windows.Forms.NumericUpDown();
			this.Label9 = new System.Windows.Forms.Label();
			this.Label10 = new System.Windows.Forms.Label();
			this.nudTextXMouseDown = new System.Windows.Forms.NumericUpDown();
			this.grpGradientMouseDown = new System.Windows.Forms.GroupBox();
			this.cmbGradientMouseDown = new System.Windows.Forms.ComboBox();
			this.grpSymbolLocationMouseDown = new System.Windows.Forms.GroupBox();
			this.nudSymbolHMouseDown = new System.Windows.Forms.NumericUpDown();
			this.Label15 = new System.Windows.Forms.Label();
			this.Label16 = new System.Windows.Forms.Label();
			this.nudSymbolWMouseDown = new System.Windows.Forms.NumericUpDown();
			this.nudSymbolYMouseDown = new System.Windows.Forms.NumericUpDown();
			this.Label11 = new System.Windows.Forms.Label();
			this.Label12 = new System.Windows.Forms.Label();
			this.nudSymbolXMouseDown = new System.Windows.Forms.NumericUpDown();
			this.grpBlinkMouseDown = new System.Windows.Forms.GroupBox();
			this.dgvBlinkMouseDown = new System.Windows.Forms.DataGridView();
			this.grpImageLayoutMouseDown = new System.Windows.Forms.GroupBox();
			this.cmbImageLayoutMouseDown = new System.Windows.Forms.ComboBox();
			this.grpTextImageRelationMouseDown = new System.Windows.Forms.GroupBox();
			this.cmbTextImageRelationMouseDown = new System.Windows.Forms.ComboBox();
			this.grpColorsMouseDown = new System.Windows.Forms.GroupBox();
			this.dgvColorsMouseDown = new System.Windows.Forms.DataGridView();
			this.grpTextsFontsMouseDown = new System.Windows.Forms.GroupBox();
			this.dgvTextsFontsMouseDown = new System.Windows.Forms.DataGridView();
			this.grpSymbolsMouseDown = new System.Windows.Forms.GroupBox();
			this.dgvSymbolsMouseDown = new System.Windows.Forms.DataGridView();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.grpAusrichtungMouseOver = new System.Windows.Forms.GroupBox();
			this.cmbAusrichtungMouseOver = new System.Windows.Forms.ComboBox();
			this.grpWinkelMouseOver = new System.Windows.Forms.GroupBox();
			this.cmbWinkelMouseOver = new System.Windows.Forms.ComboBox();
			this.grpColorsMouseOver = new System.Windows.Forms.GroupBox();
			this.dgvColorsMouseOver = new System.Windows.Forms.DataGridView();
			this.grpBlinkMouseOver = new System.Windows.Forms.GroupBox();
			this.dgvBlinkMouseOver = new System.Windows.Forms.DataGridView();
			this.grpSymbolsMouseOver = new System.Windows.Forms.GroupBox();
			this.dgvSymbolsMouseOver = new System.Windows.Forms.DataGridView();
			this.grpGradientMouseOver = new System.Windows.Forms.GroupBox();
			this.cmbGradientMouseOver = new System.Windows.Forms.ComboBox();
			this.grpTextsFontsMouseOver = new System.Windows.Forms.GroupBox();
			this.dgvTextsFontsMouseOver = new System.Windows.Forms.DataGridView();
			this.grpTextLocationMouseOver = new System.Windows.Forms.GroupBox();
			this.nudTextYMouseOver = new System.Windows.Forms.NumericUpDown();
			this.Label5 = new System.Windows.Forms.Label();
			this.Label6 = new System.Windows.Forms.Label();
			this.nudTextXMouseOver = new System.Windows.Forms.NumericUpDown();
			this.grpImageLayoutMouseOver = new System.Windows.Forms.GroupBox();
			this.cmbImageLayoutMouseOver = new System.Windows.Forms.ComboBox();
			this.grpSymbolLocationMouseOver = new System.Windows.Forms.GroupBox();
			this.nudSymbolHMouseOver = new System.Windows.Forms.NumericUpDown();
			this.Label13 = new System.Windows.Forms.Label();
			this.Label14 = new System.Windows.Forms.Label();
			this.nudSymbolWMouseOver = new System.Windows.Forms.NumericUpDown();
			this.nudSymbolYMouseOver = new System.Windows.Forms.NumericUpDown();
			this.Label7 = new System.Windows.Forms.Label();
			this.Label8 = new System.Windows.Forms.Label();
			this.nudSymbolXMouseOver = new System.Windows.Forms.NumericUpDown();
			this.grpTextImageRelationMouseOver = new System.Windows.Forms.GroupBox();
			this.cmbTextImageRelationMouseOver = new System.Windows.Forms.ComboBox();
			this.grpTransparentMouseOver = new System.Windows.Forms.GroupBox();
			this.chkTransparentMouseOver = new System.Windows.Forms.CheckBox();
			this.grpTransparentMouseDown = new System.Windows.Forms.GroupBox();
			this.chkTransparentMouseDown = new System.Windows.Forms.CheckBox();
			this.grpStyles.SuspendLayout();
			this.tabDarstellung.SuspendLayout();
			this.tabNormal.SuspendLayout();
			this.grpTransparentNormal.SuspendLayout();
			this.grpAusrichtungNormal.SuspendLayout();
			this.grpWinkelNormal.SuspendLayout();
			this.grpShapeNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvShapeNormal).BeginInit();
			this.grpBlinkNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvBlinkNormal).BeginInit();
			this.grpGradientNormal.SuspendLayout();
			this.grpTextLocationNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudTextYNormal).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudTextXNormal).BeginInit();
			this.grpSymbolLocationNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolHNormal).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolWNormal).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolYNormal).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolXNormal).BeginInit();
			this.grpTextImageRelationNormal.SuspendLayout();
			this.grpImageLayoutNormal.SuspendLayout();
			this.grpTextsFontsNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvTextsFontsNormal).BeginInit();
			this.grpSymbolsNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvSymbolsNormal).BeginInit();
			this.grpColorsNormal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvColorsNormal).BeginInit();
			this.tabMouseOver.SuspendLayout();
			this.GroupBox2.SuspendLayout();
			this.grpAusrichtungMouseDown.SuspendLayout();
			this.grpWinkelMouseDown.SuspendLayout();
			this.grpTextLocationMouseDown.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudTextYMouseDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudTextXMouseDown).BeginInit();
			this.grpGradientMouseDown.SuspendLayout();
			this.grpSymbolLocationMouseDown.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolHMouseDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolWMouseDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolYMouseDown).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolXMouseDown).BeginInit();
			this.grpBlinkMouseDown.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvBlinkMouseDown).BeginInit();
			this.grpImageLayoutMouseDown.SuspendLayout();
			this.grpTextImageRelationMouseDown.SuspendLayout();
			this.grpColorsMouseDown.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvColorsMouseDown).BeginInit();
			this.grpTextsFontsMouseDown.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvTextsFontsMouseDown).BeginInit();
			this.grpSymbolsMouseDown.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvSymbolsMouseDown).BeginInit();
			this.GroupBox1.SuspendLayout();
			this.grpAusrichtungMouseOver.SuspendLayout();
			this.grpWinkelMouseOver.SuspendLayout();
			this.grpColorsMouseOver.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvColorsMouseOver).BeginInit();
			this.grpBlinkMouseOver.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvBlinkMouseOver).BeginInit();
			this.grpSymbolsMouseOver.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvSymbolsMouseOver).BeginInit();
			this.grpGradientMouseOver.SuspendLayout();
			this.grpTextsFontsMouseOver.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.dgvTextsFontsMouseOver).BeginInit();
			this.grpTextLocationMouseOver.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudTextYMouseOver).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudTextXMouseOver).BeginInit();
			this.grpImageLayoutMouseOver.SuspendLayout();
			this.grpSymbolLocationMouseOver.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolHMouseOver).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolWMouseOver).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolYMouseOver).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolXMouseOver).BeginInit();
			this.grpTextImageRelationMouseOver.SuspendLayout();
			this.grpTransparentMouseOver.SuspendLayout();
			this.grpTransparentMouseDown.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(825, 729);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(108, 29);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(714, 729);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// grpPreview
			// 
			this.grpPreview.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.grpPreview.Location = new System.Drawing.Point(12, 636);
			this.grpPreview.Name = "grpPreview";
			this.grpPreview.Size = new System.Drawing.Size(921, 87);
			this.grpPreview.TabIndex = 11;
			this.grpPreview.TabStop = false;
			this.grpPreview.Text = "*frmDarstellungV9_grpPreview";
			// 
			// grpStyles
			// 
			this.grpStyles.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpStyles.Controls.Add(this.tabDarstellung);
			this.grpStyles.Location = new System.Drawing.Point(12, 3);
			this.grpStyles.Name = "grpStyles";
			this.grpStyles.Size = new System.Drawing.Size(921, 627);
			this.grpStyles.TabIndex = 11;
			this.grpStyles.TabStop = false;
			this.grpStyles.Text = "*frmDarstellungV9_grpStyles";
			// 
			// tabDarstellung
			// 
			this.tabDarstellung.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.tabDarstellung.Controls.Add(this.tabNormal);
			this.tabDarstellung.Controls.Add(this.tabMouseOver);
			this.tabDarstellung.Location = new System.Drawing.Point(15, 19);
			this.tabDarstellung.Name = "tabDarstellung";
			this.tabDarstellung.SelectedIndex = 0;
			this.tabDarstellung.Size = new System.Drawing.Size(900, 596);
			this.tabDarstellung.TabIndex = 12;
			// 
			// tabNormal
			// 
			this.tabNormal.Controls.Add(this.grpTransparentNormal);
			this.tabNormal.Controls.Add(this.grpAusrichtungNormal);
			this.tabNormal.Controls.Add(this.grpWinkelNormal);
			this.tabNormal.Controls.Add(this.grpShapeNormal);
			this.tabNormal.Controls.Add(this.grpBlinkNormal);
			this.tabNormal.Controls.Add(this.grpGradientNormal);
			this.tabNormal.Controls.Add(this.grpTextLocationNormal);
			this.tabNormal.Controls.Add(this.grpSymbolLocationNormal);
			this.tabNormal.Controls.Add(this.grpTextImageRelationNormal);
			this.tabNormal.Controls.Add(this.grpImageLayoutNormal);
			this.tabNormal.Controls.Add(this.grpTextsFontsNormal);
			this.tabNormal.Controls.Add(this.grpSymbolsNormal);
			this.tabNormal.Controls.Add(this.grpColorsNormal);
			this.tabNormal.Location = new System.Drawing.Point(4, 22);
			this.tabNormal.Name = "tabNormal";
			this.tabNormal.Padding = new System.Windows.Forms.Padding(3);
			this.tabNormal.Size = new System.Drawing.Size(892, 570);
			this.tabNormal.TabIndex = 0;
			this.tabNormal.Text = "*frmDarstellungV9_tabNormal";
			this.tabNormal.UseVisualStyleBackColor = true;
			// 
			// grpTransparentNormal
			// 
			this.grpTransparentNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTransparentNormal.Controls.Add(this.chkTransparentNormal);
			this.grpTransparentNormal.Location = new System.Drawing.Point(731, 379);
			this.grpTransparentNormal.Name = "grpTransparentNormal";
			this.grpTransparentNormal.Size = new System.Drawing.Size(155, 50);
			this.grpTransparentNormal.TabIndex = 16;
			this.grpTransparentNormal.TabStop = false;
			this.grpTransparentNormal.Text = "*frmDarstellungV9_grpTransparent";
			// 
			// chkTransparentNormal
			// 
			this.chkTransparentNormal.Location = new System.Drawing.Point(13, 20);
			this.chkTransparentNormal.Name = "chkTransparentNormal";
			this.chkTransparentNormal.Size = new System.Drawing.Size(136, 17);
			this.chkTransparentNormal.TabIndex = 19;
			this.chkTransparentNormal.Text = "*frmDarstellungV9_chkTransparent";
			this.chkTransparentNormal.UseVisualStyleBackColor = true;
			// 
			// grpAusrichtungNormal
			// 
			this.grpAusrichtungNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpAusrichtungNormal.Controls.Add(this.cmbAusrichtungNormal);
			this.grpAusrichtungNormal.Location = new System.Drawing.Point(731, 491);
			this.grpAusrichtungNormal.Name = "grpAusrichtungNormal";
			this.grpAusrichtungNormal.Size = new System.Drawing.Size(155, 50);
			this.grpAusrichtungNormal.TabIndex = 15;
			this.grpAusrichtungNormal.TabStop = false;
			this.grpAusrichtungNormal.Text = "*Ausrichtung";
			// 
			// cmbAusrichtungNormal
			// 
			this.cmbAusrichtungNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbAusrichtungNormal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAusrichtungNormal.FormattingEnabled = true;
			this.cmbAusrichtungNormal.Location = new System.Drawing.Point(13, 19);
			this.cmbAusrichtungNormal.Name = "cmbAusrichtungNormal";
			this.cmbAusrichtungNormal.Size = new System.Drawing.Size(136, 21);
			this.cmbAusrichtungNormal.TabIndex = 0;
			// 
			// grpWinkelNormal
			// 
			this.grpWinkelNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpWinkelNormal.Controls.Add(this.cmbWinkelNormal);
			this.grpWinkelNormal.Location = new System.Drawing.Point(731, 435);
			this.grpWinkelNormal.Name = "grpWinkelNormal";
			this.grpWinkelNormal.Size = new System.Drawing.Size(155, 50);
			this.grpWinkelNormal.TabIndex = 18;
			this.grpWinkelNormal.TabStop = false;
			this.grpWinkelNormal.Text = "*Rotation";
			// 
			// cmbWinkelNormal
			// 
			this.cmbWinkelNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbWinkelNormal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbWinkelNormal.FormattingEnabled = true;
			this.cmbWinkelNormal.Location = new System.Drawing.Point(13, 19);
			this.cmbWinkelNormal.Name = "cmbWinkelNormal";
			this.cmbWinkelNormal.Size = new System.Drawing.Size(136, 21);
			this.cmbWinkelNormal.TabIndex = 0;
			// 
			// grpShapeNormal
			// 
			this.grpShapeNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpShapeNormal.Controls.Add(this.dgvShapeNormal);
			this.grpShapeNormal.Location = new System.Drawing.Point(6, 399);
			this.grpShapeNormal.Name = "grpShapeNormal";
			this.grpShapeNormal.Size = new System.Drawing.Size(719, 85);
			this.grpShapeNormal.TabIndex = 11;
			this.grpShapeNormal.TabStop = false;
			this.grpShapeNormal.Text = "*frmDarstellungV9_Shape";
			// 
			// dgvShapeNormal
			// 
			this.dgvShapeNormal.AllowUserToAddRows = false;
			this.dgvShapeNormal.AllowUserToDeleteRows = false;
			this.dgvShapeNormal.AllowUserToResizeColumns = false;
			this.dgvShapeNormal.AllowUserToResizeRows = false;
			this.dgvShapeNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvShapeNormal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvShapeNormal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvShapeNormal.DefaultCellStyle = dataGridViewCellStyle1;
			this.dgvShapeNormal.Location = new System.Drawing.Point(13, 18);
			this.dgvShapeNormal.MultiSelect = false;
			this.dgvShapeNormal.Name = "dgvShapeNormal";
			this.dgvShapeNormal.Size = new System.Drawing.Size(700, 61);
			this.dgvShapeNormal.StandardTab = true;
			this.dgvShapeNormal.TabIndex = 1;
			// 
			// grpBlinkNormal
			// 
			this.grpBlinkNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpBlinkNormal.Controls.Add(this.dgvBlinkNormal);
			this.grpBlinkNormal.Location = new System.Drawing.Point(6, 490);
			this.grpBlinkNormal.Name = "grpBlinkNormal";
			this.grpBlinkNormal.Size = new System.Drawing.Size(719, 67);
			this.grpBlinkNormal.TabIndex = 10;
			this.grpBlinkNormal.TabStop = false;
			this.grpBlinkNormal.Text = "*frmDarstellungV9_Blink";
			// 
			// dgvBlinkNormal
			// 
			this.dgvBlinkNormal.AllowUserToAddRows = false;
			this.dgvBlinkNormal.AllowUserToDeleteRows = false;
			this.dgvBlinkNormal.AllowUserToResizeColumns = false;
			this.dgvBlinkNormal.AllowUserToResizeRows = false;
			this.dgvBlinkNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvBlinkNormal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvBlinkNormal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvBlinkNormal.DefaultCellStyle = dataGridViewCellStyle2;
			this.dgvBlinkNormal.Location = new System.Drawing.Point(13, 18);
			this.dgvBlinkNormal.MultiSelect = false;
			this.dgvBlinkNormal.Name = "dgvBlinkNormal";
			this.dgvBlinkNormal.ReadOnly = true;
			this.dgvBlinkNormal.Size = new System.Drawing.Size(700, 43);
			this.dgvBlinkNormal.StandardTab = true;
			this.dgvBlinkNormal.TabIndex = 1;
			// 
			// grpGradientNormal
			// 
			this.grpGradientNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpGradientNormal.Controls.Add(this.cmbGradientNormal);
			this.grpGradientNormal.Location = new System.Drawing.Point(733, 139);
			this.grpGradientNormal.Name = "grpGradientNormal";
			this.grpGradientNormal.Size = new System.Drawing.Size(155, 50);
			this.grpGradientNormal.TabIndex = 15;
			this.grpGradientNormal.TabStop = false;
			this.grpGradientNormal.Text = "*frmDarstellungV9_grpGradient";
			// 
			// cmbGradientNormal
			// 
			this.cmbGradientNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbGradientNormal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbGradientNormal.FormattingEnabled = true;
			this.cmbGradientNormal.Location = new System.Drawing.Point(13, 19);
			this.cmbGradientNormal.Name = "cmbGradientNormal";
			this.cmbGradientNormal.Size = new System.Drawing.Size(136, 21);
			this.cmbGradientNormal.TabIndex = 0;
			// 
			// grpTextLocationNormal
			// 
			this.grpTextLocationNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTextLocationNormal.Controls.Add(this.nudTextYNormal);
			this.grpTextLocationNormal.Controls.Add(this.Label3);
			this.grpTextLocationNormal.Controls.Add(this.Label4);
			this.grpTextLocationNormal.Controls.Add(this.nudTextXNormal);
			this.grpTextLocationNormal.Location = new System.Drawing.Point(731, 195);
			this.grpTextLocationNormal.Name = "grpTextLocationNormal";
			this.grpTextLocationNormal.Size = new System.Drawing.Size(155, 50);
			this.grpTextLocationNormal.TabIndex = 17;
			this.grpTextLocationNormal.TabStop = false;
			this.grpTextLocationNormal.Text = "*frmDarstellungV9_grpTextLocation";
			// 
			// nudTextYNormal
			// 
			this.nudTextYNormal.Location = new System.Drawing.Point(104, 19);
			this.nudTextYNormal.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudTextYNormal.Name = "nudTextYNormal";
			this.nudTextYNormal.Size = new System.Drawing.Size(45, 20);
			this.nudTextYNormal.TabIndex = 8;
			this.nudTextYNormal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// Label3
			// 
			this.Label3.Location = new System.Drawing.Point(80, 22);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(19, 16);
			this.Label3.TabIndex = 7;
			this.Label3.Text = "Y:";
			// 
			// Label4
			// 
			this.Label4.Location = new System.Drawing.Point(7, 22);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(19, 16);
			this.Label4.TabIndex = 6;
			this.Label4.Text = "X:";
			// 
			// nudTextXNormal
			// 
			this.nudTextXNormal.Location = new System.Drawing.Point(28, 19);
			this.nudTextXNormal.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudTextXNormal.Name = "nudTextXNormal";
			this.nudTextXNormal.Size = new System.Drawing.Size(45, 20);
			this.nudTextXNormal.TabIndex = 5;
			this.nudTextXNormal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grpSymbolLocationNormal
			// 
			this.grpSymbolLocationNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpSymbolLocationNormal.Controls.Add(this.nudSymbolHNormal);
			this.grpSymbolLocationNormal.Controls.Add(this.Label17);
			this.grpSymbolLocationNormal.Controls.Add(this.Label18);
			this.grpSymbolLocationNormal.Controls.Add(this.nudSymbolWNormal);
			this.grpSymbolLocationNormal.Controls.Add(this.nudSymbolYNormal);
			this.grpSymbolLocationNormal.Controls.Add(this.Label2);
			this.grpSymbolLocationNormal.Controls.Add(this.Label1);
			this.grpSymbolLocationNormal.Controls.Add(this.nudSymbolXNormal);
			this.grpSymbolLocationNormal.Location = new System.Drawing.Point(733, 277);
			this.grpSymbolLocationNormal.Name = "grpSymbolLocationNormal";
			this.grpSymbolLocationNormal.Size = new System.Drawing.Size(155, 84);
			this.grpSymbolLocationNormal.TabIndex = 16;
			this.grpSymbolLocationNormal.TabStop = false;
			this.grpSymbolLocationNormal.Text = "*frmDarstellungV9_grpSymbolLocation";
			// 
			// nudSymbolHNormal
			// 
			this.nudSymbolHNormal.Location = new System.Drawing.Point(102, 45);
			this.nudSymbolHNormal.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolHNormal.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
			this.nudSymbolHNormal.Name = "nudSymbolHNormal";
			this.nudSymbolHNormal.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolHNormal.TabIndex = 8;
			this.nudSymbolHNormal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudSymbolHNormal.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
			// 
			// Label17
			// 
			this.Label17.Location = new System.Drawing.Point(80, 48);
			this.Label17.Name = "Label17";
			this.Label17.Size = new System.Drawing.Size(19, 16);
			this.Label17.TabIndex = 7;
			this.Label17.Text = "H:";
			// 
			// Label18
			// 
			this.Label18.Location = new System.Drawing.Point(7, 48);
			this.Label18.Name = "Label18";
			this.Label18.Size = new System.Drawing.Size(19, 16);
			this.Label18.TabIndex = 6;
			this.Label18.Text = "W:";
			// 
			// nudSymbolWNormal
			// 
			this.nudSymbolWNormal.Location = new System.Drawing.Point(26, 45);
			this.nudSymbolWNormal.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolWNormal.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
			this.nudSymbolWNormal.Name = "nudSymbolWNormal";
			this.nudSymbolWNormal.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolWNormal.TabIndex = 5;
			this.nudSymbolWNormal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudSymbolWNormal.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
			// 
			// nudSymbolYNormal
			// 
			this.nudSymbolYNormal.Location = new System.Drawing.Point(102, 19);
			this.nudSymbolYNormal.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolYNormal.Name = "nudSymbolYNormal";
			this.nudSymbolYNormal.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolYNormal.TabIndex = 4;
			this.nudSymbolYNormal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// Label2
			// 
			this.Label2.Location = new System.Drawing.Point(80, 22);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(19, 16);
			this.Label2.TabIndex = 3;
			this.Label2.Text = "Y:";
			// 
			// Label1
			// 
			this.Label1.Location = new System.Drawing.Point(7, 22);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(19, 16);
			this.Label1.TabIndex = 2;
			this.Label1.Text = "X:";
			// 
			// nudSymbolXNormal
			// 
			this.nudSymbolXNormal.Location = new System.Drawing.Point(26, 19);
			this.nudSymbolXNormal.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolXNormal.Name = "nudSymbolXNormal";
			this.nudSymbolXNormal.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolXNormal.TabIndex = 0;
			this.nudSymbolXNormal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grpTextImageRelationNormal
			// 
			this.grpTextImageRelationNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTextImageRelationNormal.Controls.Add(this.cmbTextImageRelationNormal);
			this.grpTextImageRelationNormal.Location = new System.Drawing.Point(731, 83);
			this.grpTextImageRelationNormal.Name = "grpTextImageRelationNormal";
			this.grpTextImageRelationNormal.Size = new System.Drawing.Size(155, 50);
			this.grpTextImageRelationNormal.TabIndex = 15;
			this.grpTextImageRelationNormal.TabStop = false;
			this.grpTextImageRelationNormal.Text = "*frmDarstellungV9_grpTextImageRelation";
			// 
			// cmbTextImageRelationNormal
			// 
			this.cmbTextImageRelationNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbTextImageRelationNormal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbTextImageRelationNormal.FormattingEnabled = true;
			this.cmbTextImageRelationNormal.Location = new System.Drawing.Point(13, 19);
			this.cmbTextImageRelationNormal.Name = "cmbTextImageRelationNormal";
			this.cmbTextImageRelationNormal.Size = new System.Drawing.Size(136, 21);
			this.cmbTextImageRelationNormal.TabIndex = 1;
			// 
			// grpImageLayoutNormal
			// 
			this.grpImageLayoutNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpImageLayoutNormal.Controls.Add(this.cmbImageLayoutNormal);
			this.grpImageLayoutNormal.Location = new System.Drawing.Point(731, 24);
			this.grpImageLayoutNormal.Name = "grpImageLayoutNormal";
			this.grpImageLayoutNormal.Size = new System.Drawing.Size(155, 50);
			this.grpImageLayoutNormal.TabIndex = 14;
			this.grpImageLayoutNormal.TabStop = false;
			this.grpImageLayoutNormal.Text = "*frmDarstellungV9_grpImageLayout";
			// 
			// cmbImageLayoutNormal
			// 
			this.cmbImageLayoutNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbImageLayoutNormal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbImageLayoutNormal.FormattingEnabled = true;
			this.cmbImageLayoutNormal.Location = new System.Drawing.Point(13, 19);
			this.cmbImageLayoutNormal.Name = "cmbImageLayoutNormal";
			this.cmbImageLayoutNormal.Size = new System.Drawing.Size(136, 21);
			this.cmbImageLayoutNormal.TabIndex = 0;
			// 
			// grpTextsFontsNormal
			// 
			this.grpTextsFontsNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpTextsFontsNormal.Controls.Add(this.dgvTextsFontsNormal);
			this.grpTextsFontsNormal.Location = new System.Drawing.Point(6, 259);
			this.grpTextsFontsNormal.Name = "grpTextsFontsNormal";
			this.grpTextsFontsNormal.Size = new System.Drawing.Size(719, 134);
			this.grpTextsFontsNormal.TabIndex = 12;
			this.grpTextsFontsNormal.TabStop = false;
			this.grpTextsFontsNormal.Text = "*frmDarstellungV9_grpTextsFonts";
			// 
			// dgvTextsFontsNormal
			// 
			this.dgvTextsFontsNormal.AllowUserToAddRows = false;
			this.dgvTextsFontsNormal.AllowUserToDeleteRows = false;
			this.dgvTextsFontsNormal.AllowUserToResizeColumns = false;
			this.dgvTextsFontsNormal.AllowUserToResizeRows = false;
			this.dgvTextsFontsNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvTextsFontsNormal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvTextsFontsNormal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvTextsFontsNormal.DefaultCellStyle = dataGridViewCellStyle3;
			this.dgvTextsFontsNormal.Location = new System.Drawing.Point(13, 17);
			this.dgvTextsFontsNormal.MultiSelect = false;
			this.dgvTextsFontsNormal.Name = "dgvTextsFontsNormal";
			this.dgvTextsFontsNormal.ReadOnly = true;
			this.dgvTextsFontsNormal.Size = new System.Drawing.Size(700, 111);
			this.dgvTextsFontsNormal.StandardTab = true;
			this.dgvTextsFontsNormal.TabIndex = 3;
			// 
			// grpSymbolsNormal
			// 
			this.grpSymbolsNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpSymbolsNormal.Controls.Add(this.dgvSymbolsNormal);
			this.grpSymbolsNormal.Location = new System.Drawing.Point(6, 121);
			this.grpSymbolsNormal.Name = "grpSymbolsNormal";
			this.grpSymbolsNormal.Size = new System.Drawing.Size(719, 132);
			this.grpSymbolsNormal.TabIndex = 11;
			this.grpSymbolsNormal.TabStop = false;
			this.grpSymbolsNormal.Text = "*frmDarstellungV9_grpSymbols";
			// 
			// dgvSymbolsNormal
			// 
			this.dgvSymbolsNormal.AllowUserToAddRows = false;
			this.dgvSymbolsNormal.AllowUserToDeleteRows = false;
			this.dgvSymbolsNormal.AllowUserToResizeColumns = false;
			this.dgvSymbolsNormal.AllowUserToResizeRows = false;
			this.dgvSymbolsNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvSymbolsNormal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvSymbolsNormal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvSymbolsNormal.DefaultCellStyle = dataGridViewCellStyle4;
			this.dgvSymbolsNormal.Location = new System.Drawing.Point(13, 19);
			this.dgvSymbolsNormal.MultiSelect = false;
			this.dgvSymbolsNormal.Name = "dgvSymbolsNormal";
			this.dgvSymbolsNormal.ReadOnly = true;
			this.dgvSymbolsNormal.RowTemplate.Height = 62;
			this.dgvSymbolsNormal.Size = new System.Drawing.Size(700, 106);
			this.dgvSymbolsNormal.StandardTab = true;
			this.dgvSymbolsNormal.TabIndex = 2;
			// 
			// grpColorsNormal
			// 
			this.grpColorsNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpColorsNormal.Controls.Add(this.dgvColorsNormal);
			this.grpColorsNormal.Location = new System.Drawing.Point(6, 6);
			this.grpColorsNormal.Name = "grpColorsNormal";
			this.grpColorsNormal.Size = new System.Drawing.Size(719, 109);
			this.grpColorsNormal.TabIndex = 9;
			this.grpColorsNormal.TabStop = false;
			this.grpColorsNormal.Text = "*frmDarstellungV9_grpColors";
			// 
			// dgvColorsNormal
			// 
			this.dgvColorsNormal.AllowUserToAddRows = false;
			this.dgvColorsNormal.AllowUserToDeleteRows = false;
			this.dgvColorsNormal.AllowUserToResizeColumns = false;
			this.dgvColorsNormal.AllowUserToResizeRows = false;
			this.dgvColorsNormal.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvColorsNormal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvColorsNormal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvColorsNormal.Location = new System.Drawing.Point(13, 17);
			this.dgvColorsNormal.MultiSelect = false;
			this.dgvColorsNormal.Name = "dgvColorsNormal";
			this.dgvColorsNormal.ReadOnly = true;
			this.dgvColorsNormal.Size = new System.Drawing.Size(700, 86);
			this.dgvColorsNormal.StandardTab = true;
			this.dgvColorsNormal.TabIndex = 0;
			// 
			// tabMouseOver
			// 
			this.tabMouseOver.Controls.Add(this.GroupBox2);
			this.tabMouseOver.Controls.Add(this.GroupBox1);
			this.tabMouseOver.Location = new System.Drawing.Point(4, 22);
			this.tabMouseOver.Name = "tabMouseOver";
			this.tabMouseOver.Padding = new System.Windows.Forms.Padding(3);
			this.tabMouseOver.Size = new System.Drawing.Size(892, 570);
			this.tabMouseOver.TabIndex = 1;
			this.tabMouseOver.Text = "*frmDarstellungV9_tabMouseOver";
			this.tabMouseOver.UseVisualStyleBackColor = true;
			// 
			// GroupBox2
			// 
			this.GroupBox2.Controls.Add(this.grpTransparentMouseDown);
			this.GroupBox2.Controls.Add(this.grpAusrichtungMouseDown);
			this.GroupBox2.Controls.Add(this.grpWinkelMouseDown);
			this.GroupBox2.Controls.Add(this.grpTextLocationMouseDown);
			this.GroupBox2.Controls.Add(this.grpGradientMouseDown);
			this.GroupBox2.Controls.Add(this.grpSymbolLocationMouseDown);
			this.GroupBox2.Controls.Add(this.grpBlinkMouseDown);
			this.GroupBox2.Controls.Add(this.grpImageLayoutMouseDown);
			this.GroupBox2.Controls.Add(this.grpTextImageRelationMouseDown);
			this.GroupBox2.Controls.Add(this.grpColorsMouseDown);
			this.GroupBox2.Controls.Add(this.grpTextsFontsMouseDown);
			this.GroupBox2.Controls.Add(this.grpSymbolsMouseDown);
			this.GroupBox2.Location = new System.Drawing.Point(452, 6);
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.Size = new System.Drawing.Size(421, 510);
			this.GroupBox2.TabIndex = 28;
			this.GroupBox2.TabStop = false;
			this.GroupBox2.Text = "*frmDarstellungV9_tabMouseDown";
			// 
			// grpAusrichtungMouseDown
			// 
			this.grpAusrichtungMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpAusrichtungMouseDown.Controls.Add(this.cmbAusrichtungMouseDown);
			this.grpAusrichtungMouseDown.Location = new System.Drawing.Point(245, 392);
			this.grpAusrichtungMouseDown.Name = "grpAusrichtungMouseDown";
			this.grpAusrichtungMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpAusrichtungMouseDown.TabIndex = 27;
			this.grpAusrichtungMouseDown.TabStop = false;
			this.grpAusrichtungMouseDown.Text = "*Ausrichtung";
			// 
			// cmbAusrichtungMouseDown
			// 
			this.cmbAusrichtungMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbAusrichtungMouseDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAusrichtungMouseDown.FormattingEnabled = true;
			this.cmbAusrichtungMouseDown.Location = new System.Drawing.Point(13, 19);
			this.cmbAusrichtungMouseDown.Name = "cmbAusrichtungMouseDown";
			this.cmbAusrichtungMouseDown.Size = new System.Drawing.Size(136, 21);
			this.cmbAusrichtungMouseDown.TabIndex = 0;
			// 
			// grpWinkelMouseDown
			// 
			this.grpWinkelMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpWinkelMouseDown.Controls.Add(this.cmbWinkelMouseDown);
			this.grpWinkelMouseDown.Location = new System.Drawing.Point(245, 336);
			this.grpWinkelMouseDown.Name = "grpWinkelMouseDown";
			this.grpWinkelMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpWinkelMouseDown.TabIndex = 28;
			this.grpWinkelMouseDown.TabStop = false;
			this.grpWinkelMouseDown.Text = "*Rotation";
			// 
			// cmbWinkelMouseDown
			// 
			this.cmbWinkelMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbWinkelMouseDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbWinkelMouseDown.FormattingEnabled = true;
			this.cmbWinkelMouseDown.Location = new System.Drawing.Point(13, 19);
			this.cmbWinkelMouseDown.Name = "cmbWinkelMouseDown";
			this.cmbWinkelMouseDown.Size = new System.Drawing.Size(136, 21);
			this.cmbWinkelMouseDown.TabIndex = 0;
			// 
			// grpTextLocationMouseDown
			// 
			this.grpTextLocationMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTextLocationMouseDown.Controls.Add(this.nudTextYMouseDown);
			this.grpTextLocationMouseDown.Controls.Add(this.Label9);
			this.grpTextLocationMouseDown.Controls.Add(this.Label10);
			this.grpTextLocationMouseDown.Controls.Add(this.nudTextXMouseDown);
			this.grpTextLocationMouseDown.Location = new System.Drawing.Point(245, 190);
			this.grpTextLocationMouseDown.Name = "grpTextLocationMouseDown";
			this.grpTextLocationMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpTextLocationMouseDown.TabIndex = 26;
			this.grpTextLocationMouseDown.TabStop = false;
			this.grpTextLocationMouseDown.Text = "*frmDarstellungV9_grpTextLocation";
			// 
			// nudTextYMouseDown
			// 
			this.nudTextYMouseDown.Location = new System.Drawing.Point(102, 19);
			this.nudTextYMouseDown.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudTextYMouseDown.Name = "nudTextYMouseDown";
			this.nudTextYMouseDown.Size = new System.Drawing.Size(47, 20);
			this.nudTextYMouseDown.TabIndex = 8;
			this.nudTextYMouseDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// Label9
			// 
			this.Label9.Location = new System.Drawing.Point(80, 22);
			this.Label9.Name = "Label9";
			this.Label9.Size = new System.Drawing.Size(19, 16);
			this.Label9.TabIndex = 7;
			this.Label9.Text = "Y:";
			// 
			// Label10
			// 
			this.Label10.Location = new System.Drawing.Point(7, 22);
			this.Label10.Name = "Label10";
			this.Label10.Size = new System.Drawing.Size(19, 16);
			this.Label10.TabIndex = 6;
			this.Label10.Text = "X:";
			// 
			// nudTextXMouseDown
			// 
			this.nudTextXMouseDown.Location = new System.Drawing.Point(26, 19);
			this.nudTextXMouseDown.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudTextXMouseDown.Name = "nudTextXMouseDown";
			this.nudTextXMouseDown.Size = new System.Drawing.Size(47, 20);
			this.nudTextXMouseDown.TabIndex = 5;
			this.nudTextXMouseDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grpGradientMouseDown
			// 
			this.grpGradientMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpGradientMouseDown.Controls.Add(this.cmbGradientMouseDown);
			this.grpGradientMouseDown.Location = new System.Drawing.Point(245, 134);
			this.grpGradientMouseDown.Name = "grpGradientMouseDown";
			this.grpGradientMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpGradientMouseDown.TabIndex = 24;
			this.grpGradientMouseDown.TabStop = false;
			this.grpGradientMouseDown.Text = "*frmDarstellungV9_grpGradient";
			// 
			// cmbGradientMouseDown
			// 
			this.cmbGradientMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbGradientMouseDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbGradientMouseDown.FormattingEnabled = true;
			this.cmbGradientMouseDown.Location = new System.Drawing.Point(13, 19);
			this.cmbGradientMouseDown.Name = "cmbGradientMouseDown";
			this.cmbGradientMouseDown.Size = new System.Drawing.Size(136, 21);
			this.cmbGradientMouseDown.TabIndex = 0;
			// 
			// grpSymbolLocationMouseDown
			// 
			this.grpSymbolLocationMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpSymbolLocationMouseDown.Controls.Add(this.nudSymbolHMouseDown);
			this.grpSymbolLocationMouseDown.Controls.Add(this.Label15);
			this.grpSymbolLocationMouseDown.Controls.Add(this.Label16);
			this.grpSymbolLocationMouseDown.Controls.Add(this.nudSymbolWMouseDown);
			this.grpSymbolLocationMouseDown.Controls.Add(this.nudSymbolYMouseDown);
			this.grpSymbolLocationMouseDown.Controls.Add(this.Label11);
			this.grpSymbolLocationMouseDown.Controls.Add(this.Label12);
			this.grpSymbolLocationMouseDown.Controls.Add(this.nudSymbolXMouseDown);
			this.grpSymbolLocationMouseDown.Location = new System.Drawing.Point(245, 246);
			this.grpSymbolLocationMouseDown.Name = "grpSymbolLocationMouseDown";
			this.grpSymbolLocationMouseDown.Size = new System.Drawing.Size(155, 84);
			this.grpSymbolLocationMouseDown.TabIndex = 25;
			this.grpSymbolLocationMouseDown.TabStop = false;
			this.grpSymbolLocationMouseDown.Text = "*frmDarstellungV9_grpSymbolLocation";
			// 
			// nudSymbolHMouseDown
			// 
			this.nudSymbolHMouseDown.Location = new System.Drawing.Point(102, 44);
			this.nudSymbolHMouseDown.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolHMouseDown.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
			this.nudSymbolHMouseDown.Name = "nudSymbolHMouseDown";
			this.nudSymbolHMouseDown.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolHMouseDown.TabIndex = 8;
			this.nudSymbolHMouseDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudSymbolHMouseDown.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
			// 
			// Label15
			// 
			this.Label15.Location = new System.Drawing.Point(80, 47);
			this.Label15.Name = "Label15";
			this.Label15.Size = new System.Drawing.Size(19, 16);
			this.Label15.TabIndex = 7;
			this.Label15.Text = "H:";
			// 
			// Label16
			// 
			this.Label16.Location = new System.Drawing.Point(7, 47);
			this.Label16.Name = "Label16";
			this.Label16.Size = new System.Drawing.Size(19, 16);
			this.Label16.TabIndex = 6;
			this.Label16.Text = "W:";
			// 
			// nudSymbolWMouseDown
			// 
			this.nudSymbolWMouseDown.Location = new System.Drawing.Point(26, 44);
			this.nudSymbolWMouseDown.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolWMouseDown.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
			this.nudSymbolWMouseDown.Name = "nudSymbolWMouseDown";
			this.nudSymbolWMouseDown.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolWMouseDown.TabIndex = 5;
			this.nudSymbolWMouseDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudSymbolWMouseDown.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
			// 
			// nudSymbolYMouseDown
			// 
			this.nudSymbolYMouseDown.Location = new System.Drawing.Point(102, 19);
			this.nudSymbolYMouseDown.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolYMouseDown.Name = "nudSymbolYMouseDown";
			this.nudSymbolYMouseDown.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolYMouseDown.TabIndex = 4;
			this.nudSymbolYMouseDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// Label11
			// 
			this.Label11.Location = new System.Drawing.Point(80, 22);
			this.Label11.Name = "Label11";
			this.Label11.Size = new System.Drawing.Size(19, 16);
			this.Label11.TabIndex = 3;
			this.Label11.Text = "Y:";
			// 
			// Label12
			// 
			this.Label12.Location = new System.Drawing.Point(7, 22);
			this.Label12.Name = "Label12";
			this.Label12.Size = new System.Drawing.Size(19, 16);
			this.Label12.TabIndex = 2;
			this.Label12.Text = "X:";
			// 
			// nudSymbolXMouseDown
			// 
			this.nudSymbolXMouseDown.Location = new System.Drawing.Point(26, 19);
			this.nudSymbolXMouseDown.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolXMouseDown.Name = "nudSymbolXMouseDown";
			this.nudSymbolXMouseDown.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolXMouseDown.TabIndex = 0;
			this.nudSymbolXMouseDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grpBlinkMouseDown
			// 
			this.grpBlinkMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpBlinkMouseDown.Controls.Add(this.dgvBlinkMouseDown);
			this.grpBlinkMouseDown.Location = new System.Drawing.Point(6, 386);
			this.grpBlinkMouseDown.Name = "grpBlinkMouseDown";
			this.grpBlinkMouseDown.Size = new System.Drawing.Size(233, 67);
			this.grpBlinkMouseDown.TabIndex = 19;
			this.grpBlinkMouseDown.TabStop = false;
			this.grpBlinkMouseDown.Text = "*frmDarstellungV9_Blink";
			// 
			// dgvBlinkMouseDown
			// 
			this.dgvBlinkMouseDown.AllowUserToAddRows = false;
			this.dgvBlinkMouseDown.AllowUserToDeleteRows = false;
			this.dgvBlinkMouseDown.AllowUserToResizeColumns = false;
			this.dgvBlinkMouseDown.AllowUserToResizeRows = false;
			this.dgvBlinkMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvBlinkMouseDown.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvBlinkMouseDown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvBlinkMouseDown.DefaultCellStyle = dataGridViewCellStyle5;
			this.dgvBlinkMouseDown.Location = new System.Drawing.Point(13, 18);
			this.dgvBlinkMouseDown.MultiSelect = false;
			this.dgvBlinkMouseDown.Name = "dgvBlinkMouseDown";
			this.dgvBlinkMouseDown.ReadOnly = true;
			this.dgvBlinkMouseDown.Size = new System.Drawing.Size(214, 43);
			this.dgvBlinkMouseDown.StandardTab = true;
			this.dgvBlinkMouseDown.TabIndex = 1;
			// 
			// grpImageLayoutMouseDown
			// 
			this.grpImageLayoutMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpImageLayoutMouseDown.Controls.Add(this.cmbImageLayoutMouseDown);
			this.grpImageLayoutMouseDown.Location = new System.Drawing.Point(245, 19);
			this.grpImageLayoutMouseDown.Name = "grpImageLayoutMouseDown";
			this.grpImageLayoutMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpImageLayoutMouseDown.TabIndex = 22;
			this.grpImageLayoutMouseDown.TabStop = false;
			this.grpImageLayoutMouseDown.Text = "*frmDarstellungV9_grpImageLayout";
			// 
			// cmbImageLayoutMouseDown
			// 
			this.cmbImageLayoutMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbImageLayoutMouseDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbImageLayoutMouseDown.FormattingEnabled = true;
			this.cmbImageLayoutMouseDown.Location = new System.Drawing.Point(13, 19);
			this.cmbImageLayoutMouseDown.Name = "cmbImageLayoutMouseDown";
			this.cmbImageLayoutMouseDown.Size = new System.Drawing.Size(136, 21);
			this.cmbImageLayoutMouseDown.TabIndex = 0;
			// 
			// grpTextImageRelationMouseDown
			// 
			this.grpTextImageRelationMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTextImageRelationMouseDown.Controls.Add(this.cmbTextImageRelationMouseDown);
			this.grpTextImageRelationMouseDown.Location = new System.Drawing.Point(245, 78);
			this.grpTextImageRelationMouseDown.Name = "grpTextImageRelationMouseDown";
			this.grpTextImageRelationMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpTextImageRelationMouseDown.TabIndex = 23;
			this.grpTextImageRelationMouseDown.TabStop = false;
			this.grpTextImageRelationMouseDown.Text = "*frmDarstellungV9_grpTextImageRelation";
			// 
			// cmbTextImageRelationMouseDown
			// 
			this.cmbTextImageRelationMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbTextImageRelationMouseDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbTextImageRelationMouseDown.FormattingEnabled = true;
			this.cmbTextImageRelationMouseDown.Location = new System.Drawing.Point(13, 19);
			this.cmbTextImageRelationMouseDown.Name = "cmbTextImageRelationMouseDown";
			this.cmbTextImageRelationMouseDown.Size = new System.Drawing.Size(136, 21);
			this.cmbTextImageRelationMouseDown.TabIndex = 1;
			// 
			// grpColorsMouseDown
			// 
			this.grpColorsMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpColorsMouseDown.Controls.Add(this.dgvColorsMouseDown);
			this.grpColorsMouseDown.Location = new System.Drawing.Point(6, 19);
			this.grpColorsMouseDown.Name = "grpColorsMouseDown";
			this.grpColorsMouseDown.Size = new System.Drawing.Size(233, 109);
			this.grpColorsMouseDown.TabIndex = 18;
			this.grpColorsMouseDown.TabStop = false;
			this.grpColorsMouseDown.Text = "*frmDarstellungV9_grpColors";
			// 
			// dgvColorsMouseDown
			// 
			this.dgvColorsMouseDown.AllowUserToAddRows = false;
			this.dgvColorsMouseDown.AllowUserToDeleteRows = false;
			this.dgvColorsMouseDown.AllowUserToResizeColumns = false;
			this.dgvColorsMouseDown.AllowUserToResizeRows = false;
			this.dgvColorsMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvColorsMouseDown.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvColorsMouseDown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvColorsMouseDown.Location = new System.Drawing.Point(13, 17);
			this.dgvColorsMouseDown.MultiSelect = false;
			this.dgvColorsMouseDown.Name = "dgvColorsMouseDown";
			this.dgvColorsMouseDown.ReadOnly = true;
			this.dgvColorsMouseDown.Size = new System.Drawing.Size(214, 86);
			this.dgvColorsMouseDown.StandardTab = true;
			this.dgvColorsMouseDown.TabIndex = 0;
			// 
			// grpTextsFontsMouseDown
			// 
			this.grpTextsFontsMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpTextsFontsMouseDown.Controls.Add(this.dgvTextsFontsMouseDown);
			this.grpTextsFontsMouseDown.Location = new System.Drawing.Point(6, 246);
			this.grpTextsFontsMouseDown.Name = "grpTextsFontsMouseDown";
			this.grpTextsFontsMouseDown.Size = new System.Drawing.Size(233, 134);
			this.grpTextsFontsMouseDown.TabIndex = 21;
			this.grpTextsFontsMouseDown.TabStop = false;
			this.grpTextsFontsMouseDown.Text = "*frmDarstellungV9_grpTextsFonts";
			// 
			// dgvTextsFontsMouseDown
			// 
			this.dgvTextsFontsMouseDown.AllowUserToAddRows = false;
			this.dgvTextsFontsMouseDown.AllowUserToDeleteRows = false;
			this.dgvTextsFontsMouseDown.AllowUserToResizeColumns = false;
			this.dgvTextsFontsMouseDown.AllowUserToResizeRows = false;
			this.dgvTextsFontsMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvTextsFontsMouseDown.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvTextsFontsMouseDown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvTextsFontsMouseDown.DefaultCellStyle = dataGridViewCellStyle6;
			this.dgvTextsFontsMouseDown.Location = new System.Drawing.Point(13, 17);
			this.dgvTextsFontsMouseDown.MultiSelect = false;
			this.dgvTextsFontsMouseDown.Name = "dgvTextsFontsMouseDown";
			this.dgvTextsFontsMouseDown.ReadOnly = true;
			this.dgvTextsFontsMouseDown.Size = new System.Drawing.Size(214, 111);
			this.dgvTextsFontsMouseDown.StandardTab = true;
			this.dgvTextsFontsMouseDown.TabIndex = 3;
			// 
			// grpSymbolsMouseDown
			// 
			this.grpSymbolsMouseDown.Controls.Add(this.dgvSymbolsMouseDown);
			this.grpSymbolsMouseDown.Location = new System.Drawing.Point(6, 134);
			this.grpSymbolsMouseDown.Name = "grpSymbolsMouseDown";
			this.grpSymbolsMouseDown.Size = new System.Drawing.Size(233, 106);
			this.grpSymbolsMouseDown.TabIndex = 20;
			this.grpSymbolsMouseDown.TabStop = false;
			this.grpSymbolsMouseDown.Text = "*frmDarstellungV9_grpSymbols";
			// 
			// dgvSymbolsMouseDown
			// 
			this.dgvSymbolsMouseDown.AllowUserToAddRows = false;
			this.dgvSymbolsMouseDown.AllowUserToDeleteRows = false;
			this.dgvSymbolsMouseDown.AllowUserToResizeColumns = false;
			this.dgvSymbolsMouseDown.AllowUserToResizeRows = false;
			this.dgvSymbolsMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvSymbolsMouseDown.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvSymbolsMouseDown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvSymbolsMouseDown.DefaultCellStyle = dataGridViewCellStyle7;
			this.dgvSymbolsMouseDown.Location = new System.Drawing.Point(13, 19);
			this.dgvSymbolsMouseDown.MultiSelect = false;
			this.dgvSymbolsMouseDown.Name = "dgvSymbolsMouseDown";
			this.dgvSymbolsMouseDown.ReadOnly = true;
			this.dgvSymbolsMouseDown.RowTemplate.Height = 62;
			this.dgvSymbolsMouseDown.Size = new System.Drawing.Size(214, 80);
			this.dgvSymbolsMouseDown.StandardTab = true;
			this.dgvSymbolsMouseDown.TabIndex = 2;
			// 
			// GroupBox1
			// 
			this.GroupBox1.Controls.Add(this.grpTransparentMouseOver);
			this.GroupBox1.Controls.Add(this.grpAusrichtungMouseOver);
			this.GroupBox1.Controls.Add(this.grpWinkelMouseOver);
			this.GroupBox1.Controls.Add(this.grpColorsMouseOver);
			this.GroupBox1.Controls.Add(this.grpBlinkMouseOver);
			this.GroupBox1.Controls.Add(this.grpSymbolsMouseOver);
			this.GroupBox1.Controls.Add(this.grpGradientMouseOver);
			this.GroupBox1.Controls.Add(this.grpTextsFontsMouseOver);
			this.GroupBox1.Controls.Add(this.grpTextLocationMouseOver);
			this.GroupBox1.Controls.Add(this.grpImageLayoutMouseOver);
			this.GroupBox1.Controls.Add(this.grpSymbolLocationMouseOver);
			this.GroupBox1.Controls.Add(this.grpTextImageRelationMouseOver);
			this.GroupBox1.Location = new System.Drawing.Point(6, 6);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(421, 510);
			this.GroupBox1.TabIndex = 27;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "*frmDarstellungV9_tabMouseOver";
			// 
			// grpAusrichtungMouseOver
			// 
			this.grpAusrichtungMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpAusrichtungMouseOver.Controls.Add(this.cmbAusrichtungMouseOver);
			this.grpAusrichtungMouseOver.Location = new System.Drawing.Point(245, 392);
			this.grpAusrichtungMouseOver.Name = "grpAusrichtungMouseOver";
			this.grpAusrichtungMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpAusrichtungMouseOver.TabIndex = 27;
			this.grpAusrichtungMouseOver.TabStop = false;
			this.grpAusrichtungMouseOver.Text = "*Ausrichtung";
			// 
			// cmbAusrichtungMouseOver
			// 
			this.cmbAusrichtungMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbAusrichtungMouseOver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAusrichtungMouseOver.FormattingEnabled = true;
			this.cmbAusrichtungMouseOver.Location = new System.Drawing.Point(13, 19);
			this.cmbAusrichtungMouseOver.Name = "cmbAusrichtungMouseOver";
			this.cmbAusrichtungMouseOver.Size = new System.Drawing.Size(136, 21);
			this.cmbAusrichtungMouseOver.TabIndex = 0;
			// 
			// grpWinkelMouseOver
			// 
			this.grpWinkelMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpWinkelMouseOver.Controls.Add(this.cmbWinkelMouseOver);
			this.grpWinkelMouseOver.Location = new System.Drawing.Point(245, 336);
			this.grpWinkelMouseOver.Name = "grpWinkelMouseOver";
			this.grpWinkelMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpWinkelMouseOver.TabIndex = 28;
			this.grpWinkelMouseOver.TabStop = false;
			this.grpWinkelMouseOver.Text = "*Rotation";
			// 
			// cmbWinkelMouseOver
			// 
			this.cmbWinkelMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbWinkelMouseOver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbWinkelMouseOver.FormattingEnabled = true;
			this.cmbWinkelMouseOver.Location = new System.Drawing.Point(13, 19);
			this.cmbWinkelMouseOver.Name = "cmbWinkelMouseOver";
			this.cmbWinkelMouseOver.Size = new System.Drawing.Size(136, 21);
			this.cmbWinkelMouseOver.TabIndex = 0;
			// 
			// grpColorsMouseOver
			// 
			this.grpColorsMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpColorsMouseOver.Controls.Add(this.dgvColorsMouseOver);
			this.grpColorsMouseOver.Location = new System.Drawing.Point(6, 19);
			this.grpColorsMouseOver.Name = "grpColorsMouseOver";
			this.grpColorsMouseOver.Size = new System.Drawing.Size(233, 109);
			this.grpColorsMouseOver.TabIndex = 18;
			this.grpColorsMouseOver.TabStop = false;
			this.grpColorsMouseOver.Text = "*frmDarstellungV9_grpColors";
			// 
			// dgvColorsMouseOver
			// 
			this.dgvColorsMouseOver.AllowUserToAddRows = false;
			this.dgvColorsMouseOver.AllowUserToDeleteRows = false;
			this.dgvColorsMouseOver.AllowUserToResizeColumns = false;
			this.dgvColorsMouseOver.AllowUserToResizeRows = false;
			this.dgvColorsMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvColorsMouseOver.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvColorsMouseOver.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvColorsMouseOver.Location = new System.Drawing.Point(13, 17);
			this.dgvColorsMouseOver.MultiSelect = false;
			this.dgvColorsMouseOver.Name = "dgvColorsMouseOver";
			this.dgvColorsMouseOver.ReadOnly = true;
			this.dgvColorsMouseOver.Size = new System.Drawing.Size(214, 86);
			this.dgvColorsMouseOver.StandardTab = true;
			this.dgvColorsMouseOver.TabIndex = 0;
			// 
			// grpBlinkMouseOver
			// 
			this.grpBlinkMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpBlinkMouseOver.Controls.Add(this.dgvBlinkMouseOver);
			this.grpBlinkMouseOver.Location = new System.Drawing.Point(6, 386);
			this.grpBlinkMouseOver.Name = "grpBlinkMouseOver";
			this.grpBlinkMouseOver.Size = new System.Drawing.Size(233, 67);
			this.grpBlinkMouseOver.TabIndex = 19;
			this.grpBlinkMouseOver.TabStop = false;
			this.grpBlinkMouseOver.Text = "*frmDarstellungV9_Blink";
			// 
			// dgvBlinkMouseOver
			// 
			this.dgvBlinkMouseOver.AllowUserToAddRows = false;
			this.dgvBlinkMouseOver.AllowUserToDeleteRows = false;
			this.dgvBlinkMouseOver.AllowUserToResizeColumns = false;
			this.dgvBlinkMouseOver.AllowUserToResizeRows = false;
			this.dgvBlinkMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvBlinkMouseOver.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvBlinkMouseOver.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvBlinkMouseOver.DefaultCellStyle = dataGridViewCellStyle8;
			this.dgvBlinkMouseOver.Location = new System.Drawing.Point(13, 18);
			this.dgvBlinkMouseOver.MultiSelect = false;
			this.dgvBlinkMouseOver.Name = "dgvBlinkMouseOver";
			this.dgvBlinkMouseOver.ReadOnly = true;
			this.dgvBlinkMouseOver.Size = new System.Drawing.Size(214, 43);
			this.dgvBlinkMouseOver.StandardTab = true;
			this.dgvBlinkMouseOver.TabIndex = 1;
			// 
			// grpSymbolsMouseOver
			// 
			this.grpSymbolsMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpSymbolsMouseOver.Controls.Add(this.dgvSymbolsMouseOver);
			this.grpSymbolsMouseOver.Location = new System.Drawing.Point(6, 134);
			this.grpSymbolsMouseOver.Name = "grpSymbolsMouseOver";
			this.grpSymbolsMouseOver.Size = new System.Drawing.Size(233, 106);
			this.grpSymbolsMouseOver.TabIndex = 20;
			this.grpSymbolsMouseOver.TabStop = false;
			this.grpSymbolsMouseOver.Text = "*frmDarstellungV9_grpSymbols";
			// 
			// dgvSymbolsMouseOver
			// 
			this.dgvSymbolsMouseOver.AllowUserToAddRows = false;
			this.dgvSymbolsMouseOver.AllowUserToDeleteRows = false;
			this.dgvSymbolsMouseOver.AllowUserToResizeColumns = false;
			this.dgvSymbolsMouseOver.AllowUserToResizeRows = false;
			this.dgvSymbolsMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvSymbolsMouseOver.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvSymbolsMouseOver.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvSymbolsMouseOver.DefaultCellStyle = dataGridViewCellStyle9;
			this.dgvSymbolsMouseOver.Location = new System.Drawing.Point(13, 19);
			this.dgvSymbolsMouseOver.MultiSelect = false;
			this.dgvSymbolsMouseOver.Name = "dgvSymbolsMouseOver";
			this.dgvSymbolsMouseOver.ReadOnly = true;
			this.dgvSymbolsMouseOver.RowTemplate.Height = 62;
			this.dgvSymbolsMouseOver.Size = new System.Drawing.Size(214, 80);
			this.dgvSymbolsMouseOver.StandardTab = true;
			this.dgvSymbolsMouseOver.TabIndex = 2;
			// 
			// grpGradientMouseOver
			// 
			this.grpGradientMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpGradientMouseOver.Controls.Add(this.cmbGradientMouseOver);
			this.grpGradientMouseOver.Location = new System.Drawing.Point(248, 134);
			this.grpGradientMouseOver.Name = "grpGradientMouseOver";
			this.grpGradientMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpGradientMouseOver.TabIndex = 24;
			this.grpGradientMouseOver.TabStop = false;
			this.grpGradientMouseOver.Text = "*frmDarstellungV9_grpGradient";
			// 
			// cmbGradientMouseOver
			// 
			this.cmbGradientMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbGradientMouseOver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbGradientMouseOver.FormattingEnabled = true;
			this.cmbGradientMouseOver.Location = new System.Drawing.Point(13, 19);
			this.cmbGradientMouseOver.Name = "cmbGradientMouseOver";
			this.cmbGradientMouseOver.Size = new System.Drawing.Size(136, 21);
			this.cmbGradientMouseOver.TabIndex = 0;
			// 
			// grpTextsFontsMouseOver
			// 
			this.grpTextsFontsMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.grpTextsFontsMouseOver.Controls.Add(this.dgvTextsFontsMouseOver);
			this.grpTextsFontsMouseOver.Location = new System.Drawing.Point(6, 246);
			this.grpTextsFontsMouseOver.Name = "grpTextsFontsMouseOver";
			this.grpTextsFontsMouseOver.Size = new System.Drawing.Size(233, 134);
			this.grpTextsFontsMouseOver.TabIndex = 21;
			this.grpTextsFontsMouseOver.TabStop = false;
			this.grpTextsFontsMouseOver.Text = "*frmDarstellungV9_grpTextsFonts";
			// 
			// dgvTextsFontsMouseOver
			// 
			this.dgvTextsFontsMouseOver.AllowUserToAddRows = false;
			this.dgvTextsFontsMouseOver.AllowUserToDeleteRows = false;
			this.dgvTextsFontsMouseOver.AllowUserToResizeColumns = false;
			this.dgvTextsFontsMouseOver.AllowUserToResizeRows = false;
			this.dgvTextsFontsMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.dgvTextsFontsMouseOver.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvTextsFontsMouseOver.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			dataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvTextsFontsMouseOver.DefaultCellStyle = dataGridViewCellStyle10;
			this.dgvTextsFontsMouseOver.Location = new System.Drawing.Point(13, 17);
			this.dgvTextsFontsMouseOver.MultiSelect = false;
			this.dgvTextsFontsMouseOver.Name = "dgvTextsFontsMouseOver";
			this.dgvTextsFontsMouseOver.ReadOnly = true;
			this.dgvTextsFontsMouseOver.Size = new System.Drawing.Size(214, 111);
			this.dgvTextsFontsMouseOver.StandardTab = true;
			this.dgvTextsFontsMouseOver.TabIndex = 3;
			// 
			// grpTextLocationMouseOver
			// 
			this.grpTextLocationMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTextLocationMouseOver.Controls.Add(this.nudTextYMouseOver);
			this.grpTextLocationMouseOver.Controls.Add(this.Label5);
			this.grpTextLocationMouseOver.Controls.Add(this.Label6);
			this.grpTextLocationMouseOver.Controls.Add(this.nudTextXMouseOver);
			this.grpTextLocationMouseOver.Location = new System.Drawing.Point(248, 190);
			this.grpTextLocationMouseOver.Name = "grpTextLocationMouseOver";
			this.grpTextLocationMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpTextLocationMouseOver.TabIndex = 26;
			this.grpTextLocationMouseOver.TabStop = false;
			this.grpTextLocationMouseOver.Text = "*frmDarstellungV9_grpTextLocation";
			// 
			// nudTextYMouseOver
			// 
			this.nudTextYMouseOver.Location = new System.Drawing.Point(102, 19);
			this.nudTextYMouseOver.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudTextYMouseOver.Name = "nudTextYMouseOver";
			this.nudTextYMouseOver.Size = new System.Drawing.Size(47, 20);
			this.nudTextYMouseOver.TabIndex = 8;
			this.nudTextYMouseOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// Label5
			// 
			this.Label5.Location = new System.Drawing.Point(80, 22);
			this.Label5.Name = "Label5";
			this.Label5.Size = new System.Drawing.Size(19, 16);
			this.Label5.TabIndex = 7;
			this.Label5.Text = "Y:";
			// 
			// Label6
			// 
			this.Label6.Location = new System.Drawing.Point(7, 22);
			this.Label6.Name = "Label6";
			this.Label6.Size = new System.Drawing.Size(19, 16);
			this.Label6.TabIndex = 6;
			this.Label6.Text = "X:";
			// 
			// nudTextXMouseOver
			// 
			this.nudTextXMouseOver.Location = new System.Drawing.Point(26, 19);
			this.nudTextXMouseOver.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudTextXMouseOver.Name = "nudTextXMouseOver";
			this.nudTextXMouseOver.Size = new System.Drawing.Size(47, 20);
			this.nudTextXMouseOver.TabIndex = 5;
			this.nudTextXMouseOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grpImageLayoutMouseOver
			// 
			this.grpImageLayoutMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpImageLayoutMouseOver.Controls.Add(this.cmbImageLayoutMouseOver);
			this.grpImageLayoutMouseOver.Location = new System.Drawing.Point(248, 19);
			this.grpImageLayoutMouseOver.Name = "grpImageLayoutMouseOver";
			this.grpImageLayoutMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpImageLayoutMouseOver.TabIndex = 22;
			this.grpImageLayoutMouseOver.TabStop = false;
			this.grpImageLayoutMouseOver.Text = "*frmDarstellungV9_grpImageLayout";
			// 
			// cmbImageLayoutMouseOver
			// 
			this.cmbImageLayoutMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbImageLayoutMouseOver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbImageLayoutMouseOver.FormattingEnabled = true;
			this.cmbImageLayoutMouseOver.Location = new System.Drawing.Point(13, 19);
			this.cmbImageLayoutMouseOver.Name = "cmbImageLayoutMouseOver";
			this.cmbImageLayoutMouseOver.Size = new System.Drawing.Size(136, 21);
			this.cmbImageLayoutMouseOver.TabIndex = 0;
			// 
			// grpSymbolLocationMouseOver
			// 
			this.grpSymbolLocationMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpSymbolLocationMouseOver.Controls.Add(this.nudSymbolHMouseOver);
			this.grpSymbolLocationMouseOver.Controls.Add(this.Label13);
			this.grpSymbolLocationMouseOver.Controls.Add(this.Label14);
			this.grpSymbolLocationMouseOver.Controls.Add(this.nudSymbolWMouseOver);
			this.grpSymbolLocationMouseOver.Controls.Add(this.nudSymbolYMouseOver);
			this.grpSymbolLocationMouseOver.Controls.Add(this.Label7);
			this.grpSymbolLocationMouseOver.Controls.Add(this.Label8);
			this.grpSymbolLocationMouseOver.Controls.Add(this.nudSymbolXMouseOver);
			this.grpSymbolLocationMouseOver.Location = new System.Drawing.Point(248, 246);
			this.grpSymbolLocationMouseOver.Name = "grpSymbolLocationMouseOver";
			this.grpSymbolLocationMouseOver.Size = new System.Drawing.Size(155, 84);
			this.grpSymbolLocationMouseOver.TabIndex = 25;
			this.grpSymbolLocationMouseOver.TabStop = false;
			this.grpSymbolLocationMouseOver.Text = "*frmDarstellungV9_grpSymbolLocation";
			// 
			// nudSymbolHMouseOver
			// 
			this.nudSymbolHMouseOver.Location = new System.Drawing.Point(102, 45);
			this.nudSymbolHMouseOver.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolHMouseOver.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
			this.nudSymbolHMouseOver.Name = "nudSymbolHMouseOver";
			this.nudSymbolHMouseOver.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolHMouseOver.TabIndex = 8;
			this.nudSymbolHMouseOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudSymbolHMouseOver.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
			// 
			// Label13
			// 
			this.Label13.Location = new System.Drawing.Point(80, 48);
			this.Label13.Name = "Label13";
			this.Label13.Size = new System.Drawing.Size(19, 16);
			this.Label13.TabIndex = 7;
			this.Label13.Text = "H:";
			// 
			// Label14
			// 
			this.Label14.Location = new System.Drawing.Point(7, 48);
			this.Label14.Name = "Label14";
			this.Label14.Size = new System.Drawing.Size(19, 16);
			this.Label14.TabIndex = 6;
			this.Label14.Text = "W:";
			// 
			// nudSymbolWMouseOver
			// 
			this.nudSymbolWMouseOver.Location = new System.Drawing.Point(26, 45);
			this.nudSymbolWMouseOver.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolWMouseOver.Minimum = new decimal(new int[] {
			1,
			0,
			0,
			0});
			this.nudSymbolWMouseOver.Name = "nudSymbolWMouseOver";
			this.nudSymbolWMouseOver.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolWMouseOver.TabIndex = 5;
			this.nudSymbolWMouseOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudSymbolWMouseOver.Value = new decimal(new int[] {
			1,
			0,
			0,
			0});
			// 
			// nudSymbolYMouseOver
			// 
			this.nudSymbolYMouseOver.Location = new System.Drawing.Point(102, 19);
			this.nudSymbolYMouseOver.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolYMouseOver.Name = "nudSymbolYMouseOver";
			this.nudSymbolYMouseOver.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolYMouseOver.TabIndex = 4;
			this.nudSymbolYMouseOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// Label7
			// 
			this.Label7.Location = new System.Drawing.Point(80, 22);
			this.Label7.Name = "Label7";
			this.Label7.Size = new System.Drawing.Size(19, 16);
			this.Label7.TabIndex = 3;
			this.Label7.Text = "Y:";
			// 
			// Label8
			// 
			this.Label8.Location = new System.Drawing.Point(7, 22);
			this.Label8.Name = "Label8";
			this.Label8.Size = new System.Drawing.Size(19, 16);
			this.Label8.TabIndex = 2;
			this.Label8.Text = "X:";
			// 
			// nudSymbolXMouseOver
			// 
			this.nudSymbolXMouseOver.Location = new System.Drawing.Point(26, 19);
			this.nudSymbolXMouseOver.Maximum = new decimal(new int[] {
			9999,
			0,
			0,
			0});
			this.nudSymbolXMouseOver.Name = "nudSymbolXMouseOver";
			this.nudSymbolXMouseOver.Size = new System.Drawing.Size(47, 20);
			this.nudSymbolXMouseOver.TabIndex = 0;
			this.nudSymbolXMouseOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grpTextImageRelationMouseOver
			// 
			this.grpTextImageRelationMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTextImageRelationMouseOver.Controls.Add(this.cmbTextImageRelationMouseOver);
			this.grpTextImageRelationMouseOver.Location = new System.Drawing.Point(248, 78);
			this.grpTextImageRelationMouseOver.Name = "grpTextImageRelationMouseOver";
			this.grpTextImageRelationMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpTextImageRelationMouseOver.TabIndex = 23;
			this.grpTextImageRelationMouseOver.TabStop = false;
			this.grpTextImageRelationMouseOver.Text = "*frmDarstellungV9_grpTextImageRelation";
			// 
			// cmbTextImageRelationMouseOver
			// 
			this.cmbTextImageRelationMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cmbTextImageRelationMouseOver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbTextImageRelationMouseOver.FormattingEnabled = true;
			this.cmbTextImageRelationMouseOver.Location = new System.Drawing.Point(13, 19);
			this.cmbTextImageRelationMouseOver.Name = "cmbTextImageRelationMouseOver";
			this.cmbTextImageRelationMouseOver.Size = new System.Drawing.Size(136, 21);
			this.cmbTextImageRelationMouseOver.TabIndex = 1;
			// 
			// grpTransparentMouseOver
			// 
			this.grpTransparentMouseOver.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTransparentMouseOver.Controls.Add(this.chkTransparentMouseOver);
			this.grpTransparentMouseOver.Location = new System.Drawing.Point(245, 454);
			this.grpTransparentMouseOver.Name = "grpTransparentMouseOver";
			this.grpTransparentMouseOver.Size = new System.Drawing.Size(155, 50);
			this.grpTransparentMouseOver.TabIndex = 29;
			this.grpTransparentMouseOver.TabStop = false;
			this.grpTransparentMouseOver.Text = "*frmDarstellungV9_grpTransparent";
			// 
			// chkTransparentMouseOver
			// 
			this.chkTransparentMouseOver.Location = new System.Drawing.Point(13, 20);
			this.chkTransparentMouseOver.Name = "chkTransparentMouseOver";
			this.chkTransparentMouseOver.Size = new System.Drawing.Size(136, 17);
			this.chkTransparentMouseOver.TabIndex = 19;
			this.chkTransparentMouseOver.Text = "*frmDarstellungV9_chkTransparent";
			this.chkTransparentMouseOver.UseVisualStyleBackColor = true;
			// 
			// grpTransparentMouseDown
			// 
			this.grpTransparentMouseDown.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.grpTransparentMouseDown.Controls.Add(this.chkTransparentMouseDown);
			this.grpTransparentMouseDown.Location = new System.Drawing.Point(245, 454);
			this.grpTransparentMouseDown.Name = "grpTransparentMouseDown";
			this.grpTransparentMouseDown.Size = new System.Drawing.Size(155, 50);
			this.grpTransparentMouseDown.TabIndex = 29;
			this.grpTransparentMouseDown.TabStop = false;
			this.grpTransparentMouseDown.Text = "*frmDarstellungV9_grpTransparent";
			// 
			// chkTransparentMouseDown
			// 
			this.chkTransparentMouseDown.Location = new System.Drawing.Point(13, 20);
			this.chkTransparentMouseDown.Name = "chkTransparentMouseDown";
			this.chkTransparentMouseDown.Size = new System.Drawing.Size(136, 17);
			this.chkTransparentMouseDown.TabIndex = 19;
			this.chkTransparentMouseDown.Text = "*frmDarstellungV9_chkTransparent";
			this.chkTransparentMouseDown.UseVisualStyleBackColor = true;
			// 
			// frmDarstellungV9
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(945, 766);
			this.Controls.Add(this.grpStyles);
			this.Controls.Add(this.grpPreview);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.KeyPreview = true;
			this.Name = "frmDarstellungV9";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Text = "*frmDarstellungV9";
			this.grpStyles.ResumeLayout(false);
			this.tabDarstellung.ResumeLayout(false);
			this.tabNormal.ResumeLayout(false);
			this.grpTransparentNormal.ResumeLayout(false);
			this.grpAusrichtungNormal.ResumeLayout(false);
			this.grpWinkelNormal.ResumeLayout(false);
			this.grpShapeNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvShapeNormal).EndInit();
			this.grpBlinkNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvBlinkNormal).EndInit();
			this.grpGradientNormal.ResumeLayout(false);
			this.grpTextLocationNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.nudTextYNormal).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudTextXNormal).EndInit();
			this.grpSymbolLocationNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.nudSymbolHNormal).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolWNormal).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolYNormal).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolXNormal).EndInit();
			this.grpTextImageRelationNormal.ResumeLayout(false);
			this.grpImageLayoutNormal.ResumeLayout(false);
			this.grpTextsFontsNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvTextsFontsNormal).EndInit();
			this.grpSymbolsNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvSymbolsNormal).EndInit();
			this.grpColorsNormal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvColorsNormal).EndInit();
			this.tabMouseOver.ResumeLayout(false);
			this.GroupBox2.ResumeLayout(false);
			this.grpAusrichtungMouseDown.ResumeLayout(false);
			this.grpWinkelMouseDown.ResumeLayout(false);
			this.grpTextLocationMouseDown.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.nudTextYMouseDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudTextXMouseDown).EndInit();
			this.grpGradientMouseDown.ResumeLayout(false);
			this.grpSymbolLocationMouseDown.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.nudSymbolHMouseDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolWMouseDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolYMouseDown).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolXMouseDown).EndInit();
			this.grpBlinkMouseDown.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvBlinkMouseDown).EndInit();
			this.grpImageLayoutMouseDown.ResumeLayout(false);
			this.grpTextImageRelationMouseDown.ResumeLayout(false);
			this.grpColorsMouseDown.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvColorsMouseDown).EndInit();
			this.grpTextsFontsMouseDown.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvTextsFontsMouseDown).EndInit();
			this.grpSymbolsMouseDown.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvSymbolsMouseDown).EndInit();
			this.GroupBox1.ResumeLayout(false);
			this.grpAusrichtungMouseOver.ResumeLayout(false);
			this.grpWinkelMouseOver.ResumeLayout(false);
			this.grpColorsMouseOver.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvColorsMouseOver).EndInit();
			this.grpBlinkMouseOver.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvBlinkMouseOver).EndInit();
			this.grpSymbolsMouseOver.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvSymbolsMouseOver).EndInit();
			this.grpGradientMouseOver.ResumeLayout(false);
			this.grpTextsFontsMouseOver.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.dgvTextsFontsMouseOver).EndInit();
			this.grpTextLocationMouseOver.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.nudTextYMouseOver).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudTextXMouseOver).EndInit();
			this.grpImageLayoutMouseOver.ResumeLayout(false);
			this.grpSymbolLocationMouseOver.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.nudSymbolHMouseOver).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolWMouseOver).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolYMouseOver).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nudSymbolXMouseOver).EndInit();
			this.grpTextImageRelationMouseOver.ResumeLayout(false);
			this.grpTransparentMouseOver.ResumeLayout(false);
			this.grpTransparentMouseDown.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
