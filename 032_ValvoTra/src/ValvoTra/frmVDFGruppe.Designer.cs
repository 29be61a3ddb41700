using ValvoTra.My.Resources;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmVDFGruppe : Form
    {
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmVDFGruppe));
            this.TabControl1 = new System.Windows.Forms.TabControl();
            this.TabPage2 = new System.Windows.Forms.TabPage();
            this.tlsVDF = new System.Windows.Forms.ToolStrip();
            this.lblSearchVDF = new System.Windows.Forms.ToolStripLabel();
            this.txtSearchVDF = new System.Windows.Forms.ToolStripTextBox();
            this.btnImportTexts = new System.Windows.Forms.ToolStripDropDownButton();
            this.SiemensStep7ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.OPCBrowserToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeOPCUABrowserToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CodeSysToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeBeckhofToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeKNXToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeBACnetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeSNMPToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmZUMTOBELRESTBToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmRDLCBrowserToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.FrmVDFGruppebtnImportGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeImportXLSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeImportCSVToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.FrmVDFGruppeExportXLSToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeExportCSVToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.DatabaseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnResetLine = new System.Windows.Forms.ToolStripButton();
            this.splitVDF = new System.Windows.Forms.SplitContainer();
            this.dgvGroups = new System.Windows.Forms.DataGridView();
            this.Gruppe_Einzel = new System.Windows.Forms.DataGridView();
            this.clmVarType = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.clmKanal = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.clmModus = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.clmIntervall = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.clmRemanent = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.conMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.VDFBereichÄndernToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.SearchToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ImportierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeCodeSysToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeTwinCatToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.FrmVDFGruppeDatabaseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.KopierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.EinfügenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBEDITORNEUAnlegenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FBToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.PVQuerverweisToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ChannelexchangeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.TextexchangeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabNameList = new System.Windows.Forms.TabPage();
            this.Name_List = new System.Windows.Forms.DataGridView();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.ConMenu2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.FrmVDFGruppeCopyGroupNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppePasteGroupNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeResetGroupNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.GruppeKopierenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.GruppeEinfügenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.GruppeRücksetzenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FrmVDFGruppeImportGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.TimerGridHelp = new System.Windows.Forms.Timer(this.components);
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn13 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn14 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmGrp = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmGlbName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmStation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmDatenbereich = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmOffset = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmAnzahl = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmVorgabe = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmZNr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNameList_GlobalName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNameList_Gr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNameList_PV = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNameList_Offset = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNameList_BitAnzahl = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNameList_Rem = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.TabControl1.SuspendLayout();
            this.TabPage2.SuspendLayout();
            this.tlsVDF.SuspendLayout();
            this.splitVDF.Panel1.SuspendLayout();
            this.splitVDF.Panel2.SuspendLayout();
            this.splitVDF.SuspendLayout();
            ((ISupportInitialize)this.dgvGroups).BeginInit();
            ((ISupportInitialize)this.Gruppe_Einzel).BeginInit();
            this.conMenu.SuspendLayout();
            this.tabNameList.SuspendLayout();
            ((ISupportInitialize)this.Name_List).BeginInit();
            this.ConMenu2.SuspendLayout();
            this.SuspendLayout();
            // 
            // TabControl1
            // 
            this.TabControl1.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right));
            this.TabControl1.Controls.Add(this.TabPage2);
            this.TabControl1.Controls.Add(this.tabNameList);
            this.TabControl1.Location = new Point(12, 12);
            this.TabControl1.Multiline = true;
            this.TabControl1.Name = "TabControl1";
            this.TabControl1.SelectedIndex = 0;
            this.TabControl1.Size = new Size(917, 634);
            this.TabControl1.TabIndex = 2;
            // 
            // TabPage2
            // 
            this.TabPage2.BackColor = Color.Transparent;
            this.TabPage2.Controls.Add(this.tlsVDF);
            this.TabPage2.Controls.Add(this.splitVDF);
            this.TabPage2.Location = new Point(4, 22);
            this.TabPage2.Name = "TabPage2";
            this.TabPage2.Padding = new Padding(3);
            this.TabPage2.Size = new Size(909, 608);
            this.TabPage2.TabIndex = 1;
            this.TabPage2.Text = "*frmVDFGruppe_GRPV";
            this.TabPage2.UseVisualStyleBackColor = true;
            // 
            // tlsVDF
            // 
            this.tlsVDF.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) 
            | AnchorStyles.Right));
            this.tlsVDF.AutoSize = false;
            this.tlsVDF.Dock = DockStyle.None;
            this.tlsVDF.GripStyle = ToolStripGripStyle.Hidden;
            this.tlsVDF.Items.AddRange(new ToolStripItem[] {
            this.lblSearchVDF,
            this.txtSearchVDF,
            this.btnImportTexts,
            this.btnResetLine});
            this.tlsVDF.Location = new Point(3, 3);
            this.tlsVDF.Name = "tlsVDF";
            this.tlsVDF.Size = new Size(906, 25);
            this.tlsVDF.TabIndex = 13;
            this.tlsVDF.TabStop = true;
            this.tlsVDF.Text = "ToolStrip2";
            // 
            // lblSearchVDF
            // 
            this.lblSearchVDF.Name = "lblSearchVDF";
            this.lblSearchVDF.Size = new Size(165, 22);
            this.lblSearchVDF.Text = "*frmVDFGruppe_lblSearchVDF";
            // 
            // txtSearchVDF
            // 
            this.txtSearchVDF.Name = "txtSearchVDF";
            this.txtSearchVDF.Size = new Size(250, 25);
            // 
            // btnImportTexts
            // 
            this.btnImportTexts.Alignment = ToolStripItemAlignment.Right;
            this.btnImportTexts.DropDownItems.AddRange(new ToolStripItem[] {
            this.SiemensStep7ToolStripMenuItem1,
            this.OPCBrowserToolStripMenuItem1,
            this.FrmVDFGruppeOPCUABrowserToolStripMenuItem,
            this.CodeSysToolStripMenuItem1,
            this.FrmVDFGruppeBeckhofToolStripMenuItem,
            this.FrmVDFGruppeKNXToolStripMenuItem,
            this.FrmVDFGruppeBACnetToolStripMenuItem,
            this.FrmVDFGruppeSNMPToolStripMenuItem,
            this.FrmZUMTOBELRESTBToolStripMenuItem,
            this.FrmRDLCBrowserToolStripMenuItem,
            this.ToolStripSeparator6,
            this.FrmVDFGruppebtnImportGroupToolStripMenuItem,
            this.FrmVDFGruppeImportXLSToolStripMenuItem,
            this.FrmVDFGruppeImportCSVToolStripMenuItem,
            this.ToolStripSeparator7,
            this.FrmVDFGruppeExportXLSToolStripMenuItem,
            this.FrmVDFGruppeExportCSVToolStripMenuItem,
            this.ToolStripSeparator4,
            this.DatabaseToolStripMenuItem});
            this.btnImportTexts.Image = ((Image)(resources.GetObject("btnImportTexts.Image")));
            this.btnImportTexts.ImageTransparentColor = Color.Magenta;
            this.btnImportTexts.Name = "btnImportTexts";
            this.btnImportTexts.Size = new Size(148, 22);
            this.btnImportTexts.Text = "*frmVDF_importTexts";
            // 
            // SiemensStep7ToolStripMenuItem1
            // 
            this.SiemensStep7ToolStripMenuItem1.Name = "SiemensStep7ToolStripMenuItem1";
            this.SiemensStep7ToolStripMenuItem1.Size = new Size(255, 22);
            this.SiemensStep7ToolStripMenuItem1.Text = "*frmVDFGruppe_SiemensStep7";
            // 
            // OPCBrowserToolStripMenuItem1
            // 
            this.OPCBrowserToolStripMenuItem1.Name = "OPCBrowserToolStripMenuItem1";
            this.OPCBrowserToolStripMenuItem1.Size = new Size(255, 22);
            this.OPCBrowserToolStripMenuItem1.Text = "*frmVDFGruppe_OPCBrowser";
            // 
            // FrmVDFGruppeOPCUABrowserToolStripMenuItem
            // 
            this.FrmVDFGruppeOPCUABrowserToolStripMenuItem.Name = "FrmVDFGruppeOPCUABrowserToolStripMenuItem";
            this.FrmVDFGruppeOPCUABrowserToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeOPCUABrowserToolStripMenuItem.Text = "*frmVDFGruppe_OPC_UA_Browser";
            // 
            // CodeSysToolStripMenuItem1
            // 
            this.CodeSysToolStripMenuItem1.Name = "CodeSysToolStripMenuItem1";
            this.CodeSysToolStripMenuItem1.Size = new Size(255, 22);
            this.CodeSysToolStripMenuItem1.Text = "*frmVDFGruppe_CodeSys";
            // 
            // FrmVDFGruppeBeckhofToolStripMenuItem
            // 
            this.FrmVDFGruppeBeckhofToolStripMenuItem.Name = "FrmVDFGruppeBeckhofToolStripMenuItem";
            this.FrmVDFGruppeBeckhofToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeBeckhofToolStripMenuItem.Text = "*frmVDFGruppe_Beckhoff";
            // 
            // FrmVDFGruppeKNXToolStripMenuItem
            // 
            this.FrmVDFGruppeKNXToolStripMenuItem.Name = "FrmVDFGruppeKNXToolStripMenuItem";
            this.FrmVDFGruppeKNXToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeKNXToolStripMenuItem.Text = "*frmVDFGruppe_KNX";
            // 
            // FrmVDFGruppeBACnetToolStripMenuItem
            // 
            this.FrmVDFGruppeBACnetToolStripMenuItem.Name = "FrmVDFGruppeBACnetToolStripMenuItem";
            this.FrmVDFGruppeBACnetToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeBACnetToolStripMenuItem.Text = "*frmBACNET_ITEM_LIST";
            // 
            // FrmVDFGruppeSNMPToolStripMenuItem
            // 
            this.FrmVDFGruppeSNMPToolStripMenuItem.Name = "FrmVDFGruppeSNMPToolStripMenuItem";
            this.FrmVDFGruppeSNMPToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeSNMPToolStripMenuItem.Text = "*frm_SNMP_Browser";
            // 
            // FrmZUMTOBELRESTBToolStripMenuItem
            // 
            this.FrmZUMTOBELRESTBToolStripMenuItem.Name = "FrmZUMTOBELRESTBToolStripMenuItem";
            this.FrmZUMTOBELRESTBToolStripMenuItem.Size = new Size(255, 22);
            this.FrmZUMTOBELRESTBToolStripMenuItem.Text = "*frm_ZUMTOBEL_REST_Browser";
            // 
            // FrmRDLCBrowserToolStripMenuItem
            // 
            this.FrmRDLCBrowserToolStripMenuItem.Name = "FrmRDLCBrowserToolStripMenuItem";
            this.FrmRDLCBrowserToolStripMenuItem.Size = new Size(255, 22);
            this.FrmRDLCBrowserToolStripMenuItem.Text = "*frm_RDLC_Browser";
            // 
            // ToolStripSeparator6
            // 
            this.ToolStripSeparator6.Name = "ToolStripSeparator6";
            this.ToolStripSeparator6.Size = new Size(252, 6);
            // 
            // FrmVDFGruppebtnImportGroupToolStripMenuItem
            // 
            this.FrmVDFGruppebtnImportGroupToolStripMenuItem.Image = ((Image)(resources.GetObject("FrmVDFGruppebtnImportGroupToolStripMenuItem.Image")));
            this.FrmVDFGruppebtnImportGroupToolStripMenuItem.Name = "FrmVDFGruppebtnImportGroupToolStripMenuItem";
            this.FrmVDFGruppebtnImportGroupToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppebtnImportGroupToolStripMenuItem.Text = "*frmVDFGruppe_btnImportGroup";
            // 
            // FrmVDFGruppeImportXLSToolStripMenuItem
            // 
            this.FrmVDFGruppeImportXLSToolStripMenuItem.Name = "FrmVDFGruppeImportXLSToolStripMenuItem";
            this.FrmVDFGruppeImportXLSToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeImportXLSToolStripMenuItem.Text = "*frmVDFGruppe_Import_XLS";
            // 
            // FrmVDFGruppeImportCSVToolStripMenuItem
            // 
            this.FrmVDFGruppeImportCSVToolStripMenuItem.Name = "FrmVDFGruppeImportCSVToolStripMenuItem";
            this.FrmVDFGruppeImportCSVToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeImportCSVToolStripMenuItem.Text = "*frmVDFGruppe_Import_CSV";
            this.FrmVDFGruppeImportCSVToolStripMenuItem.Visible = false;
            // 
            // ToolStripSeparator7
            // 
            this.ToolStripSeparator7.Name = "ToolStripSeparator7";
            this.ToolStripSeparator7.Size = new Size(252, 6);
            // 
            // FrmVDFGruppeExportXLSToolStripMenuItem
            // 
            this.FrmVDFGruppeExportXLSToolStripMenuItem.Name = "FrmVDFGruppeExportXLSToolStripMenuItem";
            this.FrmVDFGruppeExportXLSToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeExportXLSToolStripMenuItem.Text = "*frmVDFGruppe_Export_XLS";
            // 
            // FrmVDFGruppeExportCSVToolStripMenuItem
            // 
            this.FrmVDFGruppeExportCSVToolStripMenuItem.Name = "FrmVDFGruppeExportCSVToolStripMenuItem";
            this.FrmVDFGruppeExportCSVToolStripMenuItem.Size = new Size(255, 22);
            this.FrmVDFGruppeExportCSVToolStripMenuItem.Text = "*frmVDFGruppe_Export_CSV";
            this.FrmVDFGruppeExportCSVToolStripMenuItem.Visible = false;
            // 
            // ToolStripSeparator4
            // 
            this.ToolStripSeparator4.Name = "ToolStripSeparator4";
            this.ToolStripSeparator4.Size = new Size(252, 6);
            // 
            // DatabaseToolStripMenuItem
            // 
            this.DatabaseToolStripMenuItem.Image = ((Image)(Resources._16_16_DBProvider));
            this.DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem";
            this.DatabaseToolStripMenuItem.Size = new Size(255, 22);
            this.DatabaseToolStripMenuItem.Text = "*frmVDFGruppe_Database";
            // 
            // btnResetLine
            // 
            this.btnResetLine.Alignment = ToolStripItemAlignment.Right;
            this.btnResetLine.Image = ((Image)(resources.GetObject("btnResetLine.Image")));
            this.btnResetLine.ImageTransparentColor = Color.Magenta;
            this.btnResetLine.Name = "btnResetLine";
            this.btnResetLine.Size = new Size(184, 22);
            this.btnResetLine.Text = "*frmVDFGruppe_btnResetLine";
            // 
            // splitVDF
            // 
            this.splitVDF.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.splitVDF.Location = new Point(3, 31);
            this.splitVDF.Name = "splitVDF";
            // 
            // splitVDF.Panel1
            // 
            this.splitVDF.Panel1.Controls.Add(this.dgvGroups);
            // 
            // splitVDF.Panel2
            // 
            this.splitVDF.Panel2.Controls.Add(this.Gruppe_Einzel);
            this.splitVDF.Size = new Size(903, 568);
            this.splitVDF.SplitterDistance = 79;
            this.splitVDF.TabIndex = 12;
            // 
            // dgvGroups
            // 
            this.dgvGroups.AllowUserToAddRows = false;
            this.dgvGroups.AllowUserToDeleteRows = false;
            this.dgvGroups.AllowUserToResizeColumns = false;
            this.dgvGroups.AllowUserToResizeRows = false;
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle1.BackColor = SystemColors.Control;
            dataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            this.dgvGroups.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvGroups.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvGroups.Columns.AddRange(new DataGridViewColumn[] {
            this.clmGrp});
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleRight;
            dataGridViewCellStyle2.BackColor = SystemColors.Window;
            dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = Color.LightGray;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            this.dgvGroups.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgvGroups.Dock = DockStyle.Fill;
            this.dgvGroups.Location = new Point(0, 0);
            this.dgvGroups.Name = "dgvGroups";
            this.dgvGroups.RowHeadersWidth = 60;
            this.dgvGroups.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvGroups.RowTemplate.Height = 17;
            this.dgvGroups.RowTemplate.Resizable = DataGridViewTriState.False;
            this.dgvGroups.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvGroups.Size = new Size(79, 568);
            this.dgvGroups.StandardTab = true;
            this.dgvGroups.TabIndex = 12;
            // 
            // Gruppe_Einzel
            // 
            this.Gruppe_Einzel.AllowDrop = true;
            this.Gruppe_Einzel.AllowUserToAddRows = false;
            this.Gruppe_Einzel.AllowUserToDeleteRows = false;
            this.Gruppe_Einzel.AllowUserToResizeRows = false;
            this.Gruppe_Einzel.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.Gruppe_Einzel.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText;
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle3.BackColor = SystemColors.Control;
            dataGridViewCellStyle3.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = DataGridViewTriState.True;
            this.Gruppe_Einzel.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.Gruppe_Einzel.ColumnHeadersHeight = 30;
            this.Gruppe_Einzel.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.Gruppe_Einzel.Columns.AddRange(new DataGridViewColumn[] {
            this.clmGlbName,
            this.clmVarType,
            this.clmKanal,
            this.clmStation,
            this.clmDatenbereich,
            this.clmOffset,
            this.clmAnzahl,
            this.clmModus,
            this.clmIntervall,
            this.clmVorgabe,
            this.clmZNr,
            this.clmRemanent});
            this.Gruppe_Einzel.ContextMenuStrip = this.conMenu;
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = SystemColors.Window;
            dataGridViewCellStyle4.Font = new Font("Microsoft Sans Serif", 7.8f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle4.NullValue = "0";
            dataGridViewCellStyle4.SelectionBackColor = Color.LightGray;
            dataGridViewCellStyle4.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = DataGridViewTriState.True;
            this.Gruppe_Einzel.DefaultCellStyle = dataGridViewCellStyle4;
            this.Gruppe_Einzel.Location = new Point(2, 0);
            this.Gruppe_Einzel.Name = "Gruppe_Einzel";
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
            dataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleRight;
            dataGridViewCellStyle5.BackColor = SystemColors.Control;
            dataGridViewCellStyle5.Font = new Font("Microsoft Sans Serif", 7.8f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle5.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle5.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle5.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle5.WrapMode = DataGridViewTriState.True;
            this.Gruppe_Einzel.RowHeadersDefaultCellStyle = dataGridViewCellStyle5;
            this.Gruppe_Einzel.RowHeadersWidth = 60;
            this.Gruppe_Einzel.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.Gruppe_Einzel.RowTemplate.Height = 17;
            this.Gruppe_Einzel.RowTemplate.Resizable = DataGridViewTriState.False;
            this.Gruppe_Einzel.Size = new Size(818, 568);
            this.Gruppe_Einzel.StandardTab = true;
            this.Gruppe_Einzel.TabIndex = 1;
            // 
            // clmVarType
            // 
            this.clmVarType.DisplayStyleForCurrentCellOnly = true;
            this.clmVarType.HeaderText = "*VDFHeader_VarTyp";
            this.clmVarType.Name = "clmVarType";
            this.clmVarType.Resizable = DataGridViewTriState.True;
            this.clmVarType.Width = 147;
            // 
            // clmKanal
            // 
            this.clmKanal.DisplayStyleForCurrentCellOnly = true;
            this.clmKanal.HeaderText = "*VDFHeader_Channel";
            this.clmKanal.Name = "clmKanal";
            this.clmKanal.Resizable = DataGridViewTriState.True;
            this.clmKanal.Width = 153;
            // 
            // clmModus
            // 
            this.clmModus.DisplayStyleForCurrentCellOnly = true;
            this.clmModus.HeaderText = "*VDFHeader_Mode";
            this.clmModus.Name = "clmModus";
            this.clmModus.Resizable = DataGridViewTriState.True;
            this.clmModus.Width = 136;
            // 
            // clmIntervall
            // 
            this.clmIntervall.DisplayStyleForCurrentCellOnly = true;
            this.clmIntervall.HeaderText = "*VDFHeader_Intervall";
            this.clmIntervall.Name = "clmIntervall";
            this.clmIntervall.Resizable = DataGridViewTriState.True;
            this.clmIntervall.Width = 150;
            // 
            // clmRemanent
            // 
            this.clmRemanent.HeaderText = "Remanent";
            this.clmRemanent.Name = "clmRemanent";
            this.clmRemanent.Resizable = DataGridViewTriState.True;
            this.clmRemanent.Visible = false;
            this.clmRemanent.Width = 79;
            // 
            // conMenu
            // 
            this.conMenu.Items.AddRange(new ToolStripItem[] {
            this.VDFBereichÄndernToolStripMenuItem,
            this.ToolStripSeparator3,
            this.SearchToolStripMenuItem,
            this.ImportierenToolStripMenuItem,
            this.ToolStripSeparator2,
            this.KopierenToolStripMenuItem,
            this.CutToolStripMenuItem,
            this.EinfügenToolStripMenuItem,
            this.ToolStripSeparator1,
            this.DeleteToolStripMenuItem,
            this.FBEDITORNEUAnlegenToolStripMenuItem,
            this.FBToolStripMenuItem,
            this.PVQuerverweisToolStripMenuItem,
            this.ChannelexchangeToolStripMenuItem,
            this.TextexchangeToolStripMenuItem});
            this.conMenu.Name = "conMenu";
            this.conMenu.Size = new Size(242, 308);
            // 
            // VDFBereichÄndernToolStripMenuItem
            // 
            this.VDFBereichÄndernToolStripMenuItem.Name = "VDFBereichÄndernToolStripMenuItem";
            this.VDFBereichÄndernToolStripMenuItem.Size = new Size(241, 22);
            this.VDFBereichÄndernToolStripMenuItem.Text = "*frmVDFGruppe_BereichÄndern";
            // 
            // ToolStripSeparator3
            // 
            this.ToolStripSeparator3.Name = "ToolStripSeparator3";
            this.ToolStripSeparator3.Size = new Size(238, 6);
            // 
            // SearchToolStripMenuItem
            // 
            this.SearchToolStripMenuItem.Image = ((Image)(Resources.BINOCULR));
            this.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem";
            this.SearchToolStripMenuItem.Size = new Size(241, 22);
            this.SearchToolStripMenuItem.Text = "*frmSearch";
            // 
            // ImportierenToolStripMenuItem
            // 
            this.ImportierenToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] {
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem,
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem,
            this.FrmVDFGruppeCodeSysToolStripMenuItem,
            this.FrmVDFGruppeTwinCatToolStripMenuItem,
            this.ToolStripSeparator5,
            this.FrmVDFGruppeDatabaseToolStripMenuItem});
            this.ImportierenToolStripMenuItem.Name = "ImportierenToolStripMenuItem";
            this.ImportierenToolStripMenuItem.Size = new Size(241, 22);
            this.ImportierenToolStripMenuItem.Text = "*frmVDF_importTexts";
            // 
            // FrmVDFGruppeSiemensStep7ToolStripMenuItem
            // 
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem.Name = "FrmVDFGruppeSiemensStep7ToolStripMenuItem";
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem.Size = new Size(236, 22);
            this.FrmVDFGruppeSiemensStep7ToolStripMenuItem.Text = "*frmVDFGruppe_SiemensStep7";
            // 
            // FrmVDFGruppeOPCBrowserToolStripMenuItem
            // 
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem.Name = "FrmVDFGruppeOPCBrowserToolStripMenuItem";
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem.Size = new Size(236, 22);
            this.FrmVDFGruppeOPCBrowserToolStripMenuItem.Text = "*frmVDFGruppe_OPCBrowser";
            // 
            // FrmVDFGruppeCodeSysToolStripMenuItem
            // 
            this.FrmVDFGruppeCodeSysToolStripMenuItem.Name = "FrmVDFGruppeCodeSysToolStripMenuItem";
            this.FrmVDFGruppeCodeSysToolStripMenuItem.Size = new Size(236, 22);
            this.FrmVDFGruppeCodeSysToolStripMenuItem.Text = "*frmVDFGruppe_CodeSys";
            // 
            // FrmVDFGruppeTwinCatToolStripMenuItem
            // 
            this.FrmVDFGruppeTwinCatToolStripMenuItem.Name = "FrmVDFGruppeTwinCatToolStripMenuItem";
            this.FrmVDFGruppeTwinCatToolStripMenuItem.Size = new Size(236, 22);
            this.FrmVDFGruppeTwinCatToolStripMenuItem.Text = "*frmVDFGruppe_Beckhoff";
            // 
            // ToolStripSeparator5
            // 
            this.ToolStripSeparator5.Name = "ToolStripSeparator5";
            this.ToolStripSeparator5.Size = new Size(233, 6);
            // 
            // FrmVDFGruppeDatabaseToolStripMenuItem
            // 
            this.FrmVDFGruppeDatabaseToolStripMenuItem.Image = ((Image)(Resources._16_16_DBProvider));
            this.FrmVDFGruppeDatabaseToolStripMenuItem.Name = "FrmVDFGruppeDatabaseToolStripMenuItem";
            this.FrmVDFGruppeDatabaseToolStripMenuItem.Size = new Size(236, 22);
            this.FrmVDFGruppeDatabaseToolStripMenuItem.Text = "*frmVDFGruppe_Database";
            // 
            // ToolStripSeparator2
            // 
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new Size(238, 6);
            // 
            // KopierenToolStripMenuItem
            // 
            this.KopierenToolStripMenuItem.Image = ((Image)(resources.GetObject("KopierenToolStripMenuItem.Image")));
            this.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
            this.KopierenToolStripMenuItem.Size = new Size(241, 22);
            this.KopierenToolStripMenuItem.Text = "*Copy";
            // 
            // CutToolStripMenuItem
            // 
            this.CutToolStripMenuItem.Image = ((Image)(resources.GetObject("CutToolStripMenuItem.Image")));
            this.CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            this.CutToolStripMenuItem.Size = new Size(241, 22);
            this.CutToolStripMenuItem.Text = "*Cut";
            // 
            // EinfügenToolStripMenuItem
            // 
            this.EinfügenToolStripMenuItem.Image = ((Image)(resources.GetObject("EinfügenToolStripMenuItem.Image")));
            this.EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
            this.EinfügenToolStripMenuItem.Size = new Size(241, 22);
            this.EinfügenToolStripMenuItem.Text = "*Paste";
            // 
            // ToolStripSeparator1
            // 
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new Size(238, 6);
            // 
            // DeleteToolStripMenuItem
            // 
            this.DeleteToolStripMenuItem.Image = ((Image)(resources.GetObject("DeleteToolStripMenuItem.Image")));
            this.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            this.DeleteToolStripMenuItem.Size = new Size(241, 22);
            this.DeleteToolStripMenuItem.Text = "*Delete";
            // 
            // FBEDITORNEUAnlegenToolStripMenuItem
            // 
            this.FBEDITORNEUAnlegenToolStripMenuItem.Name = "FBEDITORNEUAnlegenToolStripMenuItem";
            this.FBEDITORNEUAnlegenToolStripMenuItem.Size = new Size(241, 22);
            this.FBEDITORNEUAnlegenToolStripMenuItem.Text = "*FB_Manager_NEU_Anlegen2";
            // 
            // FBToolStripMenuItem
            // 
            this.FBToolStripMenuItem.Name = "FBToolStripMenuItem";
            this.FBToolStripMenuItem.Size = new Size(241, 22);
            this.FBToolStripMenuItem.Text = "*FB_zur_PV";
            // 
            // PVQuerverweisToolStripMenuItem
            // 
            this.PVQuerverweisToolStripMenuItem.Name = "PVQuerverweisToolStripMenuItem";
            this.PVQuerverweisToolStripMenuItem.Size = new Size(241, 22);
            this.PVQuerverweisToolStripMenuItem.Text = "*Communication_PV_Query";
            // 
            // ChannelexchangeToolStripMenuItem
            // 
            this.ChannelexchangeToolStripMenuItem.Name = "ChannelexchangeToolStripMenuItem";
            this.ChannelexchangeToolStripMenuItem.Size = new Size(241, 22);
            this.ChannelexchangeToolStripMenuItem.Text = "*Channel_exchange";
            // 
            // TextexchangeToolStripMenuItem
            // 
            this.TextexchangeToolStripMenuItem.Name = "TextexchangeToolStripMenuItem";
            this.TextexchangeToolStripMenuItem.Size = new Size(241, 22);
            this.TextexchangeToolStripMenuItem.Text = "*field_name_change";
            // 
            // tabNameList
            // 
            this.tabNameList.Controls.Add(this.Name_List);
            this.tabNameList.Location = new Point(4, 22);
            this.tabNameList.Name = "tabNameList";
            this.tabNameList.Size = new Size(909, 608);
            this.tabNameList.TabIndex = 2;
            this.tabNameList.Text = "*frmVDFGruppe_NameList";
            this.tabNameList.UseVisualStyleBackColor = true;
            // 
            // Name_List
            // 
            this.Name_List.AllowUserToAddRows = false;
            this.Name_List.AllowUserToDeleteRows = false;
            this.Name_List.AllowUserToResizeRows = false;
            this.Name_List.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.Name_List.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.Name_List.Columns.AddRange(new DataGridViewColumn[] {
            this.clmNameList_GlobalName,
            this.clmNameList_Gr,
            this.clmNameList_PV,
            this.clmNameList_Offset,
            this.clmNameList_BitAnzahl,
            this.clmNameList_Rem});
            this.Name_List.Location = new Point(3, 3);
            this.Name_List.Name = "Name_List";
            DataGridViewCellStyle dataGridViewCellStyle6 = new DataGridViewCellStyle();
            dataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleRight;
            dataGridViewCellStyle6.BackColor = SystemColors.Control;
            dataGridViewCellStyle6.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle6.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle6.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = DataGridViewTriState.True;
            this.Name_List.RowHeadersDefaultCellStyle = dataGridViewCellStyle6;
            this.Name_List.RowHeadersWidth = 25;
            this.Name_List.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.Name_List.RowTemplate.Height = 24;
            this.Name_List.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.Name_List.Size = new Size(903, 596);
            this.Name_List.StandardTab = true;
            this.Name_List.TabIndex = 0;
            this.Name_List.VirtualMode = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.btnCancel.Image = ((Image)(Resources.btnCancel_24));
            this.btnCancel.Location = new Point(817, 648);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(108, 29);
            this.btnCancel.TabIndex = 27;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Image = ((Image)(Resources.btnOK_24));
            this.btnOK.Location = new Point(703, 648);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(108, 29);
            this.btnOK.TabIndex = 26;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // ConMenu2
            // 
            this.ConMenu2.Items.AddRange(new ToolStripItem[] {
            this.FrmVDFGruppeCopyGroupNameToolStripMenuItem,
            this.FrmVDFGruppePasteGroupNameToolStripMenuItem,
            this.FrmVDFGruppeResetGroupNameToolStripMenuItem,
            this.GruppeKopierenToolStripMenuItem,
            this.GruppeEinfügenToolStripMenuItem,
            this.GruppeRücksetzenToolStripMenuItem,
            this.FrmVDFGruppeImportGroupToolStripMenuItem});
            this.ConMenu2.Name = "ConMenu2";
            this.ConMenu2.Size = new Size(257, 158);
            // 
            // FrmVDFGruppeCopyGroupNameToolStripMenuItem
            // 
            this.FrmVDFGruppeCopyGroupNameToolStripMenuItem.Name = "FrmVDFGruppeCopyGroupNameToolStripMenuItem";
            this.FrmVDFGruppeCopyGroupNameToolStripMenuItem.Size = new Size(256, 22);
            this.FrmVDFGruppeCopyGroupNameToolStripMenuItem.Text = "*frmVDFGruppe_CopyGroupName";
            // 
            // FrmVDFGruppePasteGroupNameToolStripMenuItem
            // 
            this.FrmVDFGruppePasteGroupNameToolStripMenuItem.Name = "FrmVDFGruppePasteGroupNameToolStripMenuItem";
            this.FrmVDFGruppePasteGroupNameToolStripMenuItem.Size = new Size(256, 22);
            this.FrmVDFGruppePasteGroupNameToolStripMenuItem.Text = "*frmVDFGruppe_PasteGroupName";
            // 
            // FrmVDFGruppeResetGroupNameToolStripMenuItem
            // 
            this.FrmVDFGruppeResetGroupNameToolStripMenuItem.Name = "FrmVDFGruppeResetGroupNameToolStripMenuItem";
            this.FrmVDFGruppeResetGroupNameToolStripMenuItem.Size = new Size(256, 22);
            this.FrmVDFGruppeResetGroupNameToolStripMenuItem.Text = "*frmVDFGruppe_ResetGroupName";
            // 
            // GruppeKopierenToolStripMenuItem
            // 
            this.GruppeKopierenToolStripMenuItem.Name = "GruppeKopierenToolStripMenuItem";
            this.GruppeKopierenToolStripMenuItem.Size = new Size(256, 22);
            this.GruppeKopierenToolStripMenuItem.Text = "*frmVDFGruppe_CopyGroup";
            // 
            // GruppeEinfügenToolStripMenuItem
            // 
            this.GruppeEinfügenToolStripMenuItem.Name = "GruppeEinfügenToolStripMenuItem";
            this.GruppeEinfügenToolStripMenuItem.Size = new Size(256, 22);
            this.GruppeEinfügenToolStripMenuItem.Text = "*frmVDFGruppe_PasteGroup";
            // 
            // GruppeRücksetzenToolStripMenuItem
            // 
            this.GruppeRücksetzenToolStripMenuItem.Name = "GruppeRücksetzenToolStripMenuItem";
            this.GruppeRücksetzenToolStripMenuItem.Size = new Size(256, 22);
            this.GruppeRücksetzenToolStripMenuItem.Text = "*frmVDFGruppe_ResetGroup";
            // 
            // FrmVDFGruppeImportGroupToolStripMenuItem
            // 
            this.FrmVDFGruppeImportGroupToolStripMenuItem.Name = "FrmVDFGruppeImportGroupToolStripMenuItem";
            this.FrmVDFGruppeImportGroupToolStripMenuItem.Size = new Size(256, 22);
            this.FrmVDFGruppeImportGroupToolStripMenuItem.Text = "*frmVDFGruppe_ImportGroup";
            // 
            // TimerGridHelp
            // 
            this.TimerGridHelp.Interval = 1;
            // 
            // DataGridViewTextBoxColumn1
            // 
            this.DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewCellStyle dataGridViewCellStyle7 = new DataGridViewCellStyle();
            dataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn1.DefaultCellStyle = dataGridViewCellStyle7;
            this.DataGridViewTextBoxColumn1.HeaderText = "Gr.Name";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.Resizable = DataGridViewTriState.False;
            this.DataGridViewTextBoxColumn1.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // DataGridViewTextBoxColumn2
            // 
            DataGridViewCellStyle dataGridViewCellStyle8 = new DataGridViewCellStyle();
            dataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleLeft;
            this.DataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle8;
            this.DataGridViewTextBoxColumn2.HeaderText = "*VDFHeader_GlbNames";
            this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this.DataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn2.Width = 200;
            // 
            // DataGridViewTextBoxColumn3
            // 
            DataGridViewCellStyle dataGridViewCellStyle9 = new DataGridViewCellStyle();
            dataGridViewCellStyle9.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.DataGridViewTextBoxColumn3.DefaultCellStyle = dataGridViewCellStyle9;
            this.DataGridViewTextBoxColumn3.HeaderText = "*VDFHeader_Station";
            this.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            this.DataGridViewTextBoxColumn3.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn3.Width = 40;
            // 
            // DataGridViewTextBoxColumn4
            // 
            DataGridViewCellStyle dataGridViewCellStyle10 = new DataGridViewCellStyle();
            dataGridViewCellStyle10.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.DataGridViewTextBoxColumn4.DefaultCellStyle = dataGridViewCellStyle10;
            this.DataGridViewTextBoxColumn4.HeaderText = "*VDFHeader_DataRange";
            this.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            this.DataGridViewTextBoxColumn4.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn4.Width = 40;
            // 
            // DataGridViewTextBoxColumn5
            // 
            DataGridViewCellStyle dataGridViewCellStyle11 = new DataGridViewCellStyle();
            dataGridViewCellStyle11.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.DataGridViewTextBoxColumn5.DefaultCellStyle = dataGridViewCellStyle11;
            this.DataGridViewTextBoxColumn5.HeaderText = "*VDFHeader_Offset";
            this.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            this.DataGridViewTextBoxColumn5.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn5.Width = 40;
            // 
            // DataGridViewTextBoxColumn6
            // 
            DataGridViewCellStyle dataGridViewCellStyle12 = new DataGridViewCellStyle();
            dataGridViewCellStyle12.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.DataGridViewTextBoxColumn6.DefaultCellStyle = dataGridViewCellStyle12;
            this.DataGridViewTextBoxColumn6.HeaderText = "*VDFHeader_Count";
            this.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6";
            this.DataGridViewTextBoxColumn6.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn6.Width = 40;
            // 
            // DataGridViewTextBoxColumn7
            // 
            DataGridViewCellStyle dataGridViewCellStyle13 = new DataGridViewCellStyle();
            dataGridViewCellStyle13.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.DataGridViewTextBoxColumn7.DefaultCellStyle = dataGridViewCellStyle13;
            this.DataGridViewTextBoxColumn7.HeaderText = "*VDFHeader_Preset";
            this.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7";
            this.DataGridViewTextBoxColumn7.ReadOnly = true;
            this.DataGridViewTextBoxColumn7.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn7.Width = 40;
            // 
            // DataGridViewTextBoxColumn8
            // 
            this.DataGridViewTextBoxColumn8.HeaderText = "ZNr";
            this.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8";
            this.DataGridViewTextBoxColumn8.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn8.Visible = false;
            this.DataGridViewTextBoxColumn8.Width = 30;
            // 
            // DataGridViewTextBoxColumn9
            // 
            this.DataGridViewTextBoxColumn9.HeaderText = "*VDFHeader_GlbNames";
            this.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9";
            this.DataGridViewTextBoxColumn9.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn9.Width = 200;
            // 
            // DataGridViewTextBoxColumn10
            // 
            this.DataGridViewTextBoxColumn10.HeaderText = "*VDFGruppe";
            this.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10";
            this.DataGridViewTextBoxColumn10.ReadOnly = true;
            this.DataGridViewTextBoxColumn10.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn10.Width = 30;
            // 
            // DataGridViewTextBoxColumn11
            // 
            this.DataGridViewTextBoxColumn11.HeaderText = "*VDFPV";
            this.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11";
            this.DataGridViewTextBoxColumn11.ReadOnly = true;
            this.DataGridViewTextBoxColumn11.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn11.Width = 30;
            // 
            // DataGridViewTextBoxColumn12
            // 
            this.DataGridViewTextBoxColumn12.HeaderText = "*VDFOffset";
            this.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12";
            this.DataGridViewTextBoxColumn12.ReadOnly = true;
            this.DataGridViewTextBoxColumn12.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn12.Width = 30;
            // 
            // DataGridViewTextBoxColumn13
            // 
            this.DataGridViewTextBoxColumn13.HeaderText = "*VDFBitAnzahl";
            this.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13";
            this.DataGridViewTextBoxColumn13.ReadOnly = true;
            this.DataGridViewTextBoxColumn13.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn13.Width = 30;
            // 
            // DataGridViewTextBoxColumn14
            // 
            this.DataGridViewTextBoxColumn14.HeaderText = "Rem";
            this.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14";
            this.DataGridViewTextBoxColumn14.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn14.Visible = false;
            this.DataGridViewTextBoxColumn14.Width = 30;
            // 
            // clmGrp
            // 
            this.clmGrp.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewCellStyle dataGridViewCellStyle14 = new DataGridViewCellStyle();
            dataGridViewCellStyle14.Alignment = DataGridViewContentAlignment.MiddleLeft;
            this.clmGrp.DefaultCellStyle = dataGridViewCellStyle14;
            this.clmGrp.HeaderText = "Gr.Name";
            this.clmGrp.Name = "clmGrp";
            this.clmGrp.Resizable = DataGridViewTriState.False;
            this.clmGrp.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // clmGlbName
            // 
            DataGridViewCellStyle dataGridViewCellStyle15 = new DataGridViewCellStyle();
            dataGridViewCellStyle15.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle15.Font = new Font("Microsoft Sans Serif", 7.8f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.clmGlbName.DefaultCellStyle = dataGridViewCellStyle15;
            this.clmGlbName.HeaderText = "*VDFHeader_GlbNames";
            this.clmGlbName.Name = "clmGlbName";
            this.clmGlbName.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmGlbName.Width = 167;
            // 
            // clmStation
            // 
            DataGridViewCellStyle dataGridViewCellStyle16 = new DataGridViewCellStyle();
            dataGridViewCellStyle16.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.clmStation.DefaultCellStyle = dataGridViewCellStyle16;
            this.clmStation.HeaderText = "*VDFHeader_Station";
            this.clmStation.Name = "clmStation";
            this.clmStation.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmStation.Width = 145;
            // 
            // clmDatenbereich
            // 
            DataGridViewCellStyle dataGridViewCellStyle17 = new DataGridViewCellStyle();
            dataGridViewCellStyle17.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.clmDatenbereich.DefaultCellStyle = dataGridViewCellStyle17;
            this.clmDatenbereich.HeaderText = "*VDFHeader_DataRange";
            this.clmDatenbereich.Name = "clmDatenbereich";
            this.clmDatenbereich.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmDatenbereich.Width = 173;
            // 
            // clmOffset
            // 
            DataGridViewCellStyle dataGridViewCellStyle18 = new DataGridViewCellStyle();
            dataGridViewCellStyle18.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.clmOffset.DefaultCellStyle = dataGridViewCellStyle18;
            this.clmOffset.HeaderText = "*VDFHeader_Offset";
            this.clmOffset.Name = "clmOffset";
            this.clmOffset.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmOffset.Width = 139;
            // 
            // clmAnzahl
            // 
            DataGridViewCellStyle dataGridViewCellStyle19 = new DataGridViewCellStyle();
            dataGridViewCellStyle19.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.clmAnzahl.DefaultCellStyle = dataGridViewCellStyle19;
            this.clmAnzahl.HeaderText = "*VDFHeader_Count";
            this.clmAnzahl.Name = "clmAnzahl";
            this.clmAnzahl.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmAnzahl.Width = 138;
            // 
            // clmVorgabe
            // 
            DataGridViewCellStyle dataGridViewCellStyle20 = new DataGridViewCellStyle();
            dataGridViewCellStyle20.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.clmVorgabe.DefaultCellStyle = dataGridViewCellStyle20;
            this.clmVorgabe.HeaderText = "*VDFHeader_Preset";
            this.clmVorgabe.Name = "clmVorgabe";
            this.clmVorgabe.ReadOnly = true;
            this.clmVorgabe.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmVorgabe.Width = 142;
            // 
            // clmZNr
            // 
            this.clmZNr.HeaderText = "ZNr";
            this.clmZNr.Name = "clmZNr";
            this.clmZNr.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmZNr.Visible = false;
            this.clmZNr.Width = 38;
            // 
            // clmNameList_GlobalName
            // 
            this.clmNameList_GlobalName.HeaderText = "*VDFHeader_GlbNames";
            this.clmNameList_GlobalName.Name = "clmNameList_GlobalName";
            this.clmNameList_GlobalName.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmNameList_GlobalName.Width = 200;
            // 
            // clmNameList_Gr
            // 
            this.clmNameList_Gr.HeaderText = "*VDFGruppe";
            this.clmNameList_Gr.Name = "clmNameList_Gr";
            this.clmNameList_Gr.ReadOnly = true;
            this.clmNameList_Gr.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmNameList_Gr.Width = 30;
            // 
            // clmNameList_PV
            // 
            this.clmNameList_PV.HeaderText = "*VDFPV";
            this.clmNameList_PV.Name = "clmNameList_PV";
            this.clmNameList_PV.ReadOnly = true;
            this.clmNameList_PV.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmNameList_PV.Width = 30;
            // 
            // clmNameList_Offset
            // 
            this.clmNameList_Offset.HeaderText = "*VDFOffset";
            this.clmNameList_Offset.Name = "clmNameList_Offset";
            this.clmNameList_Offset.ReadOnly = true;
            this.clmNameList_Offset.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmNameList_Offset.Width = 30;
            // 
            // clmNameList_BitAnzahl
            // 
            this.clmNameList_BitAnzahl.HeaderText = "*VDFBitAnzahl";
            this.clmNameList_BitAnzahl.Name = "clmNameList_BitAnzahl";
            this.clmNameList_BitAnzahl.ReadOnly = true;
            this.clmNameList_BitAnzahl.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmNameList_BitAnzahl.Width = 30;
            // 
            // clmNameList_Rem
            // 
            this.clmNameList_Rem.HeaderText = "Rem";
            this.clmNameList_Rem.Name = "clmNameList_Rem";
            this.clmNameList_Rem.SortMode = DataGridViewColumnSortMode.NotSortable;
            this.clmNameList_Rem.Visible = false;
            this.clmNameList_Rem.Width = 30;
            // 
            // frmVDFGruppe
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.BackColor = Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new Size(932, 681);
            this.Controls.Add(this.TabControl1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Name = "frmVDFGruppe";
            this.ShowInTaskbar = false;
            this.Text = "*frmVDFGruppe";
            this.TabControl1.ResumeLayout(false);
            this.TabPage2.ResumeLayout(false);
            this.tlsVDF.ResumeLayout(false);
            this.tlsVDF.PerformLayout();
            this.splitVDF.Panel1.ResumeLayout(false);
            this.splitVDF.Panel2.ResumeLayout(false);
            this.splitVDF.ResumeLayout(false);
            ((ISupportInitialize)this.dgvGroups).EndInit();
            ((ISupportInitialize)this.Gruppe_Einzel).EndInit();
            this.conMenu.ResumeLayout(false);
            this.tabNameList.ResumeLayout(false);
            ((ISupportInitialize)this.Name_List).EndInit();
            this.ConMenu2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
