using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmOnlineTexte : System.Windows.Forms.Form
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

        private System.ComponentModel.IContainer components;

        //Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        //Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        //Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOnlineTexte));
            this.btnOK = new System.Windows.Forms.Button();
            this.KopierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.EinfügenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.conMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnCancel = new System.Windows.Forms.Button();
            this.clmLanguage1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvOnlineTexte = new System.Windows.Forms.DataGridView();
            this.clmLanguage2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmLanguage3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tlsMenu = new System.Windows.Forms.ToolStrip();
            this.btnAddLang = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveLang = new System.Windows.Forms.ToolStripButton();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.lblGoTo = new System.Windows.Forms.ToolStripLabel();
            this.txtGoTo = new System.Windows.Forms.ToolStripTextBox();
            this.btnDeleteRows = new System.Windows.Forms.ToolStripButton();
            this.ToolStripDropDownButton1 = new System.Windows.Forms.ToolStripDropDownButton();
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeCodeSysToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnSearchText = new System.Windows.Forms.ToolStripButton();
            this.conMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.dgvOnlineTexte).BeginInit();
            this.tlsMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(454, 436);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 24;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // KopierenToolStripMenuItem
            // 
            this.KopierenToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("KopierenToolStripMenuItem.Image")));
            this.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
            this.KopierenToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.KopierenToolStripMenuItem.Text = "*Copy";
            // 
            // EinfügenToolStripMenuItem
            // 
            this.EinfügenToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("EinfügenToolStripMenuItem.Image")));
            this.EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
            this.EinfügenToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.EinfügenToolStripMenuItem.Text = "*Paste";
            // 
            // conMenu
            // 
            this.conMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.KopierenToolStripMenuItem,
            this.CutToolStripMenuItem,
            this.EinfügenToolStripMenuItem,
            this.ToolStripSeparator1,
            this.DeleteToolStripMenuItem});
            this.conMenu.Name = "conMenu";
            this.conMenu.Size = new System.Drawing.Size(123, 98);
            // 
            // CutToolStripMenuItem
            // 
            this.CutToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("CutToolStripMenuItem.Image")));
            this.CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            this.CutToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.CutToolStripMenuItem.Text = "*Cut";
            // 
            // ToolStripSeparator1
            // 
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new System.Drawing.Size(119, 6);
            // 
            // DeleteToolStripMenuItem
            // 
            this.DeleteToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("DeleteToolStripMenuItem.Image")));
            this.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            this.DeleteToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.DeleteToolStripMenuItem.Text = "*Delete";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(568, 436);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 25;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // clmLanguage1
            // 
            this.clmLanguage1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmLanguage1.HeaderText = "Sprache1";
            this.clmLanguage1.Name = "clmLanguage1";
            this.clmLanguage1.Width = 200;
            // 
            // dgvOnlineTexte
            // 
            this.dgvOnlineTexte.AllowDrop = true;
            this.dgvOnlineTexte.AllowUserToAddRows = false;
            this.dgvOnlineTexte.AllowUserToResizeRows = false;
            this.dgvOnlineTexte.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            this.dgvOnlineTexte.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.dgvOnlineTexte.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvOnlineTexte.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmLanguage1,
            this.clmLanguage2,
            this.clmLanguage3});
            this.dgvOnlineTexte.Location = new System.Drawing.Point(0, 27);
            this.dgvOnlineTexte.Name = "dgvOnlineTexte";
            this.dgvOnlineTexte.RowHeadersWidth = 60;
            this.dgvOnlineTexte.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvOnlineTexte.RowTemplate.Height = 17;
            this.dgvOnlineTexte.Size = new System.Drawing.Size(682, 403);
            this.dgvOnlineTexte.TabIndex = 19;
            // 
            // clmLanguage2
            // 
            this.clmLanguage2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmLanguage2.HeaderText = "Sprache 2";
            this.clmLanguage2.Name = "clmLanguage2";
            this.clmLanguage2.Width = 200;
            // 
            // clmLanguage3
            // 
            this.clmLanguage3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.clmLanguage3.HeaderText = "Sprache 3";
            this.clmLanguage3.Name = "clmLanguage3";
            this.clmLanguage3.Width = 200;
            // 
            // tlsMenu
            // 
            this.tlsMenu.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tlsMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddLang,
            this.btnRemoveLang,
            this.ToolStripSeparator2,
            this.lblGoTo,
            this.txtGoTo,
            this.btnDeleteRows,
            this.ToolStripDropDownButton1,
            this.btnSearchText});
            this.tlsMenu.Location = new System.Drawing.Point(0, 0);
            this.tlsMenu.Name = "tlsMenu";
            this.tlsMenu.Size = new System.Drawing.Size(682, 25);
            this.tlsMenu.TabIndex = 28;
            this.tlsMenu.Text = "ToolStrip1";
            // 
            // btnAddLang
            // 
            this.btnAddLang.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnAddLang.Image = global::ValvoTra.My.Resources.Resources.AddLanguage;
            this.btnAddLang.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddLang.Name = "btnAddLang";
            this.btnAddLang.Size = new System.Drawing.Size(23, 22);
            this.btnAddLang.Text = "ToolStripButton1";
            // 
            // btnRemoveLang
            // 
            this.btnRemoveLang.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnRemoveLang.Image = global::ValvoTra.My.Resources.Resources.RemoveLanguage;
            this.btnRemoveLang.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveLang.Name = "btnRemoveLang";
            this.btnRemoveLang.Size = new System.Drawing.Size(23, 22);
            this.btnRemoveLang.Text = "ToolStripButton2";
            // 
            // ToolStripSeparator2
            // 
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // lblGoTo
            // 
            this.lblGoTo.Name = "lblGoTo";
            this.lblGoTo.Size = new System.Drawing.Size(57, 22);
            this.lblGoTo.Text = "*GoToLine";
            // 
            // txtGoTo
            // 
            this.txtGoTo.MaxLength = 4;
            this.txtGoTo.Name = "txtGoTo";
            this.txtGoTo.Size = new System.Drawing.Size(50, 25);
            // 
            // btnDeleteRows
            // 
            this.btnDeleteRows.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.btnDeleteRows.Image = ((System.Drawing.Image)(resources.GetObject("btnDeleteRows.Image")));
            this.btnDeleteRows.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnDeleteRows.Name = "btnDeleteRows";
            this.btnDeleteRows.Size = new System.Drawing.Size(101, 22);
            this.btnDeleteRows.Text = "*btnDeleteRow";
            // 
            // ToolStripDropDownButton1
            // 
            this.ToolStripDropDownButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripDropDownButton1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem,
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem,
            this.FrmVDFGruppeCodeSysToolStripMenuItem});
            this.ToolStripDropDownButton1.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripDropDownButton1.Image")));
            this.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1";
            this.ToolStripDropDownButton1.Size = new System.Drawing.Size(140, 22);
            this.ToolStripDropDownButton1.Text = "*frmVDF_importTexts";
            // 
            // FrmVDFGruppeSiemensStep7ToolStripMenuItem
            // 
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem.Name = "FrmVDFGruppeSiemensStep7ToolStripMenuItem";
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem.Size = new System.Drawing.Size(234, 22);
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem.Text = "*frmVDFGruppe_SiemensStep7";
            // 
            // FrmVDFGruppeOPCBrowserToolStripMenuItem
            // 
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem.Name = "FrmVDFGruppeOPCBrowserToolStripMenuItem";
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem.Size = new System.Drawing.Size(234, 22);
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem.Text = "*frmVDFGruppe_OPCBrowser";
            // 
            // FrmVDFGruppeCodeSysToolStripMenuItem
            // 
            this.FrmVDFGruppeCodeSysToolStripMenuItem.Name = "FrmVDFGruppeCodeSysToolStripMenuItem";
            this.FrmVDFGruppeCodeSysToolStripMenuItem.Size = new System.Drawing.Size(234, 22);
            this.FrmVDFGruppeCodeSysToolStripMenuItem.Text = "*frmVDFGruppe_CodeSys";
            // 
            // btnSearchText
            // 
            this.btnSearchText.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.btnSearchText.Image = global::ValvoTra.My.Resources.Resources.BINOCULR;
            this.btnSearchText.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnSearchText.Name = "btnSearchText";
            this.btnSearchText.Size = new System.Drawing.Size(82, 22);
            this.btnSearchText.Text = "*frmSearch";
            // 
            // frmOnlineTexte
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(682, 470);
            this.Controls.Add(this.tlsMenu);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.dgvOnlineTexte);
            this.Controls.Add(this.btnOK);
            this.KeyPreview = true;
            this.Name = "frmOnlineTexte";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "Texte - Onlinemodul";
            this.conMenu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.dgvOnlineTexte).EndInit();
            this.tlsMenu.ResumeLayout(false);
            this.tlsMenu.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        private Button _btnOK;

        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(btnOK_Click);
                if (_btnOK != null)
                {
                    _btnOK.Click -= eventHandler;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += eventHandler;
                }
            }
        }

        private ToolStripMenuItem _KopierenToolStripMenuItem;

        internal virtual ToolStripMenuItem KopierenToolStripMenuItem
        {
            get
            {
                return _KopierenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(KopierenToolStripMenuItem_Click);
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click -= eventHandler;
                }

                _KopierenToolStripMenuItem = value;
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        private ToolStripMenuItem _EinfügenToolStripMenuItem;

        internal virtual ToolStripMenuItem EinfügenToolStripMenuItem
        {
            get
            {
                return _EinfügenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(EinfügenToolStripMenuItem_Click);
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click -= eventHandler;
                }

                _EinfügenToolStripMenuItem = value;
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        private ContextMenuStrip _conMenu;

        internal virtual ContextMenuStrip conMenu
        {
            get
            {
                return _conMenu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _conMenu = value;
            }
        }

        private Button _btnCancel;

        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(btnCancel_Click);
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= eventHandler;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += eventHandler;
                }
            }
        }

        private DataGridViewTextBoxColumn _clmLanguage1;

        internal virtual DataGridViewTextBoxColumn clmLanguage1
        {
            get
            {
                return _clmLanguage1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmLanguage1 = value;
            }
        }

        private DataGridView _dgvOnlineTexte;

        internal virtual DataGridView dgvOnlineTexte
        {
            get
            {
                return _dgvOnlineTexte;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyEventHandler keyEventHandler = new KeyEventHandler(dgvOnlineTexte_KeyDown);
                DragEventHandler dragEventHandler = new DragEventHandler(dgvOnlineTexte_DragEnter);
                DragEventHandler dragEventHandler1 = new DragEventHandler(dgvOnlineTexte_DragDrop);
                MouseEventHandler mouseEventHandler = new MouseEventHandler(dgvOnlineTexte_MouseUp);
                MouseEventHandler mouseEventHandler1 = new MouseEventHandler(dgvTexte_MouseDown);
                MouseEventHandler mouseEventHandler2 = new MouseEventHandler(dgvOnlineTexte_MouseMove);
                if (_dgvOnlineTexte != null)
                {
                    _dgvOnlineTexte.KeyDown -= keyEventHandler;
                    _dgvOnlineTexte.DragEnter -= dragEventHandler;
                    _dgvOnlineTexte.DragDrop -= dragEventHandler1;
                    _dgvOnlineTexte.MouseUp -= mouseEventHandler;
                    _dgvOnlineTexte.MouseDown -= mouseEventHandler1;
                    _dgvOnlineTexte.MouseMove -= mouseEventHandler2;
                }

                _dgvOnlineTexte = value;
                if (_dgvOnlineTexte != null)
                {
                    _dgvOnlineTexte.KeyDown += keyEventHandler;
                    _dgvOnlineTexte.DragEnter += dragEventHandler;
                    _dgvOnlineTexte.DragDrop += dragEventHandler1;
                    _dgvOnlineTexte.MouseUp += mouseEventHandler;
                    _dgvOnlineTexte.MouseDown += mouseEventHandler1;
                    _dgvOnlineTexte.MouseMove += mouseEventHandler2;
                }
            }
        }

        private DataGridViewTextBoxColumn _clmLanguage2;

        internal virtual DataGridViewTextBoxColumn clmLanguage2
        {
            get
            {
                return _clmLanguage2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmLanguage2 = value;
            }
        }

        private DataGridViewTextBoxColumn _clmLanguage3;

        internal virtual DataGridViewTextBoxColumn clmLanguage3
        {
            get
            {
                return _clmLanguage3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmLanguage3 = value;
            }
        }

        private ToolStripMenuItem _CutToolStripMenuItem;

        internal virtual ToolStripMenuItem CutToolStripMenuItem
        {
            get
            {
                return _CutToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(CutToolStripMenuItem_Click);
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click -= eventHandler;
                }

                _CutToolStripMenuItem = value;
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        private ToolStripSeparator _ToolStripSeparator1;

        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            get
            {
                return _ToolStripSeparator1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }

        private ToolStripMenuItem _DeleteToolStripMenuItem;

        internal virtual ToolStripMenuItem DeleteToolStripMenuItem
        {
            get
            {
                return _DeleteToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(DeleteToolStripMenuItem_Click);
                if (_DeleteToolStripMenuItem != null)
                {
                    _DeleteToolStripMenuItem.Click -= eventHandler;
                }

                _DeleteToolStripMenuItem = value;
                if (_DeleteToolStripMenuItem != null)
                {
                    _DeleteToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        private ToolStrip _tlsMenu;

        internal virtual ToolStrip tlsMenu
        {
            get
            {
                return _tlsMenu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _tlsMenu = value;
            }
        }

        private ToolStripButton _btnAddLang;

        internal virtual ToolStripButton btnAddLang
        {
            get
            {
                return _btnAddLang;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(btnAddLang_Click);
                if (_btnAddLang != null)
                {
                    _btnAddLang.Click -= eventHandler;
                }

                _btnAddLang = value;
                if (_btnAddLang != null)
                {
                    _btnAddLang.Click += eventHandler;
                }
            }
        }

        private ToolStripButton _btnRemoveLang;

        internal virtual ToolStripButton btnRemoveLang
        {
            get
            {
                return _btnRemoveLang;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(btnRemoveLang_Click);
                if (_btnRemoveLang != null)
                {
                    _btnRemoveLang.Click -= eventHandler;
                }

                _btnRemoveLang = value;
                if (_btnRemoveLang != null)
                {
                    _btnRemoveLang.Click += eventHandler;
                }
            }
        }

        private ToolStripLabel _lblGoTo;

        internal virtual ToolStripLabel lblGoTo
        {
            get
            {
                return _lblGoTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblGoTo = value;
            }
        }

        private ToolStripTextBox _txtGoTo;

        internal virtual ToolStripTextBox txtGoTo
        {
            get
            {
                return _txtGoTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(txtGoTo_TextChanged);
                KeyPressEventHandler keyPressEventHandler = new KeyPressEventHandler(txtGoTo_KeyPress);
                if (_txtGoTo != null)
                {
                    _txtGoTo.TextChanged -= eventHandler;
                    _txtGoTo.KeyPress -= keyPressEventHandler;
                }

                _txtGoTo = value;
                if (_txtGoTo != null)
                {
                    _txtGoTo.TextChanged += eventHandler;
                    _txtGoTo.KeyPress += keyPressEventHandler;
                }
            }
        }

        private ToolStripButton _btnSearchText;

        internal virtual ToolStripButton btnSearchText
        {
            get
            {
                return _btnSearchText;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(btnSearchText_Click);
                if (_btnSearchText != null)
                {
                    _btnSearchText.Click -= eventHandler;
                }

                _btnSearchText = value;
                if (_btnSearchText != null)
                {
                    _btnSearchText.Click += eventHandler;
                }
            }
        }

        private ToolStripButton _btnDeleteRows;

        internal virtual ToolStripButton btnDeleteRows
        {
            get
            {
                return _btnDeleteRows;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnDeleteRows = value;
            }
        }

        private ToolStripSeparator _ToolStripSeparator2;

        internal virtual ToolStripSeparator ToolStripSeparator2
        {
            get
            {
                return _ToolStripSeparator2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator2 = value;
            }
        }

        private ToolStripDropDownButton _ToolStripDropDownButton1;

        internal virtual ToolStripDropDownButton ToolStripDropDownButton1
        {
            get
            {
                return _ToolStripDropDownButton1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripDropDownButton1 = value;
            }
        }

        private ToolStripMenuItem _FrmVDFGruppeSiemensStep7ToolStripMenuItem;

        internal virtual ToolStripMenuItem FrmVDFGruppeSiemensStep7ToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeSiemensStep7ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(FrmVDFGruppeSiemensStep7ToolStripMenuItem_Click);
                if (_FrmVDFGruppeSiemensStep7ToolStripMenuItem != null)
                {
                    _FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click -= eventHandler;
                }

                _FrmVDFGruppeSiemensStep7ToolStripMenuItem = value;
                if (_FrmVDFGruppeSiemensStep7ToolStripMenuItem != null)
                {
                    _FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        private ToolStripMenuItem _FrmVDFGruppeOPCBrowserToolStripMenuItem;

        internal virtual ToolStripMenuItem FrmVDFGruppeOPCBrowserToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeOPCBrowserToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(FrmVDFGruppeOPCBrowserToolStripMenuItem_Click);
                if (_FrmVDFGruppeOPCBrowserToolStripMenuItem != null)
                {
                    _FrmVDFGruppeOPCBrowserToolStripMenuItem.Click -= eventHandler;
                }

                _FrmVDFGruppeOPCBrowserToolStripMenuItem = value;
                if (_FrmVDFGruppeOPCBrowserToolStripMenuItem != null)
                {
                    _FrmVDFGruppeOPCBrowserToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        private ToolStripMenuItem _FrmVDFGruppeCodeSysToolStripMenuItem;

        internal virtual ToolStripMenuItem FrmVDFGruppeCodeSysToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeCodeSysToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = new EventHandler(FrmVDFGruppeCodeSysToolStripMenuItem_Click);
                if (_FrmVDFGruppeCodeSysToolStripMenuItem != null)
                {
                    _FrmVDFGruppeCodeSysToolStripMenuItem.Click -= eventHandler;
                }

                _FrmVDFGruppeCodeSysToolStripMenuItem = value;
                if (_FrmVDFGruppeCodeSysToolStripMenuItem != null)
                {
                    _FrmVDFGruppeCodeSysToolStripMenuItem.Click += eventHandler;
                }
            }
        }
    }
}
