/*
 * Builds the designer-side half of a dialog that lists channels in a two-column grid beside a
 * property grid, with OK and Cancel buttons and a two-item context menu. InitializeComponent
 * creates every control, sets its styles and layout, and then adds the group boxes and buttons to
 * the form. Each control is stored in a private field behind an internal property, and the
 * property's setter moves the form's event handlers from the old control to the new one. Assigning
 * the controls inside InitializeComponent therefore also connects the grid, property grid, buttons
 * and menu items to their handlers.
 */
using System;
using System.Diagnostics;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmKanäle : System.Windows.Forms.Form
    {
        /// <summary>
        /// Holds components created with it; ContextMenuStrip1 is constructed with this container,
        /// so disposing the container disposes the menu too.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Disposes the container only when disposing is true, meaning Dispose was called
        /// explicitly rather than from a finalizer; base.Dispose sits in finally so it still runs
        /// if components.Dispose throws.
        /// </summary>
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
        /// <summary>
        /// Creates all controls first; each assignment goes through a property setter that wires
        /// handlers. BeginInit and SuspendLayout batch the settings until EndInit and ResumeLayout
        /// at the end. Layout example: the grid at x=6, width 309, ends at 315 inside the 321-wide
        /// channel group, and the properties group starts at 339 = 12 + 321 + 6. OK spans 581 to
        /// 689 and Cancel spans 695 to 803 in an 821-wide client area. With ScrollBars set to None
        /// and 17-pixel rows, the grid has no scroll bars of its own. KeyPreview lets the form see
        /// key presses before the focused control.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmKanäle));
            this.dgvVKK = new System.Windows.Forms.DataGridView();
            this.KanalNr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Kommunikationsmodul = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pgrChannelProperties = new System.Windows.Forms.PropertyGrid();
            this.grpChannel = new System.Windows.Forms.GroupBox();
            this.grpProperties = new System.Windows.Forms.GroupBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ContextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ChannelClearToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ChannelClearToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.dgvVKK)).BeginInit();
            this.grpChannel.SuspendLayout();
            this.grpProperties.SuspendLayout();
            this.ContextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            //
            //dgvVKK
            //
            this.dgvVKK.AllowUserToAddRows = false;
            this.dgvVKK.AllowUserToDeleteRows = false;
            this.dgvVKK.AllowUserToResizeColumns = false;
            this.dgvVKK.AllowUserToResizeRows = false;
            this.dgvVKK.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)));
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvVKK.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvVKK.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvVKK.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.KanalNr,
            this.Kommunikationsmodul});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvVKK.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgvVKK.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvVKK.Location = new System.Drawing.Point(6, 19);
            this.dgvVKK.MultiSelect = false;
            this.dgvVKK.Name = "dgvVKK";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvVKK.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvVKK.RowHeadersVisible = false;
            this.dgvVKK.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvVKK.RowTemplate.Height = 17;
            this.dgvVKK.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvVKK.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dgvVKK.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvVKK.Size = new System.Drawing.Size(309, 450);
            this.dgvVKK.StandardTab = true;
            this.dgvVKK.TabIndex = 1;
            //
            //KanalNr
            //
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.KanalNr.DefaultCellStyle = dataGridViewCellStyle4;
            this.KanalNr.Frozen = true;
            this.KanalNr.HeaderText = "Kanal";
            this.KanalNr.Name = "KanalNr";
            this.KanalNr.ReadOnly = true;
            this.KanalNr.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.KanalNr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.KanalNr.Width = 40;
            //
            //Kommunikationsmodul
            //
            this.Kommunikationsmodul.Frozen = true;
            this.Kommunikationsmodul.HeaderText = "Kommunikationsmodul";
            this.Kommunikationsmodul.Name = "Kommunikationsmodul";
            this.Kommunikationsmodul.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.Kommunikationsmodul.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.Kommunikationsmodul.Width = 260;
            //
            //pgrChannelProperties
            //
            this.pgrChannelProperties.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pgrChannelProperties.HelpBackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.pgrChannelProperties.Location = new System.Drawing.Point(6, 19);
            this.pgrChannelProperties.Name = "pgrChannelProperties";
            this.pgrChannelProperties.PropertySort = System.Windows.Forms.PropertySort.NoSort;
            this.pgrChannelProperties.Size = new System.Drawing.Size(458, 450);
            this.pgrChannelProperties.TabIndex = 17;
            this.pgrChannelProperties.ToolbarVisible = false;
            //
            //grpChannel
            //
            this.grpChannel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)));
            this.grpChannel.Controls.Add(this.dgvVKK);
            this.grpChannel.Location = new System.Drawing.Point(12, 12);
            this.grpChannel.Name = "grpChannel";
            this.grpChannel.Size = new System.Drawing.Size(321, 477);
            this.grpChannel.TabIndex = 18;
            this.grpChannel.TabStop = false;
            this.grpChannel.Text = "*frmChannels_grpChannels";
            //
            //grpProperties
            //
            this.grpProperties.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpProperties.Controls.Add(this.pgrChannelProperties);
            this.grpProperties.Location = new System.Drawing.Point(339, 12);
            this.grpProperties.Name = "grpProperties";
            this.grpProperties.Size = new System.Drawing.Size(470, 477);
            this.grpProperties.TabIndex = 19;
            this.grpProperties.TabStop = false;
            this.grpProperties.Text = "*frmChannels_grpProperties";
            //
            //btnCancel
            //
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(695, 495);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 29;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(581, 495);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 28;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            //DataGridViewTextBoxColumn1
            //
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.DataGridViewTextBoxColumn1.DefaultCellStyle = dataGridViewCellStyle5;
            this.DataGridViewTextBoxColumn1.Frozen = true;
            this.DataGridViewTextBoxColumn1.HeaderText = "Kanal";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn1.Width = 40;
            //
            //DataGridViewTextBoxColumn2
            //
            this.DataGridViewTextBoxColumn2.Frozen = true;
            this.DataGridViewTextBoxColumn2.HeaderText = "Kommunikationsmodul";
            this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn2.Width = 210;
            //
            //ContextMenuStrip1
            //
            this.ContextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ChannelClearToolStripMenuItem,
            this.ChannelClearToolStripMenuItem1});
            this.ContextMenuStrip1.Name = "ContextMenuStrip1";
            this.ContextMenuStrip1.Size = new System.Drawing.Size(157, 48);
            //
            //ChannelClearToolStripMenuItem
            //
            this.ChannelClearToolStripMenuItem.Name = "ChannelClearToolStripMenuItem";
            this.ChannelClearToolStripMenuItem.Size = new System.Drawing.Size(156, 22);
            this.ChannelClearToolStripMenuItem.Text = "*Channel_Copy";
            //
            //ChannelClearToolStripMenuItem1
            //
            this.ChannelClearToolStripMenuItem1.Name = "ChannelClearToolStripMenuItem1";
            this.ChannelClearToolStripMenuItem1.Size = new System.Drawing.Size(156, 22);
            this.ChannelClearToolStripMenuItem1.Text = "*Channel_Clear";
            //
            //frmKanäle
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(821, 533);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.grpProperties);
            this.Controls.Add(this.grpChannel);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.KeyPreview = true;
            this.Name = "frmKanäle";
            this.ShowInTaskbar = false;
            this.Text = "*frmChannels";
            ((System.ComponentModel.ISupportInitialize)(this.dgvVKK)).EndInit();
            this.grpChannel.ResumeLayout(false);
            this.grpProperties.ResumeLayout(false);
            this.ContextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        /// <summary>
        /// Replaces the grid and moves six handlers (formatting, mouse click, mouse wheel,
        /// editing-control showing, data error, current-cell change) from the old grid to the new
        /// one. Synchronized locks the instance for the whole set.
        /// </summary>
        internal virtual System.Windows.Forms.DataGridView dgvVKK
        {
            get
            {
                return _dgvVKK;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Building fresh delegates here still works for removal, because -= matches
                // delegates by target and method, not by instance.
                System.Windows.Forms.DataGridViewCellFormattingEventHandler eventHandler = default(System.Windows.Forms.DataGridViewCellFormattingEventHandler);
                eventHandler = dataGridView1_CellFormatting;
                System.Windows.Forms.DataGridViewCellMouseEventHandler eventHandler1 = default(System.Windows.Forms.DataGridViewCellMouseEventHandler);
                eventHandler1 = dgvVKK_CellMouseClick;
                System.Windows.Forms.MouseEventHandler eventHandler2 = default(System.Windows.Forms.MouseEventHandler);
                eventHandler2 = dgvVKK_MouseWheel;
                System.Windows.Forms.DataGridViewEditingControlShowingEventHandler eventHandler3 = default(System.Windows.Forms.DataGridViewEditingControlShowingEventHandler);
                eventHandler3 = dgvVKK_EditingControlShowing;
                System.Windows.Forms.DataGridViewDataErrorEventHandler eventHandler4 = default(System.Windows.Forms.DataGridViewDataErrorEventHandler);
                eventHandler4 = dgvVKK_DataError;
                System.EventHandler eventHandler5 = default(System.EventHandler);
                eventHandler5 = dgvVKK_CurrentCellChanged;
                // Detaching before the field is overwritten matters; otherwise a replaced grid
                // would keep calling this form's handlers. On the first assignment from
                // InitializeComponent the field is null, so nothing is detached.
                if (_dgvVKK != null)
                {
                    _dgvVKK.CellFormatting -= eventHandler;
                    _dgvVKK.CellMouseClick -= eventHandler1;
                    _dgvVKK.MouseWheel -= eventHandler2;
                    _dgvVKK.EditingControlShowing -= eventHandler3;
                    _dgvVKK.DataError -= eventHandler4;
                    _dgvVKK.CurrentCellChanged -= eventHandler5;
                }
                _dgvVKK = value;
                // Setting the property to null only detaches; the form then has no grid and no
                // grid handlers.
                if (_dgvVKK != null)
                {
                    _dgvVKK.CellFormatting += eventHandler;
                    _dgvVKK.CellMouseClick += eventHandler1;
                    _dgvVKK.MouseWheel += eventHandler2;
                    _dgvVKK.EditingControlShowing += eventHandler3;
                    _dgvVKK.DataError += eventHandler4;
                    _dgvVKK.CurrentCellChanged += eventHandler5;
                }
            }
        }

        /// <summary>
        /// Same swap pattern with one handler: property edits made in the property grid raise
        /// PropertyValueChanged on this form.
        /// </summary>
        internal virtual System.Windows.Forms.PropertyGrid pgrChannelProperties
        {
            get
            {
                return _pgrChannelProperties;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.PropertyValueChangedEventHandler eventHandler = default(System.Windows.Forms.PropertyValueChangedEventHandler);
                eventHandler = pgrChannelProperties_PropertyValueChanged;
                if (_pgrChannelProperties != null)
                {
                    _pgrChannelProperties.PropertyValueChanged -= eventHandler;
                }
                _pgrChannelProperties = value;
                if (_pgrChannelProperties != null)
                {
                    _pgrChannelProperties.PropertyValueChanged += eventHandler;
                }
            }
        }

        /// <summary>
        /// No events are wired for the group box, so the setter only stores the value.
        /// </summary>
        internal virtual System.Windows.Forms.GroupBox grpChannel
        {
            get
            {
                return _grpChannel;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpChannel = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpProperties
        {
            get
            {
                return _grpProperties;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpProperties = value;
            }
        }

        /// <summary>
        /// Column for the read-only, right-aligned, 40-pixel channel number; it is the first column
        /// added to the grid.
        /// </summary>
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn KanalNr
        {
            get
            {
                return _KanalNr;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _KanalNr = value;
            }
        }

        /// <summary>
        /// Second grid column, 260 pixels wide and not read-only, so with EditOnEnter its cells
        /// open an editor as soon as they become current.
        /// </summary>
        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn Kommunikationsmodul
        {
            get
            {
                return _Kommunikationsmodul;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Kommunikationsmodul = value;
            }
        }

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

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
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

        /// <summary>
        /// Click goes to btnCancel_Click. Unlike btnOK, this button gets no DialogResult in
        /// InitializeComponent.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler eventHandler = default(System.EventHandler);
                eventHandler = btnCancel_Click;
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

        /// <summary>
        /// btnOK has DialogResult.OK. In a modal dialog, the button sets the form's DialogResult
        /// before Click is raised. btnOK_Click can set it back to None to keep the form open.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler eventHandler = default(System.EventHandler);
                eventHandler = btnOK_Click;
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

        internal virtual System.Windows.Forms.ContextMenuStrip ContextMenuStrip1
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
        /// Menu item whose displayed text is "*Channel_Copy"; clicks go to
        /// ChannelClearToolStripMenuItem_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ChannelClearToolStripMenuItem
        {
            get
            {
                return _ChannelClearToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler eventHandler = default(System.EventHandler);
                eventHandler = ChannelClearToolStripMenuItem_Click;
                if (_ChannelClearToolStripMenuItem != null)
                {
                    _ChannelClearToolStripMenuItem.Click -= eventHandler;
                }
                _ChannelClearToolStripMenuItem = value;
                if (_ChannelClearToolStripMenuItem != null)
                {
                    _ChannelClearToolStripMenuItem.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Menu item whose displayed text is "*Channel_Clear"; clicks go to
        /// ChannelClearToolStripMenuItem1_Click.
        /// </summary>
        internal virtual System.Windows.Forms.ToolStripMenuItem ChannelClearToolStripMenuItem1
        {
            get
            {
                return _ChannelClearToolStripMenuItem1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler eventHandler = default(System.EventHandler);
                eventHandler = ChannelClearToolStripMenuItem1_Click;
                if (_ChannelClearToolStripMenuItem1 != null)
                {
                    _ChannelClearToolStripMenuItem1.Click -= eventHandler;
                }
                _ChannelClearToolStripMenuItem1 = value;
                if (_ChannelClearToolStripMenuItem1 != null)
                {
                    _ChannelClearToolStripMenuItem1.Click += eventHandler;
                }
            }
        }
        /// <summary>
        /// Backing fields for the properties above. Assign controls through the properties rather
        /// than these fields, or the event wiring in the setters is skipped.
        /// </summary>
        private System.Windows.Forms.DataGridView _dgvVKK;

        private System.Windows.Forms.PropertyGrid _pgrChannelProperties;

        private System.Windows.Forms.GroupBox _grpChannel;

        private System.Windows.Forms.GroupBox _grpProperties;

        private System.Windows.Forms.DataGridViewTextBoxColumn _KanalNr;

        private System.Windows.Forms.DataGridViewTextBoxColumn _Kommunikationsmodul;

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

        private System.Windows.Forms.Button _btnCancel;

        private System.Windows.Forms.Button _btnOK;

        private System.Windows.Forms.ContextMenuStrip _ContextMenuStrip1;

        private System.Windows.Forms.ToolStripMenuItem _ChannelClearToolStripMenuItem;

        private System.Windows.Forms.ToolStripMenuItem _ChannelClearToolStripMenuItem1;
    }
}
