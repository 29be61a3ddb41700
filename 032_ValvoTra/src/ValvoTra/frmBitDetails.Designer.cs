using System;
using System.Windows.Forms;

namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    public partial class frmBitDetails : System.Windows.Forms.Form
    {

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is object)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var withBlock = new System.Windows.Forms.DataGridViewCellStyle();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBitDetails));
            btnOK = new System.Windows.Forms.Button();
            txtName = new System.Windows.Forms.TextBox();
            btnCancel = new System.Windows.Forms.Button();
            dgvBitDetails = new System.Windows.Forms.DataGridView();
            conMenu = new System.Windows.Forms.ContextMenuStrip(components);
            KopierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            EinfügenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            LöschenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            grpGlbName = new System.Windows.Forms.GroupBox();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(dgvBitDetails)).BeginInit();
            conMenu.SuspendLayout();
            grpGlbName.SuspendLayout();
            SuspendLayout();
            // 
            // btnOK
            // 
            btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(132, 443);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(108, 29);
            btnOK.TabIndex = 0;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // txtName
            // 
            txtName.Location = new System.Drawing.Point(6, 19);
            txtName.Name = "txtName";
            txtName.Size = new System.Drawing.Size(331, 20);
            txtName.TabIndex = 7;
            // 
            // btnCancel
            // 
            btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new System.Drawing.Point(245, 443);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(108, 29);
            btnCancel.TabIndex = 36;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // dgvBitDetails
            // 
            dgvBitDetails.AllowDrop = true;
            dgvBitDetails.AllowUserToAddRows = false;
            dgvBitDetails.AllowUserToDeleteRows = false;
            dgvBitDetails.AllowUserToResizeColumns = false;
            dgvBitDetails.AllowUserToResizeRows = false;
            dgvBitDetails.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            dgvBitDetails.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Sunken;
            dgvBitDetails.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            withBlock.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            withBlock.BackColor = System.Drawing.SystemColors.Control;
            withBlock.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Convert.ToByte(0));
            withBlock.ForeColor = System.Drawing.SystemColors.WindowText;
            withBlock.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            withBlock.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            withBlock.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            dgvBitDetails.ColumnHeadersDefaultCellStyle = withBlock;
            dgvBitDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvBitDetails.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { clmName });
            dgvBitDetails.ContextMenuStrip = conMenu;
            dgvBitDetails.Location = new System.Drawing.Point(9, 59);
            dgvBitDetails.Name = "dgvBitDetails";
            dgvBitDetails.RowHeadersWidth = 50;
            dgvBitDetails.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            dgvBitDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            dgvBitDetails.ShowCellErrors = false;
            dgvBitDetails.ShowCellToolTips = false;
            dgvBitDetails.ShowRowErrors = false;
            dgvBitDetails.Size = new System.Drawing.Size(343, 377);
            dgvBitDetails.TabIndex = 43;
            // 
            // conMenu
            // 
            conMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { KopierenToolStripMenuItem, CutToolStripMenuItem, EinfügenToolStripMenuItem, ToolStripSeparator1, LöschenToolStripMenuItem });
            conMenu.Name = "conMenu";
            conMenu.Size = new System.Drawing.Size(123, 98);
            // 
            // KopierenToolStripMenuItem
            // 
            KopierenToolStripMenuItem.Image = (System.Drawing.Image)resources.GetObject("KopierenToolStripMenuItem.Image");
            KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
            KopierenToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            KopierenToolStripMenuItem.Text = "*Copy";
            // 
            // CutToolStripMenuItem
            // 
            CutToolStripMenuItem.Image = (System.Drawing.Image)resources.GetObject("CutToolStripMenuItem.Image");
            CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            CutToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            CutToolStripMenuItem.Text = "*Cut";
            // 
            // EinfügenToolStripMenuItem
            // 
            EinfügenToolStripMenuItem.Image = (System.Drawing.Image)resources.GetObject("EinfügenToolStripMenuItem.Image");
            EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
            EinfügenToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            EinfügenToolStripMenuItem.Text = "*Paste";
            // 
            // ToolStripSeparator1
            // 
            ToolStripSeparator1.Name = "ToolStripSeparator1";
            ToolStripSeparator1.Size = new System.Drawing.Size(119, 6);
            // 
            // LöschenToolStripMenuItem
            // 
            LöschenToolStripMenuItem.Image = (System.Drawing.Image)resources.GetObject("LöschenToolStripMenuItem.Image");
            LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem";
            LöschenToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            LöschenToolStripMenuItem.Text = "*Delete";
            // 
            // grpGlbName
            // 
            grpGlbName.Controls.Add(txtName);
            grpGlbName.Location = new System.Drawing.Point(9, 3);
            grpGlbName.Name = "grpGlbName";
            grpGlbName.Size = new System.Drawing.Size(343, 50);
            grpGlbName.TabIndex = 46;
            grpGlbName.TabStop = false;
            grpGlbName.Text = "*frmBitDetails_lblGlbName";
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.HeaderText = "Name";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            DataGridViewTextBoxColumn1.Width = 291;
            // 
            // clmName
            // 
            clmName.HeaderText = "Name";
            clmName.Name = "clmName";
            clmName.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            clmName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // frmBitDetails
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new System.Drawing.Size(359, 477);
            Controls.Add(grpGlbName);
            Controls.Add(dgvBitDetails);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            KeyPreview = true;
            Name = "frmBitDetails";
            ShowInTaskbar = false;
            StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            ((System.ComponentModel.ISupportInitialize)(dgvBitDetails)).EndInit();
            conMenu.ResumeLayout(false);
            grpGlbName.ResumeLayout(false);
            grpGlbName.PerformLayout();
            ResumeLayout(false);
        }

        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnOK
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnOK;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= value_Click;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.TextBox _txtName;

        internal virtual System.Windows.Forms.TextBox txtName
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _txtName;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                KeyEventHandler value_KeyDown = txtName_KeyDown;
                if (_txtName != null)
                {
                    _txtName.KeyDown -= value_KeyDown;
                }

                _txtName = value;
                if (_txtName != null)
                {
                    _txtName.KeyDown += value_KeyDown;
                }
            }
        }

        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.Button btnCancel
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnCancel;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value_Click;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.DataGridView _dgvBitDetails;

        internal virtual System.Windows.Forms.DataGridView dgvBitDetails
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _dgvBitDetails;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                KeyEventHandler value_KeyDown = dgvBitDetails_KeyDown;
                DataGridViewCellPaintingEventHandler value_CellPainting = dgvBitDetails_CellPainting;
                DragEventHandler value_DragEnter = dgvBitDetails_DragEnter;
                DragEventHandler value_DragDrop = dgvBitDetails_DragDrop;
                MouseEventHandler value_MouseMove = dgvBitDetails_MouseMove;
                DataGridViewCellMouseEventHandler value_CellMouseDown = dgvBitDetails_CellMouseDown;
                if (_dgvBitDetails != null)
                {
                    _dgvBitDetails.KeyDown -= value_KeyDown;
                    _dgvBitDetails.CellPainting -= value_CellPainting;
                    _dgvBitDetails.DragEnter -= value_DragEnter;
                    _dgvBitDetails.DragDrop -= value_DragDrop;
                    _dgvBitDetails.MouseMove -= value_MouseMove;
                    _dgvBitDetails.CellMouseDown -= value_CellMouseDown;
                }

                _dgvBitDetails = value;
                if (_dgvBitDetails != null)
                {
                    _dgvBitDetails.KeyDown += value_KeyDown;
                    _dgvBitDetails.CellPainting += value_CellPainting;
                    _dgvBitDetails.DragEnter += value_DragEnter;
                    _dgvBitDetails.DragDrop += value_DragDrop;
                    _dgvBitDetails.MouseMove += value_MouseMove;
                    _dgvBitDetails.CellMouseDown += value_CellMouseDown;
                }
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _clmName;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmName
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _clmName;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _clmName = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpGlbName;

        internal virtual System.Windows.Forms.GroupBox grpGlbName
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _grpGlbName;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _grpGlbName = value;
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _DataGridViewTextBoxColumn1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private System.Windows.Forms.ContextMenuStrip _conMenu;

        internal virtual System.Windows.Forms.ContextMenuStrip conMenu
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _conMenu;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _conMenu = value;
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _KopierenToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem KopierenToolStripMenuItem
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _KopierenToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = KopierenToolStripMenuItem_Click;
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click -= value_Click;
                }

                _KopierenToolStripMenuItem = value;
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _CutToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem CutToolStripMenuItem
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CutToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = CutToolStripMenuItem_Click;
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click -= value_Click;
                }

                _CutToolStripMenuItem = value;
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _EinfügenToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem EinfügenToolStripMenuItem
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _EinfügenToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = EinfügenToolStripMenuItem_Click;
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click -= value_Click;
                }

                _EinfügenToolStripMenuItem = value;
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _ToolStripSeparator1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _LöschenToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem LöschenToolStripMenuItem
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _LöschenToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = LöschenToolStripMenuItem_Click;
                if (_LöschenToolStripMenuItem != null)
                {
                    _LöschenToolStripMenuItem.Click -= value_Click;
                }

                _LöschenToolStripMenuItem = value;
                if (_LöschenToolStripMenuItem != null)
                {
                    _LöschenToolStripMenuItem.Click += value_Click;
                }
            }
        }
    }
}
