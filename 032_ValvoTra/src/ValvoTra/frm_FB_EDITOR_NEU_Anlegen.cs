/*
 * Shows a dialog that lists the items of GlobalFile.fb_Types_List in a grid, with category nodes
 * in a tree on the left and a filter box below. Load builds the nodes, hands the form to
 * GlobalFile.LoadFormState, restores column widths, fills the grid through ShowKategorie and
 * resolves control texts through GlobalFile.Language.GetString. Selecting a node, pressing Enter
 * in the box or clicking the picture refills the grid for the category stored in Last_Kategorie.
 * Confirming with the OK button, a double-click or Enter on the grid copies the current row's
 * FB_Name1 cell into FBName and closes with DialogResult.Yes. Every close passes the form to
 * GlobalFile.SaveFormState and writes the column widths to VSettings.xml under SysPath.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml;

namespace ValvoTra
{
    /// <summary>
    /// Holds the category labels, the category shown last and the public FBName, which is set only
    /// when a row is confirmed and otherwise stays null after No, Cancel or Escape.
    /// </summary>
    [DesignerGenerated()]
    public class frm_FB_EDITOR_NEU_Anlegen : Form
    {

        //Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // InitializeComponent never assigns components, so the null check is what keeps
                // this from throwing and only the base disposal does real work.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Runs in finally so the base Form still releases its handle and child controls if
                // disposing the container throws.
                base.Dispose(disposing);
            }
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Each backing field is tagged with the property that wraps it. The property setters, not
        /// the fields, attach the event handlers, so controls must be assigned through the
        /// properties for their events to reach this form.
        /// </summary>
        [AccessedThroughProperty("btnYes")]
        private Button _btnYes;
        [AccessedThroughProperty("DataGridViewTextBoxColumn1")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        [AccessedThroughProperty("DataGridViewTextBoxColumn2")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        [AccessedThroughProperty("DataGridViewTextBoxColumn3")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
        [AccessedThroughProperty("DataGridViewTextBoxColumn4")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
        [AccessedThroughProperty("DataGridViewTextBoxColumn5")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;
        [AccessedThroughProperty("btnNo")]
        private Button _btnNo;
        [AccessedThroughProperty("SplitContainer1")]
        private SplitContainer _SplitContainer1;
        [AccessedThroughProperty("TreeView1")]
        private TreeView _TreeView1;
        [AccessedThroughProperty("dgv_FB_List")]
        private DataGridView _dgv_FB_List;
        [AccessedThroughProperty("FB_Name1")]
        private DataGridViewTextBoxColumn _FB_Name1;
        [AccessedThroughProperty("FB_Description1")]
        private DataGridViewTextBoxColumn _FB_Description1;
        [AccessedThroughProperty("FB_Trigger1")]
        private DataGridViewTextBoxColumn _FB_Trigger1;
        [AccessedThroughProperty("TextBox1")]
        private TextBox _TextBox1;
        [AccessedThroughProperty("PictureBox1")]
        private PictureBox _PictureBox1;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frm_FB_EDITOR_NEU_Anlegen));
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle11 = new System.Windows.Forms.DataGridViewCellStyle();
            btnYes = new System.Windows.Forms.Button();
            btnNo = new System.Windows.Forms.Button();
            SplitContainer1 = new System.Windows.Forms.SplitContainer();
            TreeView1 = new System.Windows.Forms.TreeView();
            dgv_FB_List = new System.Windows.Forms.DataGridView();
            TextBox1 = new System.Windows.Forms.TextBox();
            PictureBox1 = new System.Windows.Forms.PictureBox();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Name1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Description1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            FB_Trigger1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            SplitContainer1.Panel1.SuspendLayout();
            SplitContainer1.Panel2.SuspendLayout();
            SplitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dgv_FB_List).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
            SuspendLayout();
            // 
            // btnYes
            // 
            btnYes.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnYes.DialogResult = DialogResult.Yes;
            btnYes.Image = ValvoTra.My.Resources.Resources.btnOK_24;
            btnYes.Location = new Point(729, 590);
            btnYes.Name = "btnYes";
            btnYes.Size = new Size(97, 37);
            btnYes.TabIndex = 17;
            btnYes.Text = "*btnOK";
            btnYes.TextAlign = ContentAlignment.MiddleRight;
            btnYes.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnYes.UseVisualStyleBackColor = true;
            // 
            // btnNo
            // 
            btnNo.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnNo.DialogResult = DialogResult.Cancel;
            btnNo.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            btnNo.Location = new Point(832, 590);
            btnNo.Name = "btnNo";
            btnNo.Size = new Size(114, 37);
            btnNo.TabIndex = 20;
            btnNo.Text = "*btnCancel";
            btnNo.TextAlign = ContentAlignment.MiddleRight;
            btnNo.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnNo.UseVisualStyleBackColor = true;
            // 
            // SplitContainer1
            // 
            SplitContainer1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            SplitContainer1.Location = new Point(2, 2);
            SplitContainer1.Name = "SplitContainer1";
            // 
            // SplitContainer1.Panel1
            // 
            SplitContainer1.Panel1.Controls.Add(TreeView1);
            // 
            // SplitContainer1.Panel2
            // 
            SplitContainer1.Panel2.Controls.Add(dgv_FB_List);
            SplitContainer1.Size = new Size(944, 582);
            SplitContainer1.SplitterDistance = 177;
            SplitContainer1.TabIndex = 21;
            // 
            // TreeView1
            // 
            TreeView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            TreeView1.Font = new Font("Microsoft Sans Serif", 12f, FontStyle.Bold, GraphicsUnit.Point, 0);
            TreeView1.Location = new Point(0, 3);
            TreeView1.Name = "TreeView1";
            TreeView1.Size = new Size(193, 573);
            TreeView1.TabIndex = 0;
            // 
            // dgv_FB_List
            // 
            dgv_FB_List.AllowDrop = true;
            dgv_FB_List.AllowUserToAddRows = false;
            dgv_FB_List.AllowUserToDeleteRows = false;
            dgv_FB_List.AllowUserToResizeRows = false;
            dgv_FB_List.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgv_FB_List.BackgroundColor = Color.FromArgb(222, 222, 222);
            dgv_FB_List.CellBorderStyle = DataGridViewCellBorderStyle.Raised;
            dgv_FB_List.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle1.BackColor = SystemColors.Control;
            DataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            DataGridViewCellStyle1.ForeColor = SystemColors.WindowText;
            DataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            dgv_FB_List.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1;
            dgv_FB_List.ColumnHeadersHeight = 20;
            dgv_FB_List.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgv_FB_List.Columns.AddRange(new DataGridViewColumn[] { FB_Name1, FB_Description1, FB_Trigger1 });
            DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle2.BackColor = SystemColors.Window;
            DataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            DataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
            DataGridViewCellStyle2.SelectionBackColor = Color.FromArgb(0, 114, 188);
            DataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            DataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            dgv_FB_List.DefaultCellStyle = DataGridViewCellStyle2;
            dgv_FB_List.EditMode = DataGridViewEditMode.EditProgrammatically;
            dgv_FB_List.Location = new Point(3, 3);
            dgv_FB_List.MultiSelect = false;
            dgv_FB_List.Name = "dgv_FB_List";
            dgv_FB_List.ReadOnly = true;
            dgv_FB_List.RowHeadersVisible = false;
            dgv_FB_List.RowHeadersWidth = 50;
            DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle3.Font = new Font("Microsoft Sans Serif", 12f, FontStyle.Regular, GraphicsUnit.Point, 0);
            dgv_FB_List.RowsDefaultCellStyle = DataGridViewCellStyle3;
            dgv_FB_List.RowTemplate.Height = 17;
            dgv_FB_List.RowTemplate.ReadOnly = true;
            dgv_FB_List.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgv_FB_List.ShowCellToolTips = false;
            dgv_FB_List.Size = new Size(757, 573);
            dgv_FB_List.TabIndex = 20;
            // 
            // TextBox1
            // 
            TextBox1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            TextBox1.Font = new Font("Microsoft Sans Serif", 12f, FontStyle.Bold, GraphicsUnit.Point, 0);
            TextBox1.Location = new Point(44, 594);
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new Size(389, 26);
            TextBox1.TabIndex = 22;
            // 
            // PictureBox1
            // 
            PictureBox1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            PictureBox1.BackgroundImage = (Image)resources.GetObject("PictureBox1.BackgroundImage");
            PictureBox1.BackgroundImageLayout = ImageLayout.Center;
            PictureBox1.Location = new Point(2, 590);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new Size(36, 31);
            PictureBox1.TabIndex = 23;
            PictureBox1.TabStop = false;
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle4;
            DataGridViewTextBoxColumn1.FillWeight = 45.53069f;
            DataGridViewTextBoxColumn1.HeaderText = "*dgvHeader_Nr";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.Width = 53;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle5;
            DataGridViewTextBoxColumn2.FillWeight = 133.8602f;
            DataGridViewTextBoxColumn2.HeaderText = "*FB_Description_Private";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            DataGridViewTextBoxColumn2.Width = 200;
            // 
            // DataGridViewTextBoxColumn3
            // 
            DataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle6;
            DataGridViewTextBoxColumn3.HeaderText = "*FB";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            DataGridViewTextBoxColumn3.ReadOnly = true;
            DataGridViewTextBoxColumn3.Width = 80;
            // 
            // FB_Name1
            // 
            DataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleLeft;
            FB_Name1.DefaultCellStyle = DataGridViewCellStyle7;
            FB_Name1.HeaderText = "";
            FB_Name1.Name = "FB_Name1";
            FB_Name1.ReadOnly = true;
            FB_Name1.Width = 250;
            // 
            // FB_Description1
            // 
            FB_Description1.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            DataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleLeft;
            FB_Description1.DefaultCellStyle = DataGridViewCellStyle8;
            FB_Description1.FillWeight = 133.8602f;
            FB_Description1.HeaderText = "";
            FB_Description1.Name = "FB_Description1";
            FB_Description1.ReadOnly = true;
            FB_Description1.Width = 300;
            // 
            // FB_Trigger1
            // 
            DataGridViewCellStyle9.Alignment = DataGridViewContentAlignment.MiddleLeft;
            FB_Trigger1.DefaultCellStyle = DataGridViewCellStyle9;
            FB_Trigger1.HeaderText = "";
            FB_Trigger1.Name = "FB_Trigger1";
            FB_Trigger1.ReadOnly = true;
            FB_Trigger1.Width = 500;
            // 
            // DataGridViewTextBoxColumn4
            // 
            DataGridViewCellStyle10.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle10;
            DataGridViewTextBoxColumn4.HeaderText = "*FB_Trigger";
            DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            DataGridViewTextBoxColumn4.ReadOnly = true;
            DataGridViewTextBoxColumn4.Width = 200;
            // 
            // DataGridViewTextBoxColumn5
            // 
            DataGridViewCellStyle11.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle11;
            DataGridViewTextBoxColumn5.HeaderText = "*FB_INPUT_1";
            DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            DataGridViewTextBoxColumn5.ReadOnly = true;
            // 
            // frm_FB_EDITOR_NEU_Anlegen
            // 
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(958, 630);
            Controls.Add(PictureBox1);
            Controls.Add(TextBox1);
            Controls.Add(SplitContainer1);
            Controls.Add(btnNo);
            Controls.Add(btnYes);
            Icon = (Icon)resources.GetObject("$this.Icon");
            KeyPreview = true;
            Name = "frm_FB_EDITOR_NEU_Anlegen";
            Text = "*FB_Manager_NEU_Anlegen";
            SplitContainer1.Panel1.ResumeLayout(false);
            SplitContainer1.Panel2.ResumeLayout(false);
            SplitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dgv_FB_List).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }

        /// <summary>
        /// Assigning this property moves the Click subscription from the old button to the new one.
        /// The assignment in InitializeComponent is what wires btnYes_Click.
        /// </summary>
        internal virtual Button btnYes
        {
            get
            {
                return _btnYes;
            }

            // Synchronized locks the form instance for the whole setter, so the unhook, store and
            // rehook steps run as one unit.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // One delegate serves both removal and addition. Removal matches by target and
                // method, so it detaches the handler that an earlier assignment added.
                EventHandler eventHandler = btnYes_Click;
                // On the first assignment the field is still null, so there is nothing to detach.
                if (_btnYes != null)
                {
                    _btnYes.Click -= eventHandler;
                }

                _btnYes = value;
                if (_btnYes != null)
                {
                    _btnYes.Click += eventHandler;
                }
            }
        }
        /// <summary>
        /// The designer-built columns have no events, so their setters only store the value.
        /// </summary>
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

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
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

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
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

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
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

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
        {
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

        /// <summary>
        /// Same pattern as btnYes: the assignment in InitializeComponent wires btnNo_Click.
        /// </summary>
        internal virtual Button btnNo
        {
            get
            {
                return _btnNo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnNo_Click;
                if (_btnNo != null)
                {
                    _btnNo.Click -= eventHandler;
                }

                _btnNo = value;
                if (_btnNo != null)
                {
                    _btnNo.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// The Paint subscription is on Panel1 of the assigned container, not on the container
        /// itself.
        /// </summary>
        internal virtual SplitContainer SplitContainer1
        {
            get
            {
                return _SplitContainer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                PaintEventHandler eventHandler = SplitContainer1_Panel1_Paint;
                if (_SplitContainer1 != null)
                {
                    _SplitContainer1.Panel1.Paint -= eventHandler;
                }

                _SplitContainer1 = value;
                if (_SplitContainer1 != null)
                {
                    _SplitContainer1.Panel1.Paint += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wires AfterSelect, which is how choosing a category node refills the grid.
        /// </summary>
        internal virtual TreeView TreeView1
        {
            get
            {
                return _TreeView1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                TreeViewEventHandler eventHandler = TreeView1_AfterSelect;
                if (_TreeView1 != null)
                {
                    _TreeView1.AfterSelect -= eventHandler;
                }

                _TreeView1 = value;
                if (_TreeView1 != null)
                {
                    _TreeView1.AfterSelect += eventHandler;
                }
            }
        }

        /// <summary>
        /// Four handlers are swapped together. KeyPress and CellMouseDoubleClick confirm a row, and
        /// HelpRequested opens help for it.
        /// </summary>
        internal virtual DataGridView dgv_FB_List
        {
            get
            {
                return _dgv_FB_List;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyPressEventHandler eventHandler = dgv_FB_List_KeyPress;
                HelpEventHandler helpEventHandler = dgv_FB_List_HelpRequested;
                DataGridViewCellMouseEventHandler eventHandler1 = dgv_FB_List_CellMouseDoubleClick;
                DataGridViewCellEventHandler eventHandler2 = dgv_FB_List_CellContentClick;
                // All four are removed from the old grid before any is added, so assigning the
                // same grid again still leaves exactly one subscription of each.
                if (_dgv_FB_List != null)
                {
                    _dgv_FB_List.KeyPress -= eventHandler;
                    _dgv_FB_List.HelpRequested -= helpEventHandler;
                    _dgv_FB_List.CellMouseDoubleClick -= eventHandler1;
                    _dgv_FB_List.CellContentClick -= eventHandler2;
                }

                _dgv_FB_List = value;
                if (_dgv_FB_List != null)
                {
                    _dgv_FB_List.KeyPress += eventHandler;
                    _dgv_FB_List.HelpRequested += helpEventHandler;
                    _dgv_FB_List.CellMouseDoubleClick += eventHandler1;
                    _dgv_FB_List.CellContentClick += eventHandler2;
                }
            }
        }

        /// <summary>
        /// Its Name "FB_Name1" is the key btnYes_Click uses to read the chosen row and also the XML
        /// element name its width is stored under, so renaming it affects both.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_Name1
        {
            get
            {
                return _FB_Name1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Name1 = value;
            }
        }

        /// <summary>
        /// The Name "FB_Description1" is also the element name its stored width is kept under in
        /// VSettings.xml.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_Description1
        {
            get
            {
                return _FB_Description1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Description1 = value;
            }
        }

        /// <summary>
        /// The Name "FB_Trigger1" is also its settings element name. ShowKategorie writes the
        /// version and vendor text into this third column.
        /// </summary>
        internal virtual DataGridViewTextBoxColumn FB_Trigger1
        {
            get
            {
                return _FB_Trigger1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _FB_Trigger1 = value;
            }
        }

        /// <summary>
        /// Wires KeyPress so that Enter in the box reapplies the filter.
        /// </summary>
        internal virtual TextBox TextBox1
        {
            get
            {
                return _TextBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyPressEventHandler eventHandler = TextBox1_KeyPress;
                if (_TextBox1 != null)
                {
                    _TextBox1.KeyPress -= eventHandler;
                }

                _TextBox1 = value;
                if (_TextBox1 != null)
                {
                    _TextBox1.KeyPress += eventHandler;
                }
            }
        }

        /// <summary>
        /// Wires Click so that the picture works as a search button for the filter box.
        /// </summary>
        internal virtual PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = PictureBox1_Click;
                if (_PictureBox1 != null)
                {
                    _PictureBox1.Click -= eventHandler;
                }

                _PictureBox1 = value;
                if (_PictureBox1 != null)
                {
                    _PictureBox1.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// The handlers are attached before InitializeComponent. Load only fires when the form is
        /// shown, so the controls exist by the time it runs.
        /// </summary>
        public frm_FB_EDITOR_NEU_Anlegen()
        {
            FormClosing += new FormClosingEventHandler(frm_FB_EDITOR_NEU_Anlegen_FormClosing);
            KeyUp += new KeyEventHandler(frm_FB_EDITOR_NEU_Anlegen_KeyUp);
            Load += new EventHandler(frm_FB_EDITOR_NEU_Anlegen_Load);
            // Load overwrites these three again with the resolved label texts.
            ALL_Kategorie = "";
            SonstigesKategorie = "";
            Last_Kategorie = "";
            InitializeComponent();
        }

        public string FBName = null;
        /// <summary>
        /// Label of the node that lists every entry. ShowKategorie compares skat against this
        /// value.
        /// </summary>
        private string ALL_Kategorie = "";
        /// <summary>
        /// Label of the node for entries whose Kategorie is null or empty.
        /// </summary>
        private string SonstigesKategorie = "";
        /// <summary>
        /// Category the grid shows now. The filter box and the picture reuse it, so filtering keeps
        /// the category that was chosen last.
        /// </summary>
        private string Last_Kategorie = "";

        /// <summary>
        /// Runs on every close path, including Escape and both buttons, so widths the user dragged
        /// are written each time the dialog closes.
        /// </summary>
        private void frm_FB_EDITOR_NEU_Anlegen_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
            SaveCellWidths();
        }

        /// <summary>
        /// KeyPreview is enabled in the designer, so Escape reaches this handler even while the
        /// grid or the text box has focus. Close leaves FBName unset.
        /// </summary>
        private void frm_FB_EDITOR_NEU_Anlegen_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        private void frm_FB_EDITOR_NEU_Anlegen_Load(object sender, EventArgs e)
        {
            IEnumerator enumerator = default;
            
            structFB fb_temp = default;
            List<string>.Enumerator enumerator1 = default;
            IEnumerator enumerator2 = default;
            // Form state and column widths are applied before the grid is filled, so rows go into
            // columns that are already sized.
            GlobalFile.LoadFormState(this, "");
            LoadCellWidths();
            List<string> lKategories = new List<string>();
            ALL_Kategorie = GlobalFile.Language.GetString("*FB_Category_all");
            SonstigesKategorie = GlobalFile.Language.GetString("*FB_Category_unknown");
            // Starting with the all label means a filter typed before any node is clicked searches
            // every entry.
            Last_Kategorie = ALL_Kategorie;
            // Node order: the all label first, then each distinct category in the order it first
            // appears in fb_Types_List, then the unknown label last.
            lKategories.Add(ALL_Kategorie);
            structFB structFB;
            string strFB_Kategorie;
            bool bExists;
            string lKategory;
            try
            {
                enumerator = GlobalFile.fb_Types_List.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    
                    object item = enumerator.Current;
                    structFB structFB1;
                    // A null item falls back to fb_temp, which only ever holds its default value.
                    if (item == null)
                    {
                        structFB1 = fb_temp;
                    }
                    else
                    {
                        structFB1 = (ValvoTra.structFB)item;
                    }

                    structFB = structFB1;
                    strFB_Kategorie = structFB.Kategorie;
                    // Null and empty categories get no node of their own. ShowKategorie reaches
                    // them through the unknown label instead.
                    if (strFB_Kategorie != null && strFB_Kategorie.Length > 0)
                    {
                        bExists = false;
                        try
                        {
                            enumerator1 = lKategories.GetEnumerator();
                            while (enumerator1.MoveNext())
                            {
                                lKategory = enumerator1.Current;
                                // CompareString with false compares ordinally, so categories "A"
                                // and "a" become two separate nodes.
                                if (Operators.CompareString(lKategory, strFB_Kategorie, false) == 0)
                                {
                                    bExists = true;
                                    break;
                                }
                            }
                        }
                        finally
                        {
                            enumerator1.Dispose();
                        }

                        if (!bExists)
                        {
                            lKategories.Add(strFB_Kategorie);
                        }
                    }
                }
            }
            finally
            {
                // The non-generic enumerator is disposed only if it implements IDisposable.
                if (enumerator is IDisposable)
                {
                    (enumerator as IDisposable).Dispose();
                }
            }

            lKategories.Add(SonstigesKategorie);
            TreeView treeView1 = TreeView1;
            // Nodes are added flat at the top level, so each node's FullPath is just its text,
            // which TreeView1_AfterSelect relies on.
            treeView1.Nodes.Clear();
            string lKategory1;
            try
            {
                enumerator1 = lKategories.GetEnumerator();
                while (enumerator1.MoveNext())
                {
                    lKategory1 = enumerator1.Current;
                    treeView1.Nodes.Add(lKategory1);
                }
            }
            finally
            {
                enumerator1.Dispose();
            }

            treeView1 = null;
            // Fills the grid for the all label with whatever text the filter box holds at this
            // point.
            ShowKategorie(ALL_Kategorie, TextBox1.Text);
            Control control;
            try
            {
                // Only controls placed directly on the form have their Text passed through
                // GetString. The tree and grid inside SplitContainer1 are not visited, and the
                // grid's column headers keep their designer text.
                enumerator2 = this.Controls.GetEnumerator();
                while (enumerator2.MoveNext())
                {
                    control = (Control)enumerator2.Current;
                    control.Text = GlobalFile.Language.GetString(control.Text);
                }
            }
            finally
            {
                if (enumerator2 is IDisposable)
                {
                    (enumerator2 as IDisposable).Dispose();
                }
            }

            // The caption key "*FB_Manager_NEU_Anlegen" from the designer is resolved the same
            // way.
            Text = GlobalFile.Language.GetString(Text);
            // A new balloon tooltip is bound to the grid on each Load. Its title and text come
            // from the keys "*FB_toolTip_Title" and "*FB_toolTip_f1".
            ToolTip toolTip1 = new ToolTip();
            // 10000 ms keeps the balloon open for ten seconds, and 1000 ms is the hover time
            // before it appears.
            toolTip1.AutoPopDelay = 10000;
            toolTip1.InitialDelay = 1000;
            toolTip1.BackColor = Color.FromArgb(255, 255, 200);
            toolTip1.ForeColor = Color.Black;
            toolTip1.IsBalloon = true;
            toolTip1.ToolTipTitle = GlobalFile.Language.GetString("*FB_toolTip_Title");
            toolTip1.ShowAlways = true;
            toolTip1.SetToolTip(dgv_FB_List, GlobalFile.Language.GetString("*FB_toolTip_f1"));
        }

        /// <summary>
        /// Also called with null arguments from the double-click and grid Enter handlers, so it
        /// must not use sender or e.
        /// </summary>
        private void btnYes_Click(object sender, EventArgs e)
        {
            try
            {
                // The grid is read-only and only edited programmatically, so IsInEditMode is
                // normally false. When the grid has no rows, CurrentCell is null and no name is
                // taken.
                if (dgv_FB_List.CurrentCell != null && !dgv_FB_List.CurrentCell.IsInEditMode)
                {
                    // The column is found by name, not position. Its cell holds the file name
                    // without extension that ShowKategorie wrote, e.g. "ValveCtrl" for
                    // "ValveCtrl.FB".
                    int col1 = dgv_FB_List.Columns["FB_Name1"].Index;
                    FBName = dgv_FB_List[col1, dgv_FB_List.CurrentRow.Index].Value.ToString();
                    DialogResult = DialogResult.Yes;
                    Close();
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as a null cell value, is stored in the Visual Basic Err state
                // and cleared at once, with no message and FBName unchanged.
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Same confirm steps as btnYes_Click, but a failure is shown to the user as the full
        /// exception text in a message box.
        /// </summary>
        private void dgv_FB_List_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (dgv_FB_List.CurrentCell != null && !dgv_FB_List.CurrentCell.IsInEditMode)
                {
                    int col1 = dgv_FB_List.Columns["FB_Name1"].Index;
                    FBName = dgv_FB_List[col1, dgv_FB_List.CurrentRow.Index].Value.ToString();
                    DialogResult = DialogResult.Yes;
                    Close();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                Interaction.MsgBox(exc.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Writes each grid column's current width into VSettings.xml, creating the file, the
        /// ValvoTra_Settings root or the FB_Settings_NEW child when they are missing.
        /// </summary>
        private void SaveCellWidths()
        {
            string VSettingsPath;
            // Avoids a doubled separator: SysPath "Data\" and SysPath "Data" both give
            // "Data\VSettings.xml".
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
                VSettingsPath = GlobalFile.SysPath + "VSettings.xml";
            else
                VSettingsPath = GlobalFile.SysPath + @"\" + "VSettings.xml";
            XmlDocument serializerXMLDoc = new XmlDocument();
            // A null XmlResolver stops Load from fetching DTDs or external entities named in the
            // file.
            serializerXMLDoc.XmlResolver = null;
            XmlNode nBaseSettings = default;
            XmlNode nDGVSettings = null;
            XmlNode n;
            XmlNode nSub;
            IEnumerator enumerator = default;
            try
            {
                if (System.IO.File.Exists(VSettingsPath))
                {
                    serializerXMLDoc.Load(VSettingsPath);
                    n = serializerXMLDoc["ValvoTra_Settings"];
                    if (n != null)
                    {
                        // Other dialogs can share the ValvoTra_Settings root. This form owns only
                        // the FB_Settings_NEW child, and other children are written back
                        // unchanged.
                        nBaseSettings = n["FB_Settings_NEW"];
                        if (nBaseSettings == null)
                            nBaseSettings = n.AppendChild(serializerXMLDoc.CreateElement("FB_Settings_NEW"));
                    }
                }
                else
                {
                    // With no file yet, a new document is built holding only the root and this
                    // form's child.
                    nSub = serializerXMLDoc.AppendChild(serializerXMLDoc.CreateElement("ValvoTra_Settings"));
                    nBaseSettings = nSub.AppendChild(serializerXMLDoc.CreateElement("FB_Settings_NEW"));
                }

                try
                {
                    enumerator = dgv_FB_List.Columns.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        var Col = (DataGridViewColumn)enumerator.Current;
                        // Element names are column Names, so a 250-pixel FB_Name1 is stored as
                        // <FB_Name1>250</FB_Name1>. An existing element is overwritten, not
                        // duplicated, so repeated saves keep one entry per column.
                        nDGVSettings = nBaseSettings[Col.Name];
                        if (nDGVSettings == null)
                            nDGVSettings = nBaseSettings.AppendChild(serializerXMLDoc.CreateElement(Col.Name));
                        nDGVSettings.InnerText = Col.Width.ToString();
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                    {
                        (enumerator as IDisposable).Dispose();
                    }
                }

                // The whole loaded document is saved back, so siblings under the root are kept
                // only because they were loaded first.
                serializerXMLDoc.Save(VSettingsPath);
            }
            catch (UnauthorizedAccessException Ex)
            {
                // A denied or read-only file is passed to GlobalFile.WriteToErrorLog and reported
                // with its own message key. This catch must stay ahead of the general one, which
                // uses "*UnknownErrorSettings".
                ProjectData.SetProjectError((Exception)Ex);
                UnauthorizedAccessException ex = Ex;
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
                ProjectData.ClearProjectError();
            }
            catch (Exception Ex)
            {
                ProjectData.SetProjectError(Ex);
                Exception ex = Ex;
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Reads back the widths that SaveCellWidths writes and applies them to columns of the same
        /// Name.
        /// </summary>
        private void LoadCellWidths()
        {
            // Path.Combine adds a separator only when SysPath lacks one, so on Windows this names
            // the same file that SaveCellWidths writes.
            string VSettingsPath = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            XmlDocument serializerXMLDoc;
            XmlNode nBaseSettings;
            XmlNode nDGVSettings;
            IEnumerator enumerator = default;
            try
            {
                if (System.IO.File.Exists(VSettingsPath))
                {
                    serializerXMLDoc = new XmlDocument();
                    serializerXMLDoc.XmlResolver = null;
                    serializerXMLDoc.Load(VSettingsPath);
                    nBaseSettings = serializerXMLDoc["ValvoTra_Settings"];
                    // Both the root and the FB_Settings_NEW child must exist, otherwise every
                    // column keeps its designer width.
                    if (nBaseSettings != null && nBaseSettings["FB_Settings_NEW"] != null)
                    {
                        nDGVSettings = nBaseSettings["FB_Settings_NEW"];
                        try
                        {
                            enumerator = dgv_FB_List.Columns.GetEnumerator();
                            while (enumerator.MoveNext())
                            {
                                var dgvCol = (DataGridViewColumn)enumerator.Current;
                                // Columns with no stored element are skipped. Val reads the
                                // leading number: "250" gives 250, and "250.5" gives 250 because
                                // Math.Round rounds halves to even. The checked cast throws for
                                // values beyond the int range.
                                if (nDGVSettings[dgvCol.Name] != null)
                                    dgv_FB_List.Columns[dgvCol.Name].Width = checked((int)Math.Round(Conversion.Val(nDGVSettings[dgvCol.Name].InnerText)));
                            }
                        }
                        finally
                        {
                            if (enumerator is IDisposable)
                            {
                                (enumerator as IDisposable).Dispose();
                            }
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException Ex)
            {
                // Failures are only logged, without a message, so the dialog opens with whatever
                // widths were set before the failure.
                ProjectData.SetProjectError(Ex);
                UnauthorizedAccessException ex = Ex;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
            catch (Exception Ex)
            {
                ProjectData.SetProjectError(Ex);
                Exception ex = Ex;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Confirms the current row on Return, with the same steps and the same error message as
        /// dgv_FB_List_CellDoubleClick.
        /// </summary>
        private void dgv_FB_List_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.Return && dgv_FB_List.CurrentCell != null && ! dgv_FB_List.CurrentCell.IsInEditMode)
                {
                    int col1 = dgv_FB_List.Columns["FB_Name1"].Index;
                    FBName = dgv_FB_List[col1, dgv_FB_List.CurrentRow.Index].Value.ToString();
                    DialogResult = DialogResult.Yes;
                    Close();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                Interaction.MsgBox(exc.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Sets DialogResult.No itself and leaves FBName as it was.
        /// </summary>
        private void btnNo_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.No;
            Close();
        }

        /// <summary>
        /// Rebuilds the grid from fb_Types_List for one category. An empty skat or the all label
        /// lists every entry, the unknown label lists entries without a Kategorie, and any other
        /// text needs an exact, case-sensitive Kategorie match. A non-empty Filter narrows the rows
        /// further.
        /// </summary>
        private void ShowKategorie(string skat = "", string Filter = "")
        {
            IEnumerator enumerator = default;
            
            structFB loFB = default;
            int tmp_i = default;
            try
            {
                bool bFilter = false;
                if (Filter.Length > 0)
                    bFilter = true;

                // An empty fb_Types_List skips the Clear as well, so the grid keeps whatever rows
                // it already had.
                if (GlobalFile.fb_Types_List.Count > 0)
                {
                    DataGridView dgv = dgv_FB_List;
                    // AllowUserToAddRows is off in the designer, so after Clear there is no
                    // placeholder row and each Rows.Add appends at index tmp_i.
                    dgv.Rows.Clear();
                    try
                    { 
                        enumerator = GlobalFile.fb_Types_List.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            
                            object item = enumerator.Current;
                            structFB structFB;
                            if (item == null)
                            {
                                structFB = loFB;
                            }
                            else
                            {
                                structFB = (ValvoTra.structFB)item;
                            }

                            structFB tFB = structFB;
                            bool bValid = false;
                            // The filter matches when its lowercase text appears in the lowercase
                            // file name without extension or in the description. InStr returns a
                            // 1-based position, or 0 when the text is absent. Example: filter
                            // "Val" against "ValveCtrl.FB" finds "val" at 1 in "valvectrl", so the
                            // row is kept.
                            if (bFilter)
                            {
                                // Check if Filter adheres
                                if (Strings.InStr(1, System.IO.Path.GetFileNameWithoutExtension(tFB.Filename).ToLower(), Filter.ToLower(), CompareMethod.Binary) > 0)
                                    bValid = true;
                                if (Strings.InStr(1, tFB.Description.ToLower(), Filter.ToLower(), CompareMethod.Binary) > 0)
                                    bValid = true;
                            }
                            else
                            {
                                bValid = true;
                            }

                            if (bValid)
                            {
                                // The all check runs before the unknown check, so an empty skat
                                // and the all label both list every entry that passes the filter.
                                if (Operators.CompareString(skat, "", false) == 0 || Operators.CompareString(skat, ALL_Kategorie, false) == 0)
                                {
                                    dgv.Rows.Add();
                                    // Cells are written by index 0, 1 and 2, matching the
                                    // designer's AddRange order FB_Name1, FB_Description1,
                                    // FB_Trigger1. Reordering that list moves the values, while
                                    // btnYes_Click still reads FB_Name1 by name.
                                    dgv[0, tmp_i].Value = System.IO.Path.GetFileNameWithoutExtension(tFB.Filename);
                                    dgv[1, tmp_i].Value = tFB.Description;
                                    dgv[2, tmp_i].Value =  "v" + tFB.Version + " " +  tFB.DateCreated + " , " + tFB.Copyright + " , " + tFB.Vendor  ;
                                    // 30 pixels overrides the row template height of 17 set in the
                                    // designer.
                                    dgv.Rows[tmp_i].Height = 30;
                                    // checked makes an overflow throw, and the outer catch then
                                    // ends the rebuild.
                                    tmp_i = checked(tmp_i + 1);
                                }
                                else if (Operators.CompareString(skat, SonstigesKategorie, false) == 0)
                                {
                                    //Category not defined or empty!
                                    if (tFB.Kategorie is null || tFB.Kategorie.Length < 1)
                                    {
                                        dgv.Rows.Add();
                                        dgv[0, tmp_i].Value = System.IO.Path.GetFileNameWithoutExtension(tFB.Filename);
                                        dgv[1, tmp_i].Value = tFB.Description;
                                        dgv[2, tmp_i].Value = "v" + tFB.Version + " " + tFB.DateCreated + " , " + tFB.Copyright + " , " + tFB.Vendor ;
                                        dgv.Rows[tmp_i].Height = 30;
                                        tmp_i = checked(tmp_i + 1);
                                    }
                                }
                                else if (Operators.CompareString(tFB.Kategorie, skat, false) == 0)
                                {
                                    //we found it !
                                    dgv.Rows.Add();
                                    // Ordinal, case-sensitive match against the node label, the
                                    // same comparison Load used to build the nodes.
                                    dgv[0, tmp_i].Value = System.IO.Path.GetFileNameWithoutExtension(tFB.Filename);
                                    dgv[1, tmp_i].Value = tFB.Description;
                                    dgv[2, tmp_i].Value = "v" + tFB.Version + " " + tFB.DateCreated + " , " + tFB.Copyright + " , " + tFB.Vendor ;
                                    dgv.Rows[tmp_i].Height = 30;
                                    tmp_i = checked(tmp_i + 1);
                                }
                            }
                            
                        }
                    }
                    finally
                    {
                        if (enumerator is IDisposable)
                        {
                            (enumerator as IDisposable).Dispose();
                        }
                    }

                    dgv = null;
                }
            }
            catch (Exception ex)
            {
                // Any exception ends the rebuild silently and leaves the rows added so far in the
                // grid.
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                ProjectData.ClearProjectError();
            }
        }

        private void TreeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // The nodes are flat, so FullPath is the node text, i.e. one of the labels built in
            // Load.
            string FullPath = e.Node.FullPath;
            if (FullPath is null)
                return;
            if (FullPath.Length < 1)
                return;
            // Stored so that later filtering from the box or the picture stays on this category.
            Last_Kategorie = FullPath;
            // The current filter text is applied together with the new category.
            ShowKategorie(FullPath, TextBox1.Text);
            
        }

        /// <summary>
        /// Subscribed by the SplitContainer1 setter and has an empty body, so the panel paints as
        /// usual.
        /// </summary>
        private void SplitContainer1_Panel1_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Subscribed by the dgv_FB_List setter and has an empty body, so a content click changes
        /// nothing.
        /// </summary>
        private void dgv_FB_List_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }

        private void dgv_FB_List_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Row index -1 is the column header, so double-clicking a header does not confirm.
            if (e.RowIndex < 0)
                return;
            // Null arguments are fine because btnYes_Click reads only the grid.
            btnYes_Click(null, null);
        }

        private void TextBox1_KeyPress(object sender, KeyPressEventArgs e)
        {
            // '\r' is the character that Enter produces, so Enter refilters the category stored in
            // Last_Kategorie.
            if (e.KeyChar == '\r')
            {
                ShowKategorie(Last_Kategorie, TextBox1.Text);
            }
        }

        private void PictureBox1_Click(object sender, EventArgs e)
        {
            // Same refilter as pressing Enter in the box.
            ShowKategorie(Last_Kategorie, TextBox1.Text);
        }

        /// <summary>
        /// Handles F1 on the grid. Column 0 of the current row holds the file name without
        /// extension, any ".FB" left in it is removed, and the result goes to GlobalFile.ShowPDF
        /// together with the result of GlobalFile.GetHelpFile().
        /// </summary>
        private void dgv_FB_List_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            string helpstringi = "";
            int rowi = -1;
            // With no current row, rowi stays -1 and nothing is opened.
            if (dgv_FB_List.CurrentRow != null)
                rowi = dgv_FB_List.CurrentRow.Index;
            if (rowi > -1)
            {
                string str0 = dgv_FB_List.Rows[rowi].Cells[0].Value.ToString();
                helpstringi = str0;
                helpstringi = helpstringi.Replace(".FB", "");
                if (helpstringi is null)
                    helpstringi = "";
                GlobalFile.ShowPDF(GlobalFile.GetHelpFile(), helpstringi);
            }
        }

        private void dgv_FB_List_KeyPress(object sender, KeyPressEventArgs e)
        {
            // The key character is turned into a string and compared ordinally to a carriage
            // return, so Enter on a current row confirms it like the OK button.
            if (Operators.CompareString(Conversions.ToString(e.KeyChar), "\r", false) == 0)
            {
                if (dgv_FB_List.CurrentRow != null)
                {
                    btnYes_Click(null, null);
                }
            }
        }
    }
}
