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
    public partial class frmOption_DBHeaders : Form
    {
        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

        // Das ist für den Windows Form-Designer erforderlich.
        private System.ComponentModel.IContainer components;

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Es kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.dgvDBHeaders = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmHeader = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvDBHeaders)).BeginInit();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(297, 378);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 32;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(411, 378);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 33;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // dgvDBHeaders
            // 
            this.dgvDBHeaders.AllowUserToAddRows = false;
            this.dgvDBHeaders.AllowUserToDeleteRows = false;
            this.dgvDBHeaders.AllowUserToResizeColumns = false;
            this.dgvDBHeaders.AllowUserToResizeRows = false;
            this.dgvDBHeaders.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.dgvDBHeaders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvDBHeaders.ColumnHeadersVisible = false;
            this.dgvDBHeaders.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmHeader});
            this.dgvDBHeaders.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvDBHeaders.Location = new System.Drawing.Point(6, 5);
            this.dgvDBHeaders.MultiSelect = false;
            this.dgvDBHeaders.Name = "dgvDBHeaders";
            this.dgvDBHeaders.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            this.dgvDBHeaders.Size = new System.Drawing.Size(513, 367);
            this.dgvDBHeaders.StandardTab = true;
            this.dgvDBHeaders.TabIndex = 34;
            // 
            // DataGridViewTextBoxColumn1
            // 
            this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DataGridViewTextBoxColumn1.HeaderText = "Header";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmHeader
            // 
            this.clmHeader.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.clmHeader.HeaderText = "Header";
            this.clmHeader.Name = "clmHeader";
            this.clmHeader.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.clmHeader.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // frmOption_DBHeaders
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(524, 414);
            this.Controls.Add(this.dgvDBHeaders);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.Name = "frmOption_DBHeaders";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "*Text_LWHeaders";
            ((System.ComponentModel.ISupportInitialize)(this.dgvDBHeaders)).EndInit();
            this.ResumeLayout(false);

        }

        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= obj;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += obj;
                }
            }
        }

        private Button _btnOK;

        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler obj = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= obj;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += obj;
                }
            }
        }

        private Button _btnCancel;
        internal virtual DataGridView dgvDBHeaders
        {
            get
            {
                return _dgvDBHeaders;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvDBHeaders = value;
            }
        }

        private DataGridView _dgvDBHeaders;

        internal virtual DataGridViewTextBoxColumn clmHeader
        {
            get
            {
                return _clmHeader;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmHeader = value;
            }
        }

        private DataGridViewTextBoxColumn _clmHeader;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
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

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
    }
}
