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
    [DesignerGenerated()]
    public partial class frmSQLConfiguration : Form
    {
        // Form overrides dispose to clean up the component list.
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

        // Required by the Windows Form Designer
        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            DataGridViewCellStyle DataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle DataGridViewCellStyle2 = new DataGridViewCellStyle();
            btnCancel = new Button();
            btnOK = new Button();
            dgvSchema = new DataGridView();
            txtSQLString = new TextBox();
            btnQuery = new Button();
            tabGrids = new TabControl();
            tabSchema = new TabPage();
            CheckBox1 = new CheckBox();
            btnInvertSelection = new Button();
            btnSelectAll = new Button();
            tabData = new TabPage();
            dgvResult = new DataGridView();
            ((System.ComponentModel.ISupportInitialize)dgvSchema).BeginInit();
            tabGrids.SuspendLayout();
            tabSchema.SuspendLayout();
            tabData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgvResult).BeginInit();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new Point(453, 435);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(108, 29);
            btnCancel.TabIndex = 15;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            btnOK.Location = new Point(339, 435);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(108, 29);
            btnOK.TabIndex = 14;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // dgvSchema
            // 
            dgvSchema.AllowUserToAddRows = false;
            dgvSchema.AllowUserToDeleteRows = false;
            dgvSchema.AllowUserToResizeRows = false;
            dgvSchema.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvSchema.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            dgvSchema.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle1.BackColor = SystemColors.Window;
            DataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            DataGridViewCellStyle1.ForeColor = SystemColors.ControlText;
            DataGridViewCellStyle1.SelectionBackColor = SystemColors.Window;
            DataGridViewCellStyle1.SelectionForeColor = SystemColors.ControlText;
            DataGridViewCellStyle1.WrapMode = DataGridViewTriState.False;
            dgvSchema.DefaultCellStyle = DataGridViewCellStyle1;
            dgvSchema.EditMode = DataGridViewEditMode.EditOnEnter;
            dgvSchema.Location = new Point(6, 29);
            dgvSchema.MultiSelect = false;
            dgvSchema.Name = "dgvSchema";
            dgvSchema.RowHeadersVisible = false;
            dgvSchema.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvSchema.ShowCellErrors = false;
            dgvSchema.ShowEditingIcon = false;
            dgvSchema.ShowRowErrors = false;
            dgvSchema.Size = new Size(544, 341);
            dgvSchema.StandardTab = true;
            dgvSchema.TabIndex = 16;
            // 
            // txtSQLString
            // 
            txtSQLString.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtSQLString.Location = new Point(6, 6);
            txtSQLString.Name = "txtSQLString";
            txtSQLString.Size = new Size(544, 20);
            txtSQLString.TabIndex = 17;
            // 
            // btnQuery
            // 
            btnQuery.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnQuery.Location = new Point(432, 376);
            btnQuery.Name = "btnQuery";
            btnQuery.Size = new Size(118, 20);
            btnQuery.TabIndex = 18;
            btnQuery.Text = "*frmSQLConfiguration_btnQuery";
            btnQuery.TextAlign = ContentAlignment.BottomCenter;
            btnQuery.UseVisualStyleBackColor = true;
            // 
            // tabGrids
            // 
            tabGrids.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tabGrids.Controls.Add(tabSchema);
            tabGrids.Controls.Add(tabData);
            tabGrids.Location = new Point(0, 1);
            tabGrids.Name = "tabGrids";
            tabGrids.SelectedIndex = 0;
            tabGrids.Size = new Size(565, 428);
            tabGrids.TabIndex = 19;
            // 
            // tabSchema
            // 
            tabSchema.Controls.Add(CheckBox1);
            tabSchema.Controls.Add(btnInvertSelection);
            tabSchema.Controls.Add(btnSelectAll);
            tabSchema.Controls.Add(dgvSchema);
            tabSchema.Controls.Add(btnQuery);
            tabSchema.Controls.Add(txtSQLString);
            tabSchema.Location = new Point(4, 22);
            tabSchema.Name = "tabSchema";
            tabSchema.Padding = new Padding(3);
            tabSchema.Size = new Size(557, 402);
            tabSchema.TabIndex = 0;
            tabSchema.Text = "*frmSQLConfiguration_tabSchema";
            tabSchema.UseVisualStyleBackColor = true;
            // 
            // CheckBox1
            // 
            CheckBox1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            CheckBox1.AutoSize = true;
            CheckBox1.Location = new Point(286, 381);
            CheckBox1.Name = "CheckBox1";
            CheckBox1.Size = new Size(79, 17);
            CheckBox1.TabIndex = 32;
            CheckBox1.Text = "*TOP 1000";
            CheckBox1.UseVisualStyleBackColor = true;
            // 
            // btnInvertSelection
            // 
            btnInvertSelection.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            btnInvertSelection.Location = new Point(130, 376);
            btnInvertSelection.Name = "btnInvertSelection";
            btnInvertSelection.Size = new Size(118, 20);
            btnInvertSelection.TabIndex = 31;
            btnInvertSelection.Text = "*frmPrint_btnInvertSelection";
            btnInvertSelection.UseVisualStyleBackColor = true;
            // 
            // btnSelectAll
            // 
            btnSelectAll.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            btnSelectAll.Location = new Point(6, 376);
            btnSelectAll.Name = "btnSelectAll";
            btnSelectAll.Size = new Size(118, 20);
            btnSelectAll.TabIndex = 30;
            btnSelectAll.Text = "*frmPrint_btnSelectAll";
            btnSelectAll.UseVisualStyleBackColor = true;
            // 
            // tabData
            // 
            tabData.Controls.Add(dgvResult);
            tabData.Location = new Point(4, 22);
            tabData.Name = "tabData";
            tabData.Padding = new Padding(3);
            tabData.Size = new Size(557, 402);
            tabData.TabIndex = 1;
            tabData.Text = "*frmSQLConfiguration_tabData";
            tabData.UseVisualStyleBackColor = true;
            // 
            // dgvResult
            // 
            dgvResult.AllowUserToAddRows = false;
            dgvResult.AllowUserToDeleteRows = false;
            dgvResult.AllowUserToResizeRows = false;
            dgvResult.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvResult.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            dgvResult.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle2.BackColor = SystemColors.Window;
            DataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            DataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
            DataGridViewCellStyle2.SelectionBackColor = SystemColors.Window;
            DataGridViewCellStyle2.SelectionForeColor = SystemColors.ControlText;
            DataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            dgvResult.DefaultCellStyle = DataGridViewCellStyle2;
            dgvResult.Location = new Point(6, 6);
            dgvResult.MultiSelect = false;
            dgvResult.Name = "dgvResult";
            dgvResult.ReadOnly = true;
            dgvResult.RowHeadersVisible = false;
            dgvResult.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvResult.ShowCellErrors = false;
            dgvResult.ShowEditingIcon = false;
            dgvResult.ShowRowErrors = false;
            dgvResult.Size = new Size(544, 385);
            dgvResult.StandardTab = true;
            dgvResult.TabIndex = 17;
            // 
            // frmSQLConfiguration
            // 
            this.KeyUp += new KeyEventHandler(frmSQLConfiguration_KeyUp);
            this.Load += new EventHandler(frmSQLConfiguration_Load);
            this.FormClosing += new FormClosingEventHandler(frmSQLConfiguration_FormClosing);
            this.AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(222, 222, 222);
            this.ClientSize = new Size(566, 471);
            this.Controls.Add(tabGrids);
            this.Controls.Add(btnCancel);
            this.Controls.Add(btnOK);
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(450, 300);
            this.Name = "frmSQLConfiguration";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = SizeGripStyle.Hide;
            this.Text = "*frmSQLConfiguration";
            ((System.ComponentModel.ISupportInitialize)dgvSchema).EndInit();
            tabGrids.ResumeLayout(false);
            tabSchema.ResumeLayout(false);
            tabSchema.PerformLayout();
            tabData.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dgvResult).EndInit();
            this.ResumeLayout(false);
        }

        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnCancel = value;
            }
        }
        private Button _btnCancel;

        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnOK = value;
            }
        }
        private Button _btnOK;

        internal virtual DataGridView dgvSchema
        {
            get
            {
                return _dgvSchema;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvSchema = value;
            }
        }
        private DataGridView _dgvSchema;

        internal virtual TextBox txtSQLString
        {
            get
            {
                return _txtSQLString;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = this.txtSQLString_TextChanged;
                if (_txtSQLString != null)
                {
                    _txtSQLString.TextChanged -= eventHandler;
                }

                _txtSQLString = value;
                if (_txtSQLString != null)
                {
                    _txtSQLString.TextChanged += eventHandler;
                }
            }
        }
        private TextBox _txtSQLString;

        internal virtual Button btnQuery
        {
            get
            {
                return _btnQuery;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = this.btnQuery_Click;
                if (_btnQuery != null)
                {
                    _btnQuery.Click -= eventHandler;
                }

                _btnQuery = value;
                if (_btnQuery != null)
                {
                    _btnQuery.Click += eventHandler;
                }
            }
        }
        private Button _btnQuery;

        internal virtual TabControl tabGrids
        {
            get
            {
                return _tabGrids;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _tabGrids = value;
            }
        }
        private TabControl _tabGrids;

        internal virtual TabPage tabSchema
        {
            get
            {
                return _tabSchema;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _tabSchema = value;
            }
        }
        private TabPage _tabSchema;

        internal virtual TabPage tabData
        {
            get
            {
                return _tabData;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _tabData = value;
            }
        }
        private TabPage _tabData;

        internal virtual DataGridView dgvResult
        {
            get
            {
                return _dgvResult;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewCellEventHandler eventHandler = this.dgvResult_CellContentClick;
                DataGridViewDataErrorEventHandler eventHandler1 = this.dgvResult_DataError;
                if (_dgvResult != null)
                {
                    _dgvResult.CellContentClick -= eventHandler;
                    _dgvResult.DataError -= eventHandler1;
                }

                _dgvResult = value;
                if (_dgvResult != null)
                {
                    _dgvResult.CellContentClick += eventHandler;
                    _dgvResult.DataError += eventHandler1;
                }
            }
        }
        private DataGridView _dgvResult;

        internal virtual Button btnInvertSelection
        {
            get
            {
                return _btnInvertSelection;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = this.btnInvertSelection_Click;
                if (_btnInvertSelection != null)
                {
                    _btnInvertSelection.Click -= eventHandler;
                }

                _btnInvertSelection = value;
                if (_btnInvertSelection != null)
                {
                    _btnInvertSelection.Click += eventHandler;
                }
            }
        }
        private Button _btnInvertSelection;

        internal virtual Button btnSelectAll
        {
            get
            {
                return _btnSelectAll;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = this.btnSelectAll_Click;
                if (_btnSelectAll != null)
                {
                    _btnSelectAll.Click -= eventHandler;
                }

                _btnSelectAll = value;
                if (_btnSelectAll != null)
                {
                    _btnSelectAll.Click += eventHandler;
                }
            }
        }
        private Button _btnSelectAll;

        internal virtual CheckBox CheckBox1
        {
            get
            {
                return _CheckBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = this.CheckBox1_Click;
                EventHandler eventHandler1 = this.CheckBox1_CheckedChanged;
                if (_CheckBox1 != null)
                {
                    _CheckBox1.Click -= eventHandler;
                    _CheckBox1.CheckedChanged -= eventHandler1;
                }

                _CheckBox1 = value;
                if (_CheckBox1 != null)
                {
                    _CheckBox1.Click += eventHandler;
                    _CheckBox1.CheckedChanged += eventHandler1;
                }
            }
        }
        private CheckBox _CheckBox1;
    }
}
