using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmMeldetexte : Form
    {
        private System.ComponentModel.IContainer components;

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

        // Für den Windows Form-Designer ist die folgende Prozedur erforderlich
        // Sie kann mit dem Windows Form-Designer modifiziert werden.
        // Die Prozedur nicht mit dem Code-Editor modifizieren.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMeldetexte));
            this.dgvMeldeTexte = new System.Windows.Forms.DataGridView();
            this.dgvMeldeTexte.MouseUp += new System.Windows.Forms.MouseEventHandler(this.dgvMeldeTexte_MouseUp);
            this.dgvMeldeTexte.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvMeldeTexte_CellContentClick);
            this.dgvMeldeTexte.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvMeldeTexte_DragDrop);
            this.dgvMeldeTexte.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgvMeldeTexte_DragEnter);
            this.dgvMeldeTexte.MouseMove += new System.Windows.Forms.MouseEventHandler(this.dgvMeldeTexte_MouseMove);
            this.dgvMeldeTexte.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dgvMeldeTexte_KeyDown);
            this.dgvMeldeTexte.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvMeldeTexte_CellBeginEdit);
            this.dgvMeldeTexte.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvMeldeTexte_CellEndEdit);
            this.dgvMeldeTexte.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dgvTexte_MouseDown);
            this.dgvMeldeTexte.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dgvMeldeTexte_EditingControlShowing);
            _btnOK = new System.Windows.Forms.Button();
            this._btnOK.Click += new System.EventHandler(this.btnOK_Click);
            this._btnCancel = new System.Windows.Forms.Button();
            this._btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            this._conMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this._KopierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._KopierenToolStripMenuItem.Click += new System.EventHandler(this.KopierenToolStripMenuItem_Click);
            this._CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._CutToolStripMenuItem.Click += new System.EventHandler(this.CutToolStripMenuItem_Click);
            this._EinfügenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._EinfügenToolStripMenuItem.Click += new System.EventHandler(this.EinfügenToolStripMenuItem_Click);
            this._ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this._DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._DeleteToolStripMenuItem.Click += new System.EventHandler(this.DeleteToolStripMenuItem_Click);
            this._tlsMenu = new System.Windows.Forms.ToolStrip();
            this._btnAddLang = new System.Windows.Forms.ToolStripButton();
            this._btnAddLang.Click += new System.EventHandler(this.btnAddLang_Click);
            this._btnRemoveLang = new System.Windows.Forms.ToolStripButton();
            this._btnRemoveLang.Click += new System.EventHandler(this.btnRemoveLang_Click);
            this._ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this._lblGoTo = new System.Windows.Forms.ToolStripLabel();
            this._txtGoTo = new System.Windows.Forms.ToolStripTextBox();
            this._txtGoTo.TextChanged += new System.EventHandler(this.txtGoTo_TextChanged);
            this._txtGoTo.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtGoTo_KeyPress);
            this._btnDeleteRows = new System.Windows.Forms.ToolStripButton();
            this._btnDeleteRows.Click += new System.EventHandler(this.btnDeleteRows_Click);
            this._ToolStripDropDownButton1 = new System.Windows.Forms.ToolStripDropDownButton();
            this._ToolStripDropDownButton1.Click += new System.EventHandler(this.ToolStripDropDownButton1_Click);
            this._FrmVDFGruppeSiemensStep7ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click += new System.EventHandler(this.FrmVDFGruppeSiemensStep7ToolStripMenuItem_Click);
            this._FrmVDFGruppeOPCBrowserToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._FrmVDFGruppeOPCBrowserToolStripMenuItem.Click += new System.EventHandler(this.FrmVDFGruppeOPCBrowserToolStripMenuItem_Click);
            this._FrmVDFGruppeCodeSysToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._FrmVDFGruppeCodeSysToolStripMenuItem.Click += new System.EventHandler(this.FrmVDFGruppeCodeSysToolStripMenuItem_Click);
            this._FrmVDFGruppeImportXLSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._FrmVDFGruppeImportXLSToolStripMenuItem.Click += new System.EventHandler(this.FrmVDFGruppeImportXLSToolStripMenuItem_Click);
            this._FrmVDFGruppeExportXLSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._FrmVDFGruppeExportXLSToolStripMenuItem.Click += new System.EventHandler(this.FrmVDFGruppeExportXLSToolStripMenuItem_Click);
            this._btnSearchText = new System.Windows.Forms.ToolStripButton();
            this._btnSearchText.Click += new System.EventHandler(this.btnSearchText_Click);
            this._ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this._ToolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this._lblMeldeBit = new System.Windows.Forms.ToolStripLabel();
            this._ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this._btnExportTexts = new System.Windows.Forms.ToolStripButton();
            this._btnExportTexts.Click += new System.EventHandler(this.btnExportTexts_Click);
            this._btnImportTexts = new System.Windows.Forms.ToolStripButton();
            this._btnImportTexts.Click += new System.EventHandler(this.btnImportTexts_Click);
            this._ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            ((System.ComponentModel.ISupportInitialize)this.dgvMeldeTexte).BeginInit();
            this.conMenu.SuspendLayout();
            this.tlsMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvMeldeTexte
            // 
            this.dgvMeldeTexte.AllowDrop = true;
            this.dgvMeldeTexte.AllowUserToAddRows = false;
            this.dgvMeldeTexte.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.dgvMeldeTexte.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvMeldeTexte.Location = new Point(0, 28);
            this.dgvMeldeTexte.Name = "dgvMeldeTexte";
            this.dgvMeldeTexte.RowHeadersWidth = 70;
            this.dgvMeldeTexte.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvMeldeTexte.RowTemplate.Height = 17;
            this.dgvMeldeTexte.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvMeldeTexte.Size = new Size(760, 398);
            this.dgvMeldeTexte.StandardTab = true;
            this.dgvMeldeTexte.TabIndex = 0;
            // 
            // btnOK
            // 
            this._btnOK.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this._btnOK.Image = ((Image)(resources.GetObject("btnOK.Image")));
            this._btnOK.Location = new Point(531, 432);
            this._btnOK.Name = "btnOK";
            this._btnOK.Size = new Size(108, 29);
            this._btnOK.TabIndex = 8;
            this._btnOK.Text = "*btnOK";
            this._btnOK.TextAlign = ContentAlignment.MiddleRight;
            this._btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this._btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this._btnCancel.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this._btnCancel.Image = ((Image)(resources.GetObject("btnCancel.Image")));
            this._btnCancel.Location = new Point(645, 432);
            this._btnCancel.Name = "btnCancel";
            this._btnCancel.Size = new Size(108, 29);
            this._btnCancel.TabIndex = 9;
            this._btnCancel.Text = "*btnCancel";
            this._btnCancel.TextAlign = ContentAlignment.MiddleRight;
            this._btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this._btnCancel.UseVisualStyleBackColor = true;
            // 
            // conMenu
            // 
            this.conMenu.Items.AddRange(new ToolStripItem[] {
            this._KopierenToolStripMenuItem,
            this._CutToolStripMenuItem,
            this._EinfügenToolStripMenuItem,
            this._ToolStripSeparator1,
            this._DeleteToolStripMenuItem});
            this.conMenu.Name = "conMenu";
            this.conMenu.Size = new Size(113, 98);
            // 
            // KopierenToolStripMenuItem
            // 
            this._KopierenToolStripMenuItem.Image = ((Image)(resources.GetObject("KopierenToolStripMenuItem.Image")));
            this._KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
            this._KopierenToolStripMenuItem.Size = new Size(112, 22);
            this._KopierenToolStripMenuItem.Text = "*Copy";
            // 
            // CutToolStripMenuItem
            // 
            this._CutToolStripMenuItem.Image = ((Image)(resources.GetObject("CutToolStripMenuItem.Image")));
            this._CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            this._CutToolStripMenuItem.Size = new Size(112, 22);
            this._CutToolStripMenuItem.Text = "*Cut";
            // 
            // EinfügenToolStripMenuItem
            // 
            this._EinfügenToolStripMenuItem.Image = ((Image)(resources.GetObject("EinfügenToolStripMenuItem.Image")));
            this._EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
            this._EinfügenToolStripMenuItem.Size = new Size(112, 22);
            this._EinfügenToolStripMenuItem.Text = "*Paste";
            // 
            // ToolStripSeparator1
            // 
            this._ToolStripSeparator1.Name = "ToolStripSeparator1";
            this._ToolStripSeparator1.Size = new Size(109, 6);
            // 
            // DeleteToolStripMenuItem
            // 
            this._DeleteToolStripMenuItem.Image = ((Image)(resources.GetObject("DeleteToolStripMenuItem.Image")));
            this._DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            this._DeleteToolStripMenuItem.Size = new Size(112, 22);
            this._DeleteToolStripMenuItem.Text = "*Delete";
            // 
            // tlsMenu
            // 
            this.tlsMenu.GripStyle = ToolStripGripStyle.Hidden;
            this.tlsMenu.Items.AddRange(new ToolStripItem[] {
            this._btnAddLang,
            this._btnRemoveLang,
            this._ToolStripSeparator2,
            this._lblGoTo,
            this._txtGoTo,
            this._btnDeleteRows,
            this._ToolStripDropDownButton1,
            this._btnSearchText,
            this._ToolStripSeparator3,
            this._ToolStripLabel1,
            this._lblMeldeBit,
            this._ToolStripSeparator4,
            this._btnExportTexts,
            this._btnImportTexts,
            this._ToolStripSeparator5});
            this.tlsMenu.Location = new Point(0, 0);
            this.tlsMenu.Name = "tlsMenu";
            this.tlsMenu.Size = new Size(760, 25);
            this.tlsMenu.TabIndex = 30;
            this.tlsMenu.TabStop = true;
            this.tlsMenu.Text = "ToolStrip1";
            // 
            // btnAddLang
            // 
            this._btnAddLang.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this._btnAddLang.Image = global::ValvoTra.My.Resources.Resources.AddLanguage;
            this._btnAddLang.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._btnAddLang.Name = "btnAddLang";
            this._btnAddLang.Size = new Size(23, 22);
            this._btnAddLang.Text = "*AddLanguage";
            // 
            // btnRemoveLang
            // 
            this._btnRemoveLang.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this._btnRemoveLang.Image = global::ValvoTra.My.Resources.Resources.RemoveLanguage;
            this._btnRemoveLang.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._btnRemoveLang.Name = "btnRemoveLang";
            this._btnRemoveLang.Size = new Size(23, 22);
            this._btnRemoveLang.Text = "*RemoveLanguage";
            // 
            // ToolStripSeparator2
            // 
            this._ToolStripSeparator2.Name = "ToolStripSeparator2";
            this._ToolStripSeparator2.Size = new Size(6, 25);
            // 
            // lblGoTo
            // 
            this._lblGoTo.Name = "lblGoTo";
            this._lblGoTo.Size = new Size(62, 22);
            this._lblGoTo.Text = "*GoToLine";
            // 
            // txtGoTo
            // 
            this._txtGoTo.MaxLength = 4;
            this._txtGoTo.Name = "txtGoTo";
            this._txtGoTo.Size = new Size(50, 25);
            // 
            // btnDeleteRows
            // 
            this._btnDeleteRows.Alignment = ToolStripItemAlignment.Right;
            this._btnDeleteRows.Image = ((Image)(resources.GetObject("btnDeleteRows.Image")));
            this._btnDeleteRows.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._btnDeleteRows.Name = "btnDeleteRows";
            this._btnDeleteRows.Size = new Size(106, 22);
            this._btnDeleteRows.Text = "*btnDeleteRow";
            // 
            // ToolStripDropDownButton1
            // 
            this._ToolStripDropDownButton1.Alignment = ToolStripItemAlignment.Right;
            this._ToolStripDropDownButton1.DropDownItems.AddRange(new ToolStripItem[] {
            this._FrmVDFGruppeSiemensStep7ToolStripMenuItem,
            this._FrmVDFGruppeOPCBrowserToolStripMenuItem,
            this._FrmVDFGruppeCodeSysToolStripMenuItem,
            this._FrmVDFGruppeImportXLSToolStripMenuItem,
            this._FrmVDFGruppeExportXLSToolStripMenuItem});
            this._ToolStripDropDownButton1.Image = ((Image)(resources.GetObject("ToolStripDropDownButton1.Image")));
            this._ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._ToolStripDropDownButton1.Name = "ToolStripDropDownButton1";
            this._ToolStripDropDownButton1.Size = new Size(148, 22);
            this._ToolStripDropDownButton1.Text = "*frmVDF_importTexts";
            // 
            // FrmVDFGruppeSiemensStep7ToolStripMenuItem
            // 
            this._FrmVDFGruppeSiemensStep7ToolStripMenuItem.Name = "FrmVDFGruppeSiemensStep7ToolStripMenuItem";
            this._FrmVDFGruppeSiemensStep7ToolStripMenuItem.Size = new Size(236, 22);
            this._FrmVDFGruppeSiemensStep7ToolStripMenuItem.Text = "*frmVDFGruppe_SiemensStep7";
            // 
            // FrmVDFGruppeOPCBrowserToolStripMenuItem
            // 
            this._FrmVDFGruppeOPCBrowserToolStripMenuItem.Name = "FrmVDFGruppeOPCBrowserToolStripMenuItem";
            this._FrmVDFGruppeOPCBrowserToolStripMenuItem.Size = new Size(236, 22);
            this._FrmVDFGruppeOPCBrowserToolStripMenuItem.Text = "*frmVDFGruppe_OPCBrowser";
            // 
            // FrmVDFGruppeCodeSysToolStripMenuItem
            // 
            this._FrmVDFGruppeCodeSysToolStripMenuItem.Name = "FrmVDFGruppeCodeSysToolStripMenuItem";
            this._FrmVDFGruppeCodeSysToolStripMenuItem.Size = new Size(236, 22);
            this._FrmVDFGruppeCodeSysToolStripMenuItem.Text = "*frmVDFGruppe_CodeSys";
            // 
            // FrmVDFGruppeImportXLSToolStripMenuItem
            // 
            this._FrmVDFGruppeImportXLSToolStripMenuItem.Name = "FrmVDFGruppeImportXLSToolStripMenuItem";
            this._FrmVDFGruppeImportXLSToolStripMenuItem.Size = new Size(236, 22);
            this._FrmVDFGruppeImportXLSToolStripMenuItem.Text = "*frmTexte_Import_XLS";
            // 
            // FrmVDFGruppeExportXLSToolStripMenuItem
            // 
            this._FrmVDFGruppeExportXLSToolStripMenuItem.Name = "FrmVDFGruppeExportXLSToolStripMenuItem";
            this._FrmVDFGruppeExportXLSToolStripMenuItem.Size = new Size(236, 22);
            this._FrmVDFGruppeExportXLSToolStripMenuItem.Text = "*frmVDFGruppe_Export_XLS";
            // 
            // btnSearchText
            // 
            this._btnSearchText.Alignment = ToolStripItemAlignment.Right;
            this._btnSearchText.Image = global::ValvoTra.My.Resources.Resources.BINOCULR;
            this._btnSearchText.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._btnSearchText.Name = "btnSearchText";
            this._btnSearchText.Size = new Size(86, 22);
            this._btnSearchText.Text = "*frmSearch";
            // 
            // ToolStripSeparator3
            // 
            this._ToolStripSeparator3.Name = "ToolStripSeparator3";
            this._ToolStripSeparator3.Size = new Size(6, 25);
            // 
            // ToolStripLabel1
            // 
            this._ToolStripLabel1.Name = "ToolStripLabel1";
            this._ToolStripLabel1.Size = new Size(156, 22);
            this._ToolStripLabel1.Text = "*frmMeldeTexte_lblMeldeBit";
            // 
            // lblMeldeBit
            // 
            this._lblMeldeBit.Name = "lblMeldeBit";
            this._lblMeldeBit.Size = new Size(46, 22);
            this._lblMeldeBit.Text = "0/0/0/0";
            // 
            // ToolStripSeparator4
            // 
            this._ToolStripSeparator4.Alignment = ToolStripItemAlignment.Right;
            this._ToolStripSeparator4.Name = "ToolStripSeparator4";
            this._ToolStripSeparator4.Size = new Size(6, 25);
            // 
            // btnExportTexts
            // 
            this._btnExportTexts.Alignment = ToolStripItemAlignment.Right;
            this._btnExportTexts.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this._btnExportTexts.Image = global::ValvoTra.My.Resources.Resources.text_export;
            this._btnExportTexts.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._btnExportTexts.Name = "btnExportTexts";
            this._btnExportTexts.Size = new Size(23, 20);
            this._btnExportTexts.Text = "*btnExportText";
            // 
            // btnImportTexts
            // 
            this._btnImportTexts.Alignment = ToolStripItemAlignment.Right;
            this._btnImportTexts.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this._btnImportTexts.Image = global::ValvoTra.My.Resources.Resources.text_import;
            this._btnImportTexts.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._btnImportTexts.Name = "btnImportTexts";
            this._btnImportTexts.Size = new Size(23, 20);
            this._btnImportTexts.Text = "*btnImportText";
            // 
            // ToolStripSeparator5
            // 
            this._ToolStripSeparator5.Alignment = ToolStripItemAlignment.Right;
            this._ToolStripSeparator5.Name = "ToolStripSeparator5";
            this._ToolStripSeparator5.Size = new Size(6, 25);
            // 
            // frmMeldetexte
            // 
            this.AutoScaleDimensions = new SizeF(6.0F, 13.0F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new Size(760, 465);
            this.ContextMenuStrip = conMenu;
            this.Controls.Add(tlsMenu);
            this.Controls.Add(btnCancel);
            this.Controls.Add(dgvMeldeTexte);
            this.Controls.Add(btnOK);
            this.KeyPreview = true;
            this.Name = "frmMeldetexte";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "*frmMeldetexte";
            ((System.ComponentModel.ISupportInitialize)this.dgvMeldeTexte).EndInit();
            this.conMenu.ResumeLayout(false);
            this.tlsMenu.ResumeLayout(false);
            this.tlsMenu.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        internal virtual DataGridView dgvMeldeTexte
        {
            get { return _dgvMeldeTexte; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvMeldeTexte = value;
            }
        }
        private DataGridView _dgvMeldeTexte;

        internal virtual Button btnOK
        {
            get { return _btnOK; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnOK = value;
            }
        }
        private Button _btnOK;

        internal virtual Button btnCancel
        {
            get { return _btnCancel; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnCancel = value;
            }
        }
        private Button _btnCancel;

        internal virtual ContextMenuStrip conMenu
        {
            get { return _conMenu; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _conMenu = value;
            }
        }
        private ContextMenuStrip _conMenu;

        internal virtual ToolStripMenuItem KopierenToolStripMenuItem
        {
            get { return _KopierenToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _KopierenToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _KopierenToolStripMenuItem;

        internal virtual ToolStripMenuItem EinfügenToolStripMenuItem
        {
            get { return _EinfügenToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _EinfügenToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _EinfügenToolStripMenuItem;

        internal virtual ToolStripMenuItem CutToolStripMenuItem
        {
            get { return _CutToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _CutToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _CutToolStripMenuItem;

        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            get { return _ToolStripSeparator1; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }
        private ToolStripSeparator _ToolStripSeparator1;

        internal virtual ToolStripMenuItem DeleteToolStripMenuItem
        {
            get { return _DeleteToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DeleteToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _DeleteToolStripMenuItem;

        internal virtual ToolStrip tlsMenu
        {
            get { return _tlsMenu; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _tlsMenu = value;
            }
        }
        private ToolStrip _tlsMenu;

        internal virtual ToolStripButton btnAddLang
        {
            get { return _btnAddLang; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnAddLang = value;
            }
        }
        private ToolStripButton _btnAddLang;

        internal virtual ToolStripButton btnRemoveLang
        {
            get { return _btnRemoveLang; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnRemoveLang = value;
            }
        }
        private ToolStripButton _btnRemoveLang;

        internal virtual ToolStripSeparator ToolStripSeparator2
        {
            get { return _ToolStripSeparator2; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator2 = value;
            }
        }
        private ToolStripSeparator _ToolStripSeparator2;

        internal virtual ToolStripLabel lblGoTo
        {
            get { return _lblGoTo; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblGoTo = value;
            }
        }
        private ToolStripLabel _lblGoTo;

        internal virtual ToolStripTextBox txtGoTo
        {
            get { return _txtGoTo; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtGoTo = value;
            }
        }
        private ToolStripTextBox _txtGoTo;

        internal virtual ToolStripButton btnDeleteRows
        {
            get { return _btnDeleteRows; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnDeleteRows = value;
            }
        }
        private ToolStripButton _btnDeleteRows;

        internal virtual ToolStripButton btnSearchText
        {
            get { return _btnSearchText; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnSearchText = value;
            }
        }
        private ToolStripButton _btnSearchText;

        internal virtual ToolStripSeparator ToolStripSeparator3
        {
            get { return _ToolStripSeparator3; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator3 = value;
            }
        }
        private ToolStripSeparator _ToolStripSeparator3;

        internal virtual ToolStripLabel ToolStripLabel1
        {
            get { return _ToolStripLabel1; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripLabel1 = value;
            }
        }
        private ToolStripLabel _ToolStripLabel1;

        internal virtual ToolStripLabel lblMeldeBit
        {
            get { return _lblMeldeBit; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblMeldeBit = value;
            }
        }
        private ToolStripLabel _lblMeldeBit;

        internal virtual ToolStripDropDownButton ToolStripDropDownButton1
        {
            get { return _ToolStripDropDownButton1; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripDropDownButton1 = value;
            }
        }
        private ToolStripDropDownButton _ToolStripDropDownButton1;

        internal virtual ToolStripMenuItem FrmVDFGruppeSiemensStep7ToolStripMenuItem
        {
            get { return _FrmVDFGruppeSiemensStep7ToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FrmVDFGruppeSiemensStep7ToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _FrmVDFGruppeSiemensStep7ToolStripMenuItem;

        internal virtual ToolStripMenuItem FrmVDFGruppeOPCBrowserToolStripMenuItem
        {
            get { return _FrmVDFGruppeOPCBrowserToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FrmVDFGruppeOPCBrowserToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _FrmVDFGruppeOPCBrowserToolStripMenuItem;

        internal virtual ToolStripMenuItem FrmVDFGruppeCodeSysToolStripMenuItem
        {
            get { return _FrmVDFGruppeCodeSysToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FrmVDFGruppeCodeSysToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _FrmVDFGruppeCodeSysToolStripMenuItem;

        internal virtual ToolStripSeparator ToolStripSeparator4
        {
            get { return _ToolStripSeparator4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator4 = value;
            }
        }
        private ToolStripSeparator _ToolStripSeparator4;

        internal virtual ToolStripButton btnExportTexts
        {
            get { return _btnExportTexts; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnExportTexts = value;
            }
        }
        private ToolStripButton _btnExportTexts;

        internal virtual ToolStripButton btnImportTexts
        {
            get { return _btnImportTexts; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnImportTexts = value;
            }
        }
        private ToolStripButton _btnImportTexts;

        internal virtual ToolStripSeparator ToolStripSeparator5
        {
            get { return _ToolStripSeparator5; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator5 = value;
            }
        }
        private ToolStripSeparator _ToolStripSeparator5;

        internal virtual ToolStripMenuItem FrmVDFGruppeExportXLSToolStripMenuItem
        {
            get { return _FrmVDFGruppeExportXLSToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FrmVDFGruppeExportXLSToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _FrmVDFGruppeExportXLSToolStripMenuItem;

        internal virtual ToolStripMenuItem FrmVDFGruppeImportXLSToolStripMenuItem
        {
            get { return _FrmVDFGruppeImportXLSToolStripMenuItem; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FrmVDFGruppeImportXLSToolStripMenuItem = value;
            }
        }
        private ToolStripMenuItem _FrmVDFGruppeImportXLSToolStripMenuItem;

        private int lang;
        private DataGridView.HitTestInfo ht;
        private bool PerformingDragDrop;
        private Point pasteCell;
        private bool m_textChanged;
        private frmSearch m_searchWindow;
        private PVADR m_meldePV;
        private TextBox DummyTextbox = new TextBox();
        private string[] sMeldeExtra = new string[4097];
        private int maxanzahl;
        private Button btnVDF = new Button();
        private Button btnPicture = new Button();

        private void frmMeldetexte_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Speichert, falls nicht schon gespeichert Texte
            dgvMeldeTexte.EndEdit();
            if (m_textChanged)
            {
                DialogResult dlg = (DialogResult)Interaction.MsgBox(GlobalFile.Language.GetString("*DiscardChanges"), MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question, GlobalFile.Language.GetString("*frmFeldTexte"));
                if (dlg == DialogResult.Yes)
                {
                    // nichts machen
                }
                else if (dlg == DialogResult.No)
                {
                    SaveChanges();
                }
                else if (dlg == DialogResult.Cancel)
                { // Beim Form Closing Event muss das Schließen so der Form verhindert werden,
                    // daher diese Schleife.
                    e.Cancel = true;
                    return;
                }
            }
            GlobalFile.SaveColumnWidth(dgvMeldeTexte as DataGridView, this.Name + "_TABLE");
            GlobalFile.SaveFormState(this, "");
            if (m_searchWindow != null && !m_searchWindow.IsDisposed)
            {
                m_searchWindow.Close();
            }
        }

        private void frmMeldetexte_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
            }
            else if (e.KeyCode == Keys.F3)
            {
                if (m_searchWindow != null && !m_searchWindow.IsDisposed)
                {
                    try
                    {
                        m_searchWindow.SearchNext();
                    }
                    catch (Exception ex)
                    {
                    }
                }
            }
        }

        private void frmMeldetexte_Load(object sender, EventArgs e)
        {
            // Aktuelle Sprache
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control c in Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
            }

            foreach (ToolStripItem c in conMenu.Items)
            {
                if (c is ToolStripMenuItem)
                {
                    c.Text = GlobalFile.Language.GetString(c.Text);
                }
            }

            foreach (ToolStripItem c in tlsMenu.Items)
            {
                if ((c is ToolStripSeparator))
                {
                }
                else
                {
                    c.Text = GlobalFile.Language.GetString(c.Text);
                    if (c is ToolStripDropDownButton)
                    {
                        foreach (ToolStripMenuItem c2 in ((ToolStripDropDownButton)c).DropDownItems)
                        {
                            c2.Text = GlobalFile.Language.GetString(c2.Text);
                        }
                    }
                }
            }

            // Anzahl Sprachen 
            lang = GlobalFile.glbProject.LanguageCount;
            if (lang <= 3)
            {
                btnRemoveLang.Enabled = false;
            }
            else if (lang >= GlobalFile.MaxSprache)
            {
                btnAddLang.Enabled = false;
            }

            if (m_meldePV != null)
            {
                lblMeldeBit.Text = m_meldePV.ToString();
            }
            else
            {
                m_meldePV = new PVADR(0, 0, 0, 1, 0);
                lblMeldeBit.Text = m_meldePV.ToString();
            }
            ShowMeldebit();

            PerformingDragDrop = false;
            // Laffelfelder initialisieren
            // Spalten für die Sprachen hinzufügen
            setCol(lang, true);
            sMeldeExtra = (string[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(sMeldeExtra, new string[maxanzahl + 1]);
            dgvMeldeTexte.RowCount = 4096;
            dgvMeldeTexte.RowCount = maxanzahl;
            loadNotifications();
            m_textChanged = false;
            dgvMeldeTexte.CellValueChanged += new DataGridViewCellEventHandler(this.CellValueChanged);
            int i;
            for (i = 0; i <= dgvMeldeTexte.ColumnCount - 4; i++)
            {
                if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != "")
                {
                    dgvMeldeTexte.Columns[i].DefaultCellStyle.Font = GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]);
                }
            }                
            GlobalFile.LoadFormState(this, "");
            GlobalFile.LoadColumnWidth(dgvMeldeTexte as DataGridView, this.Name + "_TABLE");
            DummyTextbox.Top = this.Height;
        }

        private void CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            //Ist der Text in einem Textfeld geändert worden
            m_textChanged = true;
            dgvMeldeTexte.CellValueChanged -= new DataGridViewCellEventHandler(this.CellValueChanged);
        }

        private void setCol(int count, bool init)
        {
            // Wenn die Anzahl der Spalten verringert werden soll
            if (count < dgvMeldeTexte.Columns.Count)
            {
                var dlgRet = (DialogResult)Interaction.MsgBox(GlobalFile.Language.GetString("*ReallyDeleteLanguage"), MsgBoxStyle.YesNo | MsgBoxStyle.Question);
                if (dlgRet == DialogResult.Yes)
                {
                    dgvMeldeTexte.Columns.Remove(dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 4]);
                    setLanguageButtons();
                    lang = lang - 1;
                    setColumnHeaderTexts();
                }

                // Wenn die Spaltenanzahl vergößert werden soll
            }
            else
            {
                dgvMeldeTexte.SelectionMode = DataGridViewSelectionMode.CellSelect;
                if (dgvMeldeTexte.Columns.Count == 0)
                {
                    dgvMeldeTexte.ColumnCount = count + 3;
                }
                else
                {
                    dgvMeldeTexte.Columns.Insert(dgvMeldeTexte.ColumnCount - 3, new DataGridViewColumn(dgvMeldeTexte.Columns[0].CellTemplate));
                }
                setLanguageButtons();
                if (!init)
                {
                    lang = lang + 1;
                }

                foreach (DataGridViewColumn c in dgvMeldeTexte.Columns)
                {
                    c.SortMode = DataGridViewColumnSortMode.NotSortable;
                }
                dgvMeldeTexte.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect;

                // Überschriften setzen
                setColumnHeaderTexts();

            }
        }

        // Setzt die Überschriften für Sprachen, PV1 und PV2
        private void setColumnHeaderTexts()
        {
            foreach (DataGridViewColumn c in dgvMeldeTexte.Columns)
            {
                c.HeaderCell.Value = GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(c.Index + 1);
                c.Width = 250;
            }
            dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 1].HeaderText = "PV 2";
            dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 2].HeaderText = "PV 1";
            dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 1].Width = 75;
            dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 2].Width = 75;

            dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 3].HeaderText = GlobalFile.Language.GetString("*Bildaufruf");
            dgvMeldeTexte.Columns[dgvMeldeTexte.Columns.Count - 3].Width = 75;
        }

        //Buttons zum hinzufügen und Löschen von Sprachen Aktivieren
        private void setLanguageButtons()
        {
            if (dgvMeldeTexte.Columns.Count >= GlobalFile.MaxSprache + 3)
            {
                btnAddLang.Enabled = false;
            }
            else if (dgvMeldeTexte.Columns.Count <= 6)
            {
                btnRemoveLang.Enabled = false;
            }
            else
            {
                btnAddLang.Enabled = true;
                btnRemoveLang.Enabled = true;
            }
        }

        //Speichert die Texte
        private void SaveChanges()
        {          // alle Felder der entsprechen Sprache hinzufügen
            GlobalFile.SetChangeFlag(true);
            m_textChanged = false;
            dgvMeldeTexte.CellValueChanged -= new DataGridViewCellEventHandler(this.CellValueChanged);
            dgvMeldeTexte.CellValueChanged += new DataGridViewCellEventHandler(this.CellValueChanged);
            if (lang > GlobalFile.glbProject.LanguageCount) // es wurden Sprachen hinzugefügt
            {
                foreach (Feld currentFeld in GlobalFile.glbProject.fieldProperties)
                {
                    if (currentFeld is Container)
                    {
                        foreach (Feld currentContFeld in ((Container)currentFeld).getData().FieldList)
                        {
                            System.Drawing.Font defFont = new Font(currentContFeld.getSprache(0).Name, currentContFeld.getSprache(0).Size, currentContFeld.getSprache(0).Style);
                            if (currentContFeld.HasMultipleFonts())
                            {
                                for (int i = GlobalFile.glbProject.LanguageCount; i <= lang - 1; i++)
                                {
                                    currentContFeld.addSprache(defFont);
                                }
                            }
                        }
                    }
                    else
                    {
                        if (currentFeld.HasMultipleFonts())
                        {
                            System.Drawing.Font defFont = new Font(currentFeld.getSprache(0).Name, currentFeld.getSprache(0).Size, currentFeld.getSprache(0).Style);
                            for (int i = GlobalFile.glbProject.LanguageCount; i <= lang - 1; i++)
                            {
                                currentFeld.addSprache(defFont);
                            }
                        }
                    }
                }
            }
            else if (lang < GlobalFile.glbProject.LanguageCount)
            {
                // Sonst auf die Länger der Sprachen bringen
                foreach (Feld currentFeld in GlobalFile.glbProject.fieldProperties)
                {
                    if (currentFeld is Container)
                    {
                        foreach (Feld currentContFeld in ((Container)currentFeld).getData().FieldList)
                        {
                            if (currentContFeld.HasMultipleFonts())
                            {
                                currentContFeld.TrimSprache(lang);
                            }
                        }
                    }
                    else
                    {
                        if (currentFeld.HasMultipleFonts())
                        {
                            currentFeld.TrimSprache(lang);
                        }
                    }
                }

                if (lang == 3)
                {
                    // Wenn 15 Sprachen gelöscht werden, Dateien mit Feldtexten löschen
                    try
                    {
                        string[] sFiles = Directory.GetFiles(GlobalFile.glbProject.Path, "FeldG*");
                        if ((object)sFiles != null)
                        {
                            string[] array = sFiles;
                            foreach (string sFile in array)
                            {
                                if (File.Exists(sFile))
                                {
                                    File.Delete(sFile);
                                }
                            }
                        }
                        sFiles = Directory.GetFiles(GlobalFile.glbProject.Path, "FeldH*");
                        if ((object)sFiles != null)
                        {
                            string[] array = sFiles;
                            foreach (string sFile in array)
                            {
                                if (File.Exists(sFile))
                                {
                                    File.Delete(sFile);
                                }
                            }
                        }
                        string path = Path.Combine(GlobalFile.glbProject.Path, "FieldFonts");
                        if (File.Exists(path))
                        {
                            File.Delete(path);
                        }
                        sFiles = Directory.GetFiles(Path.Combine(GlobalFile.glbProject.Path, "DotNet"), "FeldG*");
                        if (sFiles != null)
                        {
                            string[] array = sFiles;
                            foreach (string sFile in array)
                            {
                                if (File.Exists(sFile))
                                {
                                    File.Delete(sFile);
                                }
                            }
                        }
                        sFiles = Directory.GetFiles(Path.Combine(GlobalFile.glbProject.Path, "DotNet"), "FeldH*");
                        if (sFiles != null)
                        {
                            string[] array = sFiles;
                            foreach (string sFile in array)
                            {
                                if (File.Exists(sFile))
                                {
                                    File.Delete(sFile);
                                }
                            }
                        }
                        path = Path.Combine(GlobalFile.glbProject.Path, "DotNet\\FieldFonts");
                        if (File.Exists(path))
                        {
                            File.Delete(path);
                        }

                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                    }
                }
            }

            GlobalFile.glbProject.LanguageCount = (short)lang;
            storeNotifications();
        }

        //Beenden des Fensters mit OK
        private void btnOK_Click(System.Object sender, EventArgs e)
        {
            SaveChanges();
            DialogResult = DialogResult.OK;
            Close();
        }

        //Beenden des Fensters mit Abbrechen
        private void btnCancel_Click(System.Object sender, EventArgs e)
        {
            Close();
        }
        private string GetPictureNameFromExtra(string aufruf)
        {
            var ank = "|";
            if (Strings.Left(aufruf, 8) == "Picture ")
            {
                aufruf = Strings.Right(aufruf, aufruf.Length - 8);
            }
            string[] token = Strings.Split(aufruf, ank);
            if (token.Length > 0)
            {
                aufruf = token[0];
            }
            int bildNr = -1;
            if (aufruf.ToLower().StartsWith("bib"))
            {
                bildNr = Conversions.ToInteger(aufruf.Substring(3));
            }
            else if (int.TryParse(aufruf, out int tempInt))
            {
                bildNr = Conversions.ToInteger(aufruf);
            }
            if (bildNr < 1)
            {
                return "";
            }
            return Strings.Format(bildNr, "0000") + " " + GlobalFile.glbProject.BildNamen[bildNr - 1];
        }

        //Ladet die Meldebits
        private void loadNotifications()
        {
            foreach (DataGridViewRow c in dgvMeldeTexte.Rows)
            {
                c.HeaderCell.Value = (c.Index + 1).ToString();
                c.Cells[dgvMeldeTexte.ColumnCount - 1].Value = GlobalFile.glbProject.MeldePV[1, c.Index];
                c.Cells[dgvMeldeTexte.ColumnCount - 2].Value = GlobalFile.glbProject.MeldePV[0, c.Index];
                if (GlobalFile.glbProject.MeldeExtra[c.Index] != null)
                {
                    sMeldeExtra[c.Index] = GlobalFile.glbProject.MeldeExtra[c.Index];
                    if (sMeldeExtra[c.Index].Length > 0)
                    {
                        c.Cells[dgvMeldeTexte.ColumnCount - 3].Value = GetPictureNameFromExtra(sMeldeExtra[c.Index]);
                    }
                }
            }
            foreach (object k1 in GlobalFile.glbProject.NotificationTextList.Keys)
            {
                var k = (TextKey)k1;
                int col = k.LangNr - 1;
                int row = k.TextNr - 1;
                if (col >= 0 && col < dgvMeldeTexte.ColumnCount - 3 && row >= 0 && row < dgvMeldeTexte.RowCount)
                {
                    dgvMeldeTexte[col, row].Value = GlobalFile.glbProject.NotificationTextList[k];
                }
            }
            setRowColors();
        }

        // Setzt die Farben der Meldebereiche
        private void setRowColors()
        {
            int i;
            int j;
            int k;
            int rows = dgvMeldeTexte.Rows.Count;
            for (i = 0; i <= 15; i++)
            {
                if (GlobalFile.glbProject.MeldeVonZeile[i] != 0 & GlobalFile.glbProject.MeldeBisZeile[i] != 0)
                {
                    int start = GlobalFile.glbProject.MeldeVonZeile[i] - 1;
                    int stop = GlobalFile.glbProject.MeldeBisZeile[i] - 1;
                    for (j = start; j <= stop; j++)
                    {
                        if (j <= rows)
                        {
                            for (k = 0; k <= dgvMeldeTexte.Columns.Count - 1; k++)
                            {
                                try
                                {
                                    dgvMeldeTexte[k, j].Style.ForeColor = GlobalFile.Int2Color((int)GlobalFile.glbProject.MeldeVGFarbe[i]);
                                    dgvMeldeTexte[k, j].Style.BackColor = GlobalFile.Int2Color((int)GlobalFile.glbProject.MeldeHGFarbe[i]);
                                }
                                catch (Exception ex)
                                {
                                }
                            }
                        }
                        else
                        {
                            if (GlobalFile.glbProject.MeldeBisZeile[i] > rows)
                            {
                                GlobalFile.glbProject.MeldeBisZeile[i] = rows;
                            }
                            if (GlobalFile.glbProject.MeldeVonZeile[i] > rows)
                            {
                                GlobalFile.glbProject.MeldeVonZeile[i] = rows;
                            }
                        }
                    }
                }
            }
        }

        //Speichert die Meldebits
        private void storeNotifications()
        {
            int i;
            foreach (DataGridViewRow c in dgvMeldeTexte.Rows)
            {
                // PVADR
                if (c.Cells[dgvMeldeTexte.ColumnCount - 1].Value is string)
                {
                    GlobalFile.glbProject.MeldePV[1, c.Index] = new PVADR(Conversions.ToString(c.Cells[dgvMeldeTexte.ColumnCount - 1].Value));
                    GlobalFile.glbProject.MeldePV[0, c.Index] = new PVADR(Conversions.ToString(c.Cells[dgvMeldeTexte.ColumnCount - 2].Value));
                    GlobalFile.glbProject.MeldeExtra[c.Index] = sMeldeExtra[c.Index];
                }
                else if (c.Cells[dgvMeldeTexte.ColumnCount - 1].Value is PVADR)
                {
                    if (c.Cells[dgvMeldeTexte.ColumnCount - 1].Value != null)
                    {
                        GlobalFile.glbProject.MeldePV[1, c.Index] = (PVADR)c.Cells[dgvMeldeTexte.ColumnCount - 1].Value;
                    }
                    else
                    {
                        GlobalFile.glbProject.MeldePV[1, c.Index] = new PVADR(0, 0, 0, 0, 0);
                    }
                    if (c.Cells[dgvMeldeTexte.ColumnCount - 2].Value != null)
                    {
                        if (c.Cells[dgvMeldeTexte.ColumnCount - 2].Value is string)
                        {
                            GlobalFile.glbProject.MeldePV[0, c.Index] = GlobalFile.MakePVFromString(Conversions.ToString(c.Cells[dgvMeldeTexte.ColumnCount - 2].Value));
                        }
                        if (c.Cells[dgvMeldeTexte.ColumnCount - 2].Value is PVADR)
                        {
                            GlobalFile.glbProject.MeldePV[0, c.Index] = (PVADR)c.Cells[dgvMeldeTexte.ColumnCount - 2].Value;
                        }
                    }
                    else
                    {
                        GlobalFile.glbProject.MeldePV[0, c.Index] = new PVADR(0, 0, 0, 0, 0);
                    }
                }
            }
            
            // MeldeTextliste löschen
            GlobalFile.glbProject.NotificationTextList.Clear();
            for (i = 0; i <= dgvMeldeTexte.RowCount - 1; i++)
            {
                // Bilder
                if (dgvMeldeTexte[dgvMeldeTexte.ColumnCount - 3, i].Value != null)
                { 
                    GlobalFile.glbProject.MeldeExtra[i] = sMeldeExtra[i];
                }
                else
                {
                    GlobalFile.glbProject.MeldeExtra[i] = null;
                }
                int j;
                for (j = 0; j <= dgvMeldeTexte.ColumnCount - 4; j++)
                {
                    if (dgvMeldeTexte[j, i].Value != null && dgvMeldeTexte[j, i].Value.ToString().Trim() != "")
                    {
                        GlobalFile.glbProject.NotificationTextList.Add(new TextKey(i + 1, j + 1), dgvMeldeTexte[j, i].Value.ToString());
                    }
                }
            }
        }


        private void dgvMeldeTexte_CellBeginEdit(System.Object sender, DataGridViewCellCancelEventArgs e)
        {
            if (dgvMeldeTexte.CurrentCell.ColumnIndex < dgvMeldeTexte.ColumnCount - 2)
            {
                foreach (Control c in GlobalFile.EditingPanel(dgvMeldeTexte).Controls)
                {
                    if (c is Button)
                    {
                        GlobalFile.EditingPanel(dgvMeldeTexte).Controls.Remove(c);
                    }
                }
            }
        }


        private void dgvTexte_MouseDown(System.Object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                //Wenn links geklickt, so ist die gerade aktuelle Zelle die angeklickte
                DataGridView.HitTestInfo ht = dgvMeldeTexte.HitTest(e.X, e.Y);
                if (ht.ColumnIndex > -1 && ht.RowIndex > -1)
                {
                    dgvMeldeTexte.CurrentCell = dgvMeldeTexte[ht.ColumnIndex, ht.RowIndex];
                }

                txtGoTo.Text = ((int)ht.RowIndex + 1).ToString();
                ShowMeldebit();
            }
        }

        //Zeigt die Adresse des Meldebits der aktuellen Zeile an
        private void ShowMeldebit()
        {
            int R = 0;
            if (dgvMeldeTexte.CurrentRow != null)
            {
                R = dgvMeldeTexte.CurrentRow.Index;
            }
            int PV = m_meldePV.PV + R / 16;
            int GR = m_meldePV.GR;
            int BY = R % 16;
            int ovr = PV / 256;
            if (ovr > 0)
            {
                GR = GR + ovr;
                PV = PV % 256;
            }
            lblMeldeBit.Text = Conversions.ToString(GR) + "/" + Conversions.ToString(PV) + "/" + Conversions.ToString(BY) + "/1";
            if (GlobalFile.glbProject.VDF[GR, PV].BitNamen[BY] != null)
            {
                lblMeldeBit.Text = lblMeldeBit.Text + "  " + GlobalFile.glbProject.VDF[GR, PV].BitNamen[BY];
            }
        }

        //Kopiert Texts und Bildaufrufe
        private void KopierenToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            DataGridView grid = dgvMeldeTexte;
            GlobalFile.copyFromGridToClipBoard(ref grid);
            dgvMeldeTexte = grid;
        }

        //Einfügen von Texten und Bildaufrufen aus der Zwischenablage
        private void EinfügenToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            dgvMeldeTexte.EndEdit();
            dgvMeldeTexte.CurrentCell = dgvMeldeTexte[pasteCell.X, pasteCell.Y];
            PasteFromClipBoardToGrid();
        }

        // Tastenkürzel für Kopieren, Einfügen, Ausschneiden, Navigation, Suche und Löschen
        private void dgvMeldeTexte_KeyDown(System.Object sender, KeyEventArgs e)
        {
            DataGridView grid;
            if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
            {
                e.Handled = true;
                if (e.KeyCode == Keys.C || e.KeyCode == Keys.Insert)
                {
                    grid = dgvMeldeTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvMeldeTexte = grid;
                }
                else if (e.KeyCode == Keys.V)
                {
                    dgvMeldeTexte.EndEdit();
                    PasteFromClipBoardToGrid();
                }
                else if (e.KeyCode == Keys.X)
                {
                    grid = dgvMeldeTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvMeldeTexte = grid;
                    foreach (DataGridViewCell c in dgvMeldeTexte.SelectedCells)
                    {
                        c.Value = "";
                    }
                }
                else if (e.KeyCode == Keys.Home)
                {
                    DataGridView senderGrid = (DataGridView)sender;
                    senderGrid.FirstDisplayedScrollingRowIndex = 0;
                    senderGrid.CurrentCell = senderGrid.Rows[0].Cells[0];
                }
                else if (e.KeyCode == Keys.End)
                {
                    DataGridView senderGrid = (DataGridView)sender;
                    senderGrid.CurrentCell = senderGrid.Rows[senderGrid.Rows.Count - 1].Cells[0];
                }
                else if (e.KeyCode == Keys.F)
                {
                    if (m_searchWindow == null || m_searchWindow.IsDisposed)
                    {
                        grid = dgvMeldeTexte;
                        m_searchWindow = new frmSearch(ref grid, true);
                        dgvMeldeTexte = grid;
                        m_searchWindow.Show();
                    }
                }
            }
            else if ((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
            {
                if (e.KeyCode == Keys.Insert)
                {
                    PasteFromClipBoardToGrid();
                }
                else if (e.KeyCode == Keys.Delete)
                {
                    grid = dgvMeldeTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvMeldeTexte = grid;
                    foreach (DataGridViewCell c in dgvMeldeTexte.SelectedCells)
                    {
                        c.Value = "";
                    }
                }
            }
            else if (e.KeyCode == Keys.Delete)
            {
                foreach (DataGridViewCell c in dgvMeldeTexte.SelectedCells)
                {
                    c.Value = "";
                }
            }
        }

        // Einfügen aus der Zwischenablage
        private void PasteFromClipBoardToGrid()
        {
            try
            {
                int originalCellColumnIndex = dgvMeldeTexte.CurrentCell.ColumnIndex;
                int originalCellRowIndex = dgvMeldeTexte.CurrentCell.RowIndex;
                string clipboardText = Clipboard.GetText();
                string[] lines = (clipboardText.EndsWith("\r\n") ? clipboardText.Substring(0, clipboardText.Length - 2) : clipboardText).Split('\r');
                int i;
                for (i = 0; i <= lines.Length - 1; i++)
                {
                    string[] cells = lines[i].Split('\t');
                    int j;
                    for (j = 0; j <= cells.Length - 1; j++)
                    {
                        if (originalCellColumnIndex + j <= dgvMeldeTexte.ColumnCount - 3 && originalCellRowIndex + i <= dgvMeldeTexte.RowCount - 1)
                        {
                            if (originalCellColumnIndex + j == dgvMeldeTexte.ColumnCount - 3)
                            {
                                string sPicture = cells[j].Trim();
                                if (Strings.Left(sPicture, 7) != "Picture")
                                {
                                    sPicture = "Picture " + sPicture;
                                }
                                    
                                sMeldeExtra[originalCellRowIndex + i] = sPicture;
                                dgvMeldeTexte[originalCellColumnIndex + j, originalCellRowIndex + i].Value = GetPictureNameFromExtra(sPicture);
                            }
                            else
                            {
                                dgvMeldeTexte[originalCellColumnIndex + j, originalCellRowIndex + i].Value = cells[j].Trim();
                            }
                        }
                        else if (GlobalFile.IsPVString(cells[j].Trim()))
                        {
                            dgvMeldeTexte[originalCellColumnIndex + j, originalCellRowIndex + i].Value = cells[j].Trim();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void dgvMeldeTexte_MouseMove(System.Object sender, MouseEventArgs e)
        {
            if (PerformingDragDrop)
            {
                ht = dgvMeldeTexte.HitTest(PointToClient(Control.MousePosition).X - dgvMeldeTexte.Left, PointToClient(Control.MousePosition).Y - dgvMeldeTexte.Top);
                if (ht.ColumnIndex > -1 && ht.RowIndex > -1 && ht != DataGridView.HitTestInfo.Nowhere)
                {
                    dgvMeldeTexte.CurrentCell = dgvMeldeTexte[ht.ColumnIndex, ht.RowIndex];
                }
            }
        }

        private void dgvMeldeTexte_DragEnter(System.Object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void dgvMeldeTexte_DragDrop(System.Object sender, DragEventArgs e)
        {
            PerformingDragDrop = false;
            var idrag = Conversions.ToString(e.Data.GetData(DataFormats.Text));
            if (idrag != null)
            {
                var pt = dgvMeldeTexte.PointToClient(new Point(e.X, e.Y));
                DataGridView.HitTestInfo ht;
                try
                {
                    ht = dgvMeldeTexte.HitTest(pt.X, pt.Y);
                    int sourcecol = ht.ColumnIndex;
                    int sourcerow = ht.RowIndex;
                    string[] lines = idrag.Split('\r');
                    int i;
                    for (i = 0; i <= lines.Length - 1; i++)
                    {
                        string[] cells = lines[i].Split('\t');
                        int j;
                        for (j = 0; j <= cells.Length - 1; j++)
                        {
                            if (sourcecol + j <= dgvMeldeTexte.ColumnCount - 4 && sourcerow + i <= dgvMeldeTexte.RowCount - 1)
                            {
                                var text = cells[j].Trim();
                                if (Strings.InStr(text, "VDF_INSERT;") > 0)
                                {
                                    string[] arr = Strings.Split(text, ";");
                                    if (arr.Length > 0 & arr.Length >= 2)
                                    {
                                        text = arr[2];
                                    }
                                }
                                dgvMeldeTexte.Rows[(int)dgvMeldeTexte.HitTest(pt.X, pt.Y).RowIndex + i].Cells[dgvMeldeTexte.HitTest(pt.X, pt.Y).ColumnIndex + j].Value = text;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                }
            }
        }

        //Löscht Zelleninhalte
        private void DeleteToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            foreach (DataGridViewCell c in dgvMeldeTexte.SelectedCells)
            {
                c.Value = "";
            }
        }

        //Schneidet Zelleninhalte aus
        private void CutToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            DataGridView grid = dgvMeldeTexte;
            GlobalFile.copyFromGridToClipBoard(ref grid);
            dgvMeldeTexte = grid;
            foreach (DataGridViewCell c in dgvMeldeTexte.SelectedCells)
            {
                c.Value = "";
            }
        }

        private void btnDeleteRows_Click(System.Object sender, EventArgs e)
        {
            // Erst einmal schauen welchen der Zeilenbreich überstichn wird
            int StartZeile = int.MaxValue;
            int EndZeile = int.MinValue;
            if (dgvMeldeTexte.IsCurrentCellInEditMode)
            {
                dgvMeldeTexte.EndEdit();
                dgvMeldeTexte.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
            foreach (DataGridViewCell c in dgvMeldeTexte.SelectedCells)
            {
                if (c.RowIndex < StartZeile)
                {
                    StartZeile = c.RowIndex;
                }
                if (c.RowIndex > EndZeile)
                {
                    EndZeile = c.RowIndex;
                }
            }

            // Zeilen die leer sind sind per Definition nicht zu löschen,
            // also Feststellen ob ein Inhalt da ist.
            var gooddelete = true;
            int i;
            int j;
            for (i = StartZeile; i <= EndZeile; i++)
            {
                for (j = 0; j <= dgvMeldeTexte.ColumnCount - 4; j++)
                {
                    if (dgvMeldeTexte[j, i].Value != null && dgvMeldeTexte[j, i].Value.ToString() != "")
                    {
                        gooddelete = false;
                        break;
                    }
                }
            }
            if (gooddelete == true)
            {
                return;
            }
            MsgBoxResult iR;
            if (StartZeile == EndZeile)
            {
                iR = (MsgBoxResult)Interaction.MsgBox(GlobalFile.Language.GetString("*DeleteTextLine").Replace("XXX", (StartZeile + 1).ToString()), MsgBoxStyle.YesNo | MsgBoxStyle.Question);
            }
            else
            {
                string sExtra = GlobalFile.Language.GetString("*DeleteTextLines").Replace("XXX", (StartZeile + 1).ToString()).Replace("YYY", (EndZeile + 1).ToString());
                iR = (MsgBoxResult)Interaction.MsgBox(sExtra, MsgBoxStyle.YesNo | MsgBoxStyle.Question);
            }
            if (iR == MsgBoxResult.Yes)
            {
                for (i = StartZeile; i <= EndZeile; i++)
                {
                    for (j = 0; j <= dgvMeldeTexte.ColumnCount - 4; j++)
                    {
                        dgvMeldeTexte[j, i].Value = "";
                    }
                }
            }
        }

        private void btnAddLang_Click(System.Object sender, EventArgs e)
        {
            // Anzahl Sprachen + 1
            setCol(dgvMeldeTexte.Columns.Count + 1, false);
            //Farben setzen
            setRowColors();
        }

        private void btnRemoveLang_Click(System.Object sender, EventArgs e)
        {
            // Anzahl Sprachen - 1
            setCol(dgvMeldeTexte.Columns.Count - 1, false);
        }


        private void btnSearchText_Click(System.Object sender, EventArgs e)
        {
            if (m_searchWindow == null || m_searchWindow.IsDisposed)
            {
                DataGridView grid = dgvMeldeTexte;
                m_searchWindow = new frmSearch(ref grid, true);
                dgvMeldeTexte = grid;
                m_searchWindow.Show();
            }
        }


        private void txtGoTo_KeyPress(System.Object sender, KeyPressEventArgs e)
        {
            int keyAscii = Strings.Asc(e.KeyChar);
            if (keyAscii >= 48 && keyAscii <= 57 || keyAscii == 8)
            {
            }
            else
            {
                e.Handled = true;
            }
        }


        private void txtGoTo_TextChanged(System.Object sender, EventArgs e)
        {
            int col = 0;
            if (dgvMeldeTexte.CurrentCell != null)
            {
                col = dgvMeldeTexte.CurrentCell.ColumnIndex;
            }

            if (txtGoTo.Text != "")
            {
                int gotoR = Conversions.ToInteger(txtGoTo.Text);
                if (gotoR > 0 && gotoR <= dgvMeldeTexte.RowCount)
                {
                    dgvMeldeTexte.CurrentCell = dgvMeldeTexte[col, gotoR - 1];
                }
            }
        }

        private void FrmVDFGruppeSiemensStep7ToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            if (this.dgvMeldeTexte.CurrentCell == null)
            {
                this.dgvMeldeTexte.CurrentCell = this.dgvMeldeTexte[0, 0];
            }
            GlobalFile.Show_S7_Projekt_ITEM_Browser();
        }

        private void FrmVDFGruppeOPCBrowserToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            if (this.dgvMeldeTexte.CurrentCell == null)
            {
                this.dgvMeldeTexte.CurrentCell = this.dgvMeldeTexte[0, 0];
            }
            GlobalFile.Show_OPC_ITEM_Browser();
        }

        private void FrmVDFGruppeCodeSysToolStripMenuItem_Click(System.Object sender, EventArgs e)
        {
            if (this.dgvMeldeTexte.CurrentCell == null)
            {
                this.dgvMeldeTexte.CurrentCell = this.dgvMeldeTexte[0, 0];
            }
            GlobalFile.Show_CODESYS_Projekt_ITEM_Browser();
        }

        private void dgvMeldeTexte_EditingControlShowing(System.Object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            // Hier PVs und Bildaufrufe auswählen
            // Textboxen
            if (e.Control != null && e.Control is DataGridViewTextBoxEditingControl && dgvMeldeTexte.CurrentCell.RowIndex >= 0)
            {
                if (dgvMeldeTexte.CurrentCell.ColumnIndex >= dgvMeldeTexte.ColumnCount - 2)
                {
                    if (!GlobalFile.EditingPanel(dgvMeldeTexte).Controls.ContainsKey("btnVDF"))
                    {
                        btnVDF.Dock = DockStyle.Right;
                        btnVDF.TextAlign = ContentAlignment.TopCenter;
                        btnVDF.Font = new Font(FontFamily.GenericSansSerif, 6.0f);
                        btnVDF.Name = "btnVDF";
                        btnVDF.Text = "VDF";
                        btnVDF.BackColor = Color.FromKnownColor(KnownColor.Control);
                        btnVDF.Width = 30;
                        GlobalFile.EditingPanel(dgvMeldeTexte).Controls.Add(btnVDF);
                        btnVDF.Click -= new System.EventHandler(SelectPVFromVDF);
                        btnVDF.Click += new System.EventHandler(SelectPVFromVDF);
                        btnVDF.BringToFront();
                    }
                    btnVDF.Visible = true;
                }
                else if (GlobalFile.EditingPanel(dgvMeldeTexte).Controls.ContainsKey("btnExtra"))
                {
                    btnVDF.Visible = false;
                }

                if (dgvMeldeTexte.CurrentCell.ColumnIndex == dgvMeldeTexte.ColumnCount - 3)
                {
                    SelectPicture();
                }

            }

        }

        public void SelectPicture()
        {
            var sAufruf = "";
            if ((dgvMeldeTexte.CurrentCell == null))
            {
                return;
            }

            if (dgvMeldeTexte.CurrentCell.ColumnIndex != dgvMeldeTexte.ColumnCount - 3)
            {
                return;
            }

            sAufruf = sMeldeExtra[dgvMeldeTexte.CurrentCell.RowIndex];
            var chn = "Picture ";

            if (Strings.Left(sAufruf, 8) == chn)
            {
                sAufruf = Strings.Right(sAufruf, sAufruf.Length - 8);
            }
            else
            {
                sAufruf = "";
            }

            var frm = new frmBildaufruf_Meldesystem(sAufruf);
            int left = Left + 40;
            int top = Top + 40;
            frm.Left = left;
            frm.Top = top;
            if (frm.ShowDialog() == DialogResult.OK)
            {
                var bildnr = "";
                bildnr = frm.Aufruf;
                if (bildnr != null && bildnr.Length > 0)
                {
                    sMeldeExtra[dgvMeldeTexte.CurrentCell.RowIndex] = chn + bildnr;
                    dgvMeldeTexte.CurrentCell.Value = GetPictureNameFromExtra(bildnr);
                }
                else
                {
                    sMeldeExtra[dgvMeldeTexte.CurrentCell.RowIndex] = "";
                    dgvMeldeTexte.CurrentCell.Value = "";
                }

                dgvMeldeTexte.RefreshEdit();
                dgvMeldeTexte.CurrentCell.Selected = false;
            }
            frm.Dispose();
            dgvMeldeTexte.CurrentCell = null;
            DummyTextbox.Focus();
        }

        private void SelectPVFromVDF(System.Object sender, EventArgs e)
        {
            var pvRestriction = new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.WordSelection);
            var f = new frmVDFGruppe(pvRestriction, 1);
            if (f.ShowDialog() == DialogResult.OK)
            {
                dgvMeldeTexte.CurrentCell.Value = new PVADR((int)f.ActualPV.GR, (int)f.ActualPV.PV, 0, (int)f.ActualPV.BitAnzahl, 0);
                dgvMeldeTexte.EndEdit();
            }
            f.Dispose();
        }

        private void dgvMeldeTexte_CellEndEdit(System.Object sender, DataGridViewCellEventArgs e)
        {
            // Validierung verschiedener Werte
            if (e.RowIndex >= 0 && e.ColumnIndex >= dgvMeldeTexte.ColumnCount - 2)
            {
                if (dgvMeldeTexte[e.ColumnIndex, e.RowIndex].Value is string)
                {
                    var adr = new PVADR(Conversions.ToString(dgvMeldeTexte[e.ColumnIndex, e.RowIndex].Value));
                    if (adr.isValid(new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.WordSelection)))
                    {
                        dgvMeldeTexte[e.ColumnIndex, e.RowIndex].Value = adr;
                    }
                    else
                    {
                        dgvMeldeTexte[e.ColumnIndex, e.RowIndex].Value = new PVADR(0, 0, 0, 0, 0);
                    }
                }
                else if (dgvMeldeTexte[e.ColumnIndex, e.RowIndex].Value is PVADR)
                {
                    // Nichts zu tun
                }
            }
        }

        public frmMeldetexte()
        {
            FormClosing += new FormClosingEventHandler(frmMeldetexte_FormClosing);
            this.KeyUp += new KeyEventHandler(frmMeldetexte_KeyUp);
            Load += new EventHandler(frmMeldetexte_Load);
            this.KeyDown += new KeyEventHandler(frmMeldetexte_KeyDown);
            InitializeComponent();
            if (GlobalFile.glbProject.MeldeBits_PV != null)
            {
                m_meldePV = new PVADR((int)GlobalFile.glbProject.MeldeBits_PV.GR, (int)GlobalFile.glbProject.MeldeBits_PV.PV, (int)GlobalFile.glbProject.MeldeBits_PV.Offset, (int)GlobalFile.glbProject.MeldeBits_PV.BitAnzahl, 0);
            }
            else
            {
                m_meldePV = new PVADR(0, 0, 0, 1, 0);
            }
            lblMeldeBit.Text = m_meldePV.ToString();
            maxanzahl = 4096;
            if (GlobalFile.glbProject.MeldeBits_PV != null && GlobalFile.glbProject.MeldeBits_PV.BitAnzahl > maxanzahl)
            {
                maxanzahl = GlobalFile.glbProject.MeldeBits_PV.BitAnzahl;
            }
        }

        public frmMeldetexte(PVADR meldePV)
        {
            FormClosing += new FormClosingEventHandler(frmMeldetexte_FormClosing);
            this.KeyUp += new KeyEventHandler(frmMeldetexte_KeyUp);
            Load += new EventHandler(frmMeldetexte_Load);
            this.KeyDown += new KeyEventHandler(frmMeldetexte_KeyDown);
            InitializeComponent();
            m_meldePV = new PVADR((int)meldePV.GR, (int)meldePV.PV, 0, 1, 0);
            maxanzahl = meldePV.BitAnzahl;
            lblMeldeBit.Text = m_meldePV.ToString();
        }

        private void frmMeldetexte_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                if (this.dgvMeldeTexte.IsCurrentCellInEditMode)
                {
                    // Edit does not cancel...
                    e.Handled = true;
                    this.dgvMeldeTexte.EndEdit();
                }
                else
                {
                    e.Handled = true;
                    this.Close();
                }
            }
        }

       
        private void btnImportTexts_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = null;
            StreamReader sr = null;
            string sLine = null;
            string[] iTokens = null;
            try
            {

                dlg = new OpenFileDialog();
                dlg.Filter = "*.csv|*.csv";
                dlg.Multiselect = false;
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    if (dlg.FileName != null)
                    {
                        if (File.Exists(dlg.FileName) == true)
                        {
                            int linecount = 0;
                            int colcount = dgvMeldeTexte.ColumnCount - 2;
                            sr = new StreamReader(dlg.FileName, System.Text.Encoding.Unicode);
                            while (sr.Peek() >= 0)
                            {
                                sLine = sr.ReadLine();
                                if (linecount > 0 && sLine != null && sLine != "")
                                {
                                    iTokens = sLine.Split(';');
                                    int iNr;
                                    if (iTokens != null && iTokens.Length > 1 && int.TryParse(iTokens[0], out iNr) && (iNr >= 1 && iNr <= maxanzahl))
                                    {
                                        if (iNr > dgvMeldeTexte.RowCount)
                                        {
                                            dgvMeldeTexte.RowCount = iNr;
                                        }
                                        int iCol;
                                        for (iCol = 1; iCol <= Math.Min(iTokens.Length, colcount) - 1; iCol++)
                                        {
                                            dgvMeldeTexte[iCol - 1, iNr - 1].Value = iTokens[iCol];
                                        }
                                    }
                                }
                                linecount += 1;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            finally
            {
                sLine = null;
                iTokens = null;
                if ((dlg != null))
                {
                    dlg.Dispose();
                    dlg = null;
                }
                if ((sr != null))
                {
                    sr.Close();
                    sr.Dispose();
                    sr = null;
                }
            }
        }

        private void btnExportTexts_Click(object sender, EventArgs e)
        {
            SaveFileDialog dlg = null;
            StreamWriter sw = null;
            try
            {
                if ((m_textChanged))
                {
                    SaveChanges();
                }
                dlg = new SaveFileDialog();
                dlg.FileName = "LanneTec_Meldetexte_" + DateTime.Now.ToString("yyyy_MM_dd") + ".csv";
                dlg.Filter = "(*.csv)|*.csv";
                dlg.OverwritePrompt = true;
                dlg.ValidateNames = true;
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    if (dlg.FileName != null && dlg.FileName != "")
                    {
                        sw = new StreamWriter(dlg.FileName, false, System.Text.Encoding.Unicode);
                        sw.Write("TextNo");
                        int iLength;
                        for (iLength = 0; iLength <= GlobalFile.glbProject.LanguageCount - 1; iLength++)
                        {
                            sw.Write(";Language_" + (iLength + 1).ToString());
                        }
                        sw.WriteLine();
                        DataGridView iGrid = dgvMeldeTexte as DataGridView;
                        int iRow;
                        for (iRow = 0; iRow <= dgvMeldeTexte.RowCount - 1; iRow++)
                        {
                            bool line = false;
                            int iTextCol;
                            for (iTextCol = 0; iTextCol <= dgvMeldeTexte.ColumnCount - 4; iTextCol++)
                            {
                                if (iGrid[iTextCol, iRow].Value != null && iGrid[iTextCol, iRow].Value.ToString() != "")
                                {
                                    line = true;
                                    break;
                                }
                            }
                            if (line == true)
                            {
                                sw.Write((iRow + 1).ToString());
                                int iCol;
                                for (iCol = 0; iCol <= dgvMeldeTexte.ColumnCount - 4; iCol++)
                                {
                                    sw.Write(";");
                                    if (iGrid[iCol, iRow].Value != null)
                                    {
                                        sw.Write(iGrid[iCol, iRow].Value.ToString());
                                    }
                                }
                                sw.WriteLine();
                            }
                        }
                        iGrid = null;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
            finally
            {
                if ((dlg != null))
                {
                    dlg.Dispose();
                    dlg = null;
                }
                if ((sw != null))
                {
                    sw.Close();
                    sw.Dispose();
                    sw = null;
                }

            }
        }

        private void ToolStripDropDownButton1_Click(object sender, EventArgs e)
        {

        }

        private void FrmVDFGruppeExportXLSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Liest die Texte des Grids in ein Array aus Listen ein. Array: Sprache. List: Text je Meldebit
            List<string>[] langArr = new List<string>[255 + 1];
            for (var iRow = 0; iRow <= dgvMeldeTexte.RowCount - 1; iRow++)
            {
                for (var iCol = 0; iCol <= dgvMeldeTexte.ColumnCount - 4; iCol++)
                {
                    try
                    {
                        string cellVal = string.Empty;
                        if ((dgvMeldeTexte.Rows[iRow] != null) && (dgvMeldeTexte.Rows[iRow].Cells[iCol] != null) && (dgvMeldeTexte.Rows[iRow].Cells[iCol].Value != null))
                        {
                            cellVal = dgvMeldeTexte.Rows[iRow].Cells[iCol].Value.ToString();
                        }
                        if (langArr[iCol] == null)
                            langArr[iCol] = new List<string>();
                        langArr[iCol].Add(cellVal);
                    }
                    catch (Exception exc)
                    {
                    }

                }

            }
            var languageexport = new frmExportTexte(langArr);
            languageexport.ShowDialog();       
        }

        private void FrmVDFGruppeImportXLSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Liest die Texte des Grids in ein Array aus Listen ein. Array: Sprache. List: Text je Meldebit
            List<string>[] langArr = new List<string>[255+1];
            for (var iRow = 0; iRow <= dgvMeldeTexte.RowCount - 1; iRow++)
            {
                for (var iCol = 0; iCol <= dgvMeldeTexte.ColumnCount - 4; iCol++)
                {
                    try
                    {
                        string cellVal = string.Empty;
                        if ((dgvMeldeTexte.Rows[iRow] != null) && (dgvMeldeTexte.Rows[iRow].Cells[iCol] != null) && (dgvMeldeTexte.Rows[iRow].Cells[iCol].Value != null))
                        {
                            cellVal = dgvMeldeTexte.Rows[iRow].Cells[iCol].Value.ToString();
                        }
                        if (langArr[iCol] == null)
                            langArr[iCol] = new List<string>();
                        langArr[iCol].Add(cellVal);
                    }
                    catch (Exception exc)
                    {
                    }

                }

            }

            var languageimport = new frmImportTexte(langArr);
            languageimport.Show();
            lang = dgvMeldeTexte.Columns.Count - 3;
            dgvMeldeTexte.AllowDrop = true;
            setRowColors();
        }

        private void dgvMeldeTexte_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {        
        }
    }
}
