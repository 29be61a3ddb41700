/*
 * Hosts one script in a dockable editor tab. It loads a .sci file into a SCRIPT_CodeBox, writes
 * the file back with a sixteen-line header, and hands the saved file to Script_Converter, which
 * checks it; the editor then jumps to the first line the converter reports. The header values live
 * in the p_ fields: Laden fills them by line position and Speichern writes them in the same order,
 * so the two methods must change together. Whenever the tab is activated, clicked or typed into,
 * it registers itself as ScriptClient on the SCRIPT_FRM singleton. Closing with unsaved changes
 * opens a save dialog that may save, compile or cancel the close. Hover tooltips and the
 * line:column status text come from keyword arrays on the code box and the GlobalFile global-name
 * table.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    /// <summary>
    /// Controls created in InitializeComponent are reached through the properties further down.
    /// Each property setter moves the event subscriptions from the old control to the new one, so
    /// assigning a property is what wires a control's handlers.
    /// </summary>
    [DesignerGenerated()]
    public class SCRIPT_FRM_SCRIPT_CLIENT : DockContent
    {

        #region Designer

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block disposes the base form even if disposing the container throws; the
            // container holds both context menus, because they were created with it.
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

        // HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(SCRIPT_FRM_SCRIPT_CLIENT));
            ContextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(components);
            RückgängigToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            AusschneidenToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            KopierenToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            EinfügenToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            AllesMarkierenToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            BlockKommentierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            BlockKommentierenRückgängigToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            BlockFormatToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            conTab = new System.Windows.Forms.ContextMenuStrip(components);
            CloseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            FrmScriptEditorCloseallTabsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            PictureCloseAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            CodeBox1 = new SCRIPT_CodeBox();
            ShowintreeviewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ContextMenuStrip1.SuspendLayout();
            conTab.SuspendLayout();
            SuspendLayout();
            // 
            // ContextMenuStrip1
            // 
            ContextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { RückgängigToolStripMenuItem1, AusschneidenToolStripMenuItem1, KopierenToolStripMenuItem1, EinfügenToolStripMenuItem1, AllesMarkierenToolStripMenuItem1, BlockKommentierenToolStripMenuItem, BlockKommentierenRückgängigToolStripMenuItem, BlockFormatToolStripMenuItem, ToolStripMenuItem2 });
            ContextMenuStrip1.Name = "ContextMenuStrip1";
            ContextMenuStrip1.Size = new System.Drawing.Size(320, 202);
            // 
            // RückgängigToolStripMenuItem1
            // 
            RückgängigToolStripMenuItem1.Name = "RückgängigToolStripMenuItem1";
            RückgängigToolStripMenuItem1.Size = new System.Drawing.Size(319, 22);
            RückgängigToolStripMenuItem1.Text = "*frmScriptEditor_Main_Edit_Undo";
            // 
            // AusschneidenToolStripMenuItem1
            // 
            AusschneidenToolStripMenuItem1.Name = "AusschneidenToolStripMenuItem1";
            AusschneidenToolStripMenuItem1.Size = new System.Drawing.Size(319, 22);
            AusschneidenToolStripMenuItem1.Text = "*frmScriptEditor_Main_Edit_Cut";
            // 
            // KopierenToolStripMenuItem1
            // 
            KopierenToolStripMenuItem1.Name = "KopierenToolStripMenuItem1";
            KopierenToolStripMenuItem1.Size = new System.Drawing.Size(319, 22);
            KopierenToolStripMenuItem1.Text = "*frmScriptEditor_Main_Edit_Copy";
            // 
            // EinfügenToolStripMenuItem1
            // 
            EinfügenToolStripMenuItem1.Name = "EinfügenToolStripMenuItem1";
            EinfügenToolStripMenuItem1.Size = new System.Drawing.Size(319, 22);
            EinfügenToolStripMenuItem1.Text = "*frmScriptEditor_Main_Edit_Paste";
            // 
            // AllesMarkierenToolStripMenuItem1
            // 
            AllesMarkierenToolStripMenuItem1.Name = "AllesMarkierenToolStripMenuItem1";
            AllesMarkierenToolStripMenuItem1.Size = new System.Drawing.Size(319, 22);
            AllesMarkierenToolStripMenuItem1.Text = "*frmScriptEditor_Main_Edit_All";
            // 
            // BlockKommentierenToolStripMenuItem
            // 
            BlockKommentierenToolStripMenuItem.Name = "BlockKommentierenToolStripMenuItem";
            BlockKommentierenToolStripMenuItem.Size = new System.Drawing.Size(319, 22);
            BlockKommentierenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_CommentBlock";
            // 
            // BlockKommentierenRückgängigToolStripMenuItem
            // 
            BlockKommentierenRückgängigToolStripMenuItem.Name = "BlockKommentierenRückgängigToolStripMenuItem";
            BlockKommentierenRückgängigToolStripMenuItem.Size = new System.Drawing.Size(319, 22);
            BlockKommentierenRückgängigToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_UnCommentBlock";
            // 
            // BlockFormatToolStripMenuItem
            // 
            BlockFormatToolStripMenuItem.Name = "BlockFormatToolStripMenuItem";
            BlockFormatToolStripMenuItem.Size = new System.Drawing.Size(319, 22);
            BlockFormatToolStripMenuItem.Text = "*ScriptFormat";
            // 
            // ToolStripMenuItem2
            // 
            ToolStripMenuItem2.Name = "ToolStripMenuItem2";
            ToolStripMenuItem2.Size = new System.Drawing.Size(319, 22);
            ToolStripMenuItem2.Text = "*Help_Direct";
            // 
            // conTab
            // 
            conTab.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { CloseToolStripMenuItem, FrmScriptEditorCloseallTabsToolStripMenuItem, PictureCloseAllToolStripMenuItem, ShowintreeviewToolStripMenuItem });
            conTab.Name = "conTab";
            conTab.Size = new System.Drawing.Size(209, 114);
            // 
            // CloseToolStripMenuItem
            // 
            CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
            CloseToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            CloseToolStripMenuItem.Text = "*Picture_Close";
            // 
            // FrmScriptEditorCloseallTabsToolStripMenuItem
            // 
            FrmScriptEditorCloseallTabsToolStripMenuItem.Name = "FrmScriptEditorCloseallTabsToolStripMenuItem";
            FrmScriptEditorCloseallTabsToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            FrmScriptEditorCloseallTabsToolStripMenuItem.Text = "*Picture_Close_All_except";
            // 
            // PictureCloseAllToolStripMenuItem
            // 
            PictureCloseAllToolStripMenuItem.Name = "PictureCloseAllToolStripMenuItem";
            PictureCloseAllToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            PictureCloseAllToolStripMenuItem.Text = "*Picture_Close_All";
            // 
            // CodeBox1
            // 
            CodeBox1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            CodeBox1.BorderStyle = BorderStyle.FixedSingle;
            CodeBox1.HasChanged = true;
            CodeBox1.ListBox2MaxBreite = 20;
            CodeBox1.Location = new Point(0, 0);
            CodeBox1.Name = "CodeBox1";
            CodeBox1.SelectedRTF = "{\\rtf1\\ansi\\ansicpg1252\\deff0\\deflang1031\\uc1 }\r\n";
            CodeBox1.SelectedText = "";
            CodeBox1.SetTabWithInChar = 1;
            CodeBox1.Sidebar_BackgroundColor = Color.FromArgb(247, 243, 233);
            CodeBox1.Sidebar_Font = new Font("Courier New", 12.0f, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            CodeBox1.Sidebar_ForeColor = Color.Black;
            CodeBox1.Sidebar_ShowLineNumbers = false;
            CodeBox1.Size = new Size(1231, 607);
            CodeBox1.TabIndex = 3;
            CodeBox1.TextEditor_ColorCode = true;
            CodeBox1.TextEditor_CommentCharacter = "'";
            CodeBox1.TextEditor_CommentTextColor = Color.Green;
            CodeBox1.TextEditor_DetectUrls = true;
            CodeBox1.TextEditor_Font = new Font("Courier New", 12.0f, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            CodeBox1.TextEditor_KeywordDelimiter = "|";
            CodeBox1.TextEditor_KeywordList = resources.GetString("CodeBox1.TextEditor_KeywordList");
            CodeBox1.TextEditor_KeywordTextColor = Color.Blue;
            CodeBox1.TextEditor_NormalTextColor = Color.Black;
            CodeBox1.TextEditor_LANNETECKeywordList = "";
            // 
            // ShowintreeviewToolStripMenuItem
            // 
            ShowintreeviewToolStripMenuItem.Name = "ShowintreeviewToolStripMenuItem";
            ShowintreeviewToolStripMenuItem.Size = new System.Drawing.Size(208, 22);
            ShowintreeviewToolStripMenuItem.Text = "*show_in_treeview";
            // 
            // SCRIPT_FRM_SCRIPT_CLIENT
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(697, 414);
            ControlBox = false;
            Controls.Add(CodeBox1);
            Name = "SCRIPT_FRM_SCRIPT_CLIENT";
            TabText = "SCRIPT_FRM_SCRIPT_CLIENT";
            Text = "SCRIPT_FRM_SCRIPT_CLIENT";
            ContextMenuStrip1.ResumeLayout(false);
            conTab.ResumeLayout(false);
            ResumeLayout(false);
        }

        /// <summary>
        /// Assigning CodeBox1 detaches all six handlers from the previous code box and attaches
        /// them to the new one. The single assignment in InitializeComponent is therefore what
        /// wires the key, mouse and load events, and reassigning the property later does not double
        /// any subscription.
        /// </summary>
        internal virtual SCRIPT_CodeBox CodeBox1
        {
            get
            {
                return _CodeBox1;
            }

            // Synchronized locks on this form instance, so two calls to this setter cannot
            // interleave their unsubscribe and subscribe steps.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyEventHandler __KeyUpEventHandler = CodeBox1_KeyUp;
                MouseEventHandler __MouseMove1EventHandler = CodeBox1_MouseMove1;
                KeyEventHandler __KeyDownEventHandler = CodeBox1_KeyDown;
                MouseEventHandler __MouseDownEventHandler = CodeBox1_MouseDown;
                EventHandler __LoadEventHandler = CodeBox1_Load;
                MouseEventHandler __MouseUpEventHandler = CodeBox1_MouseUp;
                // On the first assignment the backing field is still null, so only the subscribe
                // step runs.
                if (_CodeBox1 is object)
                {
                    _CodeBox1.KeyUp -= __KeyUpEventHandler;
                    _CodeBox1.MouseMove -= __MouseMove1EventHandler;
                    _CodeBox1.KeyDown -= __KeyDownEventHandler;
                    _CodeBox1.MouseDown -= __MouseDownEventHandler;
                    _CodeBox1.Load -= __LoadEventHandler;
                    _CodeBox1.MouseUp -= __MouseUpEventHandler;
                }

                _CodeBox1 = value;
                if (_CodeBox1 is object)
                {
                    _CodeBox1.KeyUp += __KeyUpEventHandler;
                    _CodeBox1.MouseMove += __MouseMove1EventHandler;
                    _CodeBox1.KeyDown += __KeyDownEventHandler;
                    _CodeBox1.MouseDown += __MouseDownEventHandler;
                    _CodeBox1.Load += __LoadEventHandler;
                    _CodeBox1.MouseUp += __MouseUpEventHandler;
                }
            }
        }

        /// <summary>
        /// No handler is attached here; this menu reaches the editor only when the Load handler
        /// assigns it to CodeBox1.RTF.ContextMenuStrip.
        /// </summary>
        internal virtual ContextMenuStrip ContextMenuStrip1
        {
            get
            {
                return _ContextMenuStrip1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ContextMenuStrip1 = value;
            }
        }

        /// <summary>
        /// Same pattern as CodeBox1, with one Click handler; each editing item in this menu
        /// forwards its click to a single CodeBox1 method.
        /// </summary>
        internal virtual ToolStripMenuItem RückgängigToolStripMenuItem1
        {
            get
            {
                return _RückgängigToolStripMenuItem1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __RückgängigToolStripMenuItem1_ClickEventHandler = RückgängigToolStripMenuItem1_Click;
                if (_RückgängigToolStripMenuItem1 is object)
                {
                    _RückgängigToolStripMenuItem1.Click -= __RückgängigToolStripMenuItem1_ClickEventHandler;
                }

                _RückgängigToolStripMenuItem1 = value;
                if (_RückgängigToolStripMenuItem1 is object)
                {
                    _RückgängigToolStripMenuItem1.Click += __RückgängigToolStripMenuItem1_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem AusschneidenToolStripMenuItem1
        {
            get
            {
                return _AusschneidenToolStripMenuItem1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __AusschneidenToolStripMenuItem1_ClickEventHandler = AusschneidenToolStripMenuItem1_Click;
                if (_AusschneidenToolStripMenuItem1 is object)
                {
                    _AusschneidenToolStripMenuItem1.Click -= __AusschneidenToolStripMenuItem1_ClickEventHandler;
                }

                _AusschneidenToolStripMenuItem1 = value;
                if (_AusschneidenToolStripMenuItem1 is object)
                {
                    _AusschneidenToolStripMenuItem1.Click += __AusschneidenToolStripMenuItem1_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem KopierenToolStripMenuItem1
        {
            get
            {
                return _KopierenToolStripMenuItem1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __KopierenToolStripMenuItem1_ClickEventHandler = KopierenToolStripMenuItem1_Click;
                if (_KopierenToolStripMenuItem1 is object)
                {
                    _KopierenToolStripMenuItem1.Click -= __KopierenToolStripMenuItem1_ClickEventHandler;
                }

                _KopierenToolStripMenuItem1 = value;
                if (_KopierenToolStripMenuItem1 is object)
                {
                    _KopierenToolStripMenuItem1.Click += __KopierenToolStripMenuItem1_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem EinfügenToolStripMenuItem1
        {
            get
            {
                return _EinfügenToolStripMenuItem1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __EinfügenToolStripMenuItem1_ClickEventHandler = EinfügenToolStripMenuItem1_Click;
                if (_EinfügenToolStripMenuItem1 is object)
                {
                    _EinfügenToolStripMenuItem1.Click -= __EinfügenToolStripMenuItem1_ClickEventHandler;
                }

                _EinfügenToolStripMenuItem1 = value;
                if (_EinfügenToolStripMenuItem1 is object)
                {
                    _EinfügenToolStripMenuItem1.Click += __EinfügenToolStripMenuItem1_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem AllesMarkierenToolStripMenuItem1
        {
            get
            {
                return _AllesMarkierenToolStripMenuItem1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __AllesMarkierenToolStripMenuItem1_ClickEventHandler = AllesMarkierenToolStripMenuItem1_Click;
                if (_AllesMarkierenToolStripMenuItem1 is object)
                {
                    _AllesMarkierenToolStripMenuItem1.Click -= __AllesMarkierenToolStripMenuItem1_ClickEventHandler;
                }

                _AllesMarkierenToolStripMenuItem1 = value;
                if (_AllesMarkierenToolStripMenuItem1 is object)
                {
                    _AllesMarkierenToolStripMenuItem1.Click += __AllesMarkierenToolStripMenuItem1_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem BlockKommentierenToolStripMenuItem
        {
            get
            {
                return _BlockKommentierenToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BlockKommentierenToolStripMenuItem_ClickEventHandler = BlockKommentierenToolStripMenuItem_Click;
                if (_BlockKommentierenToolStripMenuItem is object)
                {
                    _BlockKommentierenToolStripMenuItem.Click -= __BlockKommentierenToolStripMenuItem_ClickEventHandler;
                }

                _BlockKommentierenToolStripMenuItem = value;
                if (_BlockKommentierenToolStripMenuItem is object)
                {
                    _BlockKommentierenToolStripMenuItem.Click += __BlockKommentierenToolStripMenuItem_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem BlockKommentierenRückgängigToolStripMenuItem
        {
            get
            {
                return _BlockKommentierenRückgängigToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BlockKommentierenRückgängigToolStripMenuItem_ClickEventHandler = BlockKommentierenRückgängigToolStripMenuItem_Click;
                if (_BlockKommentierenRückgängigToolStripMenuItem is object)
                {
                    _BlockKommentierenRückgängigToolStripMenuItem.Click -= __BlockKommentierenRückgängigToolStripMenuItem_ClickEventHandler;
                }

                _BlockKommentierenRückgängigToolStripMenuItem = value;
                if (_BlockKommentierenRückgängigToolStripMenuItem is object)
                {
                    _BlockKommentierenRückgängigToolStripMenuItem.Click += __BlockKommentierenRückgängigToolStripMenuItem_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem BlockFormatToolStripMenuItem
        {
            get
            {
                return _BlockFormatToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __BlockFormatToolStripMenuItem_ClickEventHandler = BlockFormatToolStripMenuItem_Click;
                if (_BlockFormatToolStripMenuItem is object)
                {
                    _BlockFormatToolStripMenuItem.Click -= __BlockFormatToolStripMenuItem_ClickEventHandler;
                }

                _BlockFormatToolStripMenuItem = value;
                if (_BlockFormatToolStripMenuItem is object)
                {
                    _BlockFormatToolStripMenuItem.Click += __BlockFormatToolStripMenuItem_ClickEventHandler;
                }
            }
        }

        /// <summary>
        /// Like ContextMenuStrip1, this menu is attached only in the Load handler, there as the
        /// tab's own context menu.
        /// </summary>
        internal virtual ContextMenuStrip conTab
        {
            get
            {
                return _conTab;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _conTab = value;
            }
        }

        internal virtual ToolStripMenuItem CloseToolStripMenuItem
        {
            get
            {
                return _CloseToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __CloseToolStripMenuItem_ClickEventHandler = CloseToolStripMenuItem_Click;
                if (_CloseToolStripMenuItem is object)
                {
                    _CloseToolStripMenuItem.Click -= __CloseToolStripMenuItem_ClickEventHandler;
                }

                _CloseToolStripMenuItem = value;
                if (_CloseToolStripMenuItem is object)
                {
                    _CloseToolStripMenuItem.Click += __CloseToolStripMenuItem_ClickEventHandler;
                }
            }
        }

        /// <summary>
        /// Its click runs CodeBox1.DirektHilfe_zu_Keywords.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem2
        {
            get
            {
                return _ToolStripMenuItem2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ToolStripMenuItem2_ClickEventHandler = ToolStripMenuItem2_Click;
                if (_ToolStripMenuItem2 is object)
                {
                    _ToolStripMenuItem2.Click -= __ToolStripMenuItem2_ClickEventHandler;
                }

                _ToolStripMenuItem2 = value;
                if (_ToolStripMenuItem2 is object)
                {
                    _ToolStripMenuItem2.Click += __ToolStripMenuItem2_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmScriptEditorCloseallTabsToolStripMenuItem
        {
            get
            {
                return _FrmScriptEditorCloseallTabsToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __FrmScriptEditorCloseallTabsToolStripMenuItem_ClickEventHandler = FrmScriptEditorCloseallTabsToolStripMenuItem_Click;
                if (_FrmScriptEditorCloseallTabsToolStripMenuItem is object)
                {
                    _FrmScriptEditorCloseallTabsToolStripMenuItem.Click -= __FrmScriptEditorCloseallTabsToolStripMenuItem_ClickEventHandler;
                }

                _FrmScriptEditorCloseallTabsToolStripMenuItem = value;
                if (_FrmScriptEditorCloseallTabsToolStripMenuItem is object)
                {
                    _FrmScriptEditorCloseallTabsToolStripMenuItem.Click += __FrmScriptEditorCloseallTabsToolStripMenuItem_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem PictureCloseAllToolStripMenuItem
        {
            get
            {
                return _PictureCloseAllToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __PictureCloseAllToolStripMenuItem_ClickEventHandler = PictureCloseAllToolStripMenuItem_Click;
                if (_PictureCloseAllToolStripMenuItem is object)
                {
                    _PictureCloseAllToolStripMenuItem.Click -= __PictureCloseAllToolStripMenuItem_ClickEventHandler;
                }

                _PictureCloseAllToolStripMenuItem = value;
                if (_PictureCloseAllToolStripMenuItem is object)
                {
                    _PictureCloseAllToolStripMenuItem.Click += __PictureCloseAllToolStripMenuItem_ClickEventHandler;
                }
            }
        }

        internal virtual ToolStripMenuItem ShowintreeviewToolStripMenuItem
        {
            get
            {
                return _ShowintreeviewToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler __ShowintreeviewToolStripMenuItem_ClickEventHandler = ShowintreeviewToolStripMenuItem_Click;
                if (_ShowintreeviewToolStripMenuItem is object)
                {
                    _ShowintreeviewToolStripMenuItem.Click -= __ShowintreeviewToolStripMenuItem_ClickEventHandler;
                }

                _ShowintreeviewToolStripMenuItem = value;
                if (_ShowintreeviewToolStripMenuItem is object)
                {
                    _ShowintreeviewToolStripMenuItem.Click += __ShowintreeviewToolStripMenuItem_ClickEventHandler;
                }
            }
        }
        /// <summary>
        /// Backing fields for the designer properties. Code should assign the properties rather
        /// than these fields, because assigning a field directly skips the event wiring.
        /// </summary>
        private SCRIPT_CodeBox _CodeBox1;

        private ContextMenuStrip _ContextMenuStrip1;

        private ToolStripMenuItem _RückgängigToolStripMenuItem1;

        private ToolStripMenuItem _AusschneidenToolStripMenuItem1;

        private ToolStripMenuItem _KopierenToolStripMenuItem1;

        private ToolStripMenuItem _EinfügenToolStripMenuItem1;

        private ToolStripMenuItem _AllesMarkierenToolStripMenuItem1;

        private ToolStripMenuItem _BlockKommentierenToolStripMenuItem;

        private ToolStripMenuItem _BlockKommentierenRückgängigToolStripMenuItem;

        private ToolStripMenuItem _BlockFormatToolStripMenuItem;

        private ContextMenuStrip _conTab;

        private ToolStripMenuItem _CloseToolStripMenuItem;

        private ToolStripMenuItem _ToolStripMenuItem2;

        private ToolStripMenuItem _FrmScriptEditorCloseallTabsToolStripMenuItem;

        private ToolStripMenuItem _PictureCloseAllToolStripMenuItem;

        private ToolStripMenuItem _ShowintreeviewToolStripMenuItem;
        #endregion

        /// <summary>
        /// Bare script name: FormClosing builds the full path as project path + separator + this
        /// name + ".sci", and the close-tab handlers compare it against the Tag of other tabs.
        /// </summary>
        private string p_Filename;

        private bool p_Crypt;

        private string p_Bedingung;

        /// <summary>
        /// Laden clears this and rebuilds it as GR/PV/OFF followed by " = 1"; Speichern does not
        /// write it.
        /// </summary>
        private string p_BedingungString;

        private string p_BedingungStringGR;

        private string p_BedingungStringPV;

        private string p_BedingungStringOFF;

        private string p_BedingungName;

        private string p_Timeout;

        private int p_Tabstop;

        private int p_SyntaxColor;

        private int p_Intellisense;

        private string p_LastSave;

        bool p_LineNumbers;

        /// <summary>
        /// Created in the constructors and configured in the Load handler; the hover handler sets
        /// its text on CodeBox1.RTF.
        /// </summary>
        private ToolTip toolTip1;

        /// <summary>
        /// Subscribes the form's own events and sets the header defaults before
        /// InitializeComponent: condition "0", timeout "1000", tab width 1, and SyntaxColor and
        /// Intellisense both 1. The designer sets CodeBox1.HasChanged to true, so a form that never
        /// went through Laden asks to save when it closes.
        /// </summary>
        public SCRIPT_FRM_SCRIPT_CLIENT()
        {
            this.MouseDown += SCRIPT_FRM_SCRIPT_CLIENT_MouseDown;
            this.Move += SCRIPT_FRM_SCRIPT_CLIENT_Move;
            this.Resize += SCRIPT_FRM_SCRIPT_CLIENT_Resize;
            this.Activated += SCRIPT_FRM_SCRIPT_CLIENT_Activated;
            this.FormClosing += SCRIPT_FRM_SCRIPT_CLIENT_FormClosing;
            this.Leave += SCRIPT_FRM_SCRIPT_CLIENT_Leave;
            this.Load += SCRIPT_FRM_SCRIPT_CLIENT_Load;
            p_Filename = "";
            p_Crypt = false;
            p_Bedingung = "0";
            p_BedingungString = "0/0/0/1";
            p_BedingungStringGR = "0";
            p_BedingungStringPV = "0";
            p_BedingungStringOFF = "0";
            p_BedingungName = "";
            p_Timeout = "1000";
            p_Tabstop = 1;
            p_SyntaxColor = 1; // Standard EIN
            p_Intellisense = 1; // Standard EIN
            p_LastSave = "";  // Kein letztes Speichern bekannt. 
            p_LineNumbers = false;
            toolTip1 = new ToolTip() ;
            InitializeComponent();
        }

        /// <summary>
        /// Sets the same defaults as the parameterless constructor, then stores Filename and copies
        /// it to Tag. The close-other-tabs handlers compare Tag against this name, so this
        /// constructor is the one that makes the tab recognisable to them.
        /// </summary>
        public SCRIPT_FRM_SCRIPT_CLIENT(string Filename)
        {
            this.MouseDown += SCRIPT_FRM_SCRIPT_CLIENT_MouseDown;
            this.Move += SCRIPT_FRM_SCRIPT_CLIENT_Move;
            this.Resize += SCRIPT_FRM_SCRIPT_CLIENT_Resize;
            this.Activated += SCRIPT_FRM_SCRIPT_CLIENT_Activated;
            this.FormClosing += SCRIPT_FRM_SCRIPT_CLIENT_FormClosing;
            this.Leave += SCRIPT_FRM_SCRIPT_CLIENT_Leave;
            this.Load += SCRIPT_FRM_SCRIPT_CLIENT_Load;
            p_Filename = "";
            p_Crypt = false;
            p_Bedingung = "0";
            p_BedingungString = "0/0/0/1";
            p_BedingungStringGR = "0";
            p_BedingungStringPV = "0";
            p_BedingungStringOFF = "0";
            p_BedingungName = "";
            p_Timeout = "1000";
            p_Tabstop = 1;
            p_SyntaxColor = 1;
            p_Intellisense = 1;
            p_LastSave = "";
            p_LineNumbers = false;
            toolTip1 = new ToolTip();
            this.Filename = Filename;
            this.Tag = Filename;                        // Tag des Tabs auf den Dateinamen setzen
            InitializeComponent();
        }

        public string Filename
        {
            get
            {
                return p_Filename;
            }

            set
            {
                p_Filename = value;
            }
        }

        public bool Crypt
        {
            get
            {
                return p_Crypt;
            }

            set
            {
                p_Crypt = value;
            }
        }

        public string Bedingung
        {
            get
            {
                return p_Bedingung;
            }

            set
            {
                p_Bedingung = value;
            }
        }

        public string BedingungString
        {
            get
            {
                return p_BedingungString;
            }

            set
            {
                p_BedingungString = value;
            }
        }

        public string BedingungStringGR
        {
            get
            {
                return p_BedingungStringGR;
            }

            set
            {
                p_BedingungStringGR = value;
            }
        }

        public string BedingungStringpv
        {
            get
            {
                return p_BedingungStringPV;
            }

            set
            {
                p_BedingungStringPV = value;
            }
        }

        public string BedingungStringoff
        {
            get
            {
                return p_BedingungStringOFF;
            }

            set
            {
                p_BedingungStringOFF = value;
            }
        }

        public string BedingungName
        {
            get
            {
                return p_BedingungName;
            }

            set
            {
                p_BedingungName = value;
            }
        }

        public string Timeout
        {
            get
            {
                return p_Timeout;
            }

            set
            {
                p_Timeout = value;
            }
        }

        public int Tabstop
        {
            get
            {
                return p_Tabstop;
            }

            set
            {
                p_Tabstop = value;
            }
        }

        public int SyntaxColor
        {
            get
            {
                return p_SyntaxColor;
            }

            set
            {
                p_SyntaxColor = value;
            }
        }

        public int Intellisense
        {
            get
            {
                return p_Intellisense;
            }

            set
            {
                p_Intellisense = value;
            }
        }

        public string LastSave
        {
            get
            {
                return p_LastSave;
            }

            set
            {
                p_LastSave = value;
            }
        }

        /// <summary>
        /// Registers this editor as ScriptClient on every key press, then raises the parent's save
        /// flag when the rich text box reports modified text. This handler only ever sets that flag
        /// and never clears it.
        /// </summary>
        private void CodeBox1_KeyDown(object sender, KeyEventArgs e)
        {
            SCRIPT_FRM ParentForm;
            ParentForm = SCRIPT_FRM.getInstance();
            ParentForm.ScriptClient = this;
            if (CodeBox1.RTF.Modified)
            {
                ParentForm.SpeichernFlagSetzen(true);
            }
        }

        /// <summary>
        /// Holds the last hovered word, trimmed but in its original case. The hover handler
        /// compares against it, so lookups and tooltip updates run only when the pointer reaches a
        /// different word.
        /// </summary>
        string LastFindPosition = "";

        /// <summary>
        /// Hover tooltips: "vdf." or "calrozo." words are looked up in both keyword tables, and global
        /// names are found by the configured prefix and suffix. Errors are swallowed so mouse
        /// movement never raises.
        /// </summary>
        private void CodeBox1_MouseMove1(object sender, MouseEventArgs e)
        {
            try
            {
                string lvl_Position = "";
                // A null or empty word ends the handler and leaves the current tooltip text as it
                // is.
                lvl_Position = CodeBox1.GetWordUnderMouse(e.X, e.Y);
                if (string.IsNullOrEmpty(lvl_Position))
                    return;

                lvl_Position = lvl_Position.Trim();
                // This comparison runs before lowercasing, so the same word typed in a different
                // case counts as a new word.
                if (lvl_Position != LastFindPosition)
                {
                    LastFindPosition = lvl_Position;
                    // Lookups are case-insensitive: the hovered word is lowercased here, and each
                    // table entry is lowercased before it is compared.
                    lvl_Position = lvl_Position.ToLower();

                    // VDF-Datenbank durchsuchen
                    int Pos;
                    // When the first four characters match the tested prefix, those four
                    // characters are stripped, so "vdf.setbit" is looked up as "setbit".
                    if (Strings.Left(lvl_Position, 4) == "vdf." |
                                 Strings.Left(lvl_Position, 4) == "calrozo.")
                    {
                        lvl_Position = Strings.Right(lvl_Position, lvl_Position.Length - 4);
                        {
                            // The keyword, parameter and description arrays are read at the same
                            // index, so the parameter and description arrays must be at least as
                            // long as the keyword array. Null keyword slots are skipped.
                            int endIndex = CodeBox1.VDF_KeyWords.Length - 1;
                            for (Pos = 0; (Pos <= endIndex); Pos++)
                            {
                                // Both tables are searched, so a name present in both ends with
                                // the CALROZO text, because that lookup runs second.
                                if (((CodeBox1.VDF_KeyWords[Pos]) is not null) &&
                                           CodeBox1.VDF_KeyWords[Pos].ToLower() == lvl_Position)
                                {
                                    // The tooltip shows the hovered word as typed, a space and the
                                    // parameter text, then the description on a second line.
                                    toolTip1.SetToolTip(CodeBox1.RTF, (LastFindPosition + " " + CodeBox1.VDF_Parameter[Pos] + "\r\n" + CodeBox1.VDF_Description[Pos]));
                                    break;
                                }
                            }

                            // PLS-Datenbank durchsuchen
                            int endIndex1 = CodeBox1.CALROZO_KeyWords.Length - 1;
                            // The CALROZO arrays follow the same index rule as the VDF arrays.
                            for (Pos = 0; (Pos <= endIndex1); Pos++)
                            {
                                if (((CodeBox1.CALROZO_KeyWords[Pos]) is not null) &&
                                           CodeBox1.CALROZO_KeyWords[Pos].ToLower() == lvl_Position)
                                {
                                    toolTip1.SetToolTip(CodeBox1.RTF, (LastFindPosition + " " + CodeBox1.CALROZO_Parameter[Pos] + "\r\n" + CodeBox1.CALROZO_Description[Pos]));
                                    break;
                                }
                            }
                        }
                    }

                    // Globale-Namen durchsuchen
                    if (GlobalFile.Script_use_GlobalNames == true)
                    {
                        // Globlaen Namen entsprechend der Vorgaben Prefix und Suffix suchen
                        Pos = 0;
                        // InStr is 1-based and returns 0 when the prefix is absent, and a result
                        // of 0 skips the global-name lookup.
                        Pos = Strings.InStr(1, lvl_Position, GlobalFile.glb_Script_GlobalNamen_Prefix);
                        if (Pos > 0)
                        {
                            // The suffix search starts one character after the prefix position, so
                            // a found suffix always gives i > Pos.
                            int i = Strings.InStr(Pos + 1, lvl_Position, GlobalFile.glb_Script_GlobalNamen_Suffix);
                            if (i > Pos)
                            {
                                GlobalFile.h_GlobalNames_Entry pv = default;
                                pv.Name = "";
                                // The length passed here is i - 1 - prefix length. With prefix "["
                                // and suffix "]", the text "[pump]" gives Pos 1 and i 6, and
                                // Mid(text, 2, 4) returns "pump".
                                string glb_Name = Strings.Mid(lvl_Position, Pos + GlobalFile.glb_Script_GlobalNamen_Prefix.Length, i - 1 - GlobalFile.glb_Script_GlobalNamen_Prefix.Length).ToLower();
                                // On a direct hit the tooltip shows the entry's GR, PV, Offset and
                                // Bitanzahl joined by slashes.
                                if (GlobalFile.h_GlobalNames.ContainsKey(glb_Name))
                                {
                                    object entry = GlobalFile.h_GlobalNames[glb_Name];
                                    // A null stored value is replaced by a default entry, so the
                                    // tooltip shows that entry's default field values.
                                    pv = entry == null ? default(GlobalFile.h_GlobalNames_Entry) : (GlobalFile.h_GlobalNames_Entry)entry;
                                    toolTip1.SetToolTip(CodeBox1.RTF, (glb_Name + " = " + pv.GR.ToString() + "/" + pv.PV.ToString() + "/" + pv.Offset.ToString() + "/" + pv.Bitanzahl.ToString()));
                                }
                                else
                                {
                                    // Globlaer Name nicht vorhanden, er kann passive aus einem Archiv sein.
                                    int PV_Pos = Strings.InStrRev(glb_Name, ".", -1);
                                    // With no direct hit, the text after the last dot is taken as
                                    // a bit position: for "motor.3", InStrRev returns 6, BitPos is
                                    // "3" and the base name is "motor", which is shown as
                                    // GR/PV/3/1 if that base exists. A base name that is also
                                    // unknown leaves the previous tooltip in place. Only names
                                    // without any dot get the unknown-name text.
                                    if (PV_Pos > 0)
                                    {
                                        string BitPos = Strings.Right(glb_Name, glb_Name.Length - PV_Pos);
                                        glb_Name = Strings.Left(glb_Name, PV_Pos - 1);
                                        if (GlobalFile.h_GlobalNames.ContainsKey(glb_Name))
                                        {
                                            object entry = GlobalFile.h_GlobalNames[glb_Name];
                                            pv = entry == null ? default(GlobalFile.h_GlobalNames_Entry) : (GlobalFile.h_GlobalNames_Entry)entry;
                                            toolTip1.SetToolTip(CodeBox1.RTF, (glb_Name + " = " + pv.GR.ToString() + "/" + pv.PV.ToString() + "/" + BitPos + "/1"));
                                        }
                                    }
                                    else
                                    {
                                        // Eintrag wurde nicht gefunden.
                                        toolTip1.SetToolTip(CodeBox1.RTF, (glb_Name + " = " + GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_unknown_globalname")));
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes the caret position as line:column into the parent SCRIPT_FRM's status label. Both
        /// values count from 1 and are clamped to at least 1: with LineNumber() at 2,
        /// SelectionStart at 25 and LineStartPosition() at 20, the label reads "3:6". Any failure,
        /// such as a parent that is not a SCRIPT_FRM, is swallowed.
        /// </summary>
        public void ShowLine_Position()
        {
            string LP = "";
            try
            {
                int Line = CodeBox1.LineNumber() + 1;
                if (Line < 1) Line = 1;
                int Pos = CodeBox1.RTF.SelectionStart - CodeBox1.LineStartPosition() + 1; // Erste Position entspricht "1"
                if (Pos < 1) Pos = 1;
                LP = Line.ToString() + ":" + Pos.ToString();
                ((SCRIPT_FRM)ParentForm).ToolStripStatusLabel1.Text = LP;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Refreshing on key release updates the status label after the caret has moved for arrow
        /// keys and typing.
        /// </summary>
        private void CodeBox1_KeyUp(object sender, KeyEventArgs e)
        {
            ShowLine_Position();
        }

        /// <summary>
        /// Activating the tab makes it ScriptClient on the SCRIPT_FRM singleton. MouseDown on the
        /// form and on the code box do the same, so each of these ways into the editor updates it.
        /// </summary>
        private void SCRIPT_FRM_SCRIPT_CLIENT_Activated(object sender, EventArgs e)
        {
            SCRIPT_FRM ParentForm;
            ParentForm = SCRIPT_FRM.getInstance();
            ParentForm.ScriptClient = this;
        }

        /// <summary>
        /// Asks only when CodeBox1.HasChanged is true. The designer sets that flag to true and
        /// Laden resets it after a load.
        /// </summary>
        private void SCRIPT_FRM_SCRIPT_CLIENT_FormClosing(object sender, FormClosingEventArgs e)
        {
            int refLinenumber = 0;
            string Meldung = null;
            if (CodeBox1.HasChanged)
            {
                frmSaveDialog SaveDialog = new frmSaveDialog(this.Filename, 1);
                SaveDialog.ShowDialog();
                // The cast holds because DialogResult and MsgBoxResult use the same numbers for
                // Cancel, Yes and No. Any other result matches no case and leaves e.Cancel
                // unchanged.
                MsgBoxResult Antwort = (MsgBoxResult)SaveDialog.DialogResult;
                // DialogResult is read before the dialog is disposed.
                SaveDialog.Dispose();
                SaveDialog = null;
                Application.DoEvents(); // Damit die Meldung aus dem Speicherdialog weg ist
                switch (Antwort)
                {
                    case MsgBoxResult.Cancel:
                        {
                            // Nicht schließen 
                            e.Cancel = true;
                            break;
                        }

                    case MsgBoxResult.Yes:
                        {
                            // The file is saved under the project folder as Filename plus ".sci",
                            // and the compile reads that same path, so the save has to happen
                            // first.
                            Speichern(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + this.Filename + ".sci");
                            if (Compilieren(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + this.Filename + ".sci", ref refLinenumber, ref Meldung) == false)
                            {
                                // On a compile error the user decides: Yes closes despite the
                                // error and No keeps the tab open. The message shows the line
                                // number and text returned through the ref parameters; the line is
                                // -1 when the converter itself threw.
                                MsgBoxResult Antwort1 = Interaction.MsgBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Exit_with_Compile_Error") + "\r\n\r\n" + GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Line") + "=" + refLinenumber + ": " + Meldung, MsgBoxStyle.Critical | MsgBoxStyle.YesNo, GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile_Error"));
                                if ((Antwort1 == MsgBoxResult.Yes))
                                {
                                    // Schließen
                                    e.Cancel = false;
                                }
                                else
                                {
                                    // Nicht schließen
                                    e.Cancel = true;
                                }
                            }
                            else
                            {
                                e.Cancel = false;
                            }

                            break;
                        }

                    case MsgBoxResult.No:
                        {
                            // Schließen ohne Speichern
                            e.Cancel = false;
                            break;
                        }
                }
            }
        }

        private void SCRIPT_FRM_SCRIPT_CLIENT_Leave(object sender, EventArgs e)
        {
            return;
        }

        /// <summary>
        /// Configures the tooltip, then translates both context menus and attaches them; the
        /// designer texts are language keys that are passed to GlobalFile.Language.GetString.
        /// </summary>
        private void SCRIPT_FRM_SCRIPT_CLIENT_Load(object sender, EventArgs e)
        {
            // Tooltips stay visible up to 20 seconds, appear after 0.7 seconds and switch to a new
            // one within 0.2 seconds; ShowAlways lets them appear even while the form is not
            // active.
            toolTip1.AutoPopDelay = 20000;
            toolTip1.InitialDelay = 700;
            toolTip1.ReshowDelay = 200;
            toolTip1.IsBalloon = false;
            toolTip1.UseAnimation = false;
            toolTip1.UseFading = false;
            toolTip1.ShowAlways = true;

            // Kontextmenu des Haupt-Forms global setzen
            foreach (ToolStripMenuItem ctl in ContextMenuStrip1.Items)
                ctl.Text = "&" + GlobalFile.Language.GetString(ctl.Text);
            // The loop above casts every item to ToolStripMenuItem, so a separator or other item
            // type in ContextMenuStrip1 would throw here. The leading '&' makes the first
            // character of each translated text its access key. The menu is set on CodeBox1.RTF,
            // the same inner control that carries the tooltip.
            CodeBox1.RTF.ContextMenuStrip = this.ContextMenuStrip1;

            CodeBox1.Visible = true;

            // Here only true menu items are translated, so other item types may sit in conTab, and
            // no access-key prefix is added.
            foreach (ToolStripItem item in conTab.Items)
            {
                if (item is ToolStripMenuItem)
                {
                    item.Text = GlobalFile.Language.GetString(item.Text);
                }
            }

            // TabPageContextMenuStrip is the DockContent menu for the tab itself; it carries the
            // close entries and the tree-view entry.
            this.TabPageContextMenuStrip = conTab;
        }

        /// <summary>
        /// Rebuilds the global-name table and sizes the code box's virtual name list to the number
        /// of names. The form is disabled while the table is built. When the table is empty, the
        /// list keeps its previous size and state.
        /// </summary>
        public void FillVarNames()
        {
            try
            {
                if (GlobalFile.Script_use_GlobalNames == GlobalFile.Script_use_GlobalNames)
                {
                    // Alle Globals Bitnamen durchlaufen und in die Hashtable hinterlegt.
                    this.Enabled = false;
                    Form Form0 = (Form)this;
                    // GenerateGlobalNameHastable takes a Form by ref, which is why the form is
                    // first copied into a local variable.
                    GlobalFile.GenerateGlobalNameHastable(ref Form0);
                    if (GlobalFile.h_GlobalNames.Count > 0)
                    {
                        // Globale Namen als VariablenList einlesen.
                        CodeBox1.ListBox2.VirtualListSize = GlobalFile.h_GlobalNames.Count;
                        CodeBox1.ListBox2MaxBreite = CodeBox1.Width;
                        CodeBox1.ListBox2.Enabled = true; // ComboBox mit allen Namen füllen
                    }
                    this.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                string Meldung = ex.ToString();
            }
        }

        /// <summary>
        /// Re-entry guard for Speichern. It is set at the start of each save, and a call that
        /// arrives while it is set returns without writing; the finally block clears it after every
        /// attempt.
        /// </summary>
        private bool EventFlagSpeichern = false;

        /// <summary>
        /// Writes the file as UTF-16 little-endian with a byte-order mark: a sixteen-line header,
        /// then the editor text exactly as it is. The header order must match what Laden reads:
        /// fixed first line, timeout, condition flag, GR, PV, offset, TABSTOP=, SyntaxColor=, seven
        /// reserved lines, then the save time.
        /// </summary>
        public void Speichern(string Filename)
        {
            // Dieser Speichernkommand wird von mehreren Subs aus aufgerufen. Es wird verhindert
            // dass mehrere Speichervorgänge gleichzeitig stattfinden.
            if (EventFlagSpeichern == true)
                return;
            EventFlagSpeichern = true;

            // Declared outside the loop so that the finally block can close whatever stream the
            // latest attempt opened.
            FileStream ScriptFileWriter = null;
            // Counts failed attempts against the retry limit below.
            int i = 0;
            while (true)
            {
                try
                {
                    // Speicherroutine von Scriptdatei (sci)

                    // Externe Datei eröffnen
                    ScriptFileWriter = new FileStream(Filename, FileMode.Create, FileAccess.Write);
                    // FileMode.Create truncates an existing file, and each retry rewrites the file
                    // from the start.
                    byte[] Bom = System.Text.Encoding.Unicode.GetPreamble();
                    ScriptFileWriter.Write(Bom, 0, Bom.Length);

                    // Header der Datei schreiben
                    var withBlock = new StringBuilder();
                    withBlock.Append("(c) 2012 by LanneTec GmbH\r\n");
                    withBlock.Append(this.Timeout + "\r\n");
                    // An empty condition or GR value is replaced by "0" in the field itself, so
                    // saving also changes the in-memory state; PV and offset are written as they
                    // are.
                    if (this.p_Bedingung == "")
                        this.p_Bedingung = "0";
                    withBlock.Append(this.p_Bedingung + "\r\n");
                    if (this.p_BedingungStringGR == "")
                        this.p_BedingungStringGR = "0";
                    withBlock.Append(this.p_BedingungStringGR + "\r\n");
                    withBlock.Append(this.p_BedingungStringPV + "\r\n");
                    withBlock.Append(this.p_BedingungStringOFF + "\r\n");
                    withBlock.Append("TABSTOP=" + this.p_Tabstop + "\r\n");
                    withBlock.Append("SyntaxColor=" + this.p_SyntaxColor + "\r\n");
                    withBlock.Append("Reserved\r\n");
                    withBlock.Append("Reserved\r\n");
                    withBlock.Append("Reserved\r\n");
                    withBlock.Append("Reserved\r\n");
                    withBlock.Append("Reserved\r\n");
                    withBlock.Append("Reserved\r\n");
                    withBlock.Append("Reserved\r\n");
                    // The save time is formatted by the current culture, and Laden later reads
                    // this line back into LastSave as plain text.
                    withBlock.Append(DateAndTime.Now + "\r\n");
                    // The header and the body are encoded separately but with the same UTF-16
                    // encoding, so everything after the byte-order mark is one continuous UTF-16
                    // text.
                    byte[] array1 = System.Text.Encoding.Unicode.GetBytes(withBlock.ToString());
                    ScriptFileWriter.Write(array1, 0, array1.Length);

                    // Skript schreiben
                    Byte[] newLine = (System.Text.Encoding.Unicode.GetBytes(CodeBox1.Text));
                    // Only CodeBox1.Text is stored, not the rich-text formatting; on load each
                    // body line goes through CheckBlockFormat instead.
                    ScriptFileWriter.Write(newLine, 0, newLine.Length);
                    Bom = null;
                    newLine = null;
                    // On success, break leaves the retry loop, but the finally block still closes
                    // the stream first.
                    break;
                }
                catch (Exception ex)
                {
                    // Up to three retries, each after four 100 ms sleeps with message pumping,
                    // which is about 400 ms per wait. That makes four attempts in all before the
                    // error box, which shows the attempt count and the exception.
                    if (i < 3) // 3 mal die Datei zu öffnen versuchen.
                    {
                        i = i + 1;
                        int Wartezyklus = 1;
                        do
                        {
                            Thread.Sleep(100);
                            Application.DoEvents();
                            Wartezyklus = Wartezyklus + 1;
                        }
                        while (Wartezyklus <= 4);
                    }
                    else
                    {
                        // Dateischreibfehler ausgeben
                        Interaction.MsgBox(i + " " + ex.ToString(), MsgBoxStyle.OkOnly);
                        break;
                    }
                }
                finally
                {
                    // Externe Datei schließen
                    if (ScriptFileWriter is not null)
                    {
                        try
                        {
                            ScriptFileWriter.Close();
                        }
                        catch (Exception)
                        {
                        }
                    }
                    EventFlagSpeichern = false;
                }
            }
        }

        /// <summary>
        /// Reads a .sci file: the first sixteen lines are header fields chosen by their position,
        /// and every later line is script body. Every line is counted, including empty ones, but
        /// empty header lines are skipped, so an empty header line leaves its field at the value it
        /// had before.
        /// </summary>
        public void Laden(string Filename)
        {
            // Skript Prüfen
            try
            {
                // A missing file leaves the editor text and all header fields untouched; any
                // exception while reading is shown in a message box, so a bad header number aborts
                // the load with a visible error.
                if (System.IO.File.Exists(Filename))
                {
                    // Externe Datei eröffnen
                    System.IO.StreamReader ScriptFileReader;
                    // The reader's encoding depends on GlobalFile.IsUniCode: Encoding.Unicode when
                    // it returns true, otherwise Encoding.Default.
                    if (GlobalFile.IsUniCode(Filename) == true)
                    {
                        ScriptFileReader = new(Filename, System.Text.Encoding.Unicode);
                    }
                    else
                    {
                        ScriptFileReader = new(Filename, System.Text.Encoding.Default);
                    }

                    // Skript Lesen
                    var NewScript = new System.Text.StringBuilder();
                    string zeile = " ";
                    int Pos = 0;

                    // Cleared first, then rebuilt after each non-empty line. For GR 2, PV 5 and
                    // OFF 3 it ends as "2/5/3 = 1".
                    p_BedingungString = "";
                    bool Copyright_erkannt = false;
                    while (!ScriptFileReader.EndOfStream)
                    {
                        zeile = ScriptFileReader.ReadLine();
                        Pos = Pos + 1;
                        if (zeile is not null && zeile.Length > 0)
                        {
                            // Erste Zeile:  Copyright 
                            // Zweite Zeile: Timeout-Zeit (Suche im erzeugten Programm IF Zeit >= timer_timeout then..)
                            // Dritte Zeile: Bedingung
                            // Vierte Zeile: bedingung Status Grob ALT
                            // Fünfte Zeile: bedingung Status PV 
                            // Sechste Zeile: bedingung Status Offset 
                            // Siebte Zeile=...Tabstop
                            // Achte Zeile=...SyntaxColor
                            // Neunte+: Reserved
                            switch (Pos - 1)
                            {
                                case 0: // Erste Zeile
                                        {
                                            break;
                                        }

                                case 1: // Zweite Zeile
                                        {
                                            p_Timeout = zeile;
                                            break;
                                        }

                                case 2: // Dritte Zeile
                                        {
                                            this.p_Bedingung = zeile;
                                            break;
                                        }

                                case 3: // Vierte Zeile
                                        {
                                            this.p_BedingungStringGR = zeile;
                                            break;
                                        }

                                case 4: //  Fünfte Zeile
                                        {
                                            this.p_BedingungStringPV = zeile;
                                            break;
                                        }

                                case 5: // Sechste Zeile
                                        {
                                            this.p_BedingungStringOFF = zeile;
                                            break;
                                        }

                                // Everything after the first '=' is converted with
                                // Conversions.ToInteger: "TABSTOP=4" gives 4, which also becomes
                                // the code box's tab width. A non-numeric value throws and ends
                                // the load in the catch below.
                                case 6: // Tabstop Zeile
                                        {
                                            if (Strings.InStr(zeile, "=") > 0)
                                            {
                                                p_Tabstop = Conversions.ToInteger(Strings.Right(zeile, zeile.Length - Strings.InStr(zeile, "=")));
                                                CodeBox1.SetTabWithInChar = p_Tabstop;
                                            }
                                            break;
                                        }

                                // Parsed the same way as the tab stop; without an '=' the current
                                // value stays.
                                case 7: // SyntaxColor Zeile
                                        {
                                            if (Strings.InStr(zeile, "=") > 0)
                                            {
                                                p_SyntaxColor = Conversions.ToInteger(Strings.Right(zeile, zeile.Length - Strings.InStr(zeile, "=")));
                                            }
                                            else
                                            {
                                                // Kein Syntaxfarbzeile vorhanden, Default ist EIN
                                            }
                                            break;
                                        }

                                // Speichern writes this line without an '=', so loading a file it
                                // produced keeps the current Intellisense value.
                                case 8: // Reserved / Intellisense EIN/AUS Zeile
                                        {
                                            if (Strings.InStr(zeile, "=") > 0)
                                            {
                                                p_Intellisense = Conversions.ToInteger(Strings.Right(zeile, zeile.Length - Strings.InStr(zeile, "=")));
                                            }
                                            else
                                            {
                                                // Kein Intellisensezeile vorhanden, Default ist EIN
                                            }
                                            break;
                                        }

                                // These lines matter only for the marker check, which is
                                // case-sensitive because InStr compares binary by default.
                                case 9: // weitere Reserved Zeilen
                                case 10:
                                case 11:
                                case 12:
                                case 13:
                                case 14:
                                    {
                                        // Diese Zeilen haben nichts mehr mit dem Inhalt des Scriptes zu tun.
                                        // Deser Info-Zeile wird keine Bedeutung beigemessen.
                                        if (Strings.InStr(zeile, "(C)opyright") > 0)
                                        {
                                            Copyright_erkannt = true;
                                        }

                                        break;
                                    }

                                case 15: // Letzte Änderung
                                    {
                                        p_LastSave = zeile;
                                        break;
                                    }

                                default:
                                    {
                                        // Skriptinhalt anhängen
                                        if (Pos == 17) // Nach START das erste mal Einlesen
                                        {
                                            NewScript.AppendLine(CodeBox1.CheckBlockFormat(zeile, true));
                                        }
                                        else
                                        {
                                            NewScript.AppendLine(CodeBox1.CheckBlockFormat(zeile, false));
                                        }

                                        break;
                                    }
                            }

                            p_BedingungString = this.p_BedingungStringGR + "/" + this.p_BedingungStringPV + "/" + this.p_BedingungStringOFF + " = 1";
                        }
                        else if (Pos >= 17) // Leerzeilen werden wieder erzeugt 
                        {
                            // Empty lines in the header range are dropped, while empty body lines
                            // still pass through CheckBlockFormat with false, so blank lines
                            // survive in the script.
                            NewScript.AppendLine(CodeBox1.CheckBlockFormat(zeile, false));
                        }
                    }

                    ScriptFileReader.Close();
                    // If the file has no body lines, the editor keeps its text and its HasChanged
                    // state, although the header fields have already been overwritten.
                    if (NewScript.Length > 0)
                    {
                        if (Copyright_erkannt == true)
                        {
                            // After the warning nothing is put into the editor; the header fields
                            // read so far stay changed.
                            Interaction.MsgBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_chkEncryption"), MsgBoxStyle.Critical, "CALLARO");
                        }
                        else
                        {
                            // Bedingung als Text zuweisen sofern vorhanden.
                            string BedingungsName = "";
                            // For a set condition, the name is VDF[GR, PV].GlobalName, then a dot
                            // only when that name is non-empty, then BitNamen[OFF]; "tank" and
                            // "full" give "tank.full". GR, PV and OFF must be numeric and within
                            // the table bounds, or the exception ends the load in the catch.
                            if (this.p_Bedingung != "0")
                            {
                                BedingungsName = GlobalFile.glbProject.VDF[Conversions.ToInteger(this.p_BedingungStringGR), Conversions.ToInteger(this.p_BedingungStringPV)].GlobalName;
                                if (BedingungsName.Length > 0)
                                    BedingungsName = BedingungsName + ".";
                                BedingungsName = BedingungsName + GlobalFile.glbProject.VDF[Conversions.ToInteger(this.p_BedingungStringGR), Conversions.ToInteger(this.p_BedingungStringPV)].BitNamen[Conversions.ToInteger(this.p_BedingungStringOFF)];

                                // VDF Datei kann verändert worden sein
                                if ((BedingungsName is null) || BedingungsName.Length <= 0)
                                    BedingungsName = "";
                            }

                            this.p_BedingungName = BedingungsName;
                            // TrimEnd drops trailing whitespace, including the final line break
                            // added by AppendLine, before the text is set. HasChanged is cleared
                            // afterwards so that the freshly loaded text does not count as an
                            // edit.
                            CodeBox1.SetText(NewScript.ToString().TrimEnd(), 1);
                            CodeBox1.HasChanged = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Dateilesefehler ausgeben
                Interaction.MsgBox(Filename + "\r\n\r\n" + ex.ToString(), MsgBoxStyle.Critical);
            }
        }


        /// <summary>
        /// Rebuilds the global-name table, converts the file into a sibling ".tmp" file through
        /// Script_Converter, and reads the converter's debug output to find the first error. The
        /// method returns true when that output is empty. The ref parameters are written only when
        /// an error line is found or an exception occurs.
        /// </summary>
        public bool Compilieren(string Filename, ref int refLinenumber, ref string Meldung, bool temporär = false)
        {
            try
            {
                int i = 0;

                // Quelldatei sci - Tempdatei tmp
                string Quelldatei = Filename;        // Übersetzungsdatei
                {
                    // Alle Globals Bitnamen durchlaufen und in die Hashtable hinterlegt.
                    Form Form0 = (Form)this;
                    // The table is rebuilt before each conversion, as FillVarNames does, but here
                    // the form stays enabled.
                    GlobalFile.GenerateGlobalNameHastable(ref Form0);
                }

                // Skriptdatei konvertieren
                Script_Converter ScriptConverter = new Script_Converter();
                string Debugoutput = "";
                // The output name is the source name plus ".tmp", so "x.sci" becomes "x.sci.tmp";
                // temporär is passed to the converter unchanged.
                int ScriptCnvRslt = ScriptConverter.SkriptKonvertieren(Quelldatei, Quelldatei + ".tmp", ref Debugoutput, temporär, false);
                // A converter result of -1 skips the debug-output check and reports success.
                if (ScriptCnvRslt != -1) 
                {
                    if (Debugoutput.Length > 0)
                    {
                        // Debug-Meldung auswerten, Zeilennummer auslesen.
                        string[] DebugZeilen = Strings.Split(Debugoutput, "\t", -1, CompareMethod.Binary);
                        // Debug entries are separated by tabs; each entry is read as four leading
                        // characters, a line number, a colon and the message.
                        int DebugZeilenNummer = 1;
                        string DebugZeile = "";
                        // The loop stops at the end of the entries or at the first entry without a
                        // colon.
                        while (DebugZeilen.Length > 0 && i < DebugZeilen.Length)
                        {
                            DebugZeile = DebugZeilen[i];
                            int msgPos = Strings.InStr(1, DebugZeile, ":", CompareMethod.Binary);
                            // An entry without a colon ends the scan, and the method returns false
                            // without setting the ref values.
                            if (msgPos <= 0)
                                break;

                            // Zahlenwert herausfiltern, um in der Zeile marieren zu springen
                            DebugZeilenNummer = Conversions.ToInteger(Strings.Mid(DebugZeile, 5, msgPos - 5));
                            // Negative numbers are skipped and the next entry is tried. The first
                            // non-negative number marks that line in the editor, fills both ref
                            // values, beeps and returns false.
                            if (DebugZeilenNummer >= 0)
                            {
                                DebugZeile = Strings.Right(DebugZeile, DebugZeile.Length - msgPos);
                                CodeBox1.GoTo_And_Mark_Line(DebugZeilenNummer);
                                refLinenumber = DebugZeilenNummer;
                                Meldung = DebugZeile;
                                Interaction.Beep();
                                return false;
                            }

                            i = i + 1;
                        }

                        // Debug output that held no usable line number still counts as a failure.
                        return false;
                    }

                    return true;
                }

                return true;
            }
            catch (Exception ex)
            {
                // -1 tells callers that no script line is known; FormClosing shows this value as
                // the line in its message.
                refLinenumber = -1;
                Meldung = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile_Error") + " " + ex.ToString();
                return false;
            }
        }

        /// <summary>
        /// The context-menu handlers forward straight to the code box; the Load handler binds this
        /// menu to CodeBox1.RTF.
        /// </summary>
        private void RückgängigToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            CodeBox1.Undo();
        }

        private void AllesMarkierenToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            CodeBox1.SelectAll();
        }

        private void AusschneidenToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            CodeBox1.Cut();
        }

        private void BlockFormatToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CodeBox1.BlockFormat();
        }

        private void BlockKommentierenRückgängigToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CodeBox1.UnCommentCode();
        }

        private void BlockKommentierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CodeBox1.CommentCode();
        }

        private void EinfügenToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            CodeBox1.Paste();
        }

        private void KopierenToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            CodeBox1.Copy();
        }

        private void SCRIPT_FRM_SCRIPT_CLIENT_MouseDown(object sender, MouseEventArgs e)
        {
            SCRIPT_FRM ParentForm;
            ParentForm = SCRIPT_FRM.getInstance();
            ParentForm.ScriptClient = this;
        }

        private void SCRIPT_FRM_SCRIPT_CLIENT_Move(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Keeps the code box at the origin and sized to the form's Width and Height, which are the
        /// outer size rather than the client area.
        /// </summary>
        private void SCRIPT_FRM_SCRIPT_CLIENT_Resize(object sender, EventArgs e)
        {
            CodeBox1.Top = 0;
            CodeBox1.Left = 0;
            CodeBox1.Width = this.Width;
            CodeBox1.Height = this.Height;
        }

        private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Close goes through FormClosing, so unsaved changes still bring up the save prompt.
            this.Close();
        }

        private void ToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            CodeBox1.DirektHilfe_zu_Keywords();
        }

        /// <summary>
        /// A click moves the caret, so the status position is refreshed when the mouse button is
        /// released.
        /// </summary>
        private void CodeBox1_MouseUp(object sender, MouseEventArgs e)
        {
            ShowLine_Position();
        }

        /// <summary>
        /// Walks the dock panel's contents from last to first, so tabs removed by closing do not
        /// shift the indices still to be visited. Only script tabs whose Tag differs from this
        /// Filename are closed, compared with VB string semantics; this tab and any tab with the
        /// same name stay open. Each Close runs that tab's own save prompt, which can cancel it.
        /// The parent must be a SCRIPT_FRM and every content must be a Form, or the casts throw.
        /// </summary>
        private void FrmScriptEditorCloseallTabsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string ThisFormName = this.Filename;

            SCRIPT_FRM mdiparent = (SCRIPT_FRM)this.ParentForm;
            for (int i = mdiparent.dockPanel.Contents.Count - 1; i >= 0; i -= 1)
            {
                Form form = (Form)mdiparent.dockPanel.Contents[i];
                if (form is SCRIPT_FRM_SCRIPT_CLIENT && Operators.ConditionalCompareObjectNotEqual(ThisFormName, form.Tag, false))
                {
                    (form as SCRIPT_FRM_SCRIPT_CLIENT).Close();
                }
            }

            return;
        }

        /// <summary>
        /// Runs the same sweep as the close-others handler, then closes this tab too, which brings
        /// up its own save prompt if it has changes.
        /// </summary>
        private void PictureCloseAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string ThisFormName = this.Filename;

            SCRIPT_FRM mdiparent = (SCRIPT_FRM)this.ParentForm;
            for (int i = mdiparent.dockPanel.Contents.Count - 1; i >= 0; i -= 1)
            {
                Form form = (Form)mdiparent.dockPanel.Contents[i];
                if (form is SCRIPT_FRM_SCRIPT_CLIENT && Operators.ConditionalCompareObjectNotEqual(ThisFormName, form.Tag, false))
                {
                    (form as SCRIPT_FRM_SCRIPT_CLIENT).Close();
                }
            }
            this.Close();
            return;
        }

        // Codebox Events
        private void CodeBox1_Load(object sender, EventArgs e)
        {
            return;
        }

        /// <summary>
        /// Clicking into the editor also makes this tab ScriptClient, like Activated and KeyDown.
        /// </summary>
        private void CodeBox1_MouseDown(object sender, MouseEventArgs e)
        {
            SCRIPT_FRM ParentForm;
            ParentForm = SCRIPT_FRM.getInstance();
            ParentForm.ScriptClient = this;
        }

        // Rechter Mausklick auf Form
        private void ShowintreeviewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The tree-view form is a shared reference in GlobalFile. When it exists, it is asked
            // to mark the entry for this Filename; otherwise the click does nothing.
            if (GlobalFile.frm_ProjectTreeview0 is not null)
                GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry_VB(this.Filename);
            return;
        }
    }
}
