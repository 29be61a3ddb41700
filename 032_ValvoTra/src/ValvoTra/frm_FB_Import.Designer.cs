using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frm_FB_Import : Form
    {

        // Erweitert Form und benötigt daher "Dispose", um Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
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

        public frm_FB_Import() : base()
        {
            FormClosed += frm_FB_Import_FormClosed;
            FormClosing += frm_FB_Import_FormClosing;
            Load += frm_FB_Import_Load;
            tFB_LIST = new SortedList();
            //Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent();
        }

        // Für den Windows-Formular-Designer erforderlich
        private System.ComponentModel.IContainer components;

        // Hinweis: Die folgende Prozedur ist für den Windows-Formular-Designer erforderlich
        // Sie kann mit dem Windows-Formular-Designer modifiziert werden.
        // Die Verwendung des Code-Editors ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle11 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle12 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle13 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frm_FB_Import));
            dgv_FB_List = new System.Windows.Forms.DataGridView();
            FB_Nr1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Description1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Name1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Trigger1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_INPUT_1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Kategorie = new System.Windows.Forms.DataGridViewTextBoxColumn();
            grpProject = new System.Windows.Forms.GroupBox();
            btnSelectProject = new System.Windows.Forms.Button();
            cmbProject = new System.Windows.Forms.ComboBox();
            btnCancel = new System.Windows.Forms.Button();
            btnOK = new System.Windows.Forms.Button();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)dgv_FB_List).BeginInit();
            this.grpProject.SuspendLayout();
            this.SuspendLayout();
            //
            //dgv_FB_List
            //
            dgv_FB_List.AllowDrop = true;
            dgv_FB_List.AllowUserToAddRows = false;
            dgv_FB_List.AllowUserToDeleteRows = false;
            dgv_FB_List.AllowUserToResizeRows = false;
            dgv_FB_List.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            dgv_FB_List.BackgroundColor = System.Drawing.Color.FromArgb(222, 222, 222);
            dgv_FB_List.CellBorderStyle = DataGridViewCellBorderStyle.Raised;
            dgv_FB_List.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            DataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            dgv_FB_List.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1;
            dgv_FB_List.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgv_FB_List.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            FB_Nr1,
            FB_Description1,
            FB_Name1,
            FB_Trigger1,
            FB_INPUT_1,
            FB_Kategorie});
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            DataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
            DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(0, 114, 188);
            DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            dgv_FB_List.DefaultCellStyle = DataGridViewCellStyle2;
            dgv_FB_List.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            dgv_FB_List.Location = new System.Drawing.Point(12, 58);
            dgv_FB_List.Name = "dgv_FB_List";
            dgv_FB_List.ReadOnly = true;
            dgv_FB_List.RowHeadersVisible = false;
            DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dgv_FB_List.RowsDefaultCellStyle = DataGridViewCellStyle3;
            dgv_FB_List.RowTemplate.Height = 17;
            dgv_FB_List.RowTemplate.ReadOnly = true;
            dgv_FB_List.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            dgv_FB_List.Size = new System.Drawing.Size(577, 417);
            dgv_FB_List.TabIndex = 4;
            //
            //FB_Nr1
            //
            FB_Nr1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            FB_Nr1.DefaultCellStyle = DataGridViewCellStyle4;
            FB_Nr1.FillWeight = 45.53069f;
            FB_Nr1.HeaderText = "*dgvHeader_Nr";
            FB_Nr1.Name = "FB_Nr1";
            FB_Nr1.ReadOnly = true;
            FB_Nr1.Width = 53;
            //
            //FB_Description1
            //
            FB_Description1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            FB_Description1.DefaultCellStyle = DataGridViewCellStyle5;
            FB_Description1.FillWeight = 133.8602f;
            FB_Description1.HeaderText = "*FB_Description_Private";
            FB_Description1.Name = "FB_Description1";
            FB_Description1.ReadOnly = true;
            FB_Description1.Width = 200;
            //
            //FB_Name1
            //
            DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            FB_Name1.DefaultCellStyle = DataGridViewCellStyle6;
            FB_Name1.HeaderText = "*FB";
            FB_Name1.Name = "FB_Name1";
            FB_Name1.ReadOnly = true;
            FB_Name1.Width = 80;
            //
            //FB_Trigger1
            //
            DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            FB_Trigger1.DefaultCellStyle = DataGridViewCellStyle7;
            FB_Trigger1.HeaderText = "*FB_Trigger";
            FB_Trigger1.Name = "FB_Trigger1";
            FB_Trigger1.ReadOnly = true;
            FB_Trigger1.Width = 200;
            //
            //FB_INPUT_1
            //
            DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            FB_INPUT_1.DefaultCellStyle = DataGridViewCellStyle8;
            FB_INPUT_1.HeaderText = "*FB_INPUT_1";
            FB_INPUT_1.Name = "FB_INPUT_1";
            FB_INPUT_1.ReadOnly = true;
            FB_Kategorie.HeaderText = "*FB_Category";
            FB_Kategorie.Name = "FB_Kategorie";
            FB_Kategorie.ReadOnly = true;
            //
            //grpProject
            //
            this.grpProject.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.grpProject.Controls.Add(btnSelectProject);
            this.grpProject.Controls.Add(cmbProject);
            this.grpProject.Location = new System.Drawing.Point(2, 12);
            this.grpProject.Name = "grpProject";
            this.grpProject.Size = new System.Drawing.Size(594, 48);
            this.grpProject.TabIndex = 13;
            this.grpProject.TabStop = false;
            this.grpProject.Text = "*frmCopy_lblProject";
            //
            //btnSelectProject
            //
            btnSelectProject.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
            btnSelectProject.Location = new System.Drawing.Point(550, 20);
            btnSelectProject.Name = "btnSelectProject";
            btnSelectProject.Size = new System.Drawing.Size(37, 20);
            btnSelectProject.TabIndex = 11;
            btnSelectProject.Text = "...";
            btnSelectProject.UseVisualStyleBackColor = true;
            //
            //cmbProject
            //
            cmbProject.DropDownHeight = 450;
            cmbProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbProject.FormattingEnabled = true;
            cmbProject.IntegralHeight = false;
            cmbProject.Location = new System.Drawing.Point(12, 19);
            cmbProject.Name = "cmbProject";
            cmbProject.Size = new System.Drawing.Size(532, 21);
            cmbProject.TabIndex = 10;
            //
            //btnCancel
            //
            btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            btnCancel.Image = (System.Drawing.Image)My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new System.Drawing.Point(481, 499);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(108, 29);
            btnCancel.TabIndex = 22;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            btnOK.Enabled = false;
            btnOK.Image = (System.Drawing.Image)My.Resources.Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(361, 499);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(108, 29);
            btnOK.TabIndex = 21;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            //
            //DataGridViewTextBoxColumn1
            //
            DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle9;
            DataGridViewTextBoxColumn1.FillWeight = 45.53069f;
            DataGridViewTextBoxColumn1.HeaderText = "*dgvHeader_Nr";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.Width = 53;
            //
            //DataGridViewTextBoxColumn2
            //
            DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle10;
            DataGridViewTextBoxColumn2.FillWeight = 133.8602f;
            DataGridViewTextBoxColumn2.HeaderText = "*FB_Description_Private";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            DataGridViewTextBoxColumn2.Width = 200;
            //
            //DataGridViewTextBoxColumn3
            //
            DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle11;
            DataGridViewTextBoxColumn3.HeaderText = "*FB";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            DataGridViewTextBoxColumn3.ReadOnly = true;
            DataGridViewTextBoxColumn3.Width = 80;
            //
            //DataGridViewTextBoxColumn4
            //
            DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle12;
            DataGridViewTextBoxColumn4.HeaderText = "*FB_Trigger";
            DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            DataGridViewTextBoxColumn4.ReadOnly = true;
            DataGridViewTextBoxColumn4.Width = 200;
            //
            //DataGridViewTextBoxColumn5
            //
            DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle13;
            DataGridViewTextBoxColumn5.HeaderText = "*FB_INPUT_1";
            DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            DataGridViewTextBoxColumn5.ReadOnly = true;
            //
            //DataGridViewTextBoxColumn6
            //
            DataGridViewTextBoxColumn6.HeaderText = "*FB_Category";
            DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6";
            DataGridViewTextBoxColumn6.ReadOnly = true;

            //
            //frm_FB_Import
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(608, 540);
            this.Controls.Add(btnCancel);
            this.Controls.Add(btnOK);
            this.Controls.Add(grpProject);
            this.Controls.Add(dgv_FB_List);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "frm_FB_Import";
            this.Text = "*FB_IMPORT";
            ((System.ComponentModel.ISupportInitialize)dgv_FB_List).EndInit();
            this.grpProject.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.DataGridView _dgv_FB_List;

        internal virtual System.Windows.Forms.DataGridView dgv_FB_List
        {
            get
            {
                return _dgv_FB_List;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgv_FB_List = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Nr1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Nr1
        {
            get
            {
                return _FB_Nr1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Nr1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Description1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Description1
        {
            get
            {
                return _FB_Description1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Description1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Name1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Name1
        {
            get
            {
                return _FB_Name1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Name1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Trigger1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Trigger1
        {
            get
            {
                return _FB_Trigger1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Trigger1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_INPUT_1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_INPUT_1
        {
            get
            {
                return _FB_INPUT_1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_INPUT_1 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _FB_Kategorie;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn FB_Kategorie
        {
            get
            {
                return _FB_Kategorie;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Kategorie = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpProject;

        internal virtual System.Windows.Forms.GroupBox grpProject
        {
            get
            {
                return _grpProject;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpProject = value;
            }
        }

        private System.Windows.Forms.Button _btnSelectProject;

        internal virtual System.Windows.Forms.Button btnSelectProject
        {
            get
            {
                return _btnSelectProject;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = btnSelectProject_Click;
                if (_btnSelectProject != null)
                {
                    _btnSelectProject.Click -= value_Click;
                }

                _btnSelectProject = value;
                if (_btnSelectProject != null)
                {
                    _btnSelectProject.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.ComboBox _cmbProject;

        internal virtual System.Windows.Forms.ComboBox cmbProject
        {
            get
            {
                return _cmbProject;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_SelectedIndexChanged = cmbProject_SelectedIndexChanged;
                if (_cmbProject != null)
                {
                    _cmbProject.SelectedIndexChanged -= value_SelectedIndexChanged;
                }

                _cmbProject = value;
                if (_cmbProject != null)
                {
                    _cmbProject.SelectedIndexChanged += value_SelectedIndexChanged;
                }
            }
        }

        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.Button btnCancel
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

        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnOK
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

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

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

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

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

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;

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

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;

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

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
        {
            get
            {
                return _DataGridViewTextBoxColumn5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn5 = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn6;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn6
        {
            get
            {
                return _DataGridViewTextBoxColumn6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn6 = value;
            }
        }
    }
}
