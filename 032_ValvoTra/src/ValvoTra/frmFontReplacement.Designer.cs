using System;
using System.Collections.Generic;
using System.Drawing.Text;
using System.Runtime.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmFontReplacement : System.Windows.Forms.Form
    {

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

        //Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.dgvFonts = new System.Windows.Forms.DataGridView();
            this.clmFont = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmReplacement = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.lblDescription = new System.Windows.Forms.Label();
            this.btnList = new System.Windows.Forms.Button();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvFonts)).BeginInit();
            this.SuspendLayout();
            //
            //dgvFonts
            //
            this.dgvFonts.AllowUserToAddRows = false;
            this.dgvFonts.AllowUserToDeleteRows = false;
            this.dgvFonts.AllowUserToResizeRows = false;
            this.dgvFonts.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            DataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvFonts.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1;
            this.dgvFonts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvFonts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.clmFont, this.clmReplacement });
            this.dgvFonts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvFonts.Location = new System.Drawing.Point(9, 51);
            this.dgvFonts.MultiSelect = false;
            this.dgvFonts.Name = "dgvFonts";
            this.dgvFonts.RowHeadersVisible = false;
            this.dgvFonts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvFonts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvFonts.Size = new System.Drawing.Size(392, 203);
            this.dgvFonts.StandardTab = true;
            this.dgvFonts.TabIndex = 0;
            //
            //clmFont
            //
            this.clmFont.HeaderText = "*frmFontReplacement_clmFont";
            this.clmFont.Name = "clmFont";
            this.clmFont.ReadOnly = true;
            this.clmFont.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            //
            //clmReplacement
            //
            this.clmReplacement.DisplayStyleForCurrentCellOnly = true;
            this.clmReplacement.HeaderText = "*frmFontReplacement_clmReplace";
            this.clmReplacement.Name = "clmReplacement";
            this.clmReplacement.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            //
            //btnCancel
            //
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(293, 260);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(179, 260);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 10;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            //lblDescription
            //
            this.lblDescription.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDescription.Location = new System.Drawing.Point(6, 4);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(398, 44);
            this.lblDescription.TabIndex = 12;
            this.lblDescription.Text = "Label1";
            //
            //btnList
            //
            this.btnList.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnList.Location = new System.Drawing.Point(9, 260);
            this.btnList.Name = "btnList";
            this.btnList.Size = new System.Drawing.Size(108, 29);
            this.btnList.TabIndex = 13;
            this.btnList.Text = "*frmFontReplacement_btnList";
            this.btnList.UseVisualStyleBackColor = true;
            //
            //DataGridViewTextBoxColumn1
            //
            this.DataGridViewTextBoxColumn1.HeaderText = "*clmFont";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            //
            //frmFontReplacement
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(408, 296);
            this.Controls.Add(this.btnList);
            this.Controls.Add(this.lblDescription);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.dgvFonts);
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.Name = "frmFontReplacement";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "frmFontReplacement";
            ((System.ComponentModel.ISupportInitialize)(this.dgvFonts)).EndInit();
            this.ResumeLayout(false);

        }
        private System.Windows.Forms.DataGridView _dgvFonts;

        internal virtual System.Windows.Forms.DataGridView dgvFonts
        {
            get
            {
                return _dgvFonts;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvFonts = value;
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
                EventHandler __HandlerDelegate = new EventHandler(btnCancel_Click);
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= __HandlerDelegate;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += __HandlerDelegate;
                }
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
                EventHandler __HandlerDelegate = new EventHandler(btnOK_Click);
                if (_btnOK != null)
                {
                    _btnOK.Click -= __HandlerDelegate;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += __HandlerDelegate;
                }
            }
        }
        private System.Windows.Forms.Label _lblDescription;

        internal virtual System.Windows.Forms.Label lblDescription
        {
            get
            {
                return _lblDescription;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblDescription = value;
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
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmFont;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmFont
        {
            get
            {
                return _clmFont;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmFont = value;
            }
        }
        private System.Windows.Forms.DataGridViewComboBoxColumn _clmReplacement;

        internal virtual System.Windows.Forms.DataGridViewComboBoxColumn clmReplacement
        {
            get
            {
                return _clmReplacement;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmReplacement = value;
            }
        }
        private System.Windows.Forms.Button _btnList;

        internal virtual System.Windows.Forms.Button btnList
        {
            get
            {
                return _btnList;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __HandlerDelegate = new EventHandler(btnList_Click);
                if (_btnList != null)
                {
                    _btnList.Click -= __HandlerDelegate;
                }

                _btnList = value;
                if (_btnList != null)
                {
                    _btnList.Click += __HandlerDelegate;
                }
            }
        }
    }
}
