using System;
using ValvoTra.My;

namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmImportTexte : System.Windows.Forms.Form
    {
        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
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

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmImportTexte));
            _TextBox1 = new System.Windows.Forms.TextBox();
            _Button2 = new System.Windows.Forms.Button();
            _Button2.Click += new EventHandler(Button2_Click);
            _Button1 = new System.Windows.Forms.Button();
            _Button1.Click += new EventHandler(Button1_Click);
            _DataGridView1 = new System.Windows.Forms.DataGridView();
            _DataGridView1.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(DataGridView1_ColumnHeaderMouseClick);
            _DataGridView1.KeyDown += new System.Windows.Forms.KeyEventHandler(DataGridView1_KeyDown);
            _conMenu = new System.Windows.Forms.ContextMenuStrip(components);
            _KopierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            _KopierenToolStripMenuItem.Click += new EventHandler(KopierenToolStripMenuItem_Click);
            _CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            _CutToolStripMenuItem.Click += new EventHandler(CutToolStripMenuItem_Click);
            _EinfügenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            _EinfügenToolStripMenuItem.Click += new EventHandler(EinfügenToolStripMenuItem_Click);
            _ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            _DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            _DeleteToolStripMenuItem.Click += new EventHandler(DeleteToolStripMenuItem_Click);
            _Panel1 = new System.Windows.Forms.Panel();
            _ComboBox1 = new System.Windows.Forms.ComboBox();
            _ComboBox1.TextChanged += new EventHandler(ComboBox1_TextChanged);
            _ComboBox1.DrawItem += new System.Windows.Forms.DrawItemEventHandler(ComboBox1_DrawItem);
            _ComboBox1.SelectedIndexChanged += new EventHandler(ComboBox1_SelectedIndexChanged);
            _ComboBox2 = new System.Windows.Forms.ComboBox();
            _ComboBox2.SelectedIndexChanged += new EventHandler(ComboBox2_SelectedIndexChanged);
            _btnCancel = new System.Windows.Forms.Button();
            _btnCancel.Click += new EventHandler(btnCancel_Click);
            _btnOK = new System.Windows.Forms.Button();
            _btnOK.Click += new EventHandler(btnOK_Click);
            ((System.ComponentModel.ISupportInitialize)_DataGridView1).BeginInit();
            _conMenu.SuspendLayout();
            _Panel1.SuspendLayout();
            SuspendLayout();
            // 
            // TextBox1
            // 
            _TextBox1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            _TextBox1.Location = new System.Drawing.Point(-167, 331);
            _TextBox1.Name = "TextBox1";
            _TextBox1.Size = new System.Drawing.Size(614, 20);
            _TextBox1.TabIndex = 702;
            _TextBox1.Visible = false;
            // 
            // Button2
            // 
            _Button2.Location = new System.Drawing.Point(412, 3);
            _Button2.Name = "Button2";
            _Button2.Size = new System.Drawing.Size(29, 29);
            _Button2.TabIndex = 20;
            _Button2.Text = "...";
            _Button2.UseVisualStyleBackColor = true;
            // 
            // Button1
            // 
            _Button1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            _Button1.Image = My.Resources.Resources.Rezept_Laden;
            _Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            _Button1.Location = new System.Drawing.Point(629, 3);
            _Button1.Name = "Button1";
            _Button1.Size = new System.Drawing.Size(108, 29);
            _Button1.TabIndex = 40;
            _Button1.Text = "*frmImportLoad";
            _Button1.UseVisualStyleBackColor = true;
            // 
            // DataGridView1
            // 
            _DataGridView1.AllowUserToAddRows = false;
            _DataGridView1.AllowUserToDeleteRows = false;
            _DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            _DataGridView1.ContextMenuStrip = _conMenu;
            _DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            _DataGridView1.Location = new System.Drawing.Point(0, 0);
            _DataGridView1.Name = "DataGridView1";
            _DataGridView1.ReadOnly = true;
            _DataGridView1.RowHeadersWidth = 60;
            _DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            _DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            _DataGridView1.Size = new System.Drawing.Size(725, 286);
            _DataGridView1.TabIndex = 706;
            // 
            // conMenu
            // 
            _conMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { _KopierenToolStripMenuItem, _CutToolStripMenuItem, _EinfügenToolStripMenuItem, _ToolStripSeparator1, _DeleteToolStripMenuItem });
            _conMenu.Name = "conMenu";
            _conMenu.Size = new System.Drawing.Size(113, 108);
            // 
            // KopierenToolStripMenuItem
            // 
            _KopierenToolStripMenuItem.Image = My.Resources.Resources.CopyHS;
            _KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
            _KopierenToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            _KopierenToolStripMenuItem.Text = "*Copy";
            // 
            // CutToolStripMenuItem
            // 
            _CutToolStripMenuItem.Image = My.Resources.Resources.CutHS;
            _CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            _CutToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            _CutToolStripMenuItem.Text = "*Cut";
            _CutToolStripMenuItem.Visible = false;
            // 
            // EinfügenToolStripMenuItem
            // 
            _EinfügenToolStripMenuItem.Image = My.Resources.Resources.PasteHS;
            _EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
            _EinfügenToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            _EinfügenToolStripMenuItem.Text = "*Paste";
            _EinfügenToolStripMenuItem.Visible = false;
            // 
            // ToolStripSeparator1
            // 
            _ToolStripSeparator1.Margin = new System.Windows.Forms.Padding(5);
            _ToolStripSeparator1.Name = "ToolStripSeparator1";
            _ToolStripSeparator1.Size = new System.Drawing.Size(109, 6);
            _ToolStripSeparator1.Visible = false;
            // 
            // DeleteToolStripMenuItem
            // 
            _DeleteToolStripMenuItem.Image = My.Resources.Resources.Delete;
            _DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            _DeleteToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            _DeleteToolStripMenuItem.Text = "*Delete";
            _DeleteToolStripMenuItem.Visible = false;
            // 
            // Panel1
            // 
            _Panel1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            _Panel1.Controls.Add(_DataGridView1);
            _Panel1.Location = new System.Drawing.Point(12, 35);
            _Panel1.Name = "Panel1";
            _Panel1.Size = new System.Drawing.Size(725, 286);
            _Panel1.TabIndex = 801;
            // 
            // ComboBox1
            // 
            _ComboBox1.BackColor = System.Drawing.SystemColors.Info;
            _ComboBox1.FormattingEnabled = true;
            _ComboBox1.Location = new System.Drawing.Point(12, 8);
            _ComboBox1.Name = "ComboBox1";
            _ComboBox1.Size = new System.Drawing.Size(394, 21);
            _ComboBox1.TabIndex = 10;
            // 
            // ComboBox2
            // 
            _ComboBox2.AutoCompleteCustomSource.AddRange(new string[] { "*Feldtexte", "*Meldetexte", "*Infotexte" });
            _ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _ComboBox2.FormattingEnabled = true;
            _ComboBox2.Location = new System.Drawing.Point(447, 8);
            _ComboBox2.Name = "ComboBox2";
            _ComboBox2.Size = new System.Drawing.Size(179, 21);
            _ComboBox2.TabIndex = 30;
            // 
            // btnCancel
            // 
            _btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            _btnCancel.Image = My.Resources.Resources.btnCancel_24;
            _btnCancel.Location = new System.Drawing.Point(515, 327);
            _btnCancel.Name = "btnCancel";
            _btnCancel.Size = new System.Drawing.Size(108, 29);
            _btnCancel.TabIndex = 803;
            _btnCancel.Text = "*btnCancel";
            _btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            _btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            _btnCancel.UseVisualStyleBackColor = true;
            _btnCancel.Visible = false;
            // 
            // btnOK
            // 
            _btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            _btnOK.Image = My.Resources.Resources.btnOK_24;
            _btnOK.Location = new System.Drawing.Point(629, 327);
            _btnOK.Name = "btnOK";
            _btnOK.Size = new System.Drawing.Size(108, 29);
            _btnOK.TabIndex = 802;
            _btnOK.Text = "*btnOK";
            _btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            _btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            _btnOK.UseVisualStyleBackColor = true;
            // 
            // frmImportTexte
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            ClientSize = new System.Drawing.Size(749, 362);
            Controls.Add(_btnOK);
            Controls.Add(_btnCancel);
            Controls.Add(_ComboBox2);
            Controls.Add(_Panel1);
            Controls.Add(_TextBox1);
            Controls.Add(_ComboBox1);
            Controls.Add(_Button2);
            Controls.Add(_Button1);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MinimumSize = new System.Drawing.Size(765, 400);
            Name = "frmImportTexte";
            ShowIcon = false;
            SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            Text = "*frmImportTexte";
            ((System.ComponentModel.ISupportInitialize)_DataGridView1).EndInit();
            _conMenu.ResumeLayout(false);
            _Panel1.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }

        private System.Windows.Forms.TextBox _TextBox1;

        internal virtual System.Windows.Forms.TextBox TextBox1
        {
            get
            {
                return _TextBox1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _TextBox1 = value;
            }
        }

        private System.Windows.Forms.Button _Button2;

        internal virtual System.Windows.Forms.Button Button2
        {
            get
            {
                return _Button2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = Button2_Click;
                if (_Button2 is not null)
                {
                    _Button2.Click -= EventHandler;
                }

                _Button2 = value;
                if (_Button2 is not null)
                {
                    _Button2.Click += EventHandler;
                }
            }
        }

        private System.Windows.Forms.DataGridView _DataGridView1;

        internal virtual System.Windows.Forms.DataGridView DataGridView1
        {
            get
            {
                return _DataGridView1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var valueChanged = new System.Windows.Forms.DataGridViewCellMouseEventHandler(DataGridView1_ColumnHeaderMouseClick);
                var valueChanged1 = new System.Windows.Forms.KeyEventHandler(DataGridView1_KeyDown);
                if (_DataGridView1 is not null)
                {
                    _DataGridView1.ColumnHeaderMouseClick -= valueChanged;
                    _DataGridView1.KeyDown -= valueChanged1;
                }

                _DataGridView1 = value;
                if (_DataGridView1 is not null)
                {
                    _DataGridView1.ColumnHeaderMouseClick += valueChanged;
                    _DataGridView1.KeyDown += valueChanged1;
                }
            }
        }

        private System.Windows.Forms.Button _Button1;

        internal virtual System.Windows.Forms.Button Button1
        {
            get
            {
                return _Button1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = Button1_Click;
                if (_Button1 is not null)
                {
                    _Button1.Click -= EventHandler;
                }

                _Button1 = value;
                if (_Button1 is not null)
                {
                    _Button1.Click += EventHandler;
                }
            }
        }

        private System.Windows.Forms.ContextMenuStrip _conMenu;

        internal virtual System.Windows.Forms.ContextMenuStrip conMenu
        {
            get
            {
                return _conMenu;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _conMenu = value;
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _KopierenToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem KopierenToolStripMenuItem
        {
            get
            {
                return _KopierenToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = KopierenToolStripMenuItem_Click;
                if (_KopierenToolStripMenuItem is not null)
                {
                    _KopierenToolStripMenuItem.Click -= EventHandler;
                }

                _KopierenToolStripMenuItem = value;
                if (_KopierenToolStripMenuItem is not null)
                {
                    _KopierenToolStripMenuItem.Click += EventHandler;
                }
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _CutToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem CutToolStripMenuItem
        {
            get
            {
                return _CutToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = CutToolStripMenuItem_Click;
                if (_CutToolStripMenuItem is not null)
                {
                    _CutToolStripMenuItem.Click -= EventHandler;
                }

                _CutToolStripMenuItem = value;
                if (_CutToolStripMenuItem is not null)
                {
                    _CutToolStripMenuItem.Click += EventHandler;
                }
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _EinfügenToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem EinfügenToolStripMenuItem
        {
            get
            {
                return _EinfügenToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = EinfügenToolStripMenuItem_Click;
                if (_EinfügenToolStripMenuItem is not null)
                {
                    _EinfügenToolStripMenuItem.Click -= EventHandler;
                }

                _EinfügenToolStripMenuItem = value;
                if (_EinfügenToolStripMenuItem is not null)
                {
                    _EinfügenToolStripMenuItem.Click += EventHandler;
                }
            }
        }

        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;

        internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator1
        {
            get
            {
                return _ToolStripSeparator1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }

        private System.Windows.Forms.ToolStripMenuItem _DeleteToolStripMenuItem;

        internal virtual System.Windows.Forms.ToolStripMenuItem DeleteToolStripMenuItem
        {
            get
            {
                return _DeleteToolStripMenuItem;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = DeleteToolStripMenuItem_Click;
                if (_DeleteToolStripMenuItem is not null)
                {
                    _DeleteToolStripMenuItem.Click -= EventHandler;
                }

                _DeleteToolStripMenuItem = value;
                if (_DeleteToolStripMenuItem is not null)
                {
                    _DeleteToolStripMenuItem.Click += EventHandler;
                }
            }
        }

        private System.Windows.Forms.Panel _Panel1;

        internal virtual System.Windows.Forms.Panel Panel1
        {
            get
            {
                return _Panel1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Panel1 = value;
            }
        }

        private System.Windows.Forms.ComboBox _ComboBox1;

        internal virtual System.Windows.Forms.ComboBox ComboBox1
        {
            get
            {
                return _ComboBox1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = ComboBox1_TextChanged;
                var EventHandler1 = new System.Windows.Forms.DrawItemEventHandler(ComboBox1_DrawItem);
                EventHandler EventHandler2 = ComboBox1_SelectedIndexChanged;
                if (_ComboBox1 is not null)
                {
                    _ComboBox1.TextChanged -= EventHandler;
                    _ComboBox1.DrawItem -= EventHandler1;
                    _ComboBox1.SelectedIndexChanged -= EventHandler2;
                }

                _ComboBox1 = value;
                if (_ComboBox1 is not null)
                {
                    _ComboBox1.TextChanged += EventHandler;
                    _ComboBox1.DrawItem += EventHandler1;
                    _ComboBox1.SelectedIndexChanged += EventHandler2;
                }
            }
        }

        private System.Windows.Forms.ComboBox _ComboBox2;

        internal virtual System.Windows.Forms.ComboBox ComboBox2
        {
            get
            {
                return _ComboBox2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = ComboBox2_SelectedIndexChanged;
                if (_ComboBox2 is not null)
                {
                    _ComboBox2.SelectedIndexChanged -= EventHandler;
                }

                _ComboBox2 = value;
                if (_ComboBox2 is not null)
                {
                    _ComboBox2.SelectedIndexChanged += EventHandler;
                }
            }
        }

        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnCancel_Click;
                if (_btnCancel is not null)
                {
                    _btnCancel.Click -= EventHandler;
                }

                _btnCancel = value;
                if (_btnCancel is not null)
                {
                    _btnCancel.Click += EventHandler;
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

            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler EventHandler = btnOK_Click;
                if (_btnOK is not null)
                {
                    _btnOK.Click -= EventHandler;
                }

                _btnOK = value;
                if (_btnOK is not null)
                {
                    _btnOK.Click += EventHandler;
                }
            }
        }
    }
}
