using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmShortcuts : Form
    {
        private IContainer components;
        [AccessedThroughProperty("dgvShortCuts")]
        private DataGridView _dgvShortCuts;
        [AccessedThroughProperty("btnOK")]
        private Button _btnOK;
        [AccessedThroughProperty("btnCancel")]
        private Button _btnCancel;
        [AccessedThroughProperty("clmF1")]
        private DataGridViewTextBoxColumn _clmF1;
        [AccessedThroughProperty("clmF2")]
        private DataGridViewTextBoxColumn _clmF2;
        [AccessedThroughProperty("clmF3")]
        private DataGridViewTextBoxColumn _clmF3;
        [AccessedThroughProperty("clmF4")]
        private DataGridViewTextBoxColumn _clmF4;
        [AccessedThroughProperty("clmF5")]
        private DataGridViewTextBoxColumn _clmF5;
        [AccessedThroughProperty("clmF6")]
        private DataGridViewTextBoxColumn _clmF6;
        [AccessedThroughProperty("clmF7")]
        private DataGridViewTextBoxColumn _clmF7;
        [AccessedThroughProperty("clmF8")]
        private DataGridViewTextBoxColumn _clmF8;
        [AccessedThroughProperty("clmF9")]
        private DataGridViewTextBoxColumn _clmF9;
        [AccessedThroughProperty("clmF10")]
        private DataGridViewTextBoxColumn _clmF10;
        [AccessedThroughProperty("clmF11")]
        private DataGridViewTextBoxColumn _clmF11;
        [AccessedThroughProperty("clmF12")]
        private DataGridViewTextBoxColumn _clmF12;
        [AccessedThroughProperty("clmLetter")]
        private DataGridViewComboBoxColumn _clmLetter;
        [AccessedThroughProperty("btnNoShortCut")]
        private Button _btnNoShortCut;

        // Das Formular überschreibt den Dispose-Vorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Für den Windows Form-Designer ist die folgende Prozedur erforderlich.
        // Sie kann mit dem Windows Form-Designer modifiziert werden.  
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.dgvShortCuts = new System.Windows.Forms.DataGridView();
            this.clmF1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmF12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmLetter = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnNoShortCut = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)this.dgvShortCuts).BeginInit();
            this.SuspendLayout();
            // 
            // dgvShortCuts
            // 
            this.dgvShortCuts.AllowUserToAddRows = false;
            this.dgvShortCuts.AllowUserToDeleteRows = false;
            this.dgvShortCuts.AllowUserToResizeColumns = false;
            this.dgvShortCuts.AllowUserToResizeRows = false;
            this.dgvShortCuts.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
            this.dgvShortCuts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvShortCuts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvShortCuts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.clmF1, this.clmF2, this.clmF3, this.clmF4, this.clmF5, this.clmF6, this.clmF7, this.clmF8, this.clmF9, this.clmF10, this.clmF11, this.clmF12, this.clmLetter });
            this.dgvShortCuts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvShortCuts.Location = new System.Drawing.Point(12, 9);
            this.dgvShortCuts.MultiSelect = false;
            this.dgvShortCuts.Name = "dgvShortCuts";
            this.dgvShortCuts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            this.dgvShortCuts.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dgvShortCuts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvShortCuts.Size = new System.Drawing.Size(590, 124);
            this.dgvShortCuts.StandardTab = true;
            this.dgvShortCuts.TabIndex = 1;
            // 
            // clmF1
            // 
            this.clmF1.HeaderText = "F1";
            this.clmF1.Name = "clmF1";
            this.clmF1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF2
            // 
            this.clmF2.HeaderText = "F2";
            this.clmF2.Name = "clmF2";
            this.clmF2.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF3
            // 
            this.clmF3.HeaderText = "F3";
            this.clmF3.Name = "clmF3";
            this.clmF3.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF4
            // 
            this.clmF4.HeaderText = "F4";
            this.clmF4.Name = "clmF4";
            this.clmF4.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF5
            // 
            this.clmF5.HeaderText = "F5";
            this.clmF5.Name = "clmF5";
            this.clmF5.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF6
            // 
            this.clmF6.HeaderText = "F6";
            this.clmF6.Name = "clmF6";
            this.clmF6.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF7
            // 
            this.clmF7.HeaderText = "F7";
            this.clmF7.Name = "clmF7";
            this.clmF7.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF8
            // 
            this.clmF8.HeaderText = "F8";
            this.clmF8.Name = "clmF8";
            this.clmF8.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF9
            // 
            this.clmF9.HeaderText = "F9";
            this.clmF9.Name = "clmF9";
            this.clmF9.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF10
            // 
            this.clmF10.HeaderText = "F10";
            this.clmF10.Name = "clmF10";
            this.clmF10.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF11
            // 
            this.clmF11.HeaderText = "F11";
            this.clmF11.Name = "clmF11";
            this.clmF11.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmF12
            // 
            this.clmF12.HeaderText = "F12";
            this.clmF12.Name = "clmF12";
            this.clmF12.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // clmLetter
            // 
            this.clmLetter.HeaderText = "A-Z";
            this.clmLetter.Items.AddRange(new object[] { "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z" });
            this.clmLetter.Name = "clmLetter";
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(380, 140);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(494, 140);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnNoShortCut
            // 
            this.btnNoShortCut.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnNoShortCut.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnNoShortCut.Location = new System.Drawing.Point(12, 140);
            this.btnNoShortCut.Name = "btnNoShortCut";
            this.btnNoShortCut.Size = new System.Drawing.Size(151, 29);
            this.btnNoShortCut.TabIndex = 5;
            this.btnNoShortCut.Text = "*frmShortcuts_NoShortCut";
            this.btnNoShortCut.UseVisualStyleBackColor = true;
            // 
            // frmShortcuts
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(614, 174);
            this.Controls.Add(this.btnNoShortCut);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.dgvShortCuts);
            this.KeyPreview = true;
            this.Name = "frmShortcuts";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "*frmShortcuts";
            ((System.ComponentModel.ISupportInitialize)this.dgvShortCuts).EndInit();
            this.ResumeLayout(false);
        }
        internal virtual DataGridView dgvShortCuts
        {
            get
            {
                return _dgvShortCuts;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewEditingControlShowingEventHandler EditinControlShowing = new DataGridViewEditingControlShowingEventHandler(dgvShortCuts_EditinControlShowing);
                DataGridViewCellPaintingEventHandler CellPainting = new DataGridViewCellPaintingEventHandler(dgvShortCuts_CellPainting);
                if (_dgvShortCuts != null)
                {
                    _dgvShortCuts.EditingControlShowing -= EditinControlShowing;
                    _dgvShortCuts.CellPainting -= CellPainting;
                }

                _dgvShortCuts = value;
                if (_dgvShortCuts != null)
                {
                    _dgvShortCuts.EditingControlShowing += EditinControlShowing;
                    _dgvShortCuts.CellPainting += CellPainting;
                }
            }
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
                _btnOK = value;
            }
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

        internal virtual DataGridViewTextBoxColumn clmF1
        {
            get
            {
                return _clmF1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF1 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF2
        {
            get
            {
                return _clmF2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF2 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF3
        {
            get
            {
                return _clmF3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF3 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF4
        {
            get
            {
                return _clmF4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF4 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF5
        {
            get
            {
                return _clmF5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF5 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF6
        {
            get
            {
                return _clmF6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF6 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF7
        {
            get
            {
                return _clmF7;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF7 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF8
        {
            get
            {
                return _clmF8;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF8 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF9
        {
            get
            {
                return _clmF9;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF9 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF10
        {
            get
            {
                return _clmF10;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF10 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF11
        {
            get
            {
                return _clmF11;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF11 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn clmF12
        {
            get
            {
                return _clmF12;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmF12 = value;
            }
        }

        internal virtual DataGridViewComboBoxColumn clmLetter
        {
            get
            {
                return _clmLetter;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmLetter = value;
            }
        }

        internal virtual Button btnNoShortCut
        {
            get
            {
                return _btnNoShortCut;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler Click = new EventHandler(btnNoShortCut_Click);
                if (_btnNoShortCut != null)
                {
                    _btnNoShortCut.Click -= Click;
                }

                _btnNoShortCut = value;
                if (_btnNoShortCut != null)
                {
                    _btnNoShortCut.Click += Click;
                }
            }
        }
    }
}
