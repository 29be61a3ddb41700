using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmMovePV : System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var DataGridViewCellStyle1 = new DataGridViewCellStyle();
            var DataGridViewCellStyle2 = new DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMovePV));
            btnClose = new System.Windows.Forms.Button();
            btnStart = new System.Windows.Forms.Button();
            btnClear = new System.Windows.Forms.Button();
            grpDetails = new System.Windows.Forms.GroupBox();
            pgrProgress = new System.Windows.Forms.ProgressBar();
            rtbDetails = new System.Windows.Forms.RichTextBox();
            grpBlock = new System.Windows.Forms.GroupBox();
            btnAdd = new System.Windows.Forms.Button();
            grpPVSource = new System.Windows.Forms.GroupBox();
            lblPVSrcTo = new System.Windows.Forms.Label();
            lblPVSrcFrom = new System.Windows.Forms.Label();
            nudSourcePV2 = new System.Windows.Forms.NumericUpDown();
            nudSourcePV1 = new System.Windows.Forms.NumericUpDown();
            cmbSourceGroup = new System.Windows.Forms.ComboBox();
            grpPVTarget = new System.Windows.Forms.GroupBox();
            lblPVTarTo = new System.Windows.Forms.Label();
            nudTargetPV2 = new System.Windows.Forms.NumericUpDown();
            lblPVTarFrom = new System.Windows.Forms.Label();
            nudTargetPV1 = new System.Windows.Forms.NumericUpDown();
            cmbTargetGroup = new System.Windows.Forms.ComboBox();
            grpSingle = new System.Windows.Forms.GroupBox();
            lblPVTo = new System.Windows.Forms.Label();
            lblPVFrom = new System.Windows.Forms.Label();
            btnPVTo = new System.Windows.Forms.Button();
            btnPVFrom = new System.Windows.Forms.Button();
            txtPVTo = new System.Windows.Forms.TextBox();
            txtPVFrom = new System.Windows.Forms.TextBox();
            btnAddSingle = new System.Windows.Forms.Button();
            dgvPVBlock = new System.Windows.Forms.DataGridView();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewImageColumn1 = new System.Windows.Forms.DataGridViewImageColumn();
            conMenu = new System.Windows.Forms.ContextMenuStrip(components);
            conMenu_Delete = new System.Windows.Forms.ToolStripMenuItem();
            btnCancel = new System.Windows.Forms.Button();
            GroupBox1 = new System.Windows.Forms.GroupBox();
            DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewImageColumn2 = new System.Windows.Forms.DataGridViewImageColumn();
            grpOptions = new System.Windows.Forms.GroupBox();
            RadioButton3 = new System.Windows.Forms.RadioButton();
            RadioButton2 = new System.Windows.Forms.RadioButton();
            Chk_VDF = new System.Windows.Forms.CheckBox();
            Chk_Project = new System.Windows.Forms.CheckBox();
            nudPicFrom = new System.Windows.Forms.NumericUpDown();
            Chk_Pictures = new System.Windows.Forms.CheckBox();
            lblPicture = new System.Windows.Forms.Label();
            nudPicTo = new System.Windows.Forms.NumericUpDown();
            grpDetails.SuspendLayout();
            grpBlock.SuspendLayout();
            grpPVSource.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)nudSourcePV2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)nudSourcePV1).BeginInit();
            grpPVTarget.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)nudTargetPV2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)nudTargetPV1).BeginInit();
            grpSingle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgvPVBlock).BeginInit();
            conMenu.SuspendLayout();
            GroupBox1.SuspendLayout();
            grpOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)nudPicFrom).BeginInit();
            ((System.ComponentModel.ISupportInitialize)nudPicTo).BeginInit();
            SuspendLayout();
            // 
            // btnClose
            // 
            btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnClose.Location = new System.Drawing.Point(376, 666);
            btnClose.Name = "btnClose";
            btnClose.Size = new System.Drawing.Size(91, 26);
            btnClose.TabIndex = 1;
            btnClose.Text = "*btnClose";
            btnClose.UseVisualStyleBackColor = true;
            // 
            // btnStart
            // 
            btnStart.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnStart.Enabled = false;
            btnStart.Location = new System.Drawing.Point(182, 666);
            btnStart.Name = "btnStart";
            btnStart.Size = new System.Drawing.Size(91, 26);
            btnStart.TabIndex = 2;
            btnStart.Text = "*frmTest_btnStart";
            btnStart.UseVisualStyleBackColor = true;
            // 
            // btnClear
            // 
            btnClear.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            btnClear.Enabled = false;
            btnClear.Location = new System.Drawing.Point(15, 666);
            btnClear.Name = "btnClear";
            btnClear.Size = new System.Drawing.Size(91, 26);
            btnClear.TabIndex = 3;
            btnClear.Text = "*frmMovePV_btnClear";
            btnClear.UseVisualStyleBackColor = true;
            // 
            // grpDetails
            // 
            grpDetails.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            grpDetails.Controls.Add(pgrProgress);
            grpDetails.Controls.Add(rtbDetails);
            grpDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            grpDetails.Location = new System.Drawing.Point(7, 446);
            grpDetails.Name = "grpDetails";
            grpDetails.Size = new System.Drawing.Size(466, 214);
            grpDetails.TabIndex = 4;
            grpDetails.TabStop = false;
            grpDetails.Text = "*frmProgress_Details";
            // 
            // pgrProgress
            // 
            pgrProgress.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            pgrProgress.Location = new System.Drawing.Point(8, 190);
            pgrProgress.Name = "pgrProgress";
            pgrProgress.Size = new System.Drawing.Size(452, 18);
            pgrProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            pgrProgress.TabIndex = 1;
            // 
            // rtbDetails
            // 
            rtbDetails.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            rtbDetails.AutoWordSelection = true;
            rtbDetails.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            rtbDetails.HideSelection = false;
            rtbDetails.Location = new System.Drawing.Point(8, 19);
            rtbDetails.Name = "rtbDetails";
            rtbDetails.ReadOnly = true;
            rtbDetails.Size = new System.Drawing.Size(452, 165);
            rtbDetails.TabIndex = 0;
            rtbDetails.TabStop = false;
            rtbDetails.Text = "";
            rtbDetails.WordWrap = false;
            // 
            // grpBlock
            // 
            grpBlock.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            grpBlock.Controls.Add(btnAdd);
            grpBlock.Controls.Add(grpPVSource);
            grpBlock.Controls.Add(grpPVTarget);
            grpBlock.Location = new System.Drawing.Point(7, 72);
            grpBlock.Name = "grpBlock";
            grpBlock.Size = new System.Drawing.Size(466, 120);
            grpBlock.TabIndex = 9;
            grpBlock.TabStop = false;
            grpBlock.Text = "*frmMovePV_grpBlock";
            // 
            // btnAdd
            // 
            btnAdd.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            btnAdd.Image = My.Resources.Resources.VarWiz_Add2;
            btnAdd.Location = new System.Drawing.Point(421, 24);
            btnAdd.Name = "btnAdd";
            btnAdd.Size = new System.Drawing.Size(39, 87);
            btnAdd.TabIndex = 7;
            btnAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnAdd.UseVisualStyleBackColor = true;
            // 
            // grpPVSource
            // 
            grpPVSource.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            grpPVSource.Controls.Add(lblPVSrcTo);
            grpPVSource.Controls.Add(lblPVSrcFrom);
            grpPVSource.Controls.Add(nudSourcePV2);
            grpPVSource.Controls.Add(nudSourcePV1);
            grpPVSource.Controls.Add(cmbSourceGroup);
            grpPVSource.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            grpPVSource.Location = new System.Drawing.Point(7, 19);
            grpPVSource.Name = "grpPVSource";
            grpPVSource.Size = new System.Drawing.Size(408, 43);
            grpPVSource.TabIndex = 4;
            grpPVSource.TabStop = false;
            grpPVSource.Text = "*frmMovePV_grpPVSource";
            // 
            // lblPVSrcTo
            // 
            lblPVSrcTo.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            lblPVSrcTo.ForeColor = System.Drawing.SystemColors.ControlText;
            lblPVSrcTo.Location = new System.Drawing.Point(299, 20);
            lblPVSrcTo.Name = "lblPVSrcTo";
            lblPVSrcTo.Size = new System.Drawing.Size(52, 13);
            lblPVSrcTo.TabIndex = 4;
            lblPVSrcTo.Text = "*frmMovePV_lblPVTo";
            lblPVSrcTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblPVSrcFrom
            // 
            lblPVSrcFrom.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            lblPVSrcFrom.ForeColor = System.Drawing.SystemColors.ControlText;
            lblPVSrcFrom.Location = new System.Drawing.Point(194, 19);
            lblPVSrcFrom.Name = "lblPVSrcFrom";
            lblPVSrcFrom.Size = new System.Drawing.Size(52, 13);
            lblPVSrcFrom.TabIndex = 3;
            lblPVSrcFrom.Text = "*frmMovePV_lblPVFrom";
            lblPVSrcFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // nudSourcePV2
            // 
            nudSourcePV2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            nudSourcePV2.Location = new System.Drawing.Point(353, 17);
            nudSourcePV2.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            nudSourcePV2.Name = "nudSourcePV2";
            nudSourcePV2.Size = new System.Drawing.Size(49, 20);
            nudSourcePV2.TabIndex = 2;
            nudSourcePV2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudSourcePV2.Value = new decimal(new int[] { 255, 0, 0, 0 });
            // 
            // nudSourcePV1
            // 
            nudSourcePV1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            nudSourcePV1.Location = new System.Drawing.Point(249, 17);
            nudSourcePV1.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            nudSourcePV1.Name = "nudSourcePV1";
            nudSourcePV1.Size = new System.Drawing.Size(49, 20);
            nudSourcePV1.TabIndex = 1;
            nudSourcePV1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // cmbSourceGroup
            // 
            cmbSourceGroup.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            cmbSourceGroup.DropDownHeight = 300;
            cmbSourceGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbSourceGroup.FormattingEnabled = true;
            cmbSourceGroup.IntegralHeight = false;
            cmbSourceGroup.Location = new System.Drawing.Point(11, 17);
            cmbSourceGroup.Name = "cmbSourceGroup";
            cmbSourceGroup.Size = new System.Drawing.Size(173, 21);
            cmbSourceGroup.TabIndex = 0;
            // 
            // grpPVTarget
            // 
            grpPVTarget.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            grpPVTarget.Controls.Add(lblPVTarTo);
            grpPVTarget.Controls.Add(nudTargetPV2);
            grpPVTarget.Controls.Add(lblPVTarFrom);
            grpPVTarget.Controls.Add(nudTargetPV1);
            grpPVTarget.Controls.Add(cmbTargetGroup);
            grpPVTarget.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            grpPVTarget.Location = new System.Drawing.Point(7, 68);
            grpPVTarget.Name = "grpPVTarget";
            grpPVTarget.Size = new System.Drawing.Size(408, 43);
            grpPVTarget.TabIndex = 5;
            grpPVTarget.TabStop = false;
            grpPVTarget.Text = "*frmMovePV_grpPVTarget";
            // 
            // lblPVTarTo
            // 
            lblPVTarTo.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            lblPVTarTo.ForeColor = System.Drawing.SystemColors.ControlText;
            lblPVTarTo.Location = new System.Drawing.Point(299, 19);
            lblPVTarTo.Name = "lblPVTarTo";
            lblPVTarTo.Size = new System.Drawing.Size(52, 13);
            lblPVTarTo.TabIndex = 6;
            lblPVTarTo.Text = "*frmMovePV_lblPVTo";
            lblPVTarTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // nudTargetPV2
            // 
            nudTargetPV2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            nudTargetPV2.Enabled = false;
            nudTargetPV2.Location = new System.Drawing.Point(353, 16);
            nudTargetPV2.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            nudTargetPV2.Name = "nudTargetPV2";
            nudTargetPV2.ReadOnly = true;
            nudTargetPV2.Size = new System.Drawing.Size(49, 20);
            nudTargetPV2.TabIndex = 4;
            nudTargetPV2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudTargetPV2.Value = new decimal(new int[] { 255, 0, 0, 0 });
            // 
            // lblPVTarFrom
            // 
            lblPVTarFrom.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            lblPVTarFrom.ForeColor = System.Drawing.SystemColors.ControlText;
            lblPVTarFrom.Location = new System.Drawing.Point(194, 19);
            lblPVTarFrom.Name = "lblPVTarFrom";
            lblPVTarFrom.Size = new System.Drawing.Size(52, 13);
            lblPVTarFrom.TabIndex = 5;
            lblPVTarFrom.Text = "*frmMovePV_lblPVFrom";
            lblPVTarFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // nudTargetPV1
            // 
            nudTargetPV1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            nudTargetPV1.Location = new System.Drawing.Point(249, 16);
            nudTargetPV1.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            nudTargetPV1.Name = "nudTargetPV1";
            nudTargetPV1.Size = new System.Drawing.Size(49, 20);
            nudTargetPV1.TabIndex = 3;
            nudTargetPV1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // cmbTargetGroup
            // 
            cmbTargetGroup.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            cmbTargetGroup.DropDownHeight = 300;
            cmbTargetGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbTargetGroup.FormattingEnabled = true;
            cmbTargetGroup.IntegralHeight = false;
            cmbTargetGroup.Location = new System.Drawing.Point(11, 16);
            cmbTargetGroup.Name = "cmbTargetGroup";
            cmbTargetGroup.Size = new System.Drawing.Size(173, 21);
            cmbTargetGroup.TabIndex = 1;
            // 
            // grpSingle
            // 
            grpSingle.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            grpSingle.Controls.Add(lblPVTo);
            grpSingle.Controls.Add(lblPVFrom);
            grpSingle.Controls.Add(btnPVTo);
            grpSingle.Controls.Add(btnPVFrom);
            grpSingle.Controls.Add(txtPVTo);
            grpSingle.Controls.Add(txtPVFrom);
            grpSingle.Controls.Add(btnAddSingle);
            grpSingle.Location = new System.Drawing.Point(7, 12);
            grpSingle.Name = "grpSingle";
            grpSingle.Size = new System.Drawing.Size(466, 51);
            grpSingle.TabIndex = 8;
            grpSingle.TabStop = false;
            grpSingle.Text = "*frmMovePV_grpSingle";
            // 
            // lblPVTo
            // 
            lblPVTo.Location = new System.Drawing.Point(212, 23);
            lblPVTo.Name = "lblPVTo";
            lblPVTo.Size = new System.Drawing.Size(54, 13);
            lblPVTo.TabIndex = 14;
            lblPVTo.Text = "*frmMovePV_lblPV2";
            lblPVTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblPVFrom
            // 
            lblPVFrom.Location = new System.Drawing.Point(6, 22);
            lblPVFrom.Name = "lblPVFrom";
            lblPVFrom.Size = new System.Drawing.Size(48, 13);
            lblPVFrom.TabIndex = 13;
            lblPVFrom.Text = "*frmMovePV_lblPVFrom";
            lblPVFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnPVTo
            // 
            btnPVTo.Location = new System.Drawing.Point(365, 19);
            btnPVTo.Name = "btnPVTo";
            btnPVTo.Size = new System.Drawing.Size(37, 20);
            btnPVTo.TabIndex = 12;
            btnPVTo.Text = "*frmMovePV_btnVDF";
            btnPVTo.UseVisualStyleBackColor = true;
            // 
            // btnPVFrom
            // 
            btnPVFrom.Location = new System.Drawing.Point(154, 19);
            btnPVFrom.Name = "btnPVFrom";
            btnPVFrom.Size = new System.Drawing.Size(37, 20);
            btnPVFrom.TabIndex = 11;
            btnPVFrom.Text = "*frmMovePV_btnVDF";
            btnPVFrom.UseVisualStyleBackColor = true;
            // 
            // txtPVTo
            // 
            txtPVTo.Location = new System.Drawing.Point(272, 19);
            txtPVTo.Name = "txtPVTo";
            txtPVTo.Size = new System.Drawing.Size(93, 20);
            txtPVTo.TabIndex = 10;
            txtPVTo.Text = "0/0/0/0";
            txtPVTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtPVFrom
            // 
            txtPVFrom.Location = new System.Drawing.Point(60, 19);
            txtPVFrom.Name = "txtPVFrom";
            txtPVFrom.Size = new System.Drawing.Size(93, 20);
            txtPVFrom.TabIndex = 9;
            txtPVFrom.Text = "0/0/0/0";
            txtPVFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnAddSingle
            // 
            btnAddSingle.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            btnAddSingle.Image = My.Resources.Resources.VarWiz_Add2;
            btnAddSingle.Location = new System.Drawing.Point(421, 9);
            btnAddSingle.Name = "btnAddSingle";
            btnAddSingle.Size = new System.Drawing.Size(39, 36);
            btnAddSingle.TabIndex = 8;
            btnAddSingle.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnAddSingle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnAddSingle.UseVisualStyleBackColor = true;
            // 
            // dgvPVBlock
            // 
            dgvPVBlock.AllowUserToAddRows = false;
            dgvPVBlock.AllowUserToResizeColumns = false;
            dgvPVBlock.AllowUserToResizeRows = false;
            dgvPVBlock.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            DataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            dgvPVBlock.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1;
            dgvPVBlock.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvPVBlock.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { DataGridViewTextBoxColumn1, DataGridViewTextBoxColumn2, DataGridViewImageColumn1 });
            dgvPVBlock.ContextMenuStrip = conMenu;
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            DataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            dgvPVBlock.DefaultCellStyle = DataGridViewCellStyle2;
            dgvPVBlock.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            dgvPVBlock.Location = new System.Drawing.Point(7, 19);
            dgvPVBlock.Name = "dgvPVBlock";
            dgvPVBlock.ReadOnly = true;
            dgvPVBlock.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dgvPVBlock.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            dgvPVBlock.ShowCellErrors = false;
            dgvPVBlock.ShowCellToolTips = false;
            dgvPVBlock.ShowEditingIcon = false;
            dgvPVBlock.ShowRowErrors = false;
            dgvPVBlock.Size = new System.Drawing.Size(453, 112);
            dgvPVBlock.StandardTab = true;
            dgvPVBlock.TabIndex = 6;
            dgvPVBlock.TabStop = false;
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn1.HeaderText = "*frmMovePV_From";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn2.HeaderText = "*frmMovePV_To";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewImageColumn1
            // 
            DataGridViewImageColumn1.FillWeight = 40.0f;
            DataGridViewImageColumn1.HeaderText = "";
            DataGridViewImageColumn1.Name = "DataGridViewImageColumn1";
            DataGridViewImageColumn1.ReadOnly = true;
            DataGridViewImageColumn1.Width = 40;
            // 
            // conMenu
            // 
            conMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { conMenu_Delete });
            conMenu.Name = "conMenu";
            conMenu.Size = new System.Drawing.Size(113, 26);
            // 
            // conMenu_Delete
            // 
            conMenu_Delete.Image = My.Resources.Resources._24_em_cross;
            conMenu_Delete.Name = "conMenu_Delete";
            conMenu_Delete.Size = new System.Drawing.Size(112, 22);
            conMenu_Delete.Text = "*Delete";
            // 
            // btnCancel
            // 
            btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnCancel.Enabled = false;
            btnCancel.Location = new System.Drawing.Point(279, 666);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(91, 26);
            btnCancel.TabIndex = 6;
            btnCancel.Text = "*btnCancel";
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // GroupBox1
            // 
            GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            GroupBox1.Controls.Add(dgvPVBlock);
            GroupBox1.Location = new System.Drawing.Point(7, 198);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new System.Drawing.Size(466, 139);
            GroupBox1.TabIndex = 10;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "*frmMovePV_grpPVList";
            // 
            // DataGridViewTextBoxColumn3
            // 
            DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn3.HeaderText = "*frmMovePV_From";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            DataGridViewTextBoxColumn3.ReadOnly = true;
            DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn4
            // 
            DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn4.HeaderText = "*frmMovePV_To";
            DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            DataGridViewTextBoxColumn4.ReadOnly = true;
            DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewImageColumn2
            // 
            DataGridViewImageColumn2.FillWeight = 40.0f;
            DataGridViewImageColumn2.HeaderText = "";
            DataGridViewImageColumn2.Name = "DataGridViewImageColumn2";
            DataGridViewImageColumn2.ReadOnly = true;
            DataGridViewImageColumn2.Width = 40;
            // 
            // grpOptions
            // 
            grpOptions.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            grpOptions.Controls.Add(RadioButton3);
            grpOptions.Controls.Add(RadioButton2);
            grpOptions.Controls.Add(Chk_VDF);
            grpOptions.Controls.Add(Chk_Project);
            grpOptions.Controls.Add(nudPicFrom);
            grpOptions.Controls.Add(Chk_Pictures);
            grpOptions.Controls.Add(lblPicture);
            grpOptions.Controls.Add(nudPicTo);
            grpOptions.Location = new System.Drawing.Point(7, 343);
            grpOptions.Name = "grpOptions";
            grpOptions.Size = new System.Drawing.Size(460, 97);
            grpOptions.TabIndex = 11;
            grpOptions.TabStop = false;
            grpOptions.Text = "*frmMovePV_grpOptions";
            // 
            // RadioButton3
            // 
            RadioButton3.AutoSize = true;
            RadioButton3.Enabled = false;
            RadioButton3.Location = new System.Drawing.Point(222, 76);
            RadioButton3.Name = "RadioButton3";
            RadioButton3.Size = new System.Drawing.Size(117, 17);
            RadioButton3.TabIndex = 12;
            RadioButton3.Text = "*frmMovePV_Move";
            RadioButton3.UseVisualStyleBackColor = true;
            // 
            // RadioButton2
            // 
            RadioButton2.AutoSize = true;
            RadioButton2.Checked = true;
            RadioButton2.Enabled = false;
            RadioButton2.Location = new System.Drawing.Point(130, 76);
            RadioButton2.Name = "RadioButton2";
            RadioButton2.Size = new System.Drawing.Size(114, 17);
            RadioButton2.TabIndex = 11;
            RadioButton2.TabStop = true;
            RadioButton2.Text = "*frmMovePV_Copy";
            RadioButton2.UseVisualStyleBackColor = true;
            // 
            // Chk_VDF
            // 
            Chk_VDF.AutoSize = true;
            Chk_VDF.Location = new System.Drawing.Point(8, 76);
            Chk_VDF.Name = "Chk_VDF";
            Chk_VDF.Size = new System.Drawing.Size(127, 17);
            Chk_VDF.TabIndex = 10;
            Chk_VDF.Text = "*frmMovePV_rdbVDF";
            Chk_VDF.UseVisualStyleBackColor = true;
            // 
            // Chk_Project
            // 
            Chk_Project.AutoSize = true;
            Chk_Project.Checked = true;
            Chk_Project.CheckState = System.Windows.Forms.CheckState.Checked;
            Chk_Project.Location = new System.Drawing.Point(9, 19);
            Chk_Project.Name = "Chk_Project";
            Chk_Project.Size = new System.Drawing.Size(139, 17);
            Chk_Project.TabIndex = 9;
            Chk_Project.Text = "*frmMovePV_rdbProject";
            Chk_Project.UseVisualStyleBackColor = true;
            // 
            // nudPicFrom
            // 
            nudPicFrom.Enabled = false;
            nudPicFrom.Location = new System.Drawing.Point(163, 44);
            nudPicFrom.Maximum = new decimal(new int[] { 9999, 0, 0, 0 });
            nudPicFrom.Name = "nudPicFrom";
            nudPicFrom.Size = new System.Drawing.Size(57, 20);
            nudPicFrom.TabIndex = 2;
            nudPicFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // Chk_Pictures
            // 
            Chk_Pictures.AutoSize = true;
            Chk_Pictures.Checked = true;
            Chk_Pictures.CheckState = System.Windows.Forms.CheckState.Checked;
            Chk_Pictures.Location = new System.Drawing.Point(9, 45);
            Chk_Pictures.Name = "Chk_Pictures";
            Chk_Pictures.Size = new System.Drawing.Size(162, 17);
            Chk_Pictures.TabIndex = 8;
            Chk_Pictures.Text = "*frmMovePV_rdbPictureFrom";
            Chk_Pictures.UseVisualStyleBackColor = true;
            // 
            // lblPicture
            // 
            lblPicture.Enabled = false;
            lblPicture.Location = new System.Drawing.Point(226, 48);
            lblPicture.Name = "lblPicture";
            lblPicture.Size = new System.Drawing.Size(59, 14);
            lblPicture.TabIndex = 4;
            lblPicture.Text = "*frmMovePV_rdbPictureTo";
            lblPicture.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // nudPicTo
            // 
            nudPicTo.Location = new System.Drawing.Point(291, 47);
            nudPicTo.Maximum = new decimal(new int[] { 9999, 0, 0, 0 });
            nudPicTo.Name = "nudPicTo";
            nudPicTo.Size = new System.Drawing.Size(57, 20);
            nudPicTo.TabIndex = 3;
            nudPicTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudPicTo.Value = new decimal(new int[] { 9999, 0, 0, 0 });
            // 
            // frmMovePV
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new System.Drawing.Size(477, 699);
            Controls.Add(grpOptions);
            Controls.Add(GroupBox1);
            Controls.Add(grpBlock);
            Controls.Add(btnCancel);
            Controls.Add(grpSingle);
            Controls.Add(grpDetails);
            Controls.Add(btnClear);
            Controls.Add(btnStart);
            Controls.Add(btnClose);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            KeyPreview = true;
            MinimumSize = new System.Drawing.Size(474, 550);
            Name = "frmMovePV";
            ShowInTaskbar = false;
            Text = "*frmMovePV";
            grpDetails.ResumeLayout(false);
            grpBlock.ResumeLayout(false);
            grpPVSource.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)nudSourcePV2).EndInit();
            ((System.ComponentModel.ISupportInitialize)nudSourcePV1).EndInit();
            grpPVTarget.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)nudTargetPV2).EndInit();
            ((System.ComponentModel.ISupportInitialize)nudTargetPV1).EndInit();
            grpSingle.ResumeLayout(false);
            grpSingle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)dgvPVBlock).EndInit();
            conMenu.ResumeLayout(false);
            GroupBox1.ResumeLayout(false);
            grpOptions.ResumeLayout(false);
            grpOptions.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)nudPicFrom).EndInit();
            ((System.ComponentModel.ISupportInitialize)nudPicTo).EndInit();
            ResumeLayout(false);
        }

        private System.ComponentModel.IContainer components;

        internal virtual System.Windows.Forms.Button btnClose
        {
            get
            {
                return _btnClose;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnClose_Click;
                var tempButton = _btnClose;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnClose = value;
                tempButton = _btnClose;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnClose;
        internal virtual System.Windows.Forms.Button btnStart
        {
            get
            {
                return _btnStart;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnStart_Click;
                var tempButton = _btnStart;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnStart = value;
                tempButton = _btnStart;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnStart;
        internal virtual System.Windows.Forms.Button btnClear
        {
            get
            {
                return _btnClear;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnClear_Click;
                var tempButton = _btnClear;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnClear = value;
                tempButton = _btnClear;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnClear;
        internal virtual System.Windows.Forms.GroupBox grpDetails
        {
            get
            {
                return _grpDetails;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpDetails = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpDetails;
        internal virtual System.Windows.Forms.RichTextBox rtbDetails
        {
            get
            {
                return _rtbDetails;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _rtbDetails = value;
            }
        }

        private System.Windows.Forms.RichTextBox _rtbDetails;
        internal virtual System.Windows.Forms.GroupBox grpPVTarget
        {
            get
            {
                return _grpPVTarget;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPVTarget = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpPVTarget;
        internal virtual System.Windows.Forms.NumericUpDown nudTargetPV2
        {
            get
            {
                return _nudTargetPV2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudTargetPV2 = value;
            }
        }

        private System.Windows.Forms.NumericUpDown _nudTargetPV2;
        internal virtual System.Windows.Forms.NumericUpDown nudTargetPV1
        {
            get
            {
                return _nudTargetPV1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = nudSourcePV1_ValueChanged;
                var tempNumericUpDown = _nudTargetPV1;
                if (tempNumericUpDown is not null)
                {
                    tempNumericUpDown.ValueChanged -= obj;
                }

                _nudTargetPV1 = value;
                tempNumericUpDown = _nudTargetPV1;
                if (tempNumericUpDown is not null)
                {
                    tempNumericUpDown.ValueChanged += obj;
                }
            }
        }

        private System.Windows.Forms.NumericUpDown _nudTargetPV1;
        internal virtual System.Windows.Forms.ComboBox cmbTargetGroup
        {
            get
            {
                return _cmbTargetGroup;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbTargetGroup = value;
            }
        }

        private System.Windows.Forms.ComboBox _cmbTargetGroup;
        internal virtual System.Windows.Forms.GroupBox grpPVSource
        {
            get
            {
                return _grpPVSource;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPVSource = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpPVSource;
        internal virtual System.Windows.Forms.NumericUpDown nudSourcePV2
        {
            get
            {
                return _nudSourcePV2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = nudSourcePV1_ValueChanged;
                var tempNumericUpDown = _nudSourcePV2;
                if (tempNumericUpDown is not null)
                {
                    tempNumericUpDown.ValueChanged -= obj;
                }

                _nudSourcePV2 = value;
                tempNumericUpDown = _nudSourcePV2;
                if (tempNumericUpDown is not null)
                {
                    tempNumericUpDown.ValueChanged += obj;
                }
            }
        }

        private System.Windows.Forms.NumericUpDown _nudSourcePV2;
        internal virtual System.Windows.Forms.NumericUpDown nudSourcePV1
        {
            get
            {
                return _nudSourcePV1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = nudSourcePV1_ValueChanged;
                var tempNumericUpDown = _nudSourcePV1;
                if (tempNumericUpDown is not null)
                {
                    tempNumericUpDown.ValueChanged -= obj;
                }

                _nudSourcePV1 = value;
                tempNumericUpDown = _nudSourcePV1;
                if (tempNumericUpDown is not null)
                {
                    tempNumericUpDown.ValueChanged += obj;
                }
            }
        }

        private System.Windows.Forms.NumericUpDown _nudSourcePV1;
        internal virtual System.Windows.Forms.ComboBox cmbSourceGroup
        {
            get
            {
                return _cmbSourceGroup;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbSourceGroup = value;
            }
        }

        private System.Windows.Forms.ComboBox _cmbSourceGroup;
        internal virtual System.Windows.Forms.Button btnAdd
        {
            get
            {
                return _btnAdd;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnAdd_Click;
                var tempButton = _btnAdd;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnAdd = value;
                tempButton = _btnAdd;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnAdd;
        internal virtual System.Windows.Forms.DataGridView dgvPVBlock
        {
            get
            {
                return _dgvPVBlock;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewRowsRemovedEventHandler obj = dgvPVBlock_RowsRemoved;
                DataGridViewRowsAddedEventHandler obj2 = dgvPVBlock_RowsAdded;
                var tempDataGridView = _dgvPVBlock;
                if (tempDataGridView is not null)
                {
                    tempDataGridView.RowsRemoved -= obj;
                    tempDataGridView.RowsAdded -= obj2;
                }

                _dgvPVBlock = value;
                tempDataGridView = _dgvPVBlock;
                if (tempDataGridView is not null)
                {
                    tempDataGridView.RowsRemoved += obj;
                    tempDataGridView.RowsAdded += obj2;
                }
            }
        }

        private System.Windows.Forms.DataGridView _dgvPVBlock;
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get
            {
                return _DataGridViewTextBoxColumn1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get
            {
                return _DataGridViewTextBoxColumn2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        internal virtual System.Windows.Forms.DataGridViewImageColumn DataGridViewImageColumn1
        {
            get
            {
                return _DataGridViewImageColumn1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewImageColumn1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewImageColumn _DataGridViewImageColumn1;
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            get
            {
                return _DataGridViewTextBoxColumn3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            get
            {
                return _DataGridViewTextBoxColumn4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn4 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
        internal virtual System.Windows.Forms.DataGridViewImageColumn DataGridViewImageColumn2
        {
            get
            {
                return _DataGridViewImageColumn2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewImageColumn2 = value;
            }
        }

        private System.Windows.Forms.DataGridViewImageColumn _DataGridViewImageColumn2;
        internal virtual System.Windows.Forms.Label lblPVSrcTo
        {
            get
            {
                return _lblPVSrcTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPVSrcTo = value;
            }
        }

        private System.Windows.Forms.Label _lblPVSrcTo;
        internal virtual System.Windows.Forms.Label lblPVSrcFrom
        {
            get
            {
                return _lblPVSrcFrom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPVSrcFrom = value;
            }
        }

        private System.Windows.Forms.Label _lblPVSrcFrom;
        internal virtual System.Windows.Forms.Label lblPVTarTo
        {
            get
            {
                return _lblPVTarTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPVTarTo = value;
            }
        }

        private System.Windows.Forms.Label _lblPVTarTo;
        internal virtual System.Windows.Forms.Label lblPVTarFrom
        {
            get
            {
                return _lblPVTarFrom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPVTarFrom = value;
            }
        }

        private System.Windows.Forms.Label _lblPVTarFrom;
        internal virtual System.Windows.Forms.ProgressBar pgrProgress
        {
            get
            {
                return _pgrProgress;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _pgrProgress = value;
            }
        }

        private System.Windows.Forms.ProgressBar _pgrProgress;
        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnCancel_Click;
                var tempButton = _btnCancel;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnCancel = value;
                tempButton = _btnCancel;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnCancel;
        internal virtual System.Windows.Forms.GroupBox grpBlock
        {
            get
            {
                return _grpBlock;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpBlock = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpBlock;
        internal virtual System.Windows.Forms.GroupBox grpSingle
        {
            get
            {
                return _grpSingle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpSingle = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpSingle;
        internal virtual System.Windows.Forms.Button btnAddSingle
        {
            get
            {
                return _btnAddSingle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnAddSingle_Click;
                var tempButton = _btnAddSingle;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnAddSingle = value;
                tempButton = _btnAddSingle;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnAddSingle;
        internal virtual System.Windows.Forms.Label lblPVTo
        {
            get
            {
                return _lblPVTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPVTo = value;
            }
        }

        private System.Windows.Forms.Label _lblPVTo;
        internal virtual System.Windows.Forms.Label lblPVFrom
        {
            get
            {
                return _lblPVFrom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPVFrom = value;
            }
        }

        private System.Windows.Forms.Label _lblPVFrom;
        internal virtual System.Windows.Forms.Button btnPVTo
        {
            get
            {
                return _btnPVTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnVDF_Click;
                var tempButton = _btnPVTo;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnPVTo = value;
                tempButton = _btnPVTo;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnPVTo;
        internal virtual System.Windows.Forms.Button btnPVFrom
        {
            get
            {
                return _btnPVFrom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnVDF_Click;
                var tempButton = _btnPVFrom;
                if (tempButton is not null)
                {
                    tempButton.Click -= obj;
                }

                _btnPVFrom = value;
                tempButton = _btnPVFrom;
                if (tempButton is not null)
                {
                    tempButton.Click += obj;
                }
            }
        }

        private System.Windows.Forms.Button _btnPVFrom;
        internal virtual System.Windows.Forms.TextBox txtPVTo
        {
            get
            {
                return _txtPVTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtPVTo = value;
            }
        }

        private System.Windows.Forms.TextBox _txtPVTo;
        internal virtual System.Windows.Forms.TextBox txtPVFrom
        {
            get
            {
                return _txtPVFrom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtPVFrom = value;
            }
        }

        private System.Windows.Forms.TextBox _txtPVFrom;
        internal virtual System.Windows.Forms.GroupBox GroupBox1
        {
            get
            {
                return _GroupBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox1 = value;
            }
        }

        private System.Windows.Forms.GroupBox _GroupBox1;
        internal virtual System.Windows.Forms.GroupBox grpOptions
        {
            get
            {
                return _grpOptions;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpOptions = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpOptions;
        internal virtual System.Windows.Forms.NumericUpDown nudPicTo
        {
            get
            {
                return _nudPicTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudPicTo = value;
            }
        }

        private System.Windows.Forms.NumericUpDown _nudPicTo;
        internal virtual System.Windows.Forms.NumericUpDown nudPicFrom
        {
            get
            {
                return _nudPicFrom;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudPicFrom = value;
            }
        }

        private System.Windows.Forms.NumericUpDown _nudPicFrom;
        internal virtual System.Windows.Forms.Label lblPicture
        {
            get
            {
                return _lblPicture;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPicture = value;
            }
        }

        private System.Windows.Forms.Label _lblPicture;
        internal virtual System.Windows.Forms.ContextMenuStrip conMenu
        {
            get
            {
                return _conMenu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.ComponentModel.CancelEventHandler obj = conMenu_Opening;
                var tempContextMenuStrip = _conMenu;
                if (tempContextMenuStrip is not null)
                {
                    tempContextMenuStrip.Opening -= obj;
                }

                _conMenu = value;
                tempContextMenuStrip = _conMenu;
                if (tempContextMenuStrip is not null)
                {
                    tempContextMenuStrip.Opening += obj;
                }
            }
        }

        private System.Windows.Forms.ContextMenuStrip _conMenu;
        internal virtual System.Windows.Forms.ToolStripMenuItem conMenu_Delete
        {
            get
            {
                return _conMenu_Delete;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = conMenu_Delete_Click;
                var tempToolStripMenuItem = _conMenu_Delete;
                if (tempToolStripMenuItem is not null)
                {
                    tempToolStripMenuItem.Click -= obj;
                }

                _conMenu_Delete = value;
                tempToolStripMenuItem = _conMenu_Delete;
                if (tempToolStripMenuItem is not null)
                {
                    tempToolStripMenuItem.Click += obj;
                }
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _conMenu_Delete;
        internal virtual System.Windows.Forms.RadioButton RadioButton3
        {
            get
            {
                return _RadioButton3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _RadioButton3 = value;
            }
        }

        private System.Windows.Forms.RadioButton _RadioButton3;
        internal virtual System.Windows.Forms.RadioButton RadioButton2
        {
            get
            {
                return _RadioButton2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _RadioButton2 = value;
            }
        }

        private System.Windows.Forms.RadioButton _RadioButton2;
        internal virtual System.Windows.Forms.CheckBox Chk_VDF
        {
            get
            {
                return _Chk_VDF;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = Chk_VDF_CheckedChanged;
                var tempCheckBox = _Chk_VDF;
                if (tempCheckBox is not null)
                {
                    tempCheckBox.CheckedChanged -= obj;
                }

                _Chk_VDF = value;
                tempCheckBox = _Chk_VDF;
                if (tempCheckBox is not null)
                {
                    tempCheckBox.CheckedChanged += obj;
                }
            }
        }

        private System.Windows.Forms.CheckBox _Chk_VDF;
        internal virtual System.Windows.Forms.CheckBox Chk_Project
        {
            get
            {
                return _Chk_Project;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Chk_Project = value;
            }
        }

        private System.Windows.Forms.CheckBox _Chk_Project;
        internal virtual System.Windows.Forms.CheckBox Chk_Pictures
        {
            get
            {
                return _Chk_Pictures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = Chk_Pictures_CheckedChanged;
                var tempCheckBox = _Chk_Pictures;
                if (tempCheckBox is not null)
                {
                    tempCheckBox.CheckedChanged -= obj;
                }

                _Chk_Pictures = value;
                tempCheckBox = _Chk_Pictures;
                if (tempCheckBox is not null)
                {
                    tempCheckBox.CheckedChanged += obj;
                }
            }
        }

        private System.Windows.Forms.CheckBox _Chk_Pictures;
    }
}
