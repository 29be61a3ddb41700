using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
    [DesignerGenerated()]
    public partial class frmUpdate : System.Windows.Forms.Form {
        private System.ComponentModel.IContainer components;

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing) {
            try {
                if (disposing && components != null) {
                    components.Dispose();
                }
            }
            finally {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent() {
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmUpdate));
            dgvVersionInfo = new DataGridView();
            clmUpdate = new DataGridViewCheckBoxColumn();
            btnClose = new Button();
            btnUpdate = new Button();
            rtbOutput = new RichTextBox();
            grpVersionInfo = new GroupBox();
            btnUdateFromFile = new Button();
            picInfo = new PictureBox();
            lblDesc = new Label();
            btnSelectAll = new Button();
            btnInvertSelection = new Button();
            grpOutput = new GroupBox();
            prgProgress = new ProgressBar();
            DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            clmInstalledVersion = new DataGridViewTextBoxColumn();
            clmCurrentVersion = new DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)dgvVersionInfo).BeginInit();
            grpVersionInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)picInfo).BeginInit();
            grpOutput.SuspendLayout();
            SuspendLayout();
            // 
            // dgvVersionInfo
            // 
            dgvVersionInfo.AllowUserToAddRows = false;
            dgvVersionInfo.AllowUserToResizeRows = false;
            dgvVersionInfo.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle1.BackColor = SystemColors.Control;
            dataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            dgvVersionInfo.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            dgvVersionInfo.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvVersionInfo.Columns.AddRange(new DataGridViewColumn[] { clmInstalledVersion, clmCurrentVersion, clmUpdate });
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = SystemColors.Window;
            dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = SystemColors.Window;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.ControlText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            dgvVersionInfo.DefaultCellStyle = dataGridViewCellStyle2;
            dgvVersionInfo.Location = new Point(15, 19);
            dgvVersionInfo.MultiSelect = false;
            dgvVersionInfo.Name = "dgvVersionInfo";
            dgvVersionInfo.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dgvVersionInfo.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvVersionInfo.Size = new Size(399, 305);
            dgvVersionInfo.StandardTab = true;
            dgvVersionInfo.TabIndex = 0;
            // 
            // clmUpdate
            // 
            clmUpdate.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmUpdate.FillWeight = 20;
            clmUpdate.HeaderText = "*frmUpdate_Update";
            clmUpdate.Name = "clmUpdate";
            clmUpdate.Resizable = DataGridViewTriState.True;
            // 
            // btnClose
            // 
            btnClose.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnClose.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            btnClose.Location = new Point(330, 555);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(108, 29);
            btnClose.TabIndex = 1;
            btnClose.Text = "*btnCancel";
            btnClose.TextAlign = ContentAlignment.MiddleRight;
            btnClose.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnClose.UseVisualStyleBackColor = true;
            // 
            // btnUpdate
            // 
            btnUpdate.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnUpdate.Enabled = false;
            btnUpdate.Image = ValvoTra.My.Resources.Resources._16x16_Update;
            btnUpdate.Location = new Point(216, 555);
            btnUpdate.Name = "btnUpdate";
            btnUpdate.Size = new Size(108, 29);
            btnUpdate.TabIndex = 2;
            btnUpdate.Text = "*frmUpdate_btnUpdate";
            btnUpdate.TextAlign = ContentAlignment.MiddleRight;
            btnUpdate.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnUpdate.UseVisualStyleBackColor = true;
            // 
            // rtbOutput
            // 
            rtbOutput.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            rtbOutput.HideSelection = false;
            rtbOutput.Location = new Point(15, 19);
            rtbOutput.Name = "rtbOutput";
            rtbOutput.ReadOnly = true;
            rtbOutput.Size = new Size(399, 77);
            rtbOutput.TabIndex = 3;
            rtbOutput.TabStop = false;
            rtbOutput.Text = "";
            // 
            // grpVersionInfo
            // 
            grpVersionInfo.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            grpVersionInfo.Controls.Add(btnUdateFromFile);
            grpVersionInfo.Controls.Add(picInfo);
            grpVersionInfo.Controls.Add(lblDesc);
            grpVersionInfo.Controls.Add(btnSelectAll);
            grpVersionInfo.Controls.Add(btnInvertSelection);
            grpVersionInfo.Controls.Add(dgvVersionInfo);
            grpVersionInfo.Location = new Point(12, 12);
            grpVersionInfo.Name = "grpVersionInfo";
            grpVersionInfo.Size = new Size(426, 399);
            grpVersionInfo.TabIndex = 4;
            grpVersionInfo.TabStop = false;
            grpVersionInfo.Text = "*VersionInfo";
            // 
            // btnUdateFromFile
            // 
            btnUdateFromFile.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            btnUdateFromFile.Enabled = false;
            btnUdateFromFile.Location = new Point(15, 330);
            btnUdateFromFile.Name = "btnUdateFromFile";
            btnUdateFromFile.Size = new Size(123, 23);
            btnUdateFromFile.TabIndex = 17;
            btnUdateFromFile.Text = "*frmUpdate_LoadUpdatePackage";
            btnUdateFromFile.UseVisualStyleBackColor = true;
            btnUdateFromFile.Visible = false;
            // 
            // picInfo
            // 
            picInfo.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            picInfo.BackgroundImage = (Image)resources.GetObject("picInfo.BackgroundImage");
            picInfo.BackgroundImageLayout = ImageLayout.Stretch;
            picInfo.Location = new Point(15, 356);
            picInfo.Name = "picInfo";
            picInfo.Size = new Size(30, 30);
            picInfo.TabIndex = 16;
            picInfo.TabStop = false;
            // 
            // lblDesc
            // 
            lblDesc.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            lblDesc.Location = new Point(49, 356);
            lblDesc.Name = "lblDesc";
            lblDesc.Size = new Size(365, 30);
            lblDesc.TabIndex = 15;
            lblDesc.Text = "*frmUpdate_lblDesc";
            // 
            // btnSelectAll
            // 
            btnSelectAll.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnSelectAll.Location = new Point(162, 330);
            btnSelectAll.Name = "btnSelectAll";
            btnSelectAll.Size = new Size(123, 23);
            btnSelectAll.TabIndex = 4;
            btnSelectAll.Text = "*frmPrint_btnSelectAll";
            btnSelectAll.UseVisualStyleBackColor = true;
            // 
            // btnInvertSelection
            // 
            btnInvertSelection.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnInvertSelection.Location = new Point(291, 330);
            btnInvertSelection.Name = "btnInvertSelection";
            btnInvertSelection.Size = new Size(123, 23);
            btnInvertSelection.TabIndex = 3;
            btnInvertSelection.Text = "*frmPrint_btnInvertSelection";
            btnInvertSelection.UseVisualStyleBackColor = true;
            // 
            // grpOutput
            // 
            grpOutput.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            grpOutput.Controls.Add(prgProgress);
            grpOutput.Controls.Add(rtbOutput);
            grpOutput.Location = new Point(12, 417);
            grpOutput.Name = "grpOutput";
            grpOutput.Size = new Size(426, 132);
            grpOutput.TabIndex = 5;
            grpOutput.TabStop = false;
            grpOutput.Text = "*frmProgress_Details";
            // 
            // prgProgress
            // 
            prgProgress.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            prgProgress.Location = new Point(15, 100);
            prgProgress.Name = "prgProgress";
            prgProgress.Size = new Size(399, 26);
            prgProgress.TabIndex = 4;
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn1.FillWeight = 40;
            DataGridViewTextBoxColumn1.HeaderText = "*frmUpdate_Installed";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn2.FillWeight = 40;
            DataGridViewTextBoxColumn2.HeaderText = "*frmUpdate_Current";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            DataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmInstalledVersion
            // 
            clmInstalledVersion.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmInstalledVersion.FillWeight = 40;
            clmInstalledVersion.HeaderText = "*frmUpdate_Installed";
            clmInstalledVersion.Name = "clmInstalledVersion";
            clmInstalledVersion.ReadOnly = true;
            clmInstalledVersion.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmCurrentVersion
            // 
            clmCurrentVersion.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmCurrentVersion.FillWeight = 40;
            clmCurrentVersion.HeaderText = "*frmUpdate_Current";
            clmCurrentVersion.Name = "clmCurrentVersion";
            clmCurrentVersion.ReadOnly = true;
            clmCurrentVersion.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // frmUpdate
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(222, 222, 222);
            ClientSize = new Size(447, 593);
            Controls.Add(grpOutput);
            Controls.Add(grpVersionInfo);
            Controls.Add(btnUpdate);
            Controls.Add(btnClose);
            KeyPreview = true;
            Name = "frmUpdate";
            ShowInTaskbar = false;
            Text = "frmUpdate";
            ((System.ComponentModel.ISupportInitialize)dgvVersionInfo).EndInit();
            grpVersionInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)picInfo).EndInit();
            grpOutput.ResumeLayout(false);
            ResumeLayout(false);
        }

        private DataGridView _dgvVersionInfo;

        internal virtual DataGridView dgvVersionInfo {
            get {
                return _dgvVersionInfo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                DataGridViewCellEventHandler CellValueChanged_EventHandler = dgvVersionInfo_CellValueChanged;
                DataGridViewCellMouseEventHandler CellMouseUp_EventHandler = dgvVersionInfo_CellMouseUp;
                DataGridViewCellMouseEventHandler CellMouseDoubleClick_EventHandler = dgvVersionInfo_CellMouseDoubleClick;
                if (_dgvVersionInfo != null) {
                    _dgvVersionInfo.CellValueChanged -= CellValueChanged_EventHandler;
                    _dgvVersionInfo.CellMouseUp -= CellMouseUp_EventHandler;
                    _dgvVersionInfo.CellMouseDoubleClick -= CellMouseDoubleClick_EventHandler;
                }

                _dgvVersionInfo = value;
                if (_dgvVersionInfo != null) {
                    _dgvVersionInfo.CellValueChanged += CellValueChanged_EventHandler;
                    _dgvVersionInfo.CellMouseUp += CellMouseUp_EventHandler;
                    _dgvVersionInfo.CellMouseDoubleClick += CellMouseDoubleClick_EventHandler;
                }
            }
        }

        private Button _btnClose;

        internal virtual Button btnClose {
            get {
                return _btnClose;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler Click_EventHandler = btnClose_Click;
                if (_btnClose != null) {
                    _btnClose.Click -= Click_EventHandler;
                }

                _btnClose = value;
                if (_btnClose != null) {
                    _btnClose.Click += Click_EventHandler;
                }
            }
        }

        private Button _btnUpdate;

        internal virtual Button btnUpdate {
            get {
                return _btnUpdate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler Click_EventHandler = btnUpdate_Click;
                if (_btnUpdate != null) {
                    _btnUpdate.Click -= Click_EventHandler;
                }

                _btnUpdate = value;
                if (_btnUpdate != null) {
                    _btnUpdate.Click += Click_EventHandler;
                }
            }
        }

        private RichTextBox _rtbOutput;

        internal virtual RichTextBox rtbOutput {
            get {
                return _rtbOutput;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _rtbOutput = value;
            }
        }

        private GroupBox _grpVersionInfo;

        internal virtual GroupBox grpVersionInfo {
            get {
                return _grpVersionInfo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _grpVersionInfo = value;
            }
        }

        private GroupBox _grpOutput;

        internal virtual GroupBox grpOutput {
            get {
                return _grpOutput;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _grpOutput = value;
            }
        }

        private ProgressBar _prgProgress;

        internal virtual ProgressBar prgProgress {
            get {
                return _prgProgress;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _prgProgress = value;
            }
        }

        private Button _btnSelectAll;

        internal virtual Button btnSelectAll {
            get {
                return _btnSelectAll;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler Click_EventHandler = btnSelectAll_Click;
                if (_btnSelectAll != null) {
                    _btnSelectAll.Click -= Click_EventHandler;
                }

                _btnSelectAll = value;
                if (_btnSelectAll != null) {
                    _btnSelectAll.Click += Click_EventHandler;
                }
            }
        }

        private Button _btnInvertSelection;

        internal virtual Button btnInvertSelection {
            get {
                return _btnInvertSelection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler Click_EventHandler = btnInvertSelection_Click;
                if (_btnInvertSelection != null) {
                    _btnInvertSelection.Click -= Click_EventHandler;
                }

                _btnInvertSelection = value;
                if (_btnInvertSelection != null) {
                    _btnInvertSelection.Click += Click_EventHandler;
                }
            }
        }

        private PictureBox _picInfo;

        internal virtual PictureBox picInfo {
            get {
                return _picInfo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _picInfo = value;
            }
        }

        private Label _lblDesc;

        internal virtual Label lblDesc {
            get {
                return _lblDesc;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _lblDesc = value;
            }
        }

        private DataGridViewTextBoxColumn _clmInstalledVersion;

        internal virtual DataGridViewTextBoxColumn clmInstalledVersion {
            get {
                return _clmInstalledVersion;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _clmInstalledVersion = value;
            }
        }

        private DataGridViewTextBoxColumn _clmCurrentVersion;

        internal virtual DataGridViewTextBoxColumn clmCurrentVersion {
            get {
                return _clmCurrentVersion;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _clmCurrentVersion = value;
            }
        }

        private DataGridViewCheckBoxColumn _clmUpdate;

        internal virtual DataGridViewCheckBoxColumn clmUpdate {
            get {
                return _clmUpdate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _clmUpdate = value;
            }
        }

        private Button _btnUdateFromFile;

        internal virtual Button btnUdateFromFile {
            get {
                return _btnUdateFromFile;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                EventHandler Click_EventHandler = btnUdateFromFile_Click;
                if (_btnUdateFromFile != null) {
                    _btnUdateFromFile.Click -= Click_EventHandler;
                }

                _btnUdateFromFile = value;
                if (_btnUdateFromFile != null) {
                    _btnUdateFromFile.Click += Click_EventHandler;
                }
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
            get {
                return _DataGridViewTextBoxColumn1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2 {
            get {
                return _DataGridViewTextBoxColumn2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                _DataGridViewTextBoxColumn2 = value;
            }
        }
    }
}
