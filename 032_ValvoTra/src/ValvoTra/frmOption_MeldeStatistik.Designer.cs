using System;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmOption_MeldeStatistik : System.Windows.Forms.Form
    {

        // Für die Windows Form-Designerunterstützung ist der folgende Konstruktor erforderlich.
        public frmOption_MeldeStatistik()
        {
            FormClosing += new FormClosingEventHandler(frmOption_MeldeStatistik_FormClosing);
            HelpRequested += new HelpEventHandler(frmOption_MeldeStatistik_HelpRequested);
            KeyUp += new KeyEventHandler(frmOption_MeldeStatistik_KeyUp);
            Load += new EventHandler(frmOption_MeldeStatistik_Load);
            InitializeComponent();
        }

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

        // Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;
        private Button _btnStatistik;

        internal virtual Button btnStatistik
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnStatistik;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler _default1 = new EventHandler(btnStatistik_Click);
                if (_btnStatistik is object)
                {
                    _btnStatistik.Click -= _default1;
                }

                _btnStatistik = value;
                if (_btnStatistik is object)
                {
                    _btnStatistik.Click += _default1;
                }
            }
        }

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Sie kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var _dgvStat_CellStyle = new DataGridViewCellStyle();
            _btnStatistik = new Button();
            _btnStatistik.Click += new EventHandler(btnStatistik_Click);
            _lblStatistik = new Label();
            _dgvStat = new DataGridView();
            _btnClose = new Button();
            _btnClose.Click += new EventHandler(btnClose_Click);
            _FontDialog1 = new FontDialog();
            _DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn5 = new DataGridViewTextBoxColumn();
            _clmIndex = new DataGridViewTextBoxColumn();
            _clmVorgabe = new DataGridViewTextBoxColumn();
            _clmSprache1 = new DataGridViewTextBoxColumn();
            _clmSprache2 = new DataGridViewTextBoxColumn();
            _clmSprache3 = new DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)_dgvStat).BeginInit();
            SuspendLayout();
            // 
            // btnStatistik
            // 
            _btnStatistik.BackColor = SystemColors.Control;
            _btnStatistik.Location = new Point(124, 10);
            _btnStatistik.Name = "btnStatistik";
            _btnStatistik.Size = new Size(74, 29);
            _btnStatistik.TabIndex = 0;
            _btnStatistik.Text = "-";
            _btnStatistik.UseVisualStyleBackColor = false;
            // 
            // lblStatistik
            // 
            _lblStatistik.AutoSize = true;
            _lblStatistik.Location = new Point(20, 18);
            _lblStatistik.Name = "lblStatistik";
            _lblStatistik.Size = new Size(190, 13);
            _lblStatistik.TabIndex = 1;
            _lblStatistik.Text = "*frmOption_MeldeStatistik_lblStatTexte";
            // 
            // dgvStat
            // 
            _dgvStat.AllowUserToAddRows = false;
            _dgvStat.AllowUserToDeleteRows = false;
            _dgvStat.AllowUserToResizeColumns = false;
            _dgvStat.AllowUserToResizeRows = false;
            _dgvStat.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            _dgvStat_CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            _dgvStat_CellStyle.BackColor = SystemColors.Control;
            _dgvStat_CellStyle.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _dgvStat_CellStyle.ForeColor = SystemColors.WindowText;
            _dgvStat_CellStyle.SelectionBackColor = SystemColors.Highlight;
            _dgvStat_CellStyle.SelectionForeColor = SystemColors.HighlightText;
            _dgvStat_CellStyle.WrapMode = DataGridViewTriState.True;
            _dgvStat.ColumnHeadersDefaultCellStyle = _dgvStat_CellStyle;
            _dgvStat.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            _dgvStat.Columns.AddRange(new DataGridViewColumn[] { _clmIndex, _clmVorgabe, _clmSprache1, _clmSprache2, _clmSprache3 });
            _dgvStat.Location = new Point(23, 54);
            _dgvStat.MultiSelect = false;
            _dgvStat.Name = "dgvStat";
            _dgvStat.RowHeadersVisible = false;
            _dgvStat.RowTemplate.Height = 17;
            _dgvStat.RowTemplate.ReadOnly = true;
            _dgvStat.RowTemplate.Resizable = DataGridViewTriState.False;
            _dgvStat.ScrollBars = ScrollBars.None;
            _dgvStat.Size = new Size(543, 243);
            _dgvStat.StandardTab = true;
            _dgvStat.TabIndex = 2;
            _dgvStat.TabStop = false;
            // 
            // btnClose
            // 
            _btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            _btnClose.Location = new Point(447, 303);
            _btnClose.Name = "btnClose";
            _btnClose.Size = new Size(119, 29);
            _btnClose.TabIndex = 3;
            _btnClose.Text = "*btnClose";
            _btnClose.UseVisualStyleBackColor = true;
            // 
            // DataGridViewTextBoxColumn1
            // 
            _DataGridViewTextBoxColumn1.HeaderText = "*frmOption_MeldeStatistik_colIndex";
            _DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            _DataGridViewTextBoxColumn1.Resizable = DataGridViewTriState.False;
            _DataGridViewTextBoxColumn1.SortMode = DataGridViewColumnSortMode.NotSortable;
            _DataGridViewTextBoxColumn1.Width = 30;
            // 
            // DataGridViewTextBoxColumn2
            // 
            _DataGridViewTextBoxColumn2.HeaderText = "*frmOption_MeldeStatistik_colPreset";
            _DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            _DataGridViewTextBoxColumn2.Resizable = DataGridViewTriState.False;
            _DataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn3
            // 
            _DataGridViewTextBoxColumn3.HeaderText = "Sprache 1";
            _DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            _DataGridViewTextBoxColumn3.Resizable = DataGridViewTriState.False;
            _DataGridViewTextBoxColumn3.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn4
            // 
            _DataGridViewTextBoxColumn4.HeaderText = "Sprache 2";
            _DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            _DataGridViewTextBoxColumn4.Resizable = DataGridViewTriState.False;
            _DataGridViewTextBoxColumn4.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn5
            // 
            _DataGridViewTextBoxColumn5.HeaderText = "Sprache 3";
            _DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            _DataGridViewTextBoxColumn5.Resizable = DataGridViewTriState.False;
            _DataGridViewTextBoxColumn5.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmIndex
            // 
            _clmIndex.HeaderText = "*frmOption_MeldeStatistik_colIndex";
            _clmIndex.Name = "clmIndex";
            _clmIndex.Resizable = DataGridViewTriState.False;
            _clmIndex.SortMode = DataGridViewColumnSortMode.NotSortable;
            _clmIndex.Width = 30;
            // 
            // clmVorgabe
            // 
            _clmVorgabe.HeaderText = "*frmOption_MeldeStatistik_colPreset";
            _clmVorgabe.Name = "clmVorgabe";
            _clmVorgabe.Resizable = DataGridViewTriState.False;
            _clmVorgabe.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmSprache1
            // 
            _clmSprache1.HeaderText = "Sprache 1";
            _clmSprache1.Name = "clmSprache1";
            _clmSprache1.Resizable = DataGridViewTriState.False;
            _clmSprache1.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmSprache2
            // 
            _clmSprache2.HeaderText = "Sprache 2";
            _clmSprache2.Name = "clmSprache2";
            _clmSprache2.Resizable = DataGridViewTriState.False;
            _clmSprache2.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmSprache3
            // 
            _clmSprache3.HeaderText = "Sprache 3";
            _clmSprache3.Name = "clmSprache3";
            _clmSprache3.Resizable = DataGridViewTriState.False;
            _clmSprache3.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // frmOption_MeldeStatistik
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(222, 222, 222);
            ClientSize = new Size(579, 339);
            Controls.Add(_btnClose);
            Controls.Add(_dgvStat);
            Controls.Add(_lblStatistik);
            Controls.Add(_btnStatistik);
            KeyPreview = true;
            Name = "frmOption_MeldeStatistik";
            ShowIcon = false;
            ShowInTaskbar = false;
            Text = "*frmOption_Meldestatistik";
            ((System.ComponentModel.ISupportInitialize)_dgvStat).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        private Label _lblStatistik;

        internal virtual Label lblStatistik
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _lblStatistik;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblStatistik = value;
            }
        }

        private DataGridView _dgvStat;

        internal virtual DataGridView dgvStat
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _dgvStat;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvStat = value;
            }
        }

        private Button _btnClose;

        internal virtual Button btnClose
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnClose;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler _default1 = new EventHandler(btnClose_Click);
                if (_btnClose is object)
                {
                    _btnClose.Click -= _default1;
                }

                _btnClose = value;
                if (_btnClose is object)
                {
                    _btnClose.Click += _default1;
                }
            }
        }

        private FontDialog _FontDialog1;

        internal virtual FontDialog FontDialog1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _FontDialog1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FontDialog1 = value;
            }
        }

        private DataGridViewTextBoxColumn _clmIndex;

        internal virtual DataGridViewTextBoxColumn clmIndex
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _clmIndex;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmIndex = value;
            }
        }

        private DataGridViewTextBoxColumn _clmVorgabe;

        internal virtual DataGridViewTextBoxColumn clmVorgabe
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _clmVorgabe;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmVorgabe = value;
            }
        }

        private DataGridViewTextBoxColumn _clmSprache1;

        internal virtual DataGridViewTextBoxColumn clmSprache1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _clmSprache1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmSprache1 = value;
            }
        }

        private DataGridViewTextBoxColumn _clmSprache2;

        internal virtual DataGridViewTextBoxColumn clmSprache2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _clmSprache2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmSprache2 = value;
            }
        }

        private DataGridViewTextBoxColumn _clmSprache3;

        internal virtual DataGridViewTextBoxColumn clmSprache3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _clmSprache3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmSprache3 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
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

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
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

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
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

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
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

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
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
    }
}
