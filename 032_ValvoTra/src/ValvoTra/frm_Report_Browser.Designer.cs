#pragma warning disable 1591

namespace ValvoTra
{
    public partial class frm_Report_Browser
    {
        #region Windows Form Designer generated code 

        /// <summary>
        ///     This call is required by the Windows Form Designer.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frm_Report_Browser));
            DGV_Parameter = new System.Windows.Forms.DataGridView();
            Column1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            Column2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            PictureBox1 = new System.Windows.Forms.PictureBox();
            TB_exportPath = new System.Windows.Forms.TextBox();
            Label3 = new System.Windows.Forms.Label();
            TabControl1 = new System.Windows.Forms.TabControl();
            TP_Vorschau = new System.Windows.Forms.TabPage();
            TP_Parameter = new System.Windows.Forms.TabPage();
            TP_DataTable = new System.Windows.Forms.TabPage();
            DGV_DataTable = new System.Windows.Forms.DataGridView();
            Column3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            Column6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            Column4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            Column7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            Column5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            TP_settings = new System.Windows.Forms.TabPage();
            btnProject = new System.Windows.Forms.Button();
            cb_exportType = new System.Windows.Forms.ComboBox();
            Label5 = new System.Windows.Forms.Label();
            TB_exportName = new System.Windows.Forms.TextBox();
            Label4 = new System.Windows.Forms.Label();
            ListBox1 = new System.Windows.Forms.ListBox();
            btnCancel = new System.Windows.Forms.Button();
            btnOK = new System.Windows.Forms.Button();
            ContextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(components);
            FrmRDLCBrowserEditwithNotepadToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            FrmRDLCBrowserEditwithVSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            Timer1 = new System.Windows.Forms.Timer(components);
            Button1 = new System.Windows.Forms.Button();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)DGV_Parameter).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
            TabControl1.SuspendLayout();
            TP_Vorschau.SuspendLayout();
            TP_Parameter.SuspendLayout();
            TP_DataTable.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)DGV_DataTable).BeginInit();
            TP_settings.SuspendLayout();
            ContextMenuStrip1.SuspendLayout();
            SuspendLayout();
            // 
            // DGV_Parameter
            // 
            DGV_Parameter.AllowUserToAddRows = false;
            DGV_Parameter.AllowUserToDeleteRows = false;
            DGV_Parameter.AllowUserToResizeRows = false;
            DGV_Parameter.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            DGV_Parameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DGV_Parameter.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { Column1, Column2 });
            DGV_Parameter.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            DGV_Parameter.Location = new System.Drawing.Point(0, 0);
            DGV_Parameter.Name = "DGV_Parameter";
            DGV_Parameter.ReadOnly = true;
            DGV_Parameter.RowHeadersVisible = false;
            DGV_Parameter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            DGV_Parameter.Size = new System.Drawing.Size(1006, 481);
            DGV_Parameter.TabIndex = 2;
            // 
            // Column1
            // 
            Column1.HeaderText = "*frm_RDLC_Browser_Parameter_Name";
            Column1.Name = "Column1";
            Column1.ReadOnly = true;
            // 
            // Column2
            // 
            Column2.HeaderText = "*frm_RDLC_Browser_Parameter_Typ";
            Column2.Name = "Column2";
            Column2.ReadOnly = true;
            // 
            // PictureBox1
            // 
            PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            PictureBox1.Location = new System.Drawing.Point(0, 0);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new System.Drawing.Size(1006, 484);
            PictureBox1.TabIndex = 8;
            PictureBox1.TabStop = false;
            // 
            // TB_exportPath
            // 
            TB_exportPath.Location = new System.Drawing.Point(14, 32);
            TB_exportPath.Name = "TB_exportPath";
            TB_exportPath.Size = new System.Drawing.Size(265, 22);
            TB_exportPath.TabIndex = 11;
            // 
            // Label3
            // 
            Label3.AutoSize = true;
            Label3.Location = new System.Drawing.Point(11, 16);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(144, 16);
            Label3.TabIndex = 12;
            Label3.Text = "*frm_RDLC_exportpath";
            // 
            // TabControl1
            // 
            TabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            TabControl1.Controls.Add(TP_Vorschau);
            TabControl1.Controls.Add(TP_Parameter);
            TabControl1.Controls.Add(TP_DataTable);
            TabControl1.Controls.Add(TP_settings);
            TabControl1.Font = new System.Drawing.Font("Microsoft Sans Serif", (float)9.75, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            TabControl1.Location = new System.Drawing.Point(242, 6);
            TabControl1.Name = "TabControl1";
            TabControl1.SelectedIndex = 0;
            TabControl1.Size = new System.Drawing.Size(1020, 516);
            TabControl1.TabIndex = 13;
            // 
            // TP_Vorschau
            // 
            TP_Vorschau.Controls.Add(PictureBox1);
            TP_Vorschau.Location = new System.Drawing.Point(4, 25);
            TP_Vorschau.Name = "TP_Vorschau";
            TP_Vorschau.Padding = new System.Windows.Forms.Padding(3);
            TP_Vorschau.Size = new System.Drawing.Size(1012, 487);
            TP_Vorschau.TabIndex = 0;
            TP_Vorschau.Text = "*frm_RDLC_Preview";
            TP_Vorschau.UseVisualStyleBackColor = true;
            // 
            // TP_Parameter
            // 
            TP_Parameter.Controls.Add(DGV_Parameter);
            TP_Parameter.Location = new System.Drawing.Point(4, 25);
            TP_Parameter.Name = "TP_Parameter";
            TP_Parameter.Padding = new System.Windows.Forms.Padding(3);
            TP_Parameter.Size = new System.Drawing.Size(1012, 487);
            TP_Parameter.TabIndex = 1;
            TP_Parameter.Text = "*frm_RDLC_Parameter";
            TP_Parameter.UseVisualStyleBackColor = true;
            // 
            // TP_DataTable
            // 
            TP_DataTable.Controls.Add(DGV_DataTable);
            TP_DataTable.Location = new System.Drawing.Point(4, 25);
            TP_DataTable.Name = "TP_DataTable";
            TP_DataTable.Size = new System.Drawing.Size(1012, 487);
            TP_DataTable.TabIndex = 2;
            TP_DataTable.Text = "*frm_RDLC_DataTable";
            TP_DataTable.UseVisualStyleBackColor = true;
            // 
            // DGV_DataTable
            // 
            DGV_DataTable.AllowDrop = true;
            DGV_DataTable.AllowUserToAddRows = false;
            DGV_DataTable.AllowUserToDeleteRows = false;
            DGV_DataTable.AllowUserToResizeRows = false;
            DGV_DataTable.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            DGV_DataTable.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            DGV_DataTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DGV_DataTable.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { Column3, Column6, Column4, Column7, Column5 });
            DGV_DataTable.Location = new System.Drawing.Point(6, 3);
            DGV_DataTable.Name = "DGV_DataTable";
            DGV_DataTable.ReadOnly = true;
            DGV_DataTable.RowHeadersVisible = false;
            DGV_DataTable.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            DGV_DataTable.Size = new System.Drawing.Size(1006, 481);
            DGV_DataTable.TabIndex = 3;
            // 
            // Column3
            // 
            Column3.HeaderText = "*frm_RDLC_Browser_DT_Source";
            Column3.Name = "Column3";
            Column3.ReadOnly = true;
            Column3.Width = 231;
            // 
            // Column6
            // 
            Column6.HeaderText = "*frm_RDLC_Browser_DT_LINK";
            Column6.Name = "Column6";
            Column6.ReadOnly = true;
            Column6.Width = 216;
            // 
            // Column4
            // 
            Column4.HeaderText = "*frm_RDLC_Browser_DT_FieldNAME";
            Column4.Name = "Column4";
            Column4.ReadOnly = true;
            Column4.Width = 257;
            // 
            // Column7
            // 
            Column7.HeaderText = "*frm_RDLC_Browser_DT_LINK_FieldName";
            Column7.Name = "Column7";
            Column7.ReadOnly = true;
            Column7.Width = 290;
            // 
            // Column5
            // 
            Column5.HeaderText = "*frm_RDLC_Browser_DT_TYP";
            Column5.Name = "Column5";
            Column5.ReadOnly = true;
            Column5.Visible = false;
            Column5.Width = 215;
            // 
            // TP_settings
            // 
            TP_settings.Controls.Add(btnProject);
            TP_settings.Controls.Add(cb_exportType);
            TP_settings.Controls.Add(Label5);
            TP_settings.Controls.Add(TB_exportName);
            TP_settings.Controls.Add(Label4);
            TP_settings.Controls.Add(TB_exportPath);
            TP_settings.Controls.Add(Label3);
            TP_settings.Location = new System.Drawing.Point(4, 25);
            TP_settings.Name = "TP_settings";
            TP_settings.Size = new System.Drawing.Size(1012, 487);
            TP_settings.TabIndex = 3;
            TP_settings.Text = "*frm_RDLC_Settings";
            TP_settings.UseVisualStyleBackColor = true;
            // 
            // btnProject
            // 
            btnProject.Location = new System.Drawing.Point(285, 32);
            btnProject.Name = "btnProject";
            btnProject.Size = new System.Drawing.Size(36, 22);
            btnProject.TabIndex = 17;
            btnProject.Text = "...";
            btnProject.UseVisualStyleBackColor = true;
            // 
            // cb_exportType
            // 
            cb_exportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cb_exportType.FormattingEnabled = true;
            cb_exportType.Location = new System.Drawing.Point(14, 125);
            cb_exportType.Name = "cb_exportType";
            cb_exportType.Size = new System.Drawing.Size(241, 24);
            cb_exportType.TabIndex = 16;
            // 
            // Label5
            // 
            Label5.AutoSize = true;
            Label5.Location = new System.Drawing.Point(11, 109);
            Label5.Name = "Label5";
            Label5.Size = new System.Drawing.Size(150, 16);
            Label5.TabIndex = 15;
            Label5.Text = "*frm_RDLC_exportType";
            // 
            // TB_exportName
            // 
            TB_exportName.Location = new System.Drawing.Point(14, 72);
            TB_exportName.Name = "TB_exportName";
            TB_exportName.Size = new System.Drawing.Size(265, 22);
            TB_exportName.TabIndex = 13;
            // 
            // Label4
            // 
            Label4.AutoSize = true;
            Label4.Location = new System.Drawing.Point(11, 56);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(152, 16);
            Label4.TabIndex = 14;
            Label4.Text = "*frm_RDLC_exportname";
            // 
            // ListBox1
            // 
            ListBox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            ListBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", (float)12, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            ListBox1.FormattingEnabled = true;
            ListBox1.ItemHeight = 20;
            ListBox1.Location = new System.Drawing.Point(12, 12);
            ListBox1.Name = "ListBox1";
            ListBox1.Size = new System.Drawing.Size(224, 524);
            ListBox1.TabIndex = 14;
            // 
            // btnCancel
            // 
            btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new System.Drawing.Point(1150, 528);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(108, 29);
            btnCancel.TabIndex = 16;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(976, 528);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(108, 29);
            btnOK.TabIndex = 15;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // ContextMenuStrip1
            // 
            ContextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { FrmRDLCBrowserEditwithNotepadToolStripMenuItem, FrmRDLCBrowserEditwithVSToolStripMenuItem });
            ContextMenuStrip1.Name = "ContextMenuStrip1";
            ContextMenuStrip1.Size = new System.Drawing.Size(284, 48);
            // 
            // FrmRDLCBrowserEditwithNotepadToolStripMenuItem
            // 
            FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Name = "FrmRDLCBrowserEditwithNotepadToolStripMenuItem";
            FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Size = new System.Drawing.Size(283, 22);
            FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Text = "*frm_RDLC_Browser_Edit_with_Notepad";
            // 
            // FrmRDLCBrowserEditwithVSToolStripMenuItem
            // 
            FrmRDLCBrowserEditwithVSToolStripMenuItem.Enabled = false;
            FrmRDLCBrowserEditwithVSToolStripMenuItem.Name = "FrmRDLCBrowserEditwithVSToolStripMenuItem";
            FrmRDLCBrowserEditwithVSToolStripMenuItem.Size = new System.Drawing.Size(283, 22);
            FrmRDLCBrowserEditwithVSToolStripMenuItem.Text = "*frm_RDLC_Browser_Edit_with_VS";
            // 
            // Button1
            // 
            Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            Button1.Location = new System.Drawing.Point(246, 529);
            Button1.Name = "Button1";
            Button1.Size = new System.Drawing.Size(154, 28);
            Button1.TabIndex = 17;
            Button1.Text = "*frmScriptEditor_Main_Edit_All";
            Button1.UseVisualStyleBackColor = true;
            // 
            // DataGridViewTextBoxColumn1
            // 
            DataGridViewTextBoxColumn1.HeaderText = "Name";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewTextBoxColumn2.HeaderText = "Typ";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn3
            // 
            DataGridViewTextBoxColumn3.HeaderText = "*frm_RDLC_Browser_DT_Source";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            DataGridViewTextBoxColumn3.ReadOnly = true;
            DataGridViewTextBoxColumn3.Width = 190;
            // 
            // DataGridViewTextBoxColumn4
            // 
            DataGridViewTextBoxColumn4.HeaderText = "*frm_RDLC_Browser_DT_NAME";
            DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            DataGridViewTextBoxColumn4.ReadOnly = true;
            DataGridViewTextBoxColumn4.Width = 187;
            // 
            // DataGridViewTextBoxColumn5
            // 
            DataGridViewTextBoxColumn5.HeaderText = "*frm_RDLC_Browser_DT_TYP";
            DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            DataGridViewTextBoxColumn5.ReadOnly = true;
            DataGridViewTextBoxColumn5.Width = 177;
            // 
            // DataGridViewTextBoxColumn6
            // 
            DataGridViewTextBoxColumn6.HeaderText = "*frm_RDLC_Browser_DT_LINK";
            DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6";
            DataGridViewTextBoxColumn6.ReadOnly = true;
            DataGridViewTextBoxColumn6.Width = 180;
            // 
            // DataGridViewTextBoxColumn7
            // 
            DataGridViewTextBoxColumn7.HeaderText = "*frm_RDLC_Browser_DT_TYP";
            DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7";
            DataGridViewTextBoxColumn7.Width = 177;
            // 
            // frm_Report_Browser
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(1271, 566);
            Controls.Add(Button1);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(ListBox1);
            Controls.Add(TabControl1);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "frm_Report_Browser";
            Text = "*frm_RDLC_Browser";
            ((System.ComponentModel.ISupportInitialize)DGV_Parameter).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
            TabControl1.ResumeLayout(false);
            TP_Vorschau.ResumeLayout(false);
            TP_Parameter.ResumeLayout(false);
            TP_DataTable.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)DGV_DataTable).EndInit();
            TP_settings.ResumeLayout(false);
            TP_settings.PerformLayout();
            ContextMenuStrip1.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion
    }
}
#pragma warning restore 1591
