/*
 * Edits the project's info texts in a grid with one row per text number and one column per
 * language. Load copies GlobalFile.glbProject.InfoTextList into the cells, and SaveChanges writes
 * them back, first growing or trimming each field's per-language font list to the new column
 * count. Edits are tracked by m_textChanged, which a self-detaching CellValueChanged handler sets,
 * and closing with that flag set asks whether to discard the edits. Clipboard, drag-and-drop, CSV
 * and spreadsheet import, row clearing, search and text moving all act on the cells only, so the
 * project changes only through SaveChanges or the reset button's storeNotifications call. In mode
 * 1, clicking a row header saves and closes the form, leaving CurrentCell on that row.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmInfotexte : Form
    {
        /// <summary>
        /// Container that the designer registers the context menu with; Dispose releases it
        /// together with everything it holds.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// Backing fields for the designer controls. They are only assigned through the properties
        /// further down, whose setters attach and detach the event handlers.
        /// </summary>
        private Button _btnCancel;
        private Button _btnOK;
        private DataGridView _dgvInfoTexte;
        private ContextMenuStrip _conMenu;
        private ToolStripMenuItem _KopierenToolStripMenuItem;
        private ToolStripMenuItem _EinfügenToolStripMenuItem;
        private ToolStripMenuItem _CutToolStripMenuItem;
        private ToolStripSeparator _ToolStripSeparator1;
        private ToolStripMenuItem _DeleteToolStripMenuItem;
        private ToolStrip _tlsMenu;
        private ToolStripButton _btnAddLang;
        private ToolStripButton _btnRemoveLang;
        private ToolStripSeparator _ToolStripSeparator2;
        private ToolStripLabel _lblGoTo;
        private ToolStripTextBox _txtGoTo;
        private ToolStripButton _btnDeleteRows;
        private ToolStripButton _btnSearchText;
        private ToolStripDropDownButton _ToolStripDropDownButton1;
        private ToolStripMenuItem _FrmVDFGruppeSiemensStep7ToolStripMenuItem;
        private ToolStripMenuItem _FrmVDFGruppeOPCBrowserToolStripMenuItem;
        private ToolStripMenuItem _FrmVDFGruppeCodeSysToolStripMenuItem;
        private ToolStripButton _btnResetText;
        private ToolStripSeparator _ToolStripSeparator3;
        private ToolStripButton _btnExportUsedTexts;
        private ToolStripButton _btnImportUsedTexts;
        private ToolStripButton _btnMarkUsedTexts;
        private ToolStripSeparator _ToolStripSeparator4;
        private ToolStripMenuItem _FrmVDFGruppeExportXLSToolStripMenuItem;
        private ToolStripMenuItem _FrmVDFGruppeImportXLSToolStripMenuItem;
        private ToolStripButton _btnTextMove;

        /// <summary>
        /// Language column count that the project will have after saving. SaveChanges compares it
        /// with glbProject.LanguageCount to decide whether font entries are appended or trimmed,
        /// then stores it as the new LanguageCount.
        /// </summary>
        private int lang;
        /// <summary>
        /// Mode passed by the caller. Value 1 enables the reset button, disables adding and
        /// removing languages, and makes a row-header click save and close the form.
        /// </summary>
        private int m_Mode;
        /// <summary>
        /// Zero-based row index selected after loading. The constructor's selectedTextNr is stored
        /// here unchanged and ignored on Load when it falls outside the row range.
        /// </summary>
        private int m_start;
        /// <summary>
        /// Last hit-test result taken in MouseMove while dragging, in grid coordinates.
        /// </summary>
        private DataGridView.HitTestInfo ht;
        /// <summary>
        /// MouseMove follows the pointer with the current cell only while this is true. Load and
        /// DragDrop both set it to false.
        /// </summary>
        private bool performingDragDrop;
        /// <summary>
        /// Column (X) and row (Y) where the context-menu paste starts.
        /// </summary>
        private Point pasteCell;
        /// <summary>
        /// True once any cell value has changed since loading or the last SaveChanges. FormClosing,
        /// the Escape key and BuildUsedTextList check it.
        /// </summary>
        private bool m_textChanged;
        /// <summary>
        /// The single search window. It is reused while open, recreated once disposed, and closed
        /// on Escape or when this form closes.
        /// </summary>
        private frmSearch m_searchWindow;
        /// <summary>
        /// Set after the used rows have been colored, so later clicks on the mark button do
        /// nothing.
        /// </summary>
        private bool usedTextsMarked;
        /// <summary>
        /// Sorted, duplicate-free info-text numbers referenced by project fields. It is built on
        /// the first mark or export click and then kept for the rest of the form's lifetime.
        /// </summary>
        private List<int> allUsedTexts;

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block makes sure the base form is disposed even when disposing the
            // component container throws.
            try
            {
                // Only an explicit Dispose call (disposing true) releases the container; a
                // finalizer call skips managed cleanup.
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

        // Für Windows Form-Designer ist die folgende Prozedur erforderlich
        // Sie kann mit dem Windows Form-Designer modifiziert werden.  
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new ComponentResourceManager(typeof(frmInfotexte));
            dgvInfoTexte = new DataGridView();
            conMenu = new ContextMenuStrip(components);
            KopierenToolStripMenuItem = new ToolStripMenuItem();
            CutToolStripMenuItem = new ToolStripMenuItem();
            EinfügenToolStripMenuItem = new ToolStripMenuItem();
            ToolStripSeparator1 = new ToolStripSeparator();
            DeleteToolStripMenuItem = new ToolStripMenuItem();
            btnCancel = new Button();
            btnOK = new Button();
            tlsMenu = new ToolStrip();
            btnAddLang = new ToolStripButton();
            btnRemoveLang = new ToolStripButton();
            ToolStripSeparator2 = new ToolStripSeparator();
            lblGoTo = new ToolStripLabel();
            txtGoTo = new ToolStripTextBox();
            btnDeleteRows = new ToolStripButton();
            ToolStripDropDownButton1 = new ToolStripDropDownButton();
            FrmVDFGruppeSiemensStep7ToolStripMenuItem = new ToolStripMenuItem();
            FrmVDFGruppeOPCBrowserToolStripMenuItem = new ToolStripMenuItem();
            FrmVDFGruppeCodeSysToolStripMenuItem = new ToolStripMenuItem();
            FrmVDFGruppeImportXLSToolStripMenuItem = new ToolStripMenuItem();
            FrmVDFGruppeExportXLSToolStripMenuItem = new ToolStripMenuItem();
            btnSearchText = new ToolStripButton();
            btnResetText = new ToolStripButton();
            ToolStripSeparator3 = new ToolStripSeparator();
            btnTextMove = new ToolStripButton();
            btnExportUsedTexts = new ToolStripButton();
            btnImportUsedTexts = new ToolStripButton();
            btnMarkUsedTexts = new ToolStripButton();
            ToolStripSeparator4 = new ToolStripSeparator();
            ((ISupportInitialize)dgvInfoTexte).BeginInit();
            conMenu.SuspendLayout();
            tlsMenu.SuspendLayout();
            SuspendLayout();
            // 
            // dgvInfoTexte
            // 
            dgvInfoTexte.AllowDrop = true;
            dgvInfoTexte.AllowUserToResizeRows = false;
            dgvInfoTexte.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right));
            dgvInfoTexte.BorderStyle = BorderStyle.Fixed3D;
            dgvInfoTexte.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            dgvInfoTexte.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvInfoTexte.ContextMenuStrip = conMenu;
            dgvInfoTexte.Location = new Point(0, 28);
            dgvInfoTexte.Name = "dgvInfoTexte";
            dgvInfoTexte.RowHeadersWidth = 60;
            dgvInfoTexte.RowTemplate.Height = 17;
            dgvInfoTexte.Size = new Size(1070, 452);
            dgvInfoTexte.StandardTab = true;
            dgvInfoTexte.TabIndex = 1;
            // 
            // conMenu
            // 
            conMenu.Items.AddRange(new ToolStripItem[] { KopierenToolStripMenuItem, CutToolStripMenuItem, EinfügenToolStripMenuItem, ToolStripSeparator1, DeleteToolStripMenuItem });
            conMenu.Name = "conMenu";
            conMenu.Size = new Size(113, 98);
            // 
            // KopierenToolStripMenuItem
            // 
            KopierenToolStripMenuItem.Image = (Image)resources.GetObject("KopierenToolStripMenuItem.Image");
            KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
            KopierenToolStripMenuItem.Size = new Size(112, 22);
            KopierenToolStripMenuItem.Text = "*Copy";
            // 
            // CutToolStripMenuItem
            // 
            CutToolStripMenuItem.Image = (Image)resources.GetObject("CutToolStripMenuItem.Image");
            CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            CutToolStripMenuItem.Size = new Size(112, 22);
            CutToolStripMenuItem.Text = "*Cut";
            // 
            // EinfügenToolStripMenuItem
            // 
            EinfügenToolStripMenuItem.Image = (Image)resources.GetObject("EinfügenToolStripMenuItem.Image");
            EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
            EinfügenToolStripMenuItem.Size = new Size(112, 22);
            EinfügenToolStripMenuItem.Text = "*Paste";
            // 
            // ToolStripSeparator1
            // 
            ToolStripSeparator1.Name = "ToolStripSeparator1";
            ToolStripSeparator1.Size = new Size(109, 6);
            // 
            // DeleteToolStripMenuItem
            // 
            DeleteToolStripMenuItem.Image = (Image)resources.GetObject("DeleteToolStripMenuItem.Image");
            DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            DeleteToolStripMenuItem.Size = new Size(112, 22);
            DeleteToolStripMenuItem.Text = "*Delete";
            // 
            // btnCancel
            // 
            btnCancel.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            btnCancel.Image = My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new Point(954, 486);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(108, 29);
            btnCancel.TabIndex = 17;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            btnOK.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            btnOK.Image = My.Resources.Resources.btnOK_24;
            btnOK.Location = new Point(840, 486);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(108, 29);
            btnOK.TabIndex = 16;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // tlsMenu
            // 
            tlsMenu.GripStyle = ToolStripGripStyle.Hidden;
            tlsMenu.Items.AddRange(new ToolStripItem[] { btnAddLang, btnRemoveLang, ToolStripSeparator2, lblGoTo, txtGoTo, btnDeleteRows, ToolStripDropDownButton1, btnSearchText, btnResetText, ToolStripSeparator3, btnTextMove, btnExportUsedTexts, btnImportUsedTexts, btnMarkUsedTexts, ToolStripSeparator4 });
            tlsMenu.Location = new Point(0, 0);
            tlsMenu.Name = "tlsMenu";
            tlsMenu.Size = new Size(1070, 25);
            tlsMenu.TabIndex = 30;
            tlsMenu.TabStop = true;
            tlsMenu.Text = "ToolStrip1";
            // 
            // btnAddLang
            // 
            btnAddLang.DisplayStyle = ToolStripItemDisplayStyle.Image;
            btnAddLang.Image = My.Resources.Resources.AddLanguage;
            btnAddLang.ImageTransparentColor = Color.Magenta;
            btnAddLang.Name = "btnAddLang";
            btnAddLang.Size = new Size(23, 22);
            btnAddLang.Text = "*AddLanguage";
            // 
            // btnRemoveLang
            // 
            btnRemoveLang.DisplayStyle = ToolStripItemDisplayStyle.Image;
            btnRemoveLang.Image = My.Resources.Resources.RemoveLanguage;
            btnRemoveLang.ImageTransparentColor = Color.Magenta;
            btnRemoveLang.Name = "btnRemoveLang";
            btnRemoveLang.Size = new Size(23, 22);
            btnRemoveLang.Text = "*RemoveLanguage";
            // 
            // ToolStripSeparator2
            // 
            ToolStripSeparator2.Name = "ToolStripSeparator2";
            ToolStripSeparator2.Size = new Size(6, 25);
            // 
            // lblGoTo
            // 
            lblGoTo.Name = "lblGoTo";
            lblGoTo.Size = new Size(62, 22);
            lblGoTo.Text = "*GoToLine";
            // 
            // txtGoTo
            // 
            txtGoTo.MaxLength = 4;
            txtGoTo.Name = "txtGoTo";
            txtGoTo.Size = new Size(50, 25);
            // 
            // btnDeleteRows
            // 
            btnDeleteRows.Alignment = ToolStripItemAlignment.Right;
            btnDeleteRows.Image = (Image)resources.GetObject("btnDeleteRows.Image");
            btnDeleteRows.ImageTransparentColor = Color.Magenta;
            btnDeleteRows.Name = "btnDeleteRows";
            btnDeleteRows.Size = new Size(106, 22);
            btnDeleteRows.Text = "*btnDeleteRow";
            // 
            // ToolStripDropDownButton1
            // 
            ToolStripDropDownButton1.Alignment = ToolStripItemAlignment.Right;
            ToolStripDropDownButton1.DropDownItems.AddRange(new ToolStripItem[] { FrmVDFGruppeSiemensStep7ToolStripMenuItem, FrmVDFGruppeOPCBrowserToolStripMenuItem, FrmVDFGruppeCodeSysToolStripMenuItem, FrmVDFGruppeImportXLSToolStripMenuItem, FrmVDFGruppeExportXLSToolStripMenuItem });
            ToolStripDropDownButton1.Image = (Image)resources.GetObject("ToolStripDropDownButton1.Image");
            ToolStripDropDownButton1.ImageTransparentColor = Color.Magenta;
            ToolStripDropDownButton1.Name = "ToolStripDropDownButton1";
            ToolStripDropDownButton1.Size = new Size(148, 22);
            ToolStripDropDownButton1.Text = "*frmVDF_importTexts";
            // 
            // FrmVDFGruppeSiemensStep7ToolStripMenuItem
            // 
            FrmVDFGruppeSiemensStep7ToolStripMenuItem.Name = "FrmVDFGruppeSiemensStep7ToolStripMenuItem";
            FrmVDFGruppeSiemensStep7ToolStripMenuItem.Size = new Size(236, 22);
            FrmVDFGruppeSiemensStep7ToolStripMenuItem.Text = "*frmVDFGruppe_SiemensStep7";
            // 
            // FrmVDFGruppeOPCBrowserToolStripMenuItem
            // 
            FrmVDFGruppeOPCBrowserToolStripMenuItem.Name = "FrmVDFGruppeOPCBrowserToolStripMenuItem";
            FrmVDFGruppeOPCBrowserToolStripMenuItem.Size = new Size(236, 22);
            FrmVDFGruppeOPCBrowserToolStripMenuItem.Text = "*frmVDFGruppe_OPCBrowser";
            // 
            // FrmVDFGruppeCodeSysToolStripMenuItem
            // 
            FrmVDFGruppeCodeSysToolStripMenuItem.Name = "FrmVDFGruppeCodeSysToolStripMenuItem";
            FrmVDFGruppeCodeSysToolStripMenuItem.Size = new Size(236, 22);
            FrmVDFGruppeCodeSysToolStripMenuItem.Text = "*frmVDFGruppe_CodeSys";
            // 
            // FrmVDFGruppeImportXLSToolStripMenuItem
            // 
            FrmVDFGruppeImportXLSToolStripMenuItem.Name = "FrmVDFGruppeImportXLSToolStripMenuItem";
            FrmVDFGruppeImportXLSToolStripMenuItem.Size = new Size(236, 22);
            FrmVDFGruppeImportXLSToolStripMenuItem.Text = "*frmTexte_Import_XLS";
            // 
            // FrmVDFGruppeExportXLSToolStripMenuItem
            // 
            FrmVDFGruppeExportXLSToolStripMenuItem.Name = "FrmVDFGruppeExportXLSToolStripMenuItem";
            FrmVDFGruppeExportXLSToolStripMenuItem.Size = new Size(236, 22);
            FrmVDFGruppeExportXLSToolStripMenuItem.Text = "*frmVDFGruppe_Export_XLS";
            // 
            // btnSearchText
            // 
            btnSearchText.Alignment = ToolStripItemAlignment.Right;
            btnSearchText.Image = My.Resources.Resources.BINOCULR;
            btnSearchText.ImageTransparentColor = Color.Magenta;
            btnSearchText.Name = "btnSearchText";
            btnSearchText.Size = new Size(86, 22);
            btnSearchText.Text = "*frmSearch";
            // 
            // btnResetText
            // 
            btnResetText.Alignment = ToolStripItemAlignment.Right;
            btnResetText.Enabled = false;
            btnResetText.Image = My.Resources.Resources._24_em_cross;
            btnResetText.ImageTransparentColor = Color.Magenta;
            btnResetText.Name = "btnResetText";
            btnResetText.Size = new Size(81, 22);
            btnResetText.Text = "*ResetText";
            // 
            // ToolStripSeparator3
            // 
            ToolStripSeparator3.Alignment = ToolStripItemAlignment.Right;
            ToolStripSeparator3.Name = "ToolStripSeparator3";
            ToolStripSeparator3.Size = new Size(6, 25);
            // 
            // btnTextMove
            // 
            btnTextMove.Alignment = ToolStripItemAlignment.Right;
            btnTextMove.DisplayStyle = ToolStripItemDisplayStyle.Image;
            btnTextMove.Image = (Image)resources.GetObject("btnTextMove.Image");
            btnTextMove.ImageTransparentColor = Color.Magenta;
            btnTextMove.Name = "btnTextMove";
            btnTextMove.Size = new Size(23, 22);
            btnTextMove.Text = "*btnTextMove";
            btnTextMove.TextImageRelation = TextImageRelation.TextBeforeImage;
            // 
            // btnExportUsedTexts
            // 
            btnExportUsedTexts.Alignment = ToolStripItemAlignment.Right;
            btnExportUsedTexts.DisplayStyle = ToolStripItemDisplayStyle.Image;
            btnExportUsedTexts.Image = My.Resources.Resources.text_export;
            btnExportUsedTexts.ImageTransparentColor = Color.Magenta;
            btnExportUsedTexts.Name = "btnExportUsedTexts";
            btnExportUsedTexts.Size = new Size(23, 22);
            btnExportUsedTexts.Text = "*btnExportUsedText";
            // 
            // btnImportUsedTexts
            // 
            btnImportUsedTexts.Alignment = ToolStripItemAlignment.Right;
            btnImportUsedTexts.DisplayStyle = ToolStripItemDisplayStyle.Image;
            btnImportUsedTexts.Image = My.Resources.Resources.text_import;
            btnImportUsedTexts.ImageTransparentColor = Color.Magenta;
            btnImportUsedTexts.Name = "btnImportUsedTexts";
            btnImportUsedTexts.Size = new Size(23, 22);
            btnImportUsedTexts.Text = "*btnImportText";
            // 
            // btnMarkUsedTexts
            // 
            btnMarkUsedTexts.Alignment = ToolStripItemAlignment.Right;
            btnMarkUsedTexts.DisplayStyle = ToolStripItemDisplayStyle.Image;
            btnMarkUsedTexts.Image = My.Resources.Resources.text_markused;
            btnMarkUsedTexts.ImageTransparentColor = Color.Magenta;
            btnMarkUsedTexts.Name = "btnMarkUsedTexts";
            btnMarkUsedTexts.Size = new Size(23, 22);
            btnMarkUsedTexts.Text = "*btnMarkUsedText";
            // 
            // ToolStripSeparator4
            // 
            ToolStripSeparator4.Alignment = ToolStripItemAlignment.Right;
            ToolStripSeparator4.Name = "ToolStripSeparator4";
            ToolStripSeparator4.Size = new Size(6, 25);
            // 
            // frmInfotexte
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(222, 222, 222);
            ClientSize = new Size(1070, 522);
            ContextMenuStrip = conMenu;
            Controls.Add(tlsMenu);
            Controls.Add(dgvInfoTexte);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            KeyPreview = true;
            Name = "frmInfotexte";
            ShowIcon = false;
            Text = "*frmInfoTexte";
            ((ISupportInitialize)dgvInfoTexte).EndInit();
            conMenu.ResumeLayout(false);
            tlsMenu.ResumeLayout(false);
            tlsMenu.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Every control property with handlers follows one pattern: the setter removes the
        /// handlers from the old control and adds them to the new one. InitializeComponent assigns
        /// each control through its property, and that assignment is what first wires the events.
        /// </summary>
        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            // Synchronized makes the setter lock on the form instance, so two assignments cannot
            // interleave their unhook and hook steps.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= handler;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += handler;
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
                EventHandler handler = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= handler;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += handler;
                }
            }
        }

        /// <summary>
        /// Several handlers pass the grid by ref to GlobalFile helpers and then assign it back
        /// here, which runs this setter again each time.
        /// </summary>
        internal virtual DataGridView dgvInfoTexte
        {
            get
            {
                return _dgvInfoTexte;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler mouseMoveHandler = dgvInfoTexte_MouseMove;
                KeyEventHandler keyDownHandler = dgvInfoTexte_KeyDown;
                DragEventHandler dragDropHandler = dgvInfoTexte_DragDrop;
                MouseEventHandler mouseDownHandler = dgvTexte_MouseDown;
                DragEventHandler dragOverHandler = dgvInfoTexte_DragOver;
                DragEventHandler dragEnterHandler = dgvInfoTexte_DragEnter;
                DataGridViewRowsAddedEventHandler rowsAddedHandler = dgvInfoTexte_RowsAdded;
                MouseEventHandler mouseUpHandler = dgvInfoTexte_MouseUp;
                // Removing before adding means that reassigning the same grid still leaves exactly
                // one subscription for each of the eight events.
                if (_dgvInfoTexte != null)
                {
                    _dgvInfoTexte.MouseMove -= mouseMoveHandler;
                    _dgvInfoTexte.KeyDown -= keyDownHandler;
                    _dgvInfoTexte.DragDrop -= dragDropHandler;
                    _dgvInfoTexte.MouseDown -= mouseDownHandler;
                    _dgvInfoTexte.DragOver -= dragOverHandler;
                    _dgvInfoTexte.DragEnter -= dragEnterHandler;
                    _dgvInfoTexte.RowsAdded -= rowsAddedHandler;
                    _dgvInfoTexte.MouseUp -= mouseUpHandler;
                }

                _dgvInfoTexte = value;
                if (_dgvInfoTexte != null)
                {
                    _dgvInfoTexte.MouseMove += mouseMoveHandler;
                    _dgvInfoTexte.KeyDown += keyDownHandler;
                    _dgvInfoTexte.DragDrop += dragDropHandler;
                    _dgvInfoTexte.MouseDown += mouseDownHandler;
                    _dgvInfoTexte.DragOver += dragOverHandler;
                    _dgvInfoTexte.DragEnter += dragEnterHandler;
                    _dgvInfoTexte.RowsAdded += rowsAddedHandler;
                    _dgvInfoTexte.MouseUp += mouseUpHandler;
                }
            }
        }

        /// <summary>
        /// Plain property with no handlers; each menu item is wired through its own property
        /// instead.
        /// </summary>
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

        internal virtual ToolStripMenuItem KopierenToolStripMenuItem
        {
            get
            {
                return _KopierenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = KopierenToolStripMenuItem_Click;
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click -= handler;
                }

                _KopierenToolStripMenuItem = value;
                if (_KopierenToolStripMenuItem != null)
                {
                    _KopierenToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem EinfügenToolStripMenuItem
        {
            get
            {
                return _EinfügenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = EinfügenToolStripMenuItem_Click;
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click -= handler;
                }

                _EinfügenToolStripMenuItem = value;
                if (_EinfügenToolStripMenuItem != null)
                {
                    _EinfügenToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem CutToolStripMenuItem
        {
            get
            {
                return _CutToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = CutToolStripMenuItem_Click;
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click -= handler;
                }

                _CutToolStripMenuItem = value;
                if (_CutToolStripMenuItem != null)
                {
                    _CutToolStripMenuItem.Click += handler;
                }
            }
        }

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

        internal virtual ToolStripMenuItem DeleteToolStripMenuItem
        {
            get
            {
                return _DeleteToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = DeleteToolStripMenuItem_Click;
                if (_DeleteToolStripMenuItem != null)
                {
                    _DeleteToolStripMenuItem.Click -= handler;
                }

                _DeleteToolStripMenuItem = value;
                if (_DeleteToolStripMenuItem != null)
                {
                    _DeleteToolStripMenuItem.Click += handler;
                }
            }
        }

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

        internal virtual ToolStripButton btnAddLang
        {
            get
            {
                return _btnAddLang;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnAddLang_Click;
                if (_btnAddLang != null)
                {
                    _btnAddLang.Click -= handler;
                }

                _btnAddLang = value;
                if (_btnAddLang != null)
                {
                    _btnAddLang.Click += handler;
                }
            }
        }

        internal virtual ToolStripButton btnRemoveLang
        {
            get
            {
                return _btnRemoveLang;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnRemoveLang_Click;
                if (_btnRemoveLang != null)
                {
                    _btnRemoveLang.Click -= handler;
                }

                _btnRemoveLang = value;
                if (_btnRemoveLang != null)
                {
                    _btnRemoveLang.Click += handler;
                }
            }
        }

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

        /// <summary>
        /// The text box has two handlers: KeyPress filters input down to digits, and TextChanged
        /// jumps to the typed row.
        /// </summary>
        internal virtual ToolStripTextBox txtGoTo
        {
            get
            {
                return _txtGoTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler textChangedHandler = txtGoTo_TextChanged;
                KeyPressEventHandler keyPressHandler = txtGoTo_KeyPress;
                if (_txtGoTo != null)
                {
                    _txtGoTo.TextChanged -= textChangedHandler;
                    _txtGoTo.KeyPress -= keyPressHandler;
                }

                _txtGoTo = value;
                if (_txtGoTo != null)
                {
                    _txtGoTo.TextChanged += textChangedHandler;
                    _txtGoTo.KeyPress += keyPressHandler;
                }
            }
        }

        internal virtual ToolStripButton btnDeleteRows
        {
            get
            {
                return _btnDeleteRows;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnDeleteRows_Click;
                if (_btnDeleteRows != null)
                {
                    _btnDeleteRows.Click -= handler;
                }

                _btnDeleteRows = value;
                if (_btnDeleteRows != null)
                {
                    _btnDeleteRows.Click += handler;
                }
            }
        }

        internal virtual ToolStripButton btnSearchText
        {
            get
            {
                return _btnSearchText;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnSearchText_Click;
                if (_btnSearchText != null)
                {
                    _btnSearchText.Click -= handler;
                }

                _btnSearchText = value;
                if (_btnSearchText != null)
                {
                    _btnSearchText.Click += handler;
                }
            }
        }

        /// <summary>
        /// Wired to an empty Click handler; the drop-down's actions come from its five menu items.
        /// </summary>
        internal virtual ToolStripDropDownButton ToolStripDropDownButton1
        {
            get
            {
                return _ToolStripDropDownButton1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ToolStripDropDownButton1_Click;
                if (_ToolStripDropDownButton1 != null)
                {
                    _ToolStripDropDownButton1.Click -= handler;
                }

                _ToolStripDropDownButton1 = value;
                if (_ToolStripDropDownButton1 != null)
                {
                    _ToolStripDropDownButton1.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmVDFGruppeSiemensStep7ToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeSiemensStep7ToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = FrmVDFGruppeSiemensStep7ToolStripMenuItem_Click;
                if (_FrmVDFGruppeSiemensStep7ToolStripMenuItem != null)
                {
                    _FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click -= handler;
                }

                _FrmVDFGruppeSiemensStep7ToolStripMenuItem = value;
                if (_FrmVDFGruppeSiemensStep7ToolStripMenuItem != null)
                {
                    _FrmVDFGruppeSiemensStep7ToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmVDFGruppeOPCBrowserToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeOPCBrowserToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = FrmVDFGruppeOPCBrowserToolStripMenuItem_Click;
                if (_FrmVDFGruppeOPCBrowserToolStripMenuItem != null)
                {
                    _FrmVDFGruppeOPCBrowserToolStripMenuItem.Click -= handler;
                }

                _FrmVDFGruppeOPCBrowserToolStripMenuItem = value;
                if (_FrmVDFGruppeOPCBrowserToolStripMenuItem != null)
                {
                    _FrmVDFGruppeOPCBrowserToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmVDFGruppeCodeSysToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeCodeSysToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = FrmVDFGruppeCodeSysToolStripMenuItem_Click;
                if (_FrmVDFGruppeCodeSysToolStripMenuItem != null)
                {
                    _FrmVDFGruppeCodeSysToolStripMenuItem.Click -= handler;
                }

                _FrmVDFGruppeCodeSysToolStripMenuItem = value;
                if (_FrmVDFGruppeCodeSysToolStripMenuItem != null)
                {
                    _FrmVDFGruppeCodeSysToolStripMenuItem.Click += handler;
                }
            }
        }

        /// <summary>
        /// The reset button is wired to btnReset_Click, which stores the grid texts and closes the
        /// form with DialogResult.No.
        /// </summary>
        internal virtual ToolStripButton btnResetText
        {
            get
            {
                return _btnResetText;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnReset_Click;
                if (_btnResetText != null)
                {
                    _btnResetText.Click -= handler;
                }

                _btnResetText = value;
                if (_btnResetText != null)
                {
                    _btnResetText.Click += handler;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator3
        {
            get
            {
                return _ToolStripSeparator3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator3 = value;
            }
        }

        internal virtual ToolStripButton btnExportUsedTexts
        {
            get
            {
                return _btnExportUsedTexts;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnExportUsedTexts_Click;
                if (_btnExportUsedTexts != null)
                {
                    _btnExportUsedTexts.Click -= handler;
                }

                _btnExportUsedTexts = value;
                if (_btnExportUsedTexts != null)
                {
                    _btnExportUsedTexts.Click += handler;
                }
            }
        }

        internal virtual ToolStripButton btnImportUsedTexts
        {
            get
            {
                return _btnImportUsedTexts;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnImportUsedTexts_Click;
                if (_btnImportUsedTexts != null)
                {
                    _btnImportUsedTexts.Click -= handler;
                }

                _btnImportUsedTexts = value;
                if (_btnImportUsedTexts != null)
                {
                    _btnImportUsedTexts.Click += handler;
                }
            }
        }

        internal virtual ToolStripButton btnMarkUsedTexts
        {
            get
            {
                return _btnMarkUsedTexts;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnMarkUsedTexts_Click;
                if (_btnMarkUsedTexts != null)
                {
                    _btnMarkUsedTexts.Click -= handler;
                }

                _btnMarkUsedTexts = value;
                if (_btnMarkUsedTexts != null)
                {
                    _btnMarkUsedTexts.Click += handler;
                }
            }
        }

        internal virtual ToolStripSeparator ToolStripSeparator4
        {
            get
            {
                return _ToolStripSeparator4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator4 = value;
            }
        }

        internal virtual ToolStripMenuItem FrmVDFGruppeExportXLSToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeExportXLSToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = FrmVDFGruppeExportXLSToolStripMenuItem_Click;
                if (_FrmVDFGruppeExportXLSToolStripMenuItem != null)
                {
                    _FrmVDFGruppeExportXLSToolStripMenuItem.Click -= handler;
                }

                _FrmVDFGruppeExportXLSToolStripMenuItem = value;
                if (_FrmVDFGruppeExportXLSToolStripMenuItem != null)
                {
                    _FrmVDFGruppeExportXLSToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmVDFGruppeImportXLSToolStripMenuItem
        {
            get
            {
                return _FrmVDFGruppeImportXLSToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = FrmVDFGruppeImportXLSToolStripMenuItem_Click;
                if (_FrmVDFGruppeImportXLSToolStripMenuItem != null)
                {
                    _FrmVDFGruppeImportXLSToolStripMenuItem.Click -= handler;
                }

                _FrmVDFGruppeImportXLSToolStripMenuItem = value;
                if (_FrmVDFGruppeImportXLSToolStripMenuItem != null)
                {
                    _FrmVDFGruppeImportXLSToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripButton btnTextMove
        {
            get
            {
                return _btnTextMove;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = btnTextMove_Click;
                if (_btnTextMove != null)
                {
                    _btnTextMove.Click -= handler;
                }

                _btnTextMove = value;
                if (_btnTextMove != null)
                {
                    _btnTextMove.Click += handler;
                }
            }
        }

        /// <summary>
        /// Form events are subscribed before InitializeComponent runs. The mode and start row are
        /// only stored here and take effect in Load, and selectedTextNr defaults to 0, which
        /// selects the first row.
        /// </summary>
        public frmInfotexte(int mode, int selectedTextNr = 0)
        {
            FormClosing += frmInfotexte_FormClosing;
            HelpRequested += frmInfotexte_HelpRequested;
            KeyDown += frmInfotexte_KeyDown;
            KeyUp += frmInfotexte_KeyUp;
            Load += frmInfotexte_Load;
            InitializeComponent();
            m_Mode = mode;
            m_start = selectedTextNr;
        }

        /// <summary>
        /// EndEdit comes first so that a cell still being edited commits its value and can set
        /// m_textChanged before the check.
        /// </summary>
        private void frmInfotexte_FormClosing(object sender, FormClosingEventArgs e)
        {
            dgvInfoTexte.EndEdit();
            if (m_textChanged)
            {
                MsgBoxResult result = Interaction.MsgBox(GlobalFile.Language.GetString("*DiscardChanges"), MsgBoxStyle.YesNoCancel | MsgBoxStyle.Question, GlobalFile.Language.GetString("*frmFeldTexte"));
                // The question asks whether to discard the changes. Yes falls through and closes
                // without saving, No saves and then closes, and Cancel keeps the form open and
                // skips storing the layout.
                if (result == MsgBoxResult.No)
                {
                    SaveChanges();
                }
                else if (result == MsgBoxResult.Cancel)
                {
                    e.Cancel = true;
                    return;
                }
            }

            // Runs only when the form really closes. The window state and the grid column widths
            // (stored under the form name plus _TABLE) are written here and restored in Load.
            GlobalFile.SaveFormState(this, "");
            GlobalFile.SaveColumnWidth(dgvInfoTexte, Name + "_TABLE");
            // The search window works on this grid, so it is closed together with the form.
            if (m_searchWindow != null && !m_searchWindow.IsDisposed)
            {
                m_searchWindow.Close();
            }
        }

        private void frmInfotexte_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 5200);
        }

        /// <summary>
        /// KeyPreview is on, so the form sees keys before the grid does. Escape during a cell edit
        /// only ends the edit; otherwise it closes the form, which runs FormClosing and its prompt.
        /// </summary>
        private void frmInfotexte_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                if (dgvInfoTexte.IsCurrentCellInEditMode)
                {
                    e.Handled = true;
                    dgvInfoTexte.EndEdit();
                }
                else
                {
                    e.Handled = true;
                    Close();
                }
            }
        }

        /// <summary>
        /// Escape is handled again on key release. An open search window is closed first and
        /// nothing else happens, so a second Escape is needed to leave the form.
        /// </summary>
        private void frmInfotexte_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                if (m_searchWindow != null && !m_searchWindow.IsDisposed)
                {
                    m_searchWindow.Close();
                    e.Handled = true;
                    return;
                }

                if (m_textChanged)
                {
                    // Same discard question as in FormClosing. Yes calls Close, which runs
                    // FormClosing while m_textChanged is still set, so that check runs again
                    // there. No presses OK, which saves and closes, and Cancel does nothing.
                    MsgBoxResult result = Interaction.MsgBox(GlobalFile.Language.GetString("*DiscardChanges"), MsgBoxStyle.YesNoCancel | MsgBoxStyle.Question, GlobalFile.Language.GetString("*frmFeldTexte"));
                    if (result == MsgBoxResult.Yes)
                    {
                        Close();
                    }
                    else if (result == MsgBoxResult.No)
                    {
                        btnOK.PerformClick();
                    }

                    return;
                }

                Close();
            }
            else if (e.KeyCode == Keys.F3 && m_searchWindow != null && !m_searchWindow.IsDisposed)
            {
                // F3 repeats the last search in the open search window, and any exception from it
                // is ignored.
                try
                {
                    m_searchWindow.SearchNext();
                }
                catch (Exception)
                {
                }
            }
        }

        private void frmInfotexte_Load(object sender, EventArgs e)
        {
            // The designer texts such as *btnOK are passed through GlobalFile.Language.GetString.
            // This is done for the caption, the top-level controls, the context-menu items, the
            // toolbar items and the drop-down's sub-items, and the toolbar separators are skipped.
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control control in Controls)
            {
                control.Text = GlobalFile.Language.GetString(control.Text);
            }

            foreach (ToolStripItem item in conMenu.Items)
            {
                if (item is ToolStripMenuItem)
                {
                    item.Text = GlobalFile.Language.GetString(item.Text);
                }
            }

            foreach (ToolStripItem item in tlsMenu.Items)
            {
                if (!(item is ToolStripSeparator))
                {
                    item.Text = GlobalFile.Language.GetString(item.Text);
                    if (item is ToolStripDropDownButton)
                    {
                        // Every sub-item is cast to ToolStripMenuItem; the drop-down holds only
                        // menu items.
                        foreach (ToolStripMenuItem subItem in ((ToolStripDropDownButton)item).DropDownItems)
                        {
                            subItem.Text = GlobalFile.Language.GetString(subItem.Text);
                        }
                    }
                }
            }

            performingDragDrop = false;
            // lang starts at the project's language count. Calling setCol with init true builds
            // that many columns without changing lang, because the grid starts with no columns and
            // so takes the adding branch.
            lang = GlobalFile.glbProject.LanguageCount;
            setCol(lang, true);
            // With three or fewer languages, removal is disabled; at GlobalFile.MaxSprache or
            // more, adding is disabled.
            if (lang <= 3)
            {
                btnRemoveLang.Enabled = false;
            }
            else if (lang >= GlobalFile.MaxSprache)
            {
                btnAddLang.Enabled = false;
            }

            for (int col = 0; col <= dgvInfoTexte.ColumnCount - 1; col++)
            {
                // A column whose RemoteZusatz entry is set uses the font returned for that entry.
                // Columns are matched to entries by index.
                if (GlobalFile.glbProject.RemoteZusatz[col] != null && GlobalFile.glbProject.RemoteZusatz[col] != string.Empty)
                {
                    dgvInfoTexte.Columns[col].DefaultCellStyle.Font = GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[col]);
                }
            }

            // The grid has at least 4096 rows, or MaxTextNr + 2 when the text numbers go higher;
            // for example, MaxTextNr 5000 gives 5002 rows.
            if (TextKey.MaxTextNr > 4096)
            {
                dgvInfoTexte.RowCount = TextKey.MaxTextNr + 2;
            }
            else
            {
                dgvInfoTexte.RowCount = 4096;
            }

            // Row headers show 1-based numbers, so row index r holds text number r + 1.
            for (int row = 0; row <= dgvInfoTexte.RowCount - 1; row++)
            {
                dgvInfoTexte.Rows[row].HeaderCell.Value = (row + 1).ToString();
            }

            // The texts are loaded before the change handler is attached, so filling the grid does
            // not count as an edit. The flag is then reset to be sure.
            loadNotifications();
            m_textChanged = false;
            dgvInfoTexte.CellValueChanged += CellValueChanged;
            // The start row is used as a zero-based index into column 0. A value of 0, the
            // default, selects the first row.
            if (m_start >= 0 && m_start < dgvInfoTexte.RowCount)
            {
                dgvInfoTexte.CurrentCell = dgvInfoTexte[0, m_start];
            }

            // In mode 1 the language count is fixed, and only reset or choosing a row ends the
            // dialog.
            if (m_Mode == 1)
            {
                btnResetText.Enabled = true;
                btnAddLang.Enabled = false;
                btnRemoveLang.Enabled = false;
            }

            // The saved layout is restored, and then the row header width is set to 70 regardless
            // of what was saved.
            GlobalFile.LoadFormState(this, "");
            GlobalFile.LoadColumnWidth(dgvInfoTexte, Name + "_TABLE");
            dgvInfoTexte.RowHeadersWidth = 70;
        }

        private void CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            m_textChanged = true;
            // The handler detaches itself after the first edit, since one change is enough to set
            // the flag; SaveChanges clears the flag and reattaches the handler, so later edits in
            // the same session are tracked again.
            dgvInfoTexte.CellValueChanged -= CellValueChanged;
        }

        /// <summary>
        /// Sets the number of language columns. A smaller count asks for confirmation and then
        /// drops the trailing columns with their cell values. An equal or larger count rebuilds
        /// every header as "Language n" with width 250. The init argument matters only on the
        /// growing path, where false makes lang follow the new count.
        /// </summary>
        private void setCol(int count, bool init)
        {
            if (count < dgvInfoTexte.Columns.Count)
            {
                if (Interaction.MsgBox(GlobalFile.Language.GetString("*ReallyDeleteLanguage"), MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes)
                {
                    dgvInfoTexte.ColumnCount = count;
                    setLanguageButtons();
                    // lang drops by one rather than being set to count. The remove button asks for
                    // exactly one column fewer, so the two agree.
                    lang = lang - 1;
                }
            }
            else
            {
                // New columns added through ColumnCount sort automatically by default, and the
                // grid refuses ColumnHeaderSelect while any column is sortable. So cell selection
                // is used during the change, and header selection returns only after every column
                // is NotSortable.
                dgvInfoTexte.SelectionMode = DataGridViewSelectionMode.CellSelect;
                dgvInfoTexte.ColumnCount = count;
                setLanguageButtons();
                if (!init)
                {
                    lang = count;
                }

                foreach (DataGridViewColumn column in dgvInfoTexte.Columns)
                {
                    column.HeaderCell.Value = GlobalFile.Language.GetString("*Language") + " " + (column.Index + 1).ToString();
                    column.Width = 250;
                    column.SortMode = DataGridViewColumnSortMode.NotSortable;
                }

                dgvInfoTexte.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect;
            }
        }

        /// <summary>
        /// At or above GlobalFile.MaxSprache, only Add is disabled; at three columns or fewer, only
        /// Remove is disabled; in between, both are enabled. The edge branches leave the other
        /// button as it was. For example, going from 4 columns down to 3 disables Remove and leaves
        /// Add enabled.
        /// </summary>
        private void setLanguageButtons()
        {
            if (dgvInfoTexte.Columns.Count >= GlobalFile.MaxSprache)
            {
                btnAddLang.Enabled = false;
            }
            else if (dgvInfoTexte.Columns.Count <= 3)
            {
                btnRemoveLang.Enabled = false;
            }
            else
            {
                btnAddLang.Enabled = true;
                btnRemoveLang.Enabled = true;
            }
        }

        /// <summary>
        /// Keys are 1-based text and language numbers, converted here to a row and column. Entries
        /// outside the grid are skipped, for example a language 5 text when only four columns
        /// exist.
        /// </summary>
        private void loadNotifications()
        {
            foreach (TextKey key in GlobalFile.glbProject.InfoTextList.Keys)
            {
                int col = key.LangNr - 1;
                int row = key.TextNr - 1;
                if (col >= 0 && col < dgvInfoTexte.ColumnCount && row >= 0 && row < dgvInfoTexte.RowCount)
                {
                    dgvInfoTexte[col, row].Value = GlobalFile.glbProject.InfoTextList[key];
                }
            }
        }

        /// <summary>
        /// Rebuilds InfoTextList from scratch. Each non-blank cell becomes an entry with key
        /// TextKey(row + 1, col + 1). Cells that are empty, null or whitespace only are left out,
        /// so blanking a cell deletes that text, and the stored values keep their surrounding
        /// spaces.
        /// </summary>
        private void storeNotifications()
        {
            GlobalFile.glbProject.InfoTextList.Clear();
            for (int row = 0; row <= dgvInfoTexte.RowCount - 1; row++)
            {
                for (int col = 0; col <= dgvInfoTexte.ColumnCount - 1; col++)
                {
                    if (dgvInfoTexte[col, row].Value != null && dgvInfoTexte[col, row].Value.ToString().Trim() != string.Empty)
                    {
                        GlobalFile.glbProject.InfoTextList.Add(new TextKey(row + 1, col + 1), dgvInfoTexte[col, row].Value.ToString());
                    }
                }
            }
        }

        /// <summary>
        /// Marks the project as changed and restarts change tracking. It then adjusts every
        /// multi-font field to the new language count and finally stores the count and the texts.
        /// btnOK, FormClosing, BuildUsedTextList and a mode-1 row-header click call it.
        /// </summary>
        private void SaveChanges()
        {
            GlobalFile.SetChangeFlag(true);
            m_textChanged = false;
            // Removing before adding leaves exactly one subscription, whether or not the handler
            // had already detached itself after an edit.
            dgvInfoTexte.CellValueChanged -= CellValueChanged;
            dgvInfoTexte.CellValueChanged += CellValueChanged;
            // When languages were added, each field that HasMultipleFonts gets a copy of its
            // language 0 font for every new index. For example, LanguageCount 3 and lang 5 append
            // two fonts, for indices 3 and 4. Container fields are handled through the fields in
            // their FieldList, and the container itself is then skipped by continue.
            if (lang > GlobalFile.glbProject.LanguageCount)
            {
                foreach (Feld field in GlobalFile.glbProject.fieldProperties)
                {
                    if (field is Container)
                    {
                        foreach (Feld child in ((Container)field).getData().FieldList)
                        {
                            var childFont = new Font(child.getSprache(0).Name, child.getSprache(0).Size, child.getSprache(0).Style);
                            if (child.HasMultipleFonts())
                            {
                                for (int i = GlobalFile.glbProject.LanguageCount; i <= lang - 1; i++)
                                {
                                    child.addSprache(childFont);
                                }
                            }
                        }

                        continue;
                    }

                    if (field.HasMultipleFonts())
                    {
                        var fieldFont = new Font(field.getSprache(0).Name, field.getSprache(0).Size, field.getSprache(0).Style);
                        for (int i = GlobalFile.glbProject.LanguageCount; i <= lang - 1; i++)
                        {
                            field.addSprache(fieldFont);
                        }
                    }
                }
            }
            else if (lang < GlobalFile.glbProject.LanguageCount)
            {
                foreach (Feld field in GlobalFile.glbProject.fieldProperties)
                {
                    if (field is Container)
                    {
                        foreach (Feld child in ((Container)field).getData().FieldList)
                        {
                            if (child.HasMultipleFonts())
                            {
                                child.TrimSprache(lang);
                            }
                        }

                        continue;
                    }

                    if (field.HasMultipleFonts())
                    {
                        field.TrimSprache(lang);
                    }
                }

                // Going down to exactly three languages also deletes the FeldG* and FeldH* files
                // and the FieldFonts file in the project folder and its DotNet subfolder. Any I/O
                // error is logged and the save continues.
                if (lang == 3)
                {
                    try
                    {
                        string[] files = Directory.GetFiles(GlobalFile.glbProject.Path, "FeldG*");
                        if (files != null)
                        {
                            foreach (string file in files)
                            {
                                if (File.Exists(file))
                                {
                                    File.Delete(file);
                                }
                            }
                        }

                        files = Directory.GetFiles(GlobalFile.glbProject.Path, "FeldH*");
                        if (files != null)
                        {
                            foreach (string file in files)
                            {
                                if (File.Exists(file))
                                {
                                    File.Delete(file);
                                }
                            }
                        }

                        string fontFile = Path.Combine(GlobalFile.glbProject.Path, "FieldFonts");
                        if (File.Exists(fontFile))
                        {
                            File.Delete(fontFile);
                        }

                        files = Directory.GetFiles(Path.Combine(GlobalFile.glbProject.Path, "DotNet"), "FeldG*");
                        if (files != null)
                        {
                            foreach (string file in files)
                            {
                                if (File.Exists(file))
                                {
                                    File.Delete(file);
                                }
                            }
                        }

                        files = Directory.GetFiles(Path.Combine(GlobalFile.glbProject.Path, "DotNet"), "FeldH*");
                        if (files != null)
                        {
                            foreach (string file in files)
                            {
                                if (File.Exists(file))
                                {
                                    File.Delete(file);
                                }
                            }
                        }

                        fontFile = Path.Combine(GlobalFile.glbProject.Path, "DotNet\\FieldFonts");
                        if (File.Exists(fontFile))
                        {
                            File.Delete(fontFile);
                        }
                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                    }
                }
            }

            // The count is narrowed to short for the project. The texts are stored last, after all
            // the font adjustments.
            GlobalFile.glbProject.LanguageCount = (short)lang;
            storeNotifications();
        }

        /// <summary>
        /// SaveChanges clears m_textChanged, so the Close that follows does not ask about
        /// discarding.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            SaveChanges();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Close runs FormClosing, which offers to save if there are pending edits.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Pasted text is split into lines at '\r' and into cells at tabs, then filled in from the
        /// cell under the drop point; parts that fall beyond the last column or row are dropped.
        /// Trim removes the '\n' that starts each following line. For example, "a\tb\r\nc" dropped
        /// on column 1, row 10 fills [1,10] with a, [2,10] with b and [1,11] with c.
        /// </summary>
        private void dgvInfoTexte_DragDrop(object sender, DragEventArgs e)
        {
            performingDragDrop = false;
            string text = Conversions.ToString(e.Data.GetData(DataFormats.Text));
            if (text != null)
            {
                Point clientPoint = dgvInfoTexte.PointToClient(new Point(e.X, e.Y));
                try
                {
                    DataGridView.HitTestInfo hit = dgvInfoTexte.HitTest(clientPoint.X, clientPoint.Y);
                    int startCol = hit.ColumnIndex;
                    int startRow = hit.RowIndex;
                    // Any exception during the fill, such as a drop point outside the cells, is
                    // ignored, and cells written before it keep their new values.
                    string[] lines = text.Split('\r');
                    for (int lineIndex = 0; lineIndex <= lines.Length - 1; lineIndex++)
                    {
                        string[] parts = lines[lineIndex].Split('\t');
                        for (int partIndex = 0; partIndex <= parts.Length - 1; partIndex++)
                        {
                            if (startCol + partIndex <= dgvInfoTexte.ColumnCount - 1 && startRow + lineIndex <= dgvInfoTexte.RowCount - 1)
                            {
                                string value = parts[partIndex].Trim();
                                // A part containing the VDF_INSERT; marker is replaced by its
                                // third semicolon-separated field. For example,
                                // "VDF_INSERT;x;Text" becomes "Text".
                                if (Strings.InStr(value, "VDF_INSERT;") > 0)
                                {
                                    string[] fields = Strings.Split(value, ";");
                                    if (fields.Length > 0 && fields.Length >= 2)
                                    {
                                        value = fields[2];
                                    }
                                }

                                dgvInfoTexte.Rows[startRow + lineIndex].Cells[startCol + partIndex].Value = value;
                            }
                        }
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// With Ctrl held down, every key is marked handled, so the grid's own Ctrl shortcuts never
        /// run, even for keys not listed here.
        /// </summary>
        private void dgvInfoTexte_KeyDown(object sender, KeyEventArgs e)
        {
            DataGridView grid;
            if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
            {
                e.Handled = true;
                if (e.KeyCode == Keys.C || e.KeyCode == Keys.Insert)
                {
                    grid = dgvInfoTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    // Assigning back through the property runs its setter again. Because the
                    // setter unhooks before it hooks, the grid's handlers stay single.
                    dgvInfoTexte = grid;
                }
                else if (e.KeyCode == Keys.V)
                {
                    // Ending the edit first makes sure an open editor does not overwrite a pasted
                    // value in the current cell when it commits afterwards.
                    dgvInfoTexte.EndEdit();
                    grid = dgvInfoTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvInfoTexte = grid;
                }
                else if (e.KeyCode == Keys.X)
                {
                    grid = dgvInfoTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvInfoTexte = grid;
                    // Cut copies the selection to the clipboard and then blanks the selected
                    // cells. Blank cells are left out by storeNotifications, so saving deletes
                    // those texts.
                    foreach (DataGridViewCell cell in dgvInfoTexte.SelectedCells)
                    {
                        cell.Value = string.Empty;
                    }
                }
                else if (e.KeyCode == Keys.Home)
                {
                    ((DataGridView)sender).FirstDisplayedScrollingRowIndex = 0;
                    ((DataGridView)sender).CurrentCell = ((DataGridView)sender).Rows[0].Cells[0];
                }
                else if (e.KeyCode == Keys.End)
                {
                    ((DataGridView)sender).CurrentCell = ((DataGridView)sender).Rows[((DataGridView)sender).Rows.Count - 1].Cells[0];
                }
                else if (e.KeyCode == Keys.F)
                {
                    // Ctrl+F opens the search window only if none is open, the same as the toolbar
                    // search button.
                    if (m_searchWindow == null || m_searchWindow.IsDisposed)
                    {
                        grid = dgvInfoTexte;
                        var searchWindow = new frmSearch(ref grid, true);
                        dgvInfoTexte = grid;
                        m_searchWindow = searchWindow;
                        m_searchWindow.Show();
                    }
                }
            }
            else if ((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
            {
                // Shift+Insert pastes and Shift+Delete cuts, the same as Ctrl+V and Ctrl+X.
                if (e.KeyCode == Keys.Insert)
                {
                    grid = dgvInfoTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvInfoTexte = grid;
                }
                else if (e.KeyCode == Keys.Delete)
                {
                    grid = dgvInfoTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvInfoTexte = grid;
                    foreach (DataGridViewCell cell in dgvInfoTexte.SelectedCells)
                    {
                        cell.Value = string.Empty;
                    }
                }
            }
            else if (e.KeyCode == Keys.Delete)
            {
                // Delete without modifiers only blanks the selected cells; the rows themselves
                // remain.
                foreach (DataGridViewCell cell in dgvInfoTexte.SelectedCells)
                {
                    cell.Value = string.Empty;
                }
            }
        }

        /// <summary>
        /// A left click makes the hit cell current and writes the 1-based row into the go-to box.
        /// That triggers txtGoTo_TextChanged, which moves to the same row again. A click on a
        /// column header gives row -1 and the text "0", which TextChanged ignores.
        /// </summary>
        private void dgvTexte_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                DataGridView.HitTestInfo hit = dgvInfoTexte.HitTest(e.X, e.Y);
                if (hit.ColumnIndex > -1 && hit.RowIndex > -1)
                {
                    dgvInfoTexte.CurrentCell = dgvInfoTexte[hit.ColumnIndex, hit.RowIndex];
                }

                txtGoTo.Text = (hit.RowIndex + 1).ToString();
                // In mode 1, a click on a row header or on the top-left corner saves and closes
                // the form. A row header gives DialogResult.OK with column 0 of that row current,
                // and the corner gives DialogResult.No.
                if (hit.ColumnIndex == -1 && m_Mode == 1)
                {
                    dgvInfoTexte.EndEdit();
                    SaveChanges();
                    if (hit.RowIndex > -1)
                    {
                        dgvInfoTexte.CurrentCell = dgvInfoTexte[0, hit.RowIndex];
                    }

                    if (hit.ColumnIndex == -1 && hit.RowIndex == -1)
                    {
                        DialogResult = DialogResult.No;
                    }
                    else
                    {
                        DialogResult = DialogResult.OK;
                    }

                    Close();
                }
            }
        }

        /// <summary>
        /// Copies the selected cells to the clipboard through the shared GlobalFile helper.
        /// </summary>
        private void KopierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridView grid = dgvInfoTexte;
            GlobalFile.copyFromGridToClipBoard(ref grid);
            dgvInfoTexte = grid;
        }

        private void EinfügenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // pasteCell is the cell under the last right click (dgvInfoTexte_MouseUp).
            dgvInfoTexte.CurrentCell = dgvInfoTexte[pasteCell.X, pasteCell.Y];
            DataGridView grid = dgvInfoTexte;
            GlobalFile.PasteFromClipBoardToGrid(ref grid);
            dgvInfoTexte = grid;
        }

        /// <summary>
        /// Control.MousePosition is converted to form coordinates and then shifted by the grid's
        /// Left and Top. For example, with the grid at (0, 28), form point (100, 50) becomes grid
        /// point (100, 22).
        /// </summary>
        private void dgvInfoTexte_MouseMove(object sender, MouseEventArgs e)
        {
            if (performingDragDrop)
            {
                Point mousePoint = PointToClient(Control.MousePosition);
                ht = dgvInfoTexte.HitTest(mousePoint.X - dgvInfoTexte.Left, mousePoint.Y - dgvInfoTexte.Top);
                if (ht.ColumnIndex > -1 && ht.RowIndex > -1 && ht != DataGridView.HitTestInfo.Nowhere)
                {
                    dgvInfoTexte.CurrentCell = dgvInfoTexte[ht.ColumnIndex, ht.RowIndex];
                }
            }
        }

        /// <summary>
        /// Blanks the selected cells, the same as the Delete key.
        /// </summary>
        private void DeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewCell cell in dgvInfoTexte.SelectedCells)
            {
                cell.Value = string.Empty;
            }
        }

        /// <summary>
        /// Same as Ctrl+X: copy to the clipboard, then blank the selected cells.
        /// </summary>
        private void CutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridView grid = dgvInfoTexte;
            GlobalFile.copyFromGridToClipBoard(ref grid);
            dgvInfoTexte = grid;
            foreach (DataGridViewCell cell in dgvInfoTexte.SelectedCells)
            {
                cell.Value = string.Empty;
            }
        }

        /// <summary>
        /// Adds one column and sets lang to the new count, for example 4 to 5. The project's
        /// languages and fonts change only when SaveChanges runs.
        /// </summary>
        private void btnAddLang_Click(object sender, EventArgs e)
        {
            setCol(dgvInfoTexte.Columns.Count + 1, false);
        }

        /// <summary>
        /// Asks for confirmation, then drops the last column with its texts; lang goes down by one
        /// inside setCol.
        /// </summary>
        private void btnRemoveLang_Click(object sender, EventArgs e)
        {
            setCol(dgvInfoTexte.Columns.Count - 1, true);
        }

        /// <summary>
        /// The search window gets the grid by ref and is shown modeless, so the user can keep
        /// editing while it is open.
        /// </summary>
        private void btnSearchText_Click(object sender, EventArgs e)
        {
            if (m_searchWindow == null || m_searchWindow.IsDisposed)
            {
                DataGridView grid = dgvInfoTexte;
                var searchWindow = new frmSearch(ref grid, true);
                dgvInfoTexte = grid;
                m_searchWindow = searchWindow;
                m_searchWindow.Show();
            }
        }

        /// <summary>
        /// Clears whole rows from the lowest to the highest selected row, including unselected rows
        /// in between. For example, a selection in rows 4 and 7 (indices 3 and 6) clears rows 4
        /// through 7 in every column after asking with XXX=4 and YYY=7. With nothing selected,
        /// firstRow stays at int.MaxValue, the loops do not run, and the method returns quietly.
        /// </summary>
        private void btnDeleteRows_Click(object sender, EventArgs e)
        {
            int firstRow = int.MaxValue;
            int lastRow = int.MinValue;
            // Committing an open edit first lets a value being typed count in the emptiness check.
            if (dgvInfoTexte.IsCurrentCellInEditMode)
            {
                dgvInfoTexte.EndEdit();
                dgvInfoTexte.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }

            foreach (DataGridViewCell cell in dgvInfoTexte.SelectedCells)
            {
                if (cell.RowIndex < firstRow)
                {
                    firstRow = cell.RowIndex;
                }

                if (cell.RowIndex > lastRow)
                {
                    lastRow = cell.RowIndex;
                }
            }

            bool allEmpty = true;
            for (int row = firstRow; row <= lastRow; row++)
            {
                for (int col = 0; col <= dgvInfoTexte.ColumnCount - 1; col++)
                {
                    // The range counts as not empty as soon as any cell differs from the empty
                    // string; cells that were never filled are null and count as empty.
                    if (dgvInfoTexte[col, row].Value != null && Operators.ConditionalCompareObjectNotEqual(dgvInfoTexte[col, row].Value, string.Empty, false))
                    {
                        allEmpty = false;
                        break;
                    }
                }
            }

            // A range that is already empty is left alone without asking.
            if (allEmpty)
            {
                return;
            }

            MsgBoxResult result;
            if (firstRow == lastRow)
            {
                result = Interaction.MsgBox(GlobalFile.Language.GetString("*DeleteTextLine").Replace("XXX", (firstRow + 1).ToString()), MsgBoxStyle.YesNo | MsgBoxStyle.Question);
            }
            else
            {
                result = Interaction.MsgBox(GlobalFile.Language.GetString("*DeleteTextLines").Replace("XXX", (firstRow + 1).ToString()).Replace("YYY", (lastRow + 1).ToString()), MsgBoxStyle.YesNo | MsgBoxStyle.Question);
            }

            if (result == MsgBoxResult.Yes)
            {
                for (int row = firstRow; row <= lastRow; row++)
                {
                    for (int col = 0; col <= dgvInfoTexte.ColumnCount - 1; col++)
                    {
                        dgvInfoTexte[col, row].Value = string.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Only the character codes of the digits 0 to 9 and backspace get through. Together with
        /// MaxLength 4, this limits the box to numbers up to 9999.
        /// </summary>
        private void txtGoTo_KeyPress(object sender, KeyPressEventArgs e)
        {
            int keyCode = Strings.Asc(e.KeyChar);
            if ((keyCode < 48 || keyCode > 57) && keyCode != 8)
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Jumps to the typed 1-based row and keeps the current column, or column 0 when there is
        /// no current cell. For example, "12" selects row index 11; 0 or a number past the last row
        /// is ignored.
        /// </summary>
        private void txtGoTo_TextChanged(object sender, EventArgs e)
        {
            int column = 0;
            if (dgvInfoTexte.CurrentCell != null)
            {
                column = dgvInfoTexte.CurrentCell.ColumnIndex;
            }

            if (txtGoTo.Text != string.Empty)
            {
                int lineNumber = Conversions.ToInteger(txtGoTo.Text);
                if (lineNumber > 0 && lineNumber <= dgvInfoTexte.RowCount)
                {
                    dgvInfoTexte.CurrentCell = dgvInfoTexte[column, lineNumber - 1];
                }
            }
        }

        /// <summary>
        /// Makes sure a current cell exists, the top-left one if needed, before GlobalFile opens
        /// the item browser. The OPC and CodeSys items below work the same way.
        /// </summary>
        private void FrmVDFGruppeSiemensStep7ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dgvInfoTexte.CurrentCell == null)
            {
                dgvInfoTexte.CurrentCell = dgvInfoTexte[0, 0];
            }

            GlobalFile.Show_S7_Projekt_ITEM_Browser();
        }

        private void FrmVDFGruppeOPCBrowserToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dgvInfoTexte.CurrentCell == null)
            {
                dgvInfoTexte.CurrentCell = dgvInfoTexte[0, 0];
            }

            GlobalFile.Show_OPC_ITEM_Browser();
        }

        private void FrmVDFGruppeCodeSysToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dgvInfoTexte.CurrentCell == null)
            {
                dgvInfoTexte.CurrentCell = dgvInfoTexte[0, 0];
            }

            GlobalFile.Show_CODESYS_Projekt_ITEM_Browser();
        }

        /// <summary>
        /// Writes the grid straight into InfoTextList without SaveChanges, so the language count
        /// and fonts stay as they are, and closes with DialogResult.No. Close still runs
        /// FormClosing, which checks m_textChanged.
        /// </summary>
        private void btnReset_Click(object sender, EventArgs e)
        {
            dgvInfoTexte.EndEdit();
            storeNotifications();
            DialogResult = DialogResult.No;
            Close();
        }

        /// <summary>
        /// Labels only the last row header, with the new row count; for example, growing from 4096
        /// to 4097 rows labels the last row 4097.
        /// </summary>
        private void dgvInfoTexte_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            dgvInfoTexte.Rows[dgvInfoTexte.RowCount - 1].HeaderCell.Value = dgvInfoTexte.RowCount.ToString();
        }

        /// <summary>
        /// Saves pending edits first, so that InfoTextList, which the export reads, matches the
        /// grid. It then collects every number returned by each field's GetUsedInfoTexts, keeps one
        /// copy of each, and sorts them ascending. Any error is logged and shown in a message box.
        /// </summary>
        private void BuildUsedTextList()
        {
            try
            {
                if (m_textChanged)
                {
                    SaveChanges();
                }

                allUsedTexts = new List<int>();
                if (GlobalFile.glbProject.fieldProperties != null && GlobalFile.glbProject.fieldProperties.Count > 0)
                {
                    foreach (Feld field in GlobalFile.glbProject.fieldProperties)
                    {
                        if (field != null)
                        {
                            List<int> usedTexts = field.GetUsedInfoTexts();
                            if (usedTexts != null && usedTexts.Count > 0)
                            {
                                foreach (int textNr in usedTexts)
                                {
                                    if (!allUsedTexts.Contains(textNr))
                                    {
                                        allUsedTexts.Add(textNr);
                                    }
                                }
                            }
                        }
                    }

                    allUsedTexts.Sort();
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Colors every row whose 1-based text number is in use light green; numbers outside the
        /// grid are skipped. An empty list marks nothing and leaves usedTextsMarked false.
        /// </summary>
        private void btnMarkUsedTexts_Click(object sender, EventArgs e)
        {
            try
            {
                if (allUsedTexts == null)
                {
                    BuildUsedTextList();
                }

                if (allUsedTexts != null && allUsedTexts.Count > 0 && !usedTextsMarked)
                {
                    usedTextsMarked = true;
                    foreach (int textNr in allUsedTexts)
                    {
                        if (textNr > 0 && textNr <= dgvInfoTexte.RowCount)
                        {
                            dgvInfoTexte.Rows[textNr - 1].DefaultCellStyle.BackColor = Color.LightGreen;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Writes the used texts as a UTF-16 CSV file separated by semicolons. The header is TextNo
        /// followed by Language_1 to Language_n, and each used number gets one line, with an empty
        /// field for each language that has no text. For example, with three languages and only
        /// language 1 set for text 12 to "Hi", the line is "12;Hi;;".
        /// </summary>
        private void btnExportUsedTexts_Click(object sender, EventArgs e)
        {
            SaveFileDialog dialog = null;
            StreamWriter writer = null;
            try
            {
                if (allUsedTexts == null)
                {
                    BuildUsedTextList();
                }

                if (allUsedTexts != null && allUsedTexts.Count > 0)
                {
                    dialog = new SaveFileDialog();
                    // The suggested file name contains the current date in yyyy_MM_dd form.
                    dialog.FileName = "LanneTec_Infotexte_" + DateTime.Now.ToString("yyyy_MM_dd") + ".csv";
                    dialog.Filter = "(*.csv)|*.csv";
                    dialog.OverwritePrompt = true;
                    dialog.ValidateNames = true;
                    if (dialog.ShowDialog() == DialogResult.OK && dialog.FileName != null && dialog.FileName != string.Empty)
                    {
                        writer = new StreamWriter(dialog.FileName, false, Encoding.Unicode);
                        writer.Write("TextNo");
                        for (int language = 0; language <= GlobalFile.glbProject.LanguageCount - 1; language++)
                        {
                            writer.Write(";Language_" + (language + 1).ToString());
                        }

                        writer.WriteLine();
                        foreach (int textNr in allUsedTexts)
                        {
                            writer.Write(textNr.ToString());
                            for (int language = 0; language <= GlobalFile.glbProject.LanguageCount - 1; language++)
                            {
                                writer.Write(";");
                                var key = new TextKey(textNr, language + 1);
                                if (GlobalFile.glbProject.InfoTextList.ContainsKey(key))
                                {
                                    writer.Write(GlobalFile.glbProject.InfoTextList[key].ToString());
                                }
                            }

                            writer.WriteLine();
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
                if (dialog != null)
                {
                    dialog.Dispose();
                }

                // The writer is closed in finally, so the file is released even when writing
                // fails.
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                }
            }
        }

        /// <summary>
        /// Reads the CSV layout that the export writes. The first line is always taken as the
        /// header, and its field count minus one gives languageCount; if the header is empty or has
        /// no ';', languageCount stays 0 and no cells are filled. Each later line with a text
        /// number of 1 or more writes its fields into that row, starting at column 0.
        /// </summary>
        private void btnImportUsedTexts_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = null;
            StreamReader reader = null;
            string line = null;
            string[] parts = null;
            try
            {
                dialog = new OpenFileDialog();
                dialog.Filter = "*.csv|*.csv";
                dialog.Multiselect = false;
                if (dialog.ShowDialog() == DialogResult.OK && dialog.FileName != null && File.Exists(dialog.FileName))
                {
                    int lineIndex = 0;
                    int languageCount = 0;
                    reader = new StreamReader(dialog.FileName, Encoding.Unicode);
                    while (reader.Peek() >= 0)
                    {
                        line = reader.ReadLine();
                        if (lineIndex > 0)
                        {
                            if (line != null && line != string.Empty)
                            {
                                parts = line.Split(';');
                                int textNr;
                                if (parts != null && parts.Length > 1 && int.TryParse(parts[0], out textNr) && textNr >= 1)
                                {
                                    // A text number past the last row grows the grid to exactly
                                    // that many rows.
                                    if (textNr > dgvInfoTexte.RowCount)
                                    {
                                        dgvInfoTexte.RowCount = textNr;
                                    }

                                    // At most languageCount fields are copied per line, and empty
                                    // fields overwrite cells with an empty string. The values go
                                    // into grid cells, so they reach the project only on save.
                                    for (int i = 1; i <= Math.Min(parts.Length - 1, languageCount); i++)
                                    {
                                        dgvInfoTexte[i - 1, textNr - 1].Value = parts[i];
                                    }
                                }
                            }
                        }
                        else if (line != null && line != string.Empty)
                        {
                            parts = line.Split(';');
                            if (parts != null && parts.Length > 1)
                            {
                                languageCount = parts.Length - 1;
                                // A header with more languages than columns adds columns through
                                // setCol, which also sets lang. Otherwise languageCount is raised
                                // to the current column count, and each line's own field count
                                // then limits the copy.
                                if (languageCount > dgvInfoTexte.ColumnCount)
                                {
                                    setCol(languageCount, false);
                                }
                                else
                                {
                                    languageCount = dgvInfoTexte.ColumnCount;
                                }
                            }
                        }

                        lineIndex++;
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
                line = null;
                parts = null;
                if (dialog != null)
                {
                    dialog.Dispose();
                }

                if (reader != null)
                {
                    reader.Close();
                    reader.Dispose();
                }
            }
        }

        private void ToolStripDropDownButton1_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Takes a snapshot of the grid into an array of 256 lists, one per column, each holding
        /// one string per row, with an empty string for a null cell. The snapshot is then passed to
        /// the export dialog, which is shown modally.
        /// </summary>
        private void FrmVDFGruppeExportXLSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var languageTexts = new List<string>[256];
            for (int row = 0; row <= dgvInfoTexte.RowCount - 1; row++)
            {
                for (int col = 0; col <= dgvInfoTexte.ColumnCount - 1; col++)
                {
                    try
                    {
                        string text = string.Empty;
                        if (dgvInfoTexte.Rows[row] != null && dgvInfoTexte.Rows[row].Cells[col] != null && dgvInfoTexte.Rows[row].Cells[col].Value != null)
                        {
                            text = dgvInfoTexte.Rows[row].Cells[col].Value.ToString();
                        }

                        if (languageTexts[col] == null)
                        {
                            languageTexts[col] = new List<string>();
                        }

                        languageTexts[col].Add(text);
                    }
                    catch (Exception)
                    {
                    }
                }
            }

            var exportForm = new frmExportTexte(languageTexts);
            exportForm.ShowDialog();
        }

        /// <summary>
        /// Builds the same per-column snapshot and opens the import form modelessly. Show returns
        /// at once, so lang and AllowDrop are set while the import form is still open.
        /// </summary>
        private void FrmVDFGruppeImportXLSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var languageTexts = new List<string>[256];
            for (int row = 0; row <= dgvInfoTexte.RowCount - 1; row++)
            {
                for (int col = 0; col <= dgvInfoTexte.ColumnCount - 1; col++)
                {
                    try
                    {
                        string text = string.Empty;
                        if (dgvInfoTexte.Rows[row] != null && dgvInfoTexte.Rows[row].Cells[col] != null && dgvInfoTexte.Rows[row].Cells[col].Value != null)
                        {
                            text = dgvInfoTexte.Rows[row].Cells[col].Value.ToString();
                        }

                        if (languageTexts[col] == null)
                        {
                            languageTexts[col] = new List<string>();
                        }

                        languageTexts[col].Add(text);
                    }
                    catch (Exception)
                    {
                    }
                }
            }

            var importForm = new frmImportTexte(languageTexts);
            importForm.Show();
            lang = dgvInfoTexte.Columns.Count;
            dgvInfoTexte.AllowDrop = true;
        }

        /// <summary>
        /// Every drag is offered a copy effect; DragDrop then uses only text data.
        /// </summary>
        private void dgvInfoTexte_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        private void dgvInfoTexte_DragOver(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }

        /// <summary>
        /// After a confirmed move, the rows are rebuilt with the same sizing rule as Load and
        /// refilled from InfoTextList. Grid edits that were not saved before the move are replaced
        /// by the stored texts.
        /// </summary>
        private void btnTextMove_Click(object sender, EventArgs e)
        {
            var moveForm = new frmFeldtexte_Verschieben(1);
            if (moveForm.ShowDialog() == DialogResult.OK)
            {
                dgvInfoTexte.Rows.Clear();
                if (TextKey.MaxTextNr > 4096)
                {
                    dgvInfoTexte.RowCount = TextKey.MaxTextNr + 2;
                }
                else
                {
                    dgvInfoTexte.RowCount = 4096;
                }

                for (int row = 0; row <= dgvInfoTexte.RowCount - 1; row++)
                {
                    dgvInfoTexte.Rows[row].HeaderCell.Value = (row + 1).ToString();
                }

                loadNotifications();
            }
        }
    }
}
