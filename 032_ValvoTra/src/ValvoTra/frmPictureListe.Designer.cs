using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Resources;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Windows.Forms;
using ValvoTra.My;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmPictureListe : DockContent
    {

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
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

        // HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var DataGridViewCellStyle1 = new DataGridViewCellStyle();
            var DataGridViewCellStyle2 = new DataGridViewCellStyle();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPictureListe));
            tmrDragToPic = new Timer(components);
            conCopyMove = new ContextMenuStrip(components);
            MoveHereToolStripMenuItem = new ToolStripMenuItem();
            CopyHereToolStripMenuItem = new ToolStripMenuItem();
            dgvPictures = new DataGridView();
            conDeleteRename = new ContextMenuStrip(components);
            PictureNewToolStripMenuItem = new ToolStripMenuItem();
            ToolStripSeparator1 = new ToolStripSeparator();
            BildKopierenToolStripMenuItem = new ToolStripMenuItem();
            BildgrößeToolStripMenuItem = new ToolStripMenuItem();
            UmbenennenToolStripMenuItem = new ToolStripMenuItem();
            LöschenToolStripMenuItem = new ToolStripMenuItem();
            ToolStripSeparator2 = new ToolStripSeparator();
            SwitchModeToolStripMenuItem = new ToolStripMenuItem();
            ToolStripMenuItem2 = new ToolStripMenuItem();
            DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            clmNr = new DataGridViewTextBoxColumn();
            clmName = new DataGridViewTextBoxColumn();
            conCopyMove.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgvPictures).BeginInit();
            conDeleteRename.SuspendLayout();
            SuspendLayout();
            // 
            // tmrDragToPic
            // 
            tmrDragToPic.Interval = 1000;
            // 
            // conCopyMove
            // 
            conCopyMove.Items.AddRange(new ToolStripItem[] { MoveHereToolStripMenuItem, CopyHereToolStripMenuItem });
            conCopyMove.Name = "conCopyMove";
            conCopyMove.Size = new System.Drawing.Size(135, 48);
            // 
            // MoveHereToolStripMenuItem
            // 
            MoveHereToolStripMenuItem.Name = "MoveHereToolStripMenuItem";
            MoveHereToolStripMenuItem.Size = new System.Drawing.Size(134, 22);
            MoveHereToolStripMenuItem.Text = "*MoveHere";
            // 
            // CopyHereToolStripMenuItem
            // 
            CopyHereToolStripMenuItem.Name = "CopyHereToolStripMenuItem";
            CopyHereToolStripMenuItem.Size = new System.Drawing.Size(134, 22);
            CopyHereToolStripMenuItem.Text = "*CopyHere";
            // 
            // dgvPictures
            // 
            dgvPictures.AllowDrop = true;
            dgvPictures.AllowUserToAddRows = false;
            dgvPictures.AllowUserToDeleteRows = false;
            dgvPictures.AllowUserToOrderColumns = true;
            dgvPictures.AllowUserToResizeRows = false;
            dgvPictures.BackgroundColor = Color.FromArgb(222, 222, 222);
            DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter;
            DataGridViewCellStyle1.BackColor = SystemColors.Control;
            DataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            DataGridViewCellStyle1.ForeColor = SystemColors.WindowText;
            DataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            dgvPictures.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1;
            dgvPictures.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvPictures.Columns.AddRange(new DataGridViewColumn[] { clmNr, clmName });
            DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle2.BackColor = SystemColors.Window;
            DataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            DataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
            DataGridViewCellStyle2.SelectionBackColor = Color.FromArgb(0, 114, 188);
            DataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            DataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            dgvPictures.DefaultCellStyle = DataGridViewCellStyle2;
            dgvPictures.Dock = DockStyle.Fill;
            dgvPictures.Location = new System.Drawing.Point(0, 0);
            dgvPictures.MultiSelect = false;
            dgvPictures.Name = "dgvPictures";
            dgvPictures.ReadOnly = true;
            dgvPictures.RowHeadersVisible = false;
            dgvPictures.RowTemplate.Height = 17;
            dgvPictures.RowTemplate.ReadOnly = true;
            dgvPictures.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvPictures.Size = new System.Drawing.Size(213, 476);
            dgvPictures.TabIndex = 1;
            // 
            // conDeleteRename
            // 
            conDeleteRename.Items.AddRange(new ToolStripItem[] { PictureNewToolStripMenuItem, ToolStripSeparator1, BildKopierenToolStripMenuItem, BildgrößeToolStripMenuItem, UmbenennenToolStripMenuItem, LöschenToolStripMenuItem, ToolStripSeparator2, SwitchModeToolStripMenuItem, ToolStripMenuItem2 });
            conDeleteRename.Name = "conDeleteRename";
            conDeleteRename.Size = new System.Drawing.Size(273, 170);
            // 
            // PictureNewToolStripMenuItem
            // 
            PictureNewToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Bild_Neu_16_16;
            PictureNewToolStripMenuItem.Name = "PictureNewToolStripMenuItem";
            PictureNewToolStripMenuItem.Size = new System.Drawing.Size(272, 22);
            PictureNewToolStripMenuItem.Text = "*Picture_New";
            // 
            // ToolStripSeparator1
            // 
            ToolStripSeparator1.Name = "ToolStripSeparator1";
            ToolStripSeparator1.Size = new System.Drawing.Size(269, 6);
            // 
            // BildKopierenToolStripMenuItem
            // 
            BildKopierenToolStripMenuItem.Name = "BildKopierenToolStripMenuItem";
            BildKopierenToolStripMenuItem.Size = new System.Drawing.Size(272, 22);
            BildKopierenToolStripMenuItem.Text = "*Picture_Copy";
            // 
            // BildgrößeToolStripMenuItem
            // 
            BildgrößeToolStripMenuItem.Name = "BildgrößeToolStripMenuItem";
            BildgrößeToolStripMenuItem.Size = new System.Drawing.Size(272, 22);
            BildgrößeToolStripMenuItem.Text = "*Picture_ChangeSize";
            // 
            // UmbenennenToolStripMenuItem
            // 
            UmbenennenToolStripMenuItem.Name = "UmbenennenToolStripMenuItem";
            UmbenennenToolStripMenuItem.Size = new System.Drawing.Size(272, 22);
            UmbenennenToolStripMenuItem.Text = "*Picture_ChangeName";
            // 
            // LöschenToolStripMenuItem
            // 
            LöschenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._24_em_cross;
            LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem";
            LöschenToolStripMenuItem.Size = new System.Drawing.Size(272, 22);
            LöschenToolStripMenuItem.Text = "*Picture_Delete";
            // 
            // ToolStripSeparator2
            // 
            ToolStripSeparator2.Name = "ToolStripSeparator2";
            ToolStripSeparator2.Size = new System.Drawing.Size(269, 6);
            // 
            // SwitchModeToolStripMenuItem
            // 
            SwitchModeToolStripMenuItem.Image = (System.Drawing.Image)resources.GetObject("SwitchModeToolStripMenuItem.Image");
            SwitchModeToolStripMenuItem.Name = "SwitchModeToolStripMenuItem";
            SwitchModeToolStripMenuItem.Size = new System.Drawing.Size(272, 22);
            SwitchModeToolStripMenuItem.Text = "*Picture_SwitchMode";
            // 
            // ToolStripMenuItem2
            // 
            ToolStripMenuItem2.Name = "ToolStripMenuItem2";
            ToolStripMenuItem2.Size = new System.Drawing.Size(272, 22);
            ToolStripMenuItem2.Text = "*Show_used_PV_Addresses_in_Picture";
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn1.FillWeight = 40.60914f;
            DataGridViewTextBoxColumn1.HeaderText = "*dgvHeader_Nr";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn2.FillWeight = 159.3909f;
            DataGridViewTextBoxColumn2.HeaderText = "*dgvHeader_Name";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // clmNr
            // 
            clmNr.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmNr.FillWeight = 40.60914f;
            clmNr.HeaderText = "*dgvHeader_Nr";
            clmNr.Name = "clmNr";
            clmNr.ReadOnly = true;
            // 
            // clmName
            // 
            clmName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmName.FillWeight = 159.3909f;
            clmName.HeaderText = "*dgvHeader_Name";
            clmName.Name = "clmName";
            clmName.ReadOnly = true;
            // 
            // frmPictureListe
            // 
            AllowDrop = true;
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(213, 476);
            Controls.Add(dgvPictures);
            DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight | WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop | WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom;
            HideOnClose = true;
            KeyPreview = true;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmPictureListe";
            TabText = "frmPictureListe";
            Text = "frmPictureListe";
            conCopyMove.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dgvPictures).EndInit();
            conDeleteRename.ResumeLayout(false);
            ResumeLayout(false);
        }

        internal virtual Timer tmrDragToPic
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _tmrDragToPic;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Tick = tmrDragToPic_Tick;
                if (_tmrDragToPic != null)
                {
                    _tmrDragToPic.Tick -= value_Tick;
                }

                _tmrDragToPic = value;
                if (_tmrDragToPic != null)
                {
                    _tmrDragToPic.Tick += value_Tick;
                }
            }
        }

        private Timer _tmrDragToPic;
        internal virtual ContextMenuStrip conCopyMove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _conCopyMove;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _conCopyMove = value;
            }
        }

        private ContextMenuStrip _conCopyMove;
        internal virtual ToolStripMenuItem MoveHereToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _MoveHereToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = MoveHereToolStripMenuItem_Click;
                if (_MoveHereToolStripMenuItem != null)
                {
                    _MoveHereToolStripMenuItem.Click -= value_Click;
                }

                _MoveHereToolStripMenuItem = value;
                if (_MoveHereToolStripMenuItem != null)
                {
                    _MoveHereToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _MoveHereToolStripMenuItem;
        internal virtual ToolStripMenuItem CopyHereToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _CopyHereToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = CopyHereToolStripMenuItem_Click;
                if (_CopyHereToolStripMenuItem != null)
                {
                    _CopyHereToolStripMenuItem.Click -= value_Click;
                }

                _CopyHereToolStripMenuItem = value;
                if (_CopyHereToolStripMenuItem != null)
                {
                    _CopyHereToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _CopyHereToolStripMenuItem;
        internal virtual DataGridView dgvPictures
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _dgvPictures;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DragEventHandler value_DragOver = dgvPictures_DragOver;
                EventHandler value_DragLeave = dgvPictures_DragLeave;
                DragEventHandler value_DragDrop = dgvPictures_DragDrop;
                DragEventHandler value_DragEnter = dgvPictures_DragEnter;
                DataGridViewCellMouseEventHandler value_CellMouseDoubleClick = dgvPictures_CellMouseDoubleClick;
                DataGridViewCellEventHandler value_CellEndEdit = dgvPictures_CellEndEdit;
                DataGridViewCellEventHandler value_CellClick = dgvPictures_CellClick;
                DataGridViewCellEventHandler value_CellContentClick = dgvPictures_CellContentClick;
                DataGridViewCellEventHandler value_CellMouseLeave = dgvPictures_CellMouseLeave;
                DataGridViewCellEventHandler value_CellMouseEnter = dgvPictures_CellMouseEnter;
                DataGridViewCellCancelEventHandler value_CellBeginEdit = dgvPictures_CellBeginEdit;
                MouseEventHandler value_MouseUp = dgvPictures_MouseUp;
                KeyEventHandler value_KeyDown = dgvPictures_KeyDown;
                if (_dgvPictures != null)
                {
                    _dgvPictures.DragOver -= value_DragOver;
                    _dgvPictures.DragLeave -= value_DragLeave;
                    _dgvPictures.DragDrop -= value_DragDrop;
                    _dgvPictures.DragEnter -= value_DragEnter;
                    _dgvPictures.CellMouseDoubleClick -= value_CellMouseDoubleClick;
                    _dgvPictures.CellEndEdit -= value_CellEndEdit;
                    _dgvPictures.CellClick -= value_CellClick;
                    _dgvPictures.CellContentClick -= value_CellContentClick;
                    _dgvPictures.CellMouseLeave -= value_CellMouseLeave;
                    _dgvPictures.CellMouseEnter -= value_CellMouseEnter;
                    _dgvPictures.CellBeginEdit -= value_CellBeginEdit;
                    _dgvPictures.MouseUp -= value_MouseUp;
                    _dgvPictures.KeyDown -= value_KeyDown;
                }

                _dgvPictures = value;
                if (_dgvPictures != null)
                {
                    _dgvPictures.DragOver += value_DragOver;
                    _dgvPictures.DragLeave += value_DragLeave;
                    _dgvPictures.DragDrop += value_DragDrop;
                    _dgvPictures.DragEnter += value_DragEnter;
                    _dgvPictures.CellMouseDoubleClick += value_CellMouseDoubleClick;
                    _dgvPictures.CellEndEdit += value_CellEndEdit;
                    _dgvPictures.CellClick += value_CellClick;
                    _dgvPictures.CellContentClick += value_CellContentClick;
                    _dgvPictures.CellMouseLeave += value_CellMouseLeave;
                    _dgvPictures.CellMouseEnter += value_CellMouseEnter;
                    _dgvPictures.CellBeginEdit += value_CellBeginEdit;
                    _dgvPictures.MouseUp += value_MouseUp;
                    _dgvPictures.KeyDown += value_KeyDown;
                }
            }
        }

        private DataGridView _dgvPictures;
        internal virtual ContextMenuStrip conDeleteRename
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _conDeleteRename;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                CancelEventHandler value_Opening = conDeleteRename_Opening;
                if (_conDeleteRename != null)
                {
                    _conDeleteRename.Opening -= value_Opening;
                }

                _conDeleteRename = value;
                if (_conDeleteRename != null)
                {
                    _conDeleteRename.Opening += value_Opening;
                }
            }
        }

        private ContextMenuStrip _conDeleteRename;
        internal virtual ToolStripMenuItem UmbenennenToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _UmbenennenToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = UmbenennenToolStripMenuItem_Click;
                if (_UmbenennenToolStripMenuItem != null)
                {
                    _UmbenennenToolStripMenuItem.Click -= value_Click;
                }

                _UmbenennenToolStripMenuItem = value;
                if (_UmbenennenToolStripMenuItem != null)
                {
                    _UmbenennenToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _UmbenennenToolStripMenuItem;
        internal virtual ToolStripMenuItem LöschenToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _LöschenToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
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

        private ToolStripMenuItem _LöschenToolStripMenuItem;
        internal virtual ToolStripMenuItem PictureNewToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _PictureNewToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = PictureNewToolStripMenuItem_Click;
                if (_PictureNewToolStripMenuItem != null)
                {
                    _PictureNewToolStripMenuItem.Click -= value_Click;
                }

                _PictureNewToolStripMenuItem = value;
                if (_PictureNewToolStripMenuItem != null)
                {
                    _PictureNewToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _PictureNewToolStripMenuItem;
        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _ToolStripSeparator1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }

        private ToolStripSeparator _ToolStripSeparator1;
        internal virtual ToolStripMenuItem SwitchModeToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _SwitchModeToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = SwitchModeToolStripMenuItem_Click;
                if (_SwitchModeToolStripMenuItem != null)
                {
                    _SwitchModeToolStripMenuItem.Click -= value_Click;
                }

                _SwitchModeToolStripMenuItem = value;
                if (_SwitchModeToolStripMenuItem != null)
                {
                    _SwitchModeToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _SwitchModeToolStripMenuItem;
        internal virtual ToolStripSeparator ToolStripSeparator2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _ToolStripSeparator2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator2 = value;
            }
        }

        private ToolStripSeparator _ToolStripSeparator2;
        internal virtual DataGridViewTextBoxColumn clmNr
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _clmNr;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmNr = value;
            }
        }

        private DataGridViewTextBoxColumn _clmNr;
        internal virtual DataGridViewTextBoxColumn clmName
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _clmName;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmName = value;
            }
        }

        private DataGridViewTextBoxColumn _clmName;
        internal virtual ToolStripMenuItem BildKopierenToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _BildKopierenToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = BildKopierenToolStripMenuItem_Click;
                if (_BildKopierenToolStripMenuItem != null)
                {
                    _BildKopierenToolStripMenuItem.Click -= value_Click;
                }

                _BildKopierenToolStripMenuItem = value;
                if (_BildKopierenToolStripMenuItem != null)
                {
                    _BildKopierenToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _BildKopierenToolStripMenuItem;
        internal virtual ToolStripMenuItem BildgrößeToolStripMenuItem
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _BildgrößeToolStripMenuItem;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = BildgrößeToolStripMenuItem_Click;
                if (_BildgrößeToolStripMenuItem != null)
                {
                    _BildgrößeToolStripMenuItem.Click -= value_Click;
                }

                _BildgrößeToolStripMenuItem = value;
                if (_BildgrößeToolStripMenuItem != null)
                {
                    _BildgrößeToolStripMenuItem.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _BildgrößeToolStripMenuItem;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _DataGridViewTextBoxColumn1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _DataGridViewTextBoxColumn2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        internal virtual ToolStripMenuItem ToolStripMenuItem2
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _ToolStripMenuItem2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = ToolStripMenuItem2_Click;
                if (_ToolStripMenuItem2 != null)
                {
                    _ToolStripMenuItem2.Click -= value_Click;
                }

                _ToolStripMenuItem2 = value;
                if (_ToolStripMenuItem2 != null)
                {
                    _ToolStripMenuItem2.Click += value_Click;
                }
            }
        }

        private ToolStripMenuItem _ToolStripMenuItem2;
    }
}
