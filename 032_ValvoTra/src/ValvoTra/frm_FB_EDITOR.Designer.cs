namespace ValvoTra
{
	public partial class frm_FB_EDITOR : System.Windows.Forms.Form
	{
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frm_FB_EDITOR));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle13 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle14 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle15 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle16 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle17 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle18 = new System.Windows.Forms.DataGridViewCellStyle();
            this.SplitContainer1 = new System.Windows.Forms.SplitContainer();
            this.dgv_FB_List = new System.Windows.Forms.DataGridView();
            this.ContextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.FBManagerNEUAnlegenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBManagerDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBManagerCopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBManagerPasteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FieldchangePVToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBINParameterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFGruppeToolStripMenuItem_IN = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFPVToolStripMenuItem_IN = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFOffsetToolStripMenuItem_IN = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
            this.FieldchangePVAutoToolStripMenuItem_IN = new System.Windows.Forms.ToolStripMenuItem();
            this.FieldchangePVBitStructureToolStripMenuItem_IN = new System.Windows.Forms.ToolStripMenuItem();
            this.CommunicationPVMoveToolStripMenuItem_IN = new System.Windows.Forms.ToolStripMenuItem();
            this.FBOUTParameterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFGruppeToolStripMenuItem_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFPVToolStripMenuItem_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFOffsetToolStripMenuItem_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.FieldchangePVAutoToolStripMenuItem_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.FieldchangePVBitStructureToolStripMenuItem_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.CommunicationPVMoveToolStripMenuItem_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.FBINOUTParameterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFGruppeToolStripMenuItem_IN_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFPVToolStripMenuItem_IN_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.VDFOffsetToolStripMenuItem_IN_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.FieldchangePVAutoToolStripMenuItem_IN_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.FieldchangePVBitStructureToolStripMenuItem_IN_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.CommunicationPVMoveToolStripMenuItem_IN_OUT = new System.Windows.Forms.ToolStripMenuItem();
            this.MenuStrip1 = new System.Windows.Forms.MenuStrip();
            this.FBToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ZuordnenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.ZuordnungAufhebenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBManagerCopyToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.FBManagerPasteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.FBNummerierenToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.FBIMPORTToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBManagerPrintToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.FBClosewindowToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBHELPToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBHelpMainToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBHelpFBDetailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.NeuToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.SAVEToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.DruckenToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.AusschneidenToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.KopierenToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.EinfügenToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.HilfeToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.ToolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.FB_PrivateDescription = new System.Windows.Forms.ToolStripTextBox();
            this.ToolStripLabel_Bezeichnung = new System.Windows.Forms.ToolStripLabel();
            this.ToolStripSeparator12 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripButton_VDF = new System.Windows.Forms.ToolStripButton();
            this.ToolStrip_VDF_gleich_eins = new System.Windows.Forms.ToolStripLabel();
            this.ToolStripTextBox_VDF = new System.Windows.Forms.ToolStripTextBox();
            this.BedingungToolStripCombo = new System.Windows.Forms.ToolStripComboBox();
            this.ToolStripLabel_FBNR = new System.Windows.Forms.ToolStripLabel();
            this.ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.Label1 = new System.Windows.Forms.Label();
            this.PictureBox1 = new System.Windows.Forms.PictureBox();
            this.TextBox1 = new System.Windows.Forms.TextBox();
            this.Timer1 = new System.Windows.Forms.Timer(this.components);
            this.FB_Nr1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.FB_Description1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.FB_Name1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.FB_Trigger1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.FB_INPUT_1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.FB_Kategorie = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();

            this.SplitContainer1.Panel1.SuspendLayout();
            this.SplitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.dgv_FB_List).BeginInit();
            this.ContextMenuStrip1.SuspendLayout();
            this.MenuStrip1.SuspendLayout();
            this.ToolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).BeginInit();
            this.SuspendLayout();
            // 
            // SplitContainer1
            // 
            this.SplitContainer1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.SplitContainer1.Location = new System.Drawing.Point(1, 66);
            this.SplitContainer1.Name = "SplitContainer1";
            // 
            // SplitContainer1.Panel1
            // 
            this.SplitContainer1.Panel1.Controls.Add(this.dgv_FB_List);
            // 
            // SplitContainer1.Panel2
            // 
            this.SplitContainer1.Panel2.AutoScroll = true;
            this.SplitContainer1.Panel2.AutoScrollMinSize = new System.Drawing.Size(10, 10);
            this.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(250, 250, 220);
            this.SplitContainer1.Size = new System.Drawing.Size(1182, 536);
            this.SplitContainer1.SplitterDistance = 533;
            this.SplitContainer1.SplitterWidth = 10;
            this.SplitContainer1.TabIndex = 1;
            // 
            // dgv_FB_List
            // 
            this.dgv_FB_List.AllowDrop = true;
            this.dgv_FB_List.AllowUserToAddRows = false;
            this.dgv_FB_List.AllowUserToDeleteRows = false;
            this.dgv_FB_List.AllowUserToResizeRows = false;
            this.dgv_FB_List.BackgroundColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.dgv_FB_List.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised;
            this.dgv_FB_List.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgv_FB_List.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgv_FB_List.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgv_FB_List.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.FB_Nr1,
            this.FB_Description1,
            this.FB_Name1,
            this.FB_Trigger1,
            this.FB_INPUT_1,
            this.FB_Kategorie});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(0, 114, 188);
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgv_FB_List.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgv_FB_List.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgv_FB_List.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgv_FB_List.Location = new System.Drawing.Point(0, 0);
            this.dgv_FB_List.MultiSelect = false;
            this.dgv_FB_List.Name = "dgv_FB_List";
            this.dgv_FB_List.ReadOnly = true;
            this.dgv_FB_List.RowHeadersVisible = false;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.dgv_FB_List.RowsDefaultCellStyle = dataGridViewCellStyle3;
            this.dgv_FB_List.RowTemplate.Height = 17;
            this.dgv_FB_List.RowTemplate.ReadOnly = true;
            this.dgv_FB_List.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgv_FB_List.ShowCellToolTips = false;
            this.dgv_FB_List.Size = new System.Drawing.Size(529, 532);
            this.dgv_FB_List.TabIndex = 3;
            // 
            // FB_Nr1
            // 
            this.FB_Nr1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.FB_Nr1.DefaultCellStyle = dataGridViewCellStyle4;
            this.FB_Nr1.FillWeight = 45.53069f;
            this.FB_Nr1.HeaderText = "*dgvHeader_Nr";
            this.FB_Nr1.Name = "FB_Nr1";
            this.FB_Nr1.ReadOnly = true;
            this.FB_Nr1.Width = 53;
            // 
            // FB_Description1
            // 
            this.FB_Description1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.FB_Description1.DefaultCellStyle = dataGridViewCellStyle5;
            this.FB_Description1.FillWeight = 133.8602f;
            this.FB_Description1.HeaderText = "*FB_Description_Private";
            this.FB_Description1.Name = "FB_Description1";
            this.FB_Description1.ReadOnly = true;
            this.FB_Description1.Width = 200;
            // 
            // FB_Name1
            // 
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.FB_Name1.DefaultCellStyle = dataGridViewCellStyle6;
            this.FB_Name1.HeaderText = "*FB";
            this.FB_Name1.Name = "FB_Name1";
            this.FB_Name1.ReadOnly = true;
            this.FB_Name1.Width = 80;
            // 
            // FB_Trigger1
            // 
            dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.FB_Trigger1.DefaultCellStyle = dataGridViewCellStyle7;
            this.FB_Trigger1.HeaderText = "*FB_Trigger";
            this.FB_Trigger1.Name = "FB_Trigger1";
            this.FB_Trigger1.ReadOnly = true;
            this.FB_Trigger1.Width = 200;
            // 
            // FB_INPUT_1
            // 
            dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.FB_INPUT_1.DefaultCellStyle = dataGridViewCellStyle8;
            this.FB_INPUT_1.HeaderText = "*FB_INPUT_1";
            this.FB_INPUT_1.Name = "FB_INPUT_1";
            this.FB_INPUT_1.ReadOnly = true;
            // 
            // FB_Kategorie
            // 
            this.FB_Kategorie.HeaderText = "*FB_Category";
            this.FB_Kategorie.Name = "FB_Kategorie";
            this.FB_Kategorie.ReadOnly = true;
            // 
            // ContextMenuStrip1
            // 
            this.ContextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FBManagerNEUAnlegenToolStripMenuItem,
            this.FBManagerDeleteToolStripMenuItem,
            this.FBManagerCopyToolStripMenuItem,
            this.FBManagerPasteToolStripMenuItem,
            this.FieldchangePVToolStripMenuItem});
            this.ContextMenuStrip1.Name = "ContextMenuStrip1";
            this.ContextMenuStrip1.Size = new System.Drawing.Size(222, 114);
            // 
            // FBManagerNEUAnlegenToolStripMenuItem
            // 
            this.FBManagerNEUAnlegenToolStripMenuItem.Name = "FBManagerNEUAnlegenToolStripMenuItem";
            this.FBManagerNEUAnlegenToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBManagerNEUAnlegenToolStripMenuItem.Text = "*FB_Manager_NEU_Anlegen";
            this.FBManagerNEUAnlegenToolStripMenuItem.Visible = false;
            // 
            // FBManagerDeleteToolStripMenuItem
            // 
            this.FBManagerDeleteToolStripMenuItem.Name = "FBManagerDeleteToolStripMenuItem";
            this.FBManagerDeleteToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBManagerDeleteToolStripMenuItem.Text = "*FB_Manager_Delete";
            // 
            // FBManagerCopyToolStripMenuItem
            // 
            this.FBManagerCopyToolStripMenuItem.Name = "FBManagerCopyToolStripMenuItem";
            this.FBManagerCopyToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBManagerCopyToolStripMenuItem.Text = "*FB_Manager_Copy";
            // 
            // FBManagerPasteToolStripMenuItem
            // 
            this.FBManagerPasteToolStripMenuItem.Name = "FBManagerPasteToolStripMenuItem";
            this.FBManagerPasteToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBManagerPasteToolStripMenuItem.Text = "*FB_Manager_Paste";
            this.FBManagerPasteToolStripMenuItem.Visible = false;
            // 
            // FieldchangePVToolStripMenuItem
            // 
            this.FieldchangePVToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FBINParameterToolStripMenuItem,
            this.FBOUTParameterToolStripMenuItem,
            this.FBINOUTParameterToolStripMenuItem});
            this.FieldchangePVToolStripMenuItem.Name = "FieldchangePVToolStripMenuItem";
            this.FieldchangePVToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FieldchangePVToolStripMenuItem.Text = "*field_changePV";
            // 
            // FBINParameterToolStripMenuItem
            // 
            this.FBINParameterToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.VDFGruppeToolStripMenuItem_IN,
            this.VDFPVToolStripMenuItem_IN,
            this.VDFOffsetToolStripMenuItem_IN,
            this.ToolStripSeparator9,
            this.FieldchangePVAutoToolStripMenuItem_IN,
            this.FieldchangePVBitStructureToolStripMenuItem_IN,
            this.CommunicationPVMoveToolStripMenuItem_IN});
            this.FBINParameterToolStripMenuItem.Name = "FBINParameterToolStripMenuItem";
            this.FBINParameterToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
            this.FBINParameterToolStripMenuItem.Text = "*FB_IN_Parameter";
            // 
            // VDFGruppeToolStripMenuItem_IN
            // 
            this.VDFGruppeToolStripMenuItem_IN.Name = "VDFGruppeToolStripMenuItem_IN";
            this.VDFGruppeToolStripMenuItem_IN.Size = new System.Drawing.Size(227, 22);
            this.VDFGruppeToolStripMenuItem_IN.Text = "*VDFGruppe";
            // 
            // VDFPVToolStripMenuItem_IN
            // 
            this.VDFPVToolStripMenuItem_IN.Name = "VDFPVToolStripMenuItem_IN";
            this.VDFPVToolStripMenuItem_IN.Size = new System.Drawing.Size(227, 22);
            this.VDFPVToolStripMenuItem_IN.Text = "*VDFPV";
            // 
            // VDFOffsetToolStripMenuItem_IN
            // 
            this.VDFOffsetToolStripMenuItem_IN.Name = "VDFOffsetToolStripMenuItem_IN";
            this.VDFOffsetToolStripMenuItem_IN.Size = new System.Drawing.Size(227, 22);
            this.VDFOffsetToolStripMenuItem_IN.Text = "*VDFOffset";
            // 
            // ToolStripSeparator9
            // 
            this.ToolStripSeparator9.Name = "ToolStripSeparator9";
            this.ToolStripSeparator9.Size = new System.Drawing.Size(224, 6);
            // 
            // FieldchangePVAutoToolStripMenuItem_IN
            // 
            this.FieldchangePVAutoToolStripMenuItem_IN.Name = "FieldchangePVAutoToolStripMenuItem_IN";
            this.FieldchangePVAutoToolStripMenuItem_IN.Size = new System.Drawing.Size(227, 22);
            this.FieldchangePVAutoToolStripMenuItem_IN.Text = "*field_changePV_Auto";
            // 
            // FieldchangePVBitStructureToolStripMenuItem_IN
            // 
            this.FieldchangePVBitStructureToolStripMenuItem_IN.Name = "FieldchangePVBitStructureToolStripMenuItem_IN";
            this.FieldchangePVBitStructureToolStripMenuItem_IN.Size = new System.Drawing.Size(227, 22);
            this.FieldchangePVBitStructureToolStripMenuItem_IN.Text = "*field_changePV_BitStructure";
            // 
            // CommunicationPVMoveToolStripMenuItem_IN
            // 
            this.CommunicationPVMoveToolStripMenuItem_IN.Name = "CommunicationPVMoveToolStripMenuItem_IN";
            this.CommunicationPVMoveToolStripMenuItem_IN.Size = new System.Drawing.Size(227, 22);
            this.CommunicationPVMoveToolStripMenuItem_IN.Text = "*Communication_PV_Move";
            // 
            // FBOUTParameterToolStripMenuItem
            // 
            this.FBOUTParameterToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.VDFGruppeToolStripMenuItem_OUT,
            this.VDFPVToolStripMenuItem_OUT,
            this.VDFOffsetToolStripMenuItem_OUT,
            this.ToolStripSeparator8,
            this.FieldchangePVAutoToolStripMenuItem_OUT,
            this.FieldchangePVBitStructureToolStripMenuItem_OUT,
            this.CommunicationPVMoveToolStripMenuItem_OUT});
            this.FBOUTParameterToolStripMenuItem.Name = "FBOUTParameterToolStripMenuItem";
            this.FBOUTParameterToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
            this.FBOUTParameterToolStripMenuItem.Text = "*FB_OUT_Parameter";
            // 
            // VDFGruppeToolStripMenuItem_OUT
            // 
            this.VDFGruppeToolStripMenuItem_OUT.Name = "VDFGruppeToolStripMenuItem_OUT";
            this.VDFGruppeToolStripMenuItem_OUT.Size = new System.Drawing.Size(227, 22);
            this.VDFGruppeToolStripMenuItem_OUT.Text = "*VDFGruppe";
            // 
            // VDFPVToolStripMenuItem_OUT
            // 
            this.VDFPVToolStripMenuItem_OUT.Name = "VDFPVToolStripMenuItem_OUT";
            this.VDFPVToolStripMenuItem_OUT.Size = new System.Drawing.Size(227, 22);
            this.VDFPVToolStripMenuItem_OUT.Text = "*VDFPV";
            // 
            // VDFOffsetToolStripMenuItem_OUT
            // 
            this.VDFOffsetToolStripMenuItem_OUT.Name = "VDFOffsetToolStripMenuItem_OUT";
            this.VDFOffsetToolStripMenuItem_OUT.Size = new System.Drawing.Size(227, 22);
            this.VDFOffsetToolStripMenuItem_OUT.Text = "*VDFOffset";
            // 
            // ToolStripSeparator8
            // 
            this.ToolStripSeparator8.Name = "ToolStripSeparator8";
            this.ToolStripSeparator8.Size = new System.Drawing.Size(224, 6);
            // 
            // FieldchangePVAutoToolStripMenuItem_OUT
            // 
            this.FieldchangePVAutoToolStripMenuItem_OUT.Name = "FieldchangePVAutoToolStripMenuItem_OUT";
            this.FieldchangePVAutoToolStripMenuItem_OUT.Size = new System.Drawing.Size(227, 22);
            this.FieldchangePVAutoToolStripMenuItem_OUT.Text = "*field_changePV_Auto";
            // 
            // FieldchangePVBitStructureToolStripMenuItem_OUT
            // 
            this.FieldchangePVBitStructureToolStripMenuItem_OUT.Name = "FieldchangePVBitStructureToolStripMenuItem_OUT";
            this.FieldchangePVBitStructureToolStripMenuItem_OUT.Size = new System.Drawing.Size(227, 22);
            this.FieldchangePVBitStructureToolStripMenuItem_OUT.Text = "*field_changePV_BitStructure";
            // 
            // CommunicationPVMoveToolStripMenuItem_OUT
            // 
            this.CommunicationPVMoveToolStripMenuItem_OUT.Name = "CommunicationPVMoveToolStripMenuItem_OUT";
            this.CommunicationPVMoveToolStripMenuItem_OUT.Size = new System.Drawing.Size(227, 22);
            this.CommunicationPVMoveToolStripMenuItem_OUT.Text = "*Communication_PV_Move";
            // 
            // FBINOUTParameterToolStripMenuItem
            // 
            this.FBINOUTParameterToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.VDFGruppeToolStripMenuItem_IN_OUT,
            this.VDFPVToolStripMenuItem_IN_OUT,
            this.VDFOffsetToolStripMenuItem_IN_OUT,
            this.ToolStripSeparator6,
            this.FieldchangePVAutoToolStripMenuItem_IN_OUT,
            this.FieldchangePVBitStructureToolStripMenuItem_IN_OUT,
            this.CommunicationPVMoveToolStripMenuItem_IN_OUT});
            this.FBINOUTParameterToolStripMenuItem.Name = "FBINOUTParameterToolStripMenuItem";
            this.FBINOUTParameterToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
            this.FBINOUTParameterToolStripMenuItem.Text = "*FB_IN_OUT_Parameter";
            // 
            // VDFGruppeToolStripMenuItem_IN_OUT
            // 
            this.VDFGruppeToolStripMenuItem_IN_OUT.Name = "VDFGruppeToolStripMenuItem_IN_OUT";
            this.VDFGruppeToolStripMenuItem_IN_OUT.Size = new System.Drawing.Size(227, 22);
            this.VDFGruppeToolStripMenuItem_IN_OUT.Text = "*VDFGruppe";
            // 
            // VDFPVToolStripMenuItem_IN_OUT
            // 
            this.VDFPVToolStripMenuItem_IN_OUT.Name = "VDFPVToolStripMenuItem_IN_OUT";
            this.VDFPVToolStripMenuItem_IN_OUT.Size = new System.Drawing.Size(227, 22);
            this.VDFPVToolStripMenuItem_IN_OUT.Text = "*VDFPV";
            // 
            // VDFOffsetToolStripMenuItem_IN_OUT
            // 
            this.VDFOffsetToolStripMenuItem_IN_OUT.Name = "VDFOffsetToolStripMenuItem_IN_OUT";
            this.VDFOffsetToolStripMenuItem_IN_OUT.Size = new System.Drawing.Size(227, 22);
            this.VDFOffsetToolStripMenuItem_IN_OUT.Text = "*VDFOffset";
            // 
            // ToolStripSeparator6
            // 
            this.ToolStripSeparator6.Name = "ToolStripSeparator6";
            this.ToolStripSeparator6.Size = new System.Drawing.Size(224, 6);
            // 
            // FieldchangePVAutoToolStripMenuItem_IN_OUT
            // 
            this.FieldchangePVAutoToolStripMenuItem_IN_OUT.Name = "FieldchangePVAutoToolStripMenuItem_IN_OUT";
            this.FieldchangePVAutoToolStripMenuItem_IN_OUT.Size = new System.Drawing.Size(227, 22);
            this.FieldchangePVAutoToolStripMenuItem_IN_OUT.Text = "*field_changePV_Auto";
            // 
            // FieldchangePVBitStructureToolStripMenuItem_IN_OUT
            // 
            this.FieldchangePVBitStructureToolStripMenuItem_IN_OUT.Name = "FieldchangePVBitStructureToolStripMenuItem_IN_OUT";
            this.FieldchangePVBitStructureToolStripMenuItem_IN_OUT.Size = new System.Drawing.Size(227, 22);
            this.FieldchangePVBitStructureToolStripMenuItem_IN_OUT.Text = "*field_changePV_BitStructure";
            // 
            // CommunicationPVMoveToolStripMenuItem_IN_OUT
            // 
            this.CommunicationPVMoveToolStripMenuItem_IN_OUT.Name = "CommunicationPVMoveToolStripMenuItem_IN_OUT";
            this.CommunicationPVMoveToolStripMenuItem_IN_OUT.Size = new System.Drawing.Size(227, 22);
            this.CommunicationPVMoveToolStripMenuItem_IN_OUT.Text = "*Communication_PV_Move";
            // 
            // MenuStrip1
            // 
            this.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.MenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FBToolStripMenuItem,
            this.FBHELPToolStripMenuItem});
            this.MenuStrip1.Location = new System.Drawing.Point(0, 0);
            this.MenuStrip1.Name = "MenuStrip1";
            this.MenuStrip1.Size = new System.Drawing.Size(1183, 24);
            this.MenuStrip1.TabIndex = 5;
            this.MenuStrip1.Text = "MenuStrip1";
            // 
            // FBToolStripMenuItem
            // 
            this.FBToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ZuordnenToolStripMenuItem,
            this.ToolStripSeparator1,
            this.ZuordnungAufhebenToolStripMenuItem,
            this.FBManagerCopyToolStripMenuItem1,
            this.FBManagerPasteToolStripMenuItem1,
            this.ToolStripSeparator2,
            this.FBNummerierenToolStripMenuItem1,
            this.FBIMPORTToolStripMenuItem,
            this.FBManagerPrintToolStripMenuItem,
            this.ToolStripSeparator4,
            this.FBClosewindowToolStripMenuItem});
            this.FBToolStripMenuItem.Name = "FBToolStripMenuItem";
            this.FBToolStripMenuItem.Size = new System.Drawing.Size(37, 20);
            this.FBToolStripMenuItem.Text = "*FB";
            // 
            // ZuordnenToolStripMenuItem
            // 
            this.ZuordnenToolStripMenuItem.Name = "ZuordnenToolStripMenuItem";
            this.ZuordnenToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.ZuordnenToolStripMenuItem.Text = "*FB_Manager_NEU_Anlegen";
            // 
            // ToolStripSeparator1
            // 
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new System.Drawing.Size(218, 6);
            // 
            // ZuordnungAufhebenToolStripMenuItem
            // 
            this.ZuordnungAufhebenToolStripMenuItem.Name = "ZuordnungAufhebenToolStripMenuItem";
            this.ZuordnungAufhebenToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.ZuordnungAufhebenToolStripMenuItem.Text = "*FB_Manager_Delete";
            // 
            // FBManagerCopyToolStripMenuItem1
            // 
            this.FBManagerCopyToolStripMenuItem1.Name = "FBManagerCopyToolStripMenuItem1";
            this.FBManagerCopyToolStripMenuItem1.Size = new System.Drawing.Size(221, 22);
            this.FBManagerCopyToolStripMenuItem1.Text = "*FB_Manager_Copy";
            // 
            // FBManagerPasteToolStripMenuItem1
            // 
            this.FBManagerPasteToolStripMenuItem1.Name = "FBManagerPasteToolStripMenuItem1";
            this.FBManagerPasteToolStripMenuItem1.Size = new System.Drawing.Size(221, 22);
            this.FBManagerPasteToolStripMenuItem1.Text = "*FB_Manager_Paste";
            this.FBManagerPasteToolStripMenuItem1.Visible = false;
            // 
            // ToolStripSeparator2
            // 
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(218, 6);
            // 
            // FBNummerierenToolStripMenuItem1
            // 
            this.FBNummerierenToolStripMenuItem1.Name = "FBNummerierenToolStripMenuItem1";
            this.FBNummerierenToolStripMenuItem1.Size = new System.Drawing.Size(221, 22);
            this.FBNummerierenToolStripMenuItem1.Text = "*FB_Nummerieren";
            // 
            // FBIMPORTToolStripMenuItem
            // 
            this.FBIMPORTToolStripMenuItem.Name = "FBIMPORTToolStripMenuItem";
            this.FBIMPORTToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBIMPORTToolStripMenuItem.Text = "*FB_IMPORT";
            // 
            // FBManagerPrintToolStripMenuItem
            // 
            this.FBManagerPrintToolStripMenuItem.Enabled = false;
            this.FBManagerPrintToolStripMenuItem.Name = "FBManagerPrintToolStripMenuItem";
            this.FBManagerPrintToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBManagerPrintToolStripMenuItem.Text = "*FB_Manager_Print";
            this.FBManagerPrintToolStripMenuItem.Visible = false;
            // 
            // ToolStripSeparator4
            // 
            this.ToolStripSeparator4.Name = "ToolStripSeparator4";
            this.ToolStripSeparator4.Size = new System.Drawing.Size(218, 6);
            // 
            // FBClosewindowToolStripMenuItem
            // 
            this.FBClosewindowToolStripMenuItem.Name = "FBClosewindowToolStripMenuItem";
            this.FBClosewindowToolStripMenuItem.Size = new System.Drawing.Size(221, 22);
            this.FBClosewindowToolStripMenuItem.Text = "*FB_Close_window";
            // 
            // FBHELPToolStripMenuItem
            // 
            this.FBHELPToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FBHelpMainToolStripMenuItem,
            this.FBHelpFBDetailToolStripMenuItem});
            this.FBHELPToolStripMenuItem.Name = "FBHELPToolStripMenuItem";
            this.FBHELPToolStripMenuItem.Size = new System.Drawing.Size(70, 20);
            this.FBHELPToolStripMenuItem.Text = "*FB_HELP";
            // 
            // FBHelpMainToolStripMenuItem
            // 
            this.FBHelpMainToolStripMenuItem.Name = "FBHelpMainToolStripMenuItem";
            this.FBHelpMainToolStripMenuItem.Size = new System.Drawing.Size(175, 22);
            this.FBHelpMainToolStripMenuItem.Text = "*FB_Help_Main";
            // 
            // FBHelpFBDetailToolStripMenuItem
            // 
            this.FBHelpFBDetailToolStripMenuItem.Name = "FBHelpFBDetailToolStripMenuItem";
            this.FBHelpFBDetailToolStripMenuItem.Size = new System.Drawing.Size(175, 22);
            this.FBHelpFBDetailToolStripMenuItem.Text = "*FB_Help_FB_Detail";
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.BackgroundImage = global::ValvoTra.My.Resources.Resources.Symbolleiste_Verlauf;
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.ImageScalingSize = new System.Drawing.Size(32, 32);
            this.ToolStrip1.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.NeuToolStripButton,
            this.SAVEToolStripButton,
            this.DruckenToolStripButton,
            this.toolStripSeparator,
            this.AusschneidenToolStripButton,
            this.KopierenToolStripButton,
            this.EinfügenToolStripButton,
            this.ToolStripSeparator5,
            this.HilfeToolStripButton,
            this.ToolStripSeparator7,
            this.FB_PrivateDescription,
            this.ToolStripLabel_Bezeichnung,
            this.ToolStripSeparator12,
            this.ToolStripButton_VDF,
            this.ToolStrip_VDF_gleich_eins,
            this.ToolStripTextBox_VDF,
            this.BedingungToolStripCombo,
            this.ToolStripLabel_FBNR,
            this.ToolStripSeparator3,
            this.ToolStripButton1});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 24);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Size = new System.Drawing.Size(1183, 39);
            this.ToolStrip1.TabIndex = 6;
            this.ToolStrip1.Text = "ToolStrip1";
            // 
            // NeuToolStripButton
            // 
            this.NeuToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.NeuToolStripButton.Image = (System.Drawing.Image)resources.GetObject("NeuToolStripButton.Image");
            this.NeuToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.NeuToolStripButton.Name = "NeuToolStripButton";
            this.NeuToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.NeuToolStripButton.Text = "*frmScriptEditor_Main_Script_New";
            this.NeuToolStripButton.ToolTipText = "*frmScriptEditor_Main_Script_New";
            // 
            // SAVEToolStripButton
            // 
            this.SAVEToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.SAVEToolStripButton.Image = (System.Drawing.Image)resources.GetObject("SAVEToolStripButton.Image");
            this.SAVEToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.SAVEToolStripButton.Name = "SAVEToolStripButton";
            this.SAVEToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.SAVEToolStripButton.Text = "*Project_Save";
            this.SAVEToolStripButton.Visible = false;
            // 
            // DruckenToolStripButton
            // 
            this.DruckenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.DruckenToolStripButton.Enabled = false;
            this.DruckenToolStripButton.Image = (System.Drawing.Image)resources.GetObject("DruckenToolStripButton.Image");
            this.DruckenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.DruckenToolStripButton.Name = "DruckenToolStripButton";
            this.DruckenToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.DruckenToolStripButton.Text = "&Drucken";
            this.DruckenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Script_Print";
            this.DruckenToolStripButton.Visible = false;
            // 
            // toolStripSeparator
            // 
            this.toolStripSeparator.Name = "toolStripSeparator";
            this.toolStripSeparator.Size = new System.Drawing.Size(6, 39);
            // 
            // AusschneidenToolStripButton
            // 
            this.AusschneidenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.AusschneidenToolStripButton.Image = (System.Drawing.Image)resources.GetObject("AusschneidenToolStripButton.Image");
            this.AusschneidenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton";
            this.AusschneidenToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.AusschneidenToolStripButton.Text = "&Ausschneiden";
            this.AusschneidenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_Cut";
            // 
            // KopierenToolStripButton
            // 
            this.KopierenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.KopierenToolStripButton.Image = (System.Drawing.Image)resources.GetObject("KopierenToolStripButton.Image");
            this.KopierenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.KopierenToolStripButton.Name = "KopierenToolStripButton";
            this.KopierenToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.KopierenToolStripButton.Text = "&Kopieren";
            this.KopierenToolStripButton.ToolTipText = "*FB_Manager_Copy";
            // 
            // EinfügenToolStripButton
            // 
            this.EinfügenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.EinfügenToolStripButton.Image = (System.Drawing.Image)resources.GetObject("EinfügenToolStripButton.Image");
            this.EinfügenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.EinfügenToolStripButton.Name = "EinfügenToolStripButton";
            this.EinfügenToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.EinfügenToolStripButton.Text = "&Einfügen";
            this.EinfügenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_Paste";
            this.EinfügenToolStripButton.Visible = false;
            // 
            // ToolStripSeparator5
            // 
            this.ToolStripSeparator5.Name = "ToolStripSeparator5";
            this.ToolStripSeparator5.Size = new System.Drawing.Size(6, 39);
            // 
            // HilfeToolStripButton
            // 
            this.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.HilfeToolStripButton.Image = (System.Drawing.Image)resources.GetObject("HilfeToolStripButton.Image");
            this.HilfeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.HilfeToolStripButton.Name = "HilfeToolStripButton";
            this.HilfeToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.HilfeToolStripButton.Text = "Hi&lfe";
            this.HilfeToolStripButton.ToolTipText = "*FB_Help_Main";
            // 
            // ToolStripSeparator7
            // 
            this.ToolStripSeparator7.Name = "ToolStripSeparator7";
            this.ToolStripSeparator7.Size = new System.Drawing.Size(6, 39);
            // 
            // FB_PrivateDescription
            // 
            this.FB_PrivateDescription.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.FB_PrivateDescription.BackColor = System.Drawing.SystemColors.Info;
            this.FB_PrivateDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.FB_PrivateDescription.Name = "FB_PrivateDescription";
            this.FB_PrivateDescription.Size = new System.Drawing.Size(240, 39);
            this.FB_PrivateDescription.ToolTipText = "*FB_Description_Private";
            // 
            // ToolStripLabel_Bezeichnung
            // 
            this.ToolStripLabel_Bezeichnung.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripLabel_Bezeichnung.Name = "ToolStripLabel_Bezeichnung";
            this.ToolStripLabel_Bezeichnung.Size = new System.Drawing.Size(16, 36);
            this.ToolStripLabel_Bezeichnung.Text = " : ";
            // 
            // ToolStripSeparator12
            // 
            this.ToolStripSeparator12.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripSeparator12.Name = "ToolStripSeparator12";
            this.ToolStripSeparator12.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripButton_VDF
            // 
            this.ToolStripButton_VDF.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripButton_VDF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ToolStripButton_VDF.Image = (System.Drawing.Image)resources.GetObject("ToolStripButton_VDF.Image");
            this.ToolStripButton_VDF.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ToolStripButton_VDF.Name = "ToolStripButton_VDF";
            this.ToolStripButton_VDF.Size = new System.Drawing.Size(23, 36);
            this.ToolStripButton_VDF.Text = "...";
            // 
            // ToolStrip_VDF_gleich_eins
            // 
            this.ToolStrip_VDF_gleich_eins.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStrip_VDF_gleich_eins.Name = "ToolStrip_VDF_gleich_eins";
            this.ToolStrip_VDF_gleich_eins.Size = new System.Drawing.Size(24, 36);
            this.ToolStrip_VDF_gleich_eins.Text = "= 1";
            // 
            // ToolStripTextBox_VDF
            // 
            this.ToolStripTextBox_VDF.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripTextBox_VDF.Name = "ToolStripTextBox_VDF";
            this.ToolStripTextBox_VDF.Size = new System.Drawing.Size(70, 39);
            this.ToolStripTextBox_VDF.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ToolStripTextBox_VDF.ToolTipText = "*FB_VDF_Bedingung";
            // 
            // BedingungToolStripCombo
            // 
            this.BedingungToolStripCombo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.BedingungToolStripCombo.AutoSize = false;
            this.BedingungToolStripCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.BedingungToolStripCombo.DropDownWidth = 200;
            this.BedingungToolStripCombo.Name = "BedingungToolStripCombo";
            this.BedingungToolStripCombo.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.BedingungToolStripCombo.Size = new System.Drawing.Size(180, 23);
            this.BedingungToolStripCombo.ToolTipText = "*FB_TRIGGER";
            // 
            // ToolStripLabel_FBNR
            // 
            this.ToolStripLabel_FBNR.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripLabel_FBNR.Name = "ToolStripLabel_FBNR";
            this.ToolStripLabel_FBNR.Size = new System.Drawing.Size(16, 36);
            this.ToolStripLabel_FBNR.Text = " : ";
            // 
            // ToolStripSeparator3
            // 
            this.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripSeparator3.Name = "ToolStripSeparator3";
            this.ToolStripSeparator3.Size = new System.Drawing.Size(6, 39);
            // 
            // ToolStripButton1
            // 
            this.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ToolStripButton1.Image = (System.Drawing.Image)resources.GetObject("ToolStripButton1.Image");
            this.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ToolStripButton1.Name = "ToolStripButton1";
            this.ToolStripButton1.Size = new System.Drawing.Size(60, 36);
            this.ToolStripButton1.Text = "FB Aktive";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(1063, 608);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 21;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Visible = false;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(949, 608);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 20;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // Label1
            // 
            this.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label1.Location = new System.Drawing.Point(300, 608);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(643, 27);
            this.Label1.TabIndex = 22;
            this.Label1.Text = " - ";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // PictureBox1
            // 
            this.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.PictureBox1.BackgroundImage = (System.Drawing.Image)resources.GetObject("PictureBox1.BackgroundImage");
            this.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.PictureBox1.Location = new System.Drawing.Point(1, 607);
            this.PictureBox1.Name = "PictureBox1";
            this.PictureBox1.Size = new System.Drawing.Size(47, 31);
            this.PictureBox1.TabIndex = 25;
            this.PictureBox1.TabStop = false;
            // 
            // TextBox1
            // 
            this.TextBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.TextBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TextBox1.Location = new System.Drawing.Point(54, 612);
            this.TextBox1.Name = "TextBox1";
            this.TextBox1.Size = new System.Drawing.Size(240, 26);
            this.TextBox1.TabIndex = 24;
            // 
            // DataGridViewTextBoxColumn1
            // 
            this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn1.DefaultCellStyle = dataGridViewCellStyle13;
            this.DataGridViewTextBoxColumn1.FillWeight = 45.53069f;
            this.DataGridViewTextBoxColumn1.HeaderText = "*dgvHeader_Nr";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.Width = 53;
            // 
            // DataGridViewTextBoxColumn2
            // 
            this.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle14;
            this.DataGridViewTextBoxColumn2.FillWeight = 133.8602f;
            this.DataGridViewTextBoxColumn2.HeaderText = "*FB_Description_Private";
            this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this.DataGridViewTextBoxColumn2.ReadOnly = true;
            this.DataGridViewTextBoxColumn2.Width = 200;
            // 
            // DataGridViewTextBoxColumn3
            // 
            dataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn3.DefaultCellStyle = dataGridViewCellStyle15;
            this.DataGridViewTextBoxColumn3.HeaderText = "*FB";
            this.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            this.DataGridViewTextBoxColumn3.ReadOnly = true;
            this.DataGridViewTextBoxColumn3.Width = 80;
            // 
            // DataGridViewTextBoxColumn4
            // 
            dataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn4.DefaultCellStyle = dataGridViewCellStyle16;
            this.DataGridViewTextBoxColumn4.HeaderText = "*FB_Trigger";
            this.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            this.DataGridViewTextBoxColumn4.ReadOnly = true;
            this.DataGridViewTextBoxColumn4.Width = 200;
            // 
            // DataGridViewTextBoxColumn5
            // 
            dataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn5.DefaultCellStyle = dataGridViewCellStyle17;
            this.DataGridViewTextBoxColumn5.HeaderText = "*FB_INPUT_1";
            this.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            this.DataGridViewTextBoxColumn5.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn6
            // 
            this.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            dataGridViewCellStyle18.ForeColor = System.Drawing.Color.Black;
            this.DataGridViewTextBoxColumn6.DefaultCellStyle = dataGridViewCellStyle18;
            this.DataGridViewTextBoxColumn6.HeaderText = "Deaktiviert";
            this.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6";
            this.DataGridViewTextBoxColumn6.ReadOnly = true;
            this.DataGridViewTextBoxColumn6.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // frm_FB_EDITOR
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(1183, 646);
            this.Controls.Add(this.PictureBox1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.TextBox1);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.ToolStrip1);
            this.Controls.Add(this.MenuStrip1);
            this.Controls.Add(this.SplitContainer1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.MenuStrip1;
            this.Name = "frm_FB_EDITOR";
            this.Text = "*FB_Manager";
            this.SplitContainer1.Panel1.ResumeLayout(false);
            this.SplitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.dgv_FB_List).EndInit();
            this.ContextMenuStrip1.ResumeLayout(false);
            this.MenuStrip1.ResumeLayout(false);
            this.MenuStrip1.PerformLayout();
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
	}
}
