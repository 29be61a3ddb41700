#region Using directives

using Conversion = Microsoft.VisualBasic.Conversion;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

#endregion

namespace ValvoTra
{
    public partial class frmFeldExplorer : WeifenLuo.WinFormsUI.Docking.DockContent
    {

#region Vom Windows Form Designer generierter Code
        //--------------------------------------------------------------
        // Das Formular überschreibt den Löschvorgang, um die 
        // Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        //--------------------------------------------------------------
        // Für den Windows Form-Designer ist diese Prozedur erforderlich.
        // Sie kann mit dem Windows Form-Designer geändert werden. Nehmen Sie keine 
        // Änderungen mit dem Coden-Editor vor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dgvHeaderCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFeldExplorer));
            dgvFields = new System.Windows.Forms.DataGridView();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmNr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)dgvFields).BeginInit();
            SuspendLayout();
            // 
            // dgvFields
            // 
            dgvFields.AllowUserToAddRows = false;
            dgvFields.AllowUserToDeleteRows = false;
            dgvFields.AllowUserToOrderColumns = true;
            dgvFields.AllowUserToResizeRows = false;
            dgvFields.BackgroundColor = System.Drawing.Color.FromArgb(222, 222, 222);
            dgvHeaderCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dgvHeaderCellStyle.BackColor = System.Drawing.SystemColors.Control;
            dgvHeaderCellStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            dgvHeaderCellStyle.ForeColor = System.Drawing.SystemColors.WindowText;
            dgvHeaderCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dgvHeaderCellStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dgvHeaderCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            dgvFields.ColumnHeadersDefaultCellStyle = dgvHeaderCellStyle;
            dgvFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvFields.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { clmNr, clmName, clmType });
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            DataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(0, 114, 188);
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            dgvFields.DefaultCellStyle = DataGridViewCellStyle1;
            dgvFields.Dock = System.Windows.Forms.DockStyle.Fill;
            dgvFields.Location = new System.Drawing.Point(0, 0);
            dgvFields.MultiSelect = false;
            dgvFields.Name = "dgvFields";
            dgvFields.ReadOnly = true;
            dgvFields.RowHeadersVisible = false;
            dgvFields.RowTemplate.Height = 17;
            dgvFields.RowTemplate.ReadOnly = true;
            dgvFields.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            dgvFields.Size = new System.Drawing.Size(238, 508);
            dgvFields.TabIndex = 1;
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle2;
            DataGridViewTextBoxColumn1.HeaderText = "*dgvHeader_Nr";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn2.HeaderText = "*dgvHeader_Name";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            // 
            // DataGridViewTextBoxColumn3
            // 
            DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn3.HeaderText = "*dgvHeader_Type";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            // 
            // clmNr
            // 
            clmNr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            clmNr.DefaultCellStyle = DataGridViewCellStyle3;
            clmNr.HeaderText = "*dgvHeader_Nr";
            clmNr.Name = "clmNr";
            clmNr.ReadOnly = true;
            // 
            // clmName
            // 
            clmName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            clmName.HeaderText = "*dgvHeader_Name";
            clmName.Name = "clmName";
            clmName.ReadOnly = true;
            // 
            // clmType
            // 
            clmType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            clmType.HeaderText = "*dgvHeader_Type";
            clmType.Name = "clmType";
            clmType.ReadOnly = true;
            AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(238, 508);
            Controls.Add(dgvFields);
            DockAreas = ((WeifenLuo.WinFormsUI.Docking.DockAreas)(((((WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft) 
            | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight) 
            | WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop) 
            | WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom)));
            DoubleBuffered = true;
            HideOnClose = true;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmFeldExplorer";
            TabText = "frmFeldExplorer";
            Text = "frmFeldExplorer";
            ((System.ComponentModel.ISupportInitialize)dgvFields).EndInit();
            ResumeLayout(false);
        }
        internal virtual System.Windows.Forms.DataGridView dgvFields
        {
            get
            {
                return _dgvFields;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.KeyEventHandler KeyDown = dgvFields_KeyDown;
                System.Windows.Forms.DataGridViewCellEventHandler CellEndEdit = dgvFields_CellEndEdit;
                System.Windows.Forms.DataGridViewCellEventHandler CellMouseLeave = dgvFields_CellMouseLeave;
                System.Windows.Forms.DataGridViewCellMouseEventHandler CellMouseDoubleClick = dgvFields_CellMouseDoubleClick;
                System.Windows.Forms.DataGridViewCellEventHandler CellMouseEnter = dgvFields_CellMouseEnter;
                System.Windows.Forms.DataGridViewCellCancelEventHandler CellBeginEdit = dgvFields_CellBeginEdit;
                System.Windows.Forms.DataGridViewCellEventHandler CellClick = dgvFields_CellClick;
                if (_dgvFields != null)
                {
                    _dgvFields.KeyDown -= KeyDown;
                    _dgvFields.CellEndEdit -= CellEndEdit;
                    _dgvFields.CellMouseLeave -= CellMouseLeave;
                    _dgvFields.CellMouseDoubleClick -= CellMouseDoubleClick;
                    _dgvFields.CellMouseEnter -= CellMouseEnter;
                    _dgvFields.CellBeginEdit -= CellBeginEdit;
                    _dgvFields.CellClick -= CellClick;
                }

                _dgvFields = value;
                if (_dgvFields != null)
                {
                    _dgvFields.KeyDown += KeyDown;
                    _dgvFields.CellEndEdit += CellEndEdit;
                    _dgvFields.CellMouseLeave += CellMouseLeave;
                    _dgvFields.CellMouseDoubleClick += CellMouseDoubleClick;
                    _dgvFields.CellMouseEnter += CellMouseEnter;
                    _dgvFields.CellBeginEdit += CellBeginEdit;
                    _dgvFields.CellClick += CellClick;
                }
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmNr
        {
            get
            {
                return _clmNr;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmNr = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmName
        {
            get
            {
                return _clmName;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmName = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmType
        {
            get
            {
                return _clmType;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmType = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get
            {
                return _DataGridViewTextBoxColumn1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get
            {
                return _DataGridViewTextBoxColumn2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            get
            {
                return _DataGridViewTextBoxColumn3;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }

        //--------------------------------------------------------------
        private System.ComponentModel.IContainer components;
        [System.Runtime.CompilerServices.AccessedThroughProperty("dgvFields")]
        private System.Windows.Forms.DataGridView _dgvFields;

        [System.Runtime.CompilerServices.AccessedThroughProperty("clmNr")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmNr;

        [System.Runtime.CompilerServices.AccessedThroughProperty("clmName")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmName;

        [System.Runtime.CompilerServices.AccessedThroughProperty("clmType")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmType;

        [global::System.Runtime.CompilerServices.AccessedThroughProperty("DataGridViewTextBoxColumn1")]
        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        [global::System.Runtime.CompilerServices.AccessedThroughProperty("DataGridViewTextBoxColumn2")]
        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

        [global::System.Runtime.CompilerServices.AccessedThroughProperty("DataGridViewTextBoxColumn3")]
        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
#endregion

    }
}
