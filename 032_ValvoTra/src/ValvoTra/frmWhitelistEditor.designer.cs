namespace ValvoTra
{
    public partial class frmWhitelistEditor : System.Windows.Forms.Form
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
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle11 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle12 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle13 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle14 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmWhitelistEditor));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.cmRechte = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miWhiteListOff = new System.Windows.Forms.ToolStripMenuItem();
            this.miWhiteListRead = new System.Windows.Forms.ToolStripMenuItem();
            this.miWhiteListReadWrite = new System.Windows.Forms.ToolStripMenuItem();
            this.sfdExport = new System.Windows.Forms.SaveFileDialog();
            this.ofdImport = new System.Windows.Forms.OpenFileDialog();
            this.TabControl1 = new System.Windows.Forms.TabControl();
            this.TabPage1 = new System.Windows.Forms.TabPage();
            this.Project_Properties_notice = new System.Windows.Forms.GroupBox();
            this.Project_Properties_notice_content = new System.Windows.Forms.TextBox();
            this.PictureBox1 = new System.Windows.Forms.PictureBox();
            this.GrB_BACNET = new System.Windows.Forms.GroupBox();
            this.btn_BACNET_Eigenschaften = new System.Windows.Forms.Button();
            this.chkBACNETServer = new System.Windows.Forms.CheckBox();
            this.GrB_SC = new System.Windows.Forms.GroupBox();
            this.chkSC = new System.Windows.Forms.CheckBox();
            this.GrB_SNMPTrap = new System.Windows.Forms.GroupBox();
            this.btn_SNMPTrap_Eigenschaften = new System.Windows.Forms.Button();
            this.chkSNMPServerTrap = new System.Windows.Forms.CheckBox();
            this.GrB_SM = new System.Windows.Forms.GroupBox();
            this.chkVDFGlobalmemory = new System.Windows.Forms.CheckBox();
            this.GrB_SNMP = new System.Windows.Forms.GroupBox();
            this.btn_SNMP_Eigenschaften = new System.Windows.Forms.Button();
            this.chkSNMPServer = new System.Windows.Forms.CheckBox();
            this.Grb_Modbus = new System.Windows.Forms.GroupBox();
            this.chkModbusServer = new System.Windows.Forms.CheckBox();
            this.GrB_ISO = new System.Windows.Forms.GroupBox();
            this.ChkISOServer = new System.Windows.Forms.CheckBox();
            this.Grb_TCP = new System.Windows.Forms.GroupBox();
            this.chkTCPIP = new System.Windows.Forms.CheckBox();
            this.GrB_HTML = new System.Windows.Forms.GroupBox();
            this.btn_Web = new System.Windows.Forms.Button();
            this.chkHTML = new System.Windows.Forms.CheckBox();
            this.TabPage2 = new System.Windows.Forms.TabPage();
            this.Chk_LogDenied = new System.Windows.Forms.CheckBox();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.btnAllAus = new System.Windows.Forms.Button();
            this.btnAlleLesen = new System.Windows.Forms.Button();
            this.btnAlleSchreiben = new System.Windows.Forms.Button();
            this.scMain = new System.Windows.Forms.SplitContainer();
            this.btnImportClient = new System.Windows.Forms.Button();
            this.dgvClients = new System.Windows.Forms.DataGridView();
            this.btnExportClient = new System.Windows.Forms.Button();
            this.btnNewClient = new System.Windows.Forms.Button();
            this.btnCopyClient = new System.Windows.Forms.Button();
            this.btnDeleteClient = new System.Windows.Forms.Button();
            this.tcServer = new System.Windows.Forms.TabControl();
            this.tpClient = new System.Windows.Forms.TabPage();
            this.lblAdressHelp = new System.Windows.Forms.Label();
            this.btnGetArp = new System.Windows.Forms.Button();
            this.txtIp = new System.Windows.Forms.TextBox();
            this.chkWhiteClientAktiv = new System.Windows.Forms.CheckBox();
            this.btnPing = new System.Windows.Forms.Button();
            this.lblIp = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.tpWeb = new System.Windows.Forms.TabPage();
            this.dgvWeb = new System.Windows.Forms.DataGridView();
            this.dgvWebC1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC13 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC14 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC15 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvWebC16 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpCALROZO = new System.Windows.Forms.TabPage();
            this.dgvCALROZO = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn81 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn82 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn83 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn84 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn85 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn86 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn87 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn88 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn89 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn90 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn91 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn92 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn93 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn94 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn95 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn96 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpISO = new System.Windows.Forms.TabPage();
            this.dgvISO = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn97 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn98 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn99 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn100 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn101 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn102 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn103 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn104 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn105 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn106 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn107 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn108 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn109 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn110 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn111 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn112 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpModbusTCP = new System.Windows.Forms.TabPage();
            this.DGVModbusTCP = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn129 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn130 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn131 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn132 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn133 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn134 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn135 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn136 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn137 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn138 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn139 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn140 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn141 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn142 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn143 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn144 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpSnmp = new System.Windows.Forms.TabPage();
            this.dgvSNMP = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn113 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn114 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn115 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn116 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn117 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn118 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn119 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn120 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn121 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn122 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn123 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn124 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn125 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn126 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn127 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn128 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpBacNet = new System.Windows.Forms.TabPage();
            this.dgvBacnet = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn145 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn146 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn147 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn148 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn149 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn150 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn151 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn152 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn153 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn154 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn155 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn156 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn157 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn158 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn159 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn160 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpCALLARO = new System.Windows.Forms.TabPage();
            this.dgvCALLARO = new System.Windows.Forms.DataGridView();
            this.DataGridViewTextBoxColumn161 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn162 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn163 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn164 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn165 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn166 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn167 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn168 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn169 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn170 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn171 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn172 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn173 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn174 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn175 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn176 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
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
            this.DataGridViewTextBoxColumn15 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn16 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn17 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn18 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn19 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn20 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn21 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn22 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn23 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn24 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn25 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn26 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn27 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn28 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn29 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn30 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn31 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn32 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn33 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn34 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn35 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn36 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn37 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn38 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn39 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn40 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn41 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn42 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn43 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn44 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn45 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn46 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn47 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn48 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn49 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn50 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn51 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn52 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn53 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn54 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn55 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn56 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn57 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn58 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn59 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn60 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn61 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn62 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn63 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn64 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn65 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn66 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn67 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn68 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn69 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn70 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn71 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn72 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn73 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn74 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn75 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn76 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn77 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn78 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn79 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn80 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cmRechte.SuspendLayout();
            this.TabControl1.SuspendLayout();
            this.TabPage1.SuspendLayout();
            this.Project_Properties_notice.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).BeginInit();
            this.GrB_BACNET.SuspendLayout();
            this.GrB_SC.SuspendLayout();
            this.GrB_SNMPTrap.SuspendLayout();
            this.GrB_SM.SuspendLayout();
            this.GrB_SNMP.SuspendLayout();
            this.Grb_Modbus.SuspendLayout();
            this.GrB_ISO.SuspendLayout();
            this.Grb_TCP.SuspendLayout();
            this.GrB_HTML.SuspendLayout();
            this.TabPage2.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.scMain.Panel1.SuspendLayout();
            this.scMain.Panel2.SuspendLayout();
            this.scMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvClients)).BeginInit();
            this.tcServer.SuspendLayout();
            this.tpClient.SuspendLayout();
            this.tpWeb.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWeb)).BeginInit();
            this.tpCALROZO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvCALROZO)).BeginInit();
            this.tpISO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvISO)).BeginInit();
            this.tpModbusTCP.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DGVModbusTCP)).BeginInit();
            this.tpSnmp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSNMP)).BeginInit();
            this.tpBacNet.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvBacnet)).BeginInit();
            this.tpCALLARO.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvCALLARO)).BeginInit();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(815, 669);
            this.btnOK.Margin = new System.Windows.Forms.Padding(4);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(167, 34);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Image = My.Resources.Resources.btnCancel_24;
            this.btnClose.Location = new System.Drawing.Point(990, 669);
            this.btnClose.Margin = new System.Windows.Forms.Padding(4);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(167, 34);
            this.btnClose.TabIndex = 2;
            this.btnClose.Text = "*btnCancel";
            this.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // cmRechte
            // 
            this.cmRechte.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miWhiteListOff,
            this.miWhiteListRead,
            this.miWhiteListReadWrite});
            this.cmRechte.Name = "cmRechte";
            this.cmRechte.Size = new System.Drawing.Size(183, 70);
            // 
            // miWhiteListOff
            // 
            this.miWhiteListOff.Name = "miWhiteListOff";
            this.miWhiteListOff.Size = new System.Drawing.Size(182, 22);
            this.miWhiteListOff.Text = "*WhiteListOff";
            // 
            // miWhiteListRead
            // 
            this.miWhiteListRead.Name = "miWhiteListRead";
            this.miWhiteListRead.Size = new System.Drawing.Size(182, 22);
            this.miWhiteListRead.Text = "*WhiteListRead";
            // 
            // miWhiteListReadWrite
            // 
            this.miWhiteListReadWrite.Name = "miWhiteListReadWrite";
            this.miWhiteListReadWrite.Size = new System.Drawing.Size(182, 22);
            this.miWhiteListReadWrite.Text = "*WhiteListReadWrite";
            // 
            // TabControl1
            // 
            this.TabControl1.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.TabControl1.Controls.Add(this.TabPage1);
            this.TabControl1.Controls.Add(this.TabPage2);
            this.TabControl1.Location = new System.Drawing.Point(2, 1);
            this.TabControl1.Multiline = true;
            this.TabControl1.Name = "TabControl1";
            this.TabControl1.SelectedIndex = 0;
            this.TabControl1.Size = new System.Drawing.Size(1159, 666);
            this.TabControl1.TabIndex = 35;
            // 
            // TabPage1
            // 
            this.TabPage1.BackColor = System.Drawing.SystemColors.Control;
            this.TabPage1.Controls.Add(this.Project_Properties_notice);
            this.TabPage1.Controls.Add(this.GrB_BACNET);
            this.TabPage1.Controls.Add(this.GrB_SC);
            this.TabPage1.Controls.Add(this.GrB_SNMPTrap);
            this.TabPage1.Controls.Add(this.GrB_SM);
            this.TabPage1.Controls.Add(this.GrB_SNMP);
            this.TabPage1.Controls.Add(this.Grb_Modbus);
            this.TabPage1.Controls.Add(this.GrB_ISO);
            this.TabPage1.Controls.Add(this.Grb_TCP);
            this.TabPage1.Controls.Add(this.GrB_HTML);
            this.TabPage1.Location = new System.Drawing.Point(4, 25);
            this.TabPage1.Name = "TabPage1";
            this.TabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.TabPage1.Size = new System.Drawing.Size(1151, 637);
            this.TabPage1.TabIndex = 0;
            this.TabPage1.Text = "*frmWhitelist1";
            // 
            // Project_Properties_notice
            // 
            this.Project_Properties_notice.Controls.Add(this.Project_Properties_notice_content);
            this.Project_Properties_notice.Controls.Add(this.PictureBox1);
            this.Project_Properties_notice.Location = new System.Drawing.Point(21, 326);
            this.Project_Properties_notice.Name = "Project_Properties_notice";
            this.Project_Properties_notice.Size = new System.Drawing.Size(404, 144);
            this.Project_Properties_notice.TabIndex = 78;
            this.Project_Properties_notice.TabStop = false;
            this.Project_Properties_notice.Text = "*Project_Properties_notice";
            // 
            // Project_Properties_notice_content
            // 
            this.Project_Properties_notice_content.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.Project_Properties_notice_content.Location = new System.Drawing.Point(45, 29);
            this.Project_Properties_notice_content.Multiline = true;
            this.Project_Properties_notice_content.Name = "Project_Properties_notice_content";
            this.Project_Properties_notice_content.ReadOnly = true;
            this.Project_Properties_notice_content.Size = new System.Drawing.Size(341, 106);
            this.Project_Properties_notice_content.TabIndex = 1;
            this.Project_Properties_notice_content.Text = "*Project_Properties_notice_content";
            // 
            // PictureBox1
            // 
            this.PictureBox1.Image = My.Resources.Resources.warning;
            this.PictureBox1.Location = new System.Drawing.Point(10, 65);
            this.PictureBox1.Name = "PictureBox1";
            this.PictureBox1.Size = new System.Drawing.Size(29, 26);
            this.PictureBox1.TabIndex = 0;
            this.PictureBox1.TabStop = false;
            // 
            // GrB_BACNET
            // 
            this.GrB_BACNET.Controls.Add(this.btn_BACNET_Eigenschaften);
            this.GrB_BACNET.Controls.Add(this.chkBACNETServer);
            this.GrB_BACNET.Location = new System.Drawing.Point(457, 165);
            this.GrB_BACNET.Name = "GrB_BACNET";
            this.GrB_BACNET.Size = new System.Drawing.Size(400, 50);
            this.GrB_BACNET.TabIndex = 77;
            this.GrB_BACNET.TabStop = false;
            // 
            // btn_BACNET_Eigenschaften
            // 
            this.btn_BACNET_Eigenschaften.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.btn_BACNET_Eigenschaften.BackColor = System.Drawing.SystemColors.ControlLight;
            this.btn_BACNET_Eigenschaften.Location = new System.Drawing.Point(354, 12);
            this.btn_BACNET_Eigenschaften.Name = "btn_BACNET_Eigenschaften";
            this.btn_BACNET_Eigenschaften.Size = new System.Drawing.Size(32, 32);
            this.btn_BACNET_Eigenschaften.TabIndex = 69;
            this.btn_BACNET_Eigenschaften.Text = "...";
            this.btn_BACNET_Eigenschaften.UseVisualStyleBackColor = false;
            // 
            // chkBACNETServer
            // 
            this.chkBACNETServer.AutoSize = true;
            this.chkBACNETServer.Location = new System.Drawing.Point(15, 20);
            this.chkBACNETServer.Name = "chkBACNETServer";
            this.chkBACNETServer.Size = new System.Drawing.Size(268, 20);
            this.chkBACNETServer.TabIndex = 65;
            this.chkBACNETServer.Text = "*Project_Properties_BACNET_SERVER";
            this.chkBACNETServer.UseVisualStyleBackColor = true;
            // 
            // GrB_SC
            // 
            this.GrB_SC.Controls.Add(this.chkSC);
            this.GrB_SC.Location = new System.Drawing.Point(457, 241);
            this.GrB_SC.Name = "GrB_SC";
            this.GrB_SC.Size = new System.Drawing.Size(400, 50);
            this.GrB_SC.TabIndex = 76;
            this.GrB_SC.TabStop = false;
            // 
            // chkSC
            // 
            this.chkSC.AutoSize = true;
            this.chkSC.Location = new System.Drawing.Point(15, 20);
            this.chkSC.Name = "chkSC";
            this.chkSC.Size = new System.Drawing.Size(143, 20);
            this.chkSC.TabIndex = 64;
            this.chkSC.Text = "*VRM_Config_Aktiv";
            this.chkSC.UseVisualStyleBackColor = true;
            // 
            // GrB_SNMPTrap
            // 
            this.GrB_SNMPTrap.Controls.Add(this.btn_SNMPTrap_Eigenschaften);
            this.GrB_SNMPTrap.Controls.Add(this.chkSNMPServerTrap);
            this.GrB_SNMPTrap.Location = new System.Drawing.Point(21, 241);
            this.GrB_SNMPTrap.Name = "GrB_SNMPTrap";
            this.GrB_SNMPTrap.Size = new System.Drawing.Size(400, 50);
            this.GrB_SNMPTrap.TabIndex = 75;
            this.GrB_SNMPTrap.TabStop = false;
            // 
            // btn_SNMPTrap_Eigenschaften
            // 
            this.btn_SNMPTrap_Eigenschaften.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.btn_SNMPTrap_Eigenschaften.BackColor = System.Drawing.SystemColors.ControlLight;
            this.btn_SNMPTrap_Eigenschaften.Location = new System.Drawing.Point(354, 12);
            this.btn_SNMPTrap_Eigenschaften.Name = "btn_SNMPTrap_Eigenschaften";
            this.btn_SNMPTrap_Eigenschaften.Size = new System.Drawing.Size(32, 32);
            this.btn_SNMPTrap_Eigenschaften.TabIndex = 68;
            this.btn_SNMPTrap_Eigenschaften.Text = "...";
            this.btn_SNMPTrap_Eigenschaften.UseVisualStyleBackColor = false;
            // 
            // chkSNMPServerTrap
            // 
            this.chkSNMPServerTrap.AutoSize = true;
            this.chkSNMPServerTrap.Location = new System.Drawing.Point(15, 20);
            this.chkSNMPServerTrap.Name = "chkSNMPServerTrap";
            this.chkSNMPServerTrap.Size = new System.Drawing.Size(296, 20);
            this.chkSNMPServerTrap.TabIndex = 67;
            this.chkSNMPServerTrap.Text = "*Project_Properties_SNMP_TRAP_SERVER";
            this.chkSNMPServerTrap.UseVisualStyleBackColor = true;
            // 
            // GrB_SM
            // 
            this.GrB_SM.Controls.Add(this.chkVDFGlobalmemory);
            this.GrB_SM.Location = new System.Drawing.Point(457, 367);
            this.GrB_SM.Name = "GrB_SM";
            this.GrB_SM.Size = new System.Drawing.Size(400, 50);
            this.GrB_SM.TabIndex = 74;
            this.GrB_SM.TabStop = false;
            this.GrB_SM.Visible = false;
            // 
            // chkVDFGlobalmemory
            // 
            this.chkVDFGlobalmemory.AutoSize = true;
            this.chkVDFGlobalmemory.Location = new System.Drawing.Point(15, 20);
            this.chkVDFGlobalmemory.Name = "chkVDFGlobalmemory";
            this.chkVDFGlobalmemory.Size = new System.Drawing.Size(309, 20);
            this.chkVDFGlobalmemory.TabIndex = 64;
            this.chkVDFGlobalmemory.Text = "*Project_Properties_VDF_Globalmemory_Aktiv";
            this.chkVDFGlobalmemory.UseVisualStyleBackColor = true;
            // 
            // GrB_SNMP
            // 
            this.GrB_SNMP.Controls.Add(this.btn_SNMP_Eigenschaften);
            this.GrB_SNMP.Controls.Add(this.chkSNMPServer);
            this.GrB_SNMP.Location = new System.Drawing.Point(21, 165);
            this.GrB_SNMP.Name = "GrB_SNMP";
            this.GrB_SNMP.Size = new System.Drawing.Size(400, 50);
            this.GrB_SNMP.TabIndex = 73;
            this.GrB_SNMP.TabStop = false;
            // 
            // btn_SNMP_Eigenschaften
            // 
            this.btn_SNMP_Eigenschaften.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.btn_SNMP_Eigenschaften.BackColor = System.Drawing.SystemColors.ControlLight;
            this.btn_SNMP_Eigenschaften.Location = new System.Drawing.Point(354, 12);
            this.btn_SNMP_Eigenschaften.Name = "btn_SNMP_Eigenschaften";
            this.btn_SNMP_Eigenschaften.Size = new System.Drawing.Size(32, 32);
            this.btn_SNMP_Eigenschaften.TabIndex = 68;
            this.btn_SNMP_Eigenschaften.Text = "...";
            this.btn_SNMP_Eigenschaften.UseVisualStyleBackColor = false;
            // 
            // chkSNMPServer
            // 
            this.chkSNMPServer.AutoSize = true;
            this.chkSNMPServer.Location = new System.Drawing.Point(15, 20);
            this.chkSNMPServer.Name = "chkSNMPServer";
            this.chkSNMPServer.Size = new System.Drawing.Size(252, 20);
            this.chkSNMPServer.TabIndex = 67;
            this.chkSNMPServer.Text = "*Project_Properties_SNMP_SERVER";
            this.chkSNMPServer.UseVisualStyleBackColor = true;
            // 
            // Grb_Modbus
            // 
            this.Grb_Modbus.Controls.Add(this.chkModbusServer);
            this.Grb_Modbus.Location = new System.Drawing.Point(457, 89);
            this.Grb_Modbus.Name = "Grb_Modbus";
            this.Grb_Modbus.Size = new System.Drawing.Size(400, 50);
            this.Grb_Modbus.TabIndex = 72;
            this.Grb_Modbus.TabStop = false;
            // 
            // chkModbusServer
            // 
            this.chkModbusServer.AutoSize = true;
            this.chkModbusServer.Location = new System.Drawing.Point(15, 20);
            this.chkModbusServer.Name = "chkModbusServer";
            this.chkModbusServer.Size = new System.Drawing.Size(272, 20);
            this.chkModbusServer.TabIndex = 65;
            this.chkModbusServer.Text = "*Project_Properties_MODBUS_SERVER";
            this.chkModbusServer.UseVisualStyleBackColor = true;
            // 
            // GrB_ISO
            // 
            this.GrB_ISO.Controls.Add(this.ChkISOServer);
            this.GrB_ISO.Location = new System.Drawing.Point(457, 17);
            this.GrB_ISO.Name = "GrB_ISO";
            this.GrB_ISO.Size = new System.Drawing.Size(400, 50);
            this.GrB_ISO.TabIndex = 71;
            this.GrB_ISO.TabStop = false;
            // 
            // ChkISOServer
            // 
            this.ChkISOServer.AutoSize = true;
            this.ChkISOServer.Location = new System.Drawing.Point(15, 20);
            this.ChkISOServer.Name = "ChkISOServer";
            this.ChkISOServer.Size = new System.Drawing.Size(287, 20);
            this.ChkISOServer.TabIndex = 66;
            this.ChkISOServer.Text = "*Project_Properties_Iso over TCP SERVER";
            this.ChkISOServer.UseVisualStyleBackColor = true;
            // 
            // Grb_TCP
            // 
            this.Grb_TCP.Controls.Add(this.chkTCPIP);
            this.Grb_TCP.Location = new System.Drawing.Point(21, 89);
            this.Grb_TCP.Name = "Grb_TCP";
            this.Grb_TCP.Size = new System.Drawing.Size(400, 50);
            this.Grb_TCP.TabIndex = 70;
            this.Grb_TCP.TabStop = false;
            // 
            // chkTCPIP
            // 
            this.chkTCPIP.AutoSize = true;
            this.chkTCPIP.Location = new System.Drawing.Point(15, 20);
            this.chkTCPIP.Name = "chkTCPIP";
            this.chkTCPIP.Size = new System.Drawing.Size(265, 20);
            this.chkTCPIP.TabIndex = 62;
            this.chkTCPIP.Text = "*Project_Properties_TCPIPServer_Aktiv";
            this.chkTCPIP.UseVisualStyleBackColor = true;
            // 
            // GrB_HTML
            // 
            this.GrB_HTML.BackColor = System.Drawing.SystemColors.Control;
            this.GrB_HTML.Controls.Add(this.btn_Web);
            this.GrB_HTML.Controls.Add(this.chkHTML);
            this.GrB_HTML.Location = new System.Drawing.Point(21, 17);
            this.GrB_HTML.Name = "GrB_HTML";
            this.GrB_HTML.Size = new System.Drawing.Size(400, 50);
            this.GrB_HTML.TabIndex = 68;
            this.GrB_HTML.TabStop = false;
            // 
            // btn_Web
            // 
            this.btn_Web.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.btn_Web.BackColor = System.Drawing.SystemColors.ControlLight;
            this.btn_Web.Location = new System.Drawing.Point(354, 12);
            this.btn_Web.Name = "btn_Web";
            this.btn_Web.Size = new System.Drawing.Size(32, 32);
            this.btn_Web.TabIndex = 78;
            this.btn_Web.Text = "...";
            this.btn_Web.UseVisualStyleBackColor = false;
            // 
            // chkHTML
            // 
            this.chkHTML.AutoSize = true;
            this.chkHTML.Location = new System.Drawing.Point(15, 20);
            this.chkHTML.Name = "chkHTML";
            this.chkHTML.Size = new System.Drawing.Size(223, 20);
            this.chkHTML.TabIndex = 77;
            this.chkHTML.Text = "*Project_Properties_HTML_Aktiv";
            this.chkHTML.UseVisualStyleBackColor = true;
            // 
            // TabPage2
            // 
            this.TabPage2.BackColor = System.Drawing.SystemColors.Control;
            this.TabPage2.Controls.Add(this.Chk_LogDenied);
            this.TabPage2.Controls.Add(this.Panel1);
            this.TabPage2.Controls.Add(this.scMain);
            this.TabPage2.Location = new System.Drawing.Point(4, 25);
            this.TabPage2.Name = "TabPage2";
            this.TabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.TabPage2.Size = new System.Drawing.Size(1151, 637);
            this.TabPage2.TabIndex = 1;
            this.TabPage2.Text = "*frmWhitelist2";
            // 
            // Chk_LogDenied
            // 
            this.Chk_LogDenied.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.Chk_LogDenied.AutoSize = true;
            this.Chk_LogDenied.Location = new System.Drawing.Point(7, 605);
            this.Chk_LogDenied.Name = "Chk_LogDenied";
            this.Chk_LogDenied.Size = new System.Drawing.Size(225, 20);
            this.Chk_LogDenied.TabIndex = 70;
            this.Chk_LogDenied.Text = "*frmWhitelist_LOG_DeniedClients";
            this.Chk_LogDenied.UseVisualStyleBackColor = true;
            // 
            // Panel1
            // 
            this.Panel1.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.Panel1.Controls.Add(this.btnAllAus);
            this.Panel1.Controls.Add(this.btnAlleLesen);
            this.Panel1.Controls.Add(this.btnAlleSchreiben);
            this.Panel1.Location = new System.Drawing.Point(416, 596);
            this.Panel1.Margin = new System.Windows.Forms.Padding(0);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(518, 39);
            this.Panel1.TabIndex = 35;
            // 
            // btnAllAus
            // 
            this.btnAllAus.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.btnAllAus.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAllAus.Location = new System.Drawing.Point(1, 1);
            this.btnAllAus.Margin = new System.Windows.Forms.Padding(4);
            this.btnAllAus.Name = "btnAllAus";
            this.btnAllAus.Size = new System.Drawing.Size(165, 37);
            this.btnAllAus.TabIndex = 36;
            this.btnAllAus.Text = "*btnWhiteListAlleAus";
            this.btnAllAus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnAllAus.UseVisualStyleBackColor = true;
            this.btnAllAus.Visible = false;
            // 
            // btnAlleLesen
            // 
            this.btnAlleLesen.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.btnAlleLesen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAlleLesen.Location = new System.Drawing.Point(172, 1);
            this.btnAlleLesen.Margin = new System.Windows.Forms.Padding(4);
            this.btnAlleLesen.Name = "btnAlleLesen";
            this.btnAlleLesen.Size = new System.Drawing.Size(167, 37);
            this.btnAlleLesen.TabIndex = 35;
            this.btnAlleLesen.Text = "*btnWhiteListAlleLesen";
            this.btnAlleLesen.UseVisualStyleBackColor = true;
            this.btnAlleLesen.Visible = false;
            // 
            // btnAlleSchreiben
            // 
            this.btnAlleSchreiben.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.btnAlleSchreiben.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(192)))));
            this.btnAlleSchreiben.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAlleSchreiben.Location = new System.Drawing.Point(347, 1);
            this.btnAlleSchreiben.Margin = new System.Windows.Forms.Padding(4);
            this.btnAlleSchreiben.Name = "btnAlleSchreiben";
            this.btnAlleSchreiben.Size = new System.Drawing.Size(167, 37);
            this.btnAlleSchreiben.TabIndex = 34;
            this.btnAlleSchreiben.Text = "*btnWhiteListAlleSchreiben";
            this.btnAlleSchreiben.UseVisualStyleBackColor = true;
            this.btnAlleSchreiben.Visible = false;
            // 
            // scMain
            // 
            this.scMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.scMain.Location = new System.Drawing.Point(7, 7);
            this.scMain.Margin = new System.Windows.Forms.Padding(4);
            this.scMain.Name = "scMain";
            // 
            // scMain.Panel1
            // 
            this.scMain.Panel1.Controls.Add(this.btnImportClient);
            this.scMain.Panel1.Controls.Add(this.dgvClients);
            this.scMain.Panel1.Controls.Add(this.btnExportClient);
            this.scMain.Panel1.Controls.Add(this.btnNewClient);
            this.scMain.Panel1.Controls.Add(this.btnCopyClient);
            this.scMain.Panel1.Controls.Add(this.btnDeleteClient);
            // 
            // scMain.Panel2
            // 
            this.scMain.Panel2.Controls.Add(this.tcServer);
            this.scMain.Size = new System.Drawing.Size(1145, 585);
            this.scMain.SplitterDistance = 248;
            this.scMain.SplitterWidth = 8;
            this.scMain.TabIndex = 32;
            // 
            // btnImportClient
            // 
            this.btnImportClient.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnImportClient.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnImportClient.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnImportClient.Location = new System.Drawing.Point(4, 537);
            this.btnImportClient.Margin = new System.Windows.Forms.Padding(4);
            this.btnImportClient.Name = "btnImportClient";
            this.btnImportClient.Size = new System.Drawing.Size(241, 42);
            this.btnImportClient.TabIndex = 108;
            this.btnImportClient.Text = "*btnWhiteListImport";
            this.btnImportClient.UseVisualStyleBackColor = true;
            // 
            // dgvClients
            // 
            this.dgvClients.AllowUserToAddRows = false;
            this.dgvClients.AllowUserToDeleteRows = false;
            this.dgvClients.AllowUserToResizeColumns = false;
            this.dgvClients.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.dgvClients.BackgroundColor = System.Drawing.Color.White;
            this.dgvClients.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvClients.Location = new System.Drawing.Point(4, 4);
            this.dgvClients.Margin = new System.Windows.Forms.Padding(4);
            this.dgvClients.MultiSelect = false;
            this.dgvClients.Name = "dgvClients";
            this.dgvClients.ReadOnly = true;
            this.dgvClients.RowHeadersWidth = 4;
            this.dgvClients.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvClients.Size = new System.Drawing.Size(241, 349);
            this.dgvClients.TabIndex = 0;
            // 
            // btnExportClient
            // 
            this.btnExportClient.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExportClient.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnExportClient.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnExportClient.Location = new System.Drawing.Point(4, 493);
            this.btnExportClient.Margin = new System.Windows.Forms.Padding(4);
            this.btnExportClient.Name = "btnExportClient";
            this.btnExportClient.Size = new System.Drawing.Size(241, 42);
            this.btnExportClient.TabIndex = 106;
            this.btnExportClient.Text = "*btnWhiteListExport";
            this.btnExportClient.UseVisualStyleBackColor = true;
            // 
            // btnNewClient
            // 
            this.btnNewClient.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnNewClient.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnNewClient.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnNewClient.Location = new System.Drawing.Point(4, 360);
            this.btnNewClient.Margin = new System.Windows.Forms.Padding(4);
            this.btnNewClient.Name = "btnNewClient";
            this.btnNewClient.Size = new System.Drawing.Size(241, 42);
            this.btnNewClient.TabIndex = 100;
            this.btnNewClient.Text = "*btnWhiteListNewClient";
            this.btnNewClient.UseVisualStyleBackColor = true;
            // 
            // btnCopyClient
            // 
            this.btnCopyClient.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCopyClient.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnCopyClient.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCopyClient.Location = new System.Drawing.Point(4, 448);
            this.btnCopyClient.Margin = new System.Windows.Forms.Padding(4);
            this.btnCopyClient.Name = "btnCopyClient";
            this.btnCopyClient.Size = new System.Drawing.Size(241, 42);
            this.btnCopyClient.TabIndex = 104;
            this.btnCopyClient.Text = "*btnWhiteListCopyClient";
            this.btnCopyClient.UseVisualStyleBackColor = true;
            // 
            // btnDeleteClient
            // 
            this.btnDeleteClient.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDeleteClient.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnDeleteClient.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnDeleteClient.Location = new System.Drawing.Point(4, 404);
            this.btnDeleteClient.Margin = new System.Windows.Forms.Padding(4);
            this.btnDeleteClient.Name = "btnDeleteClient";
            this.btnDeleteClient.Size = new System.Drawing.Size(241, 42);
            this.btnDeleteClient.TabIndex = 102;
            this.btnDeleteClient.Text = "*btnWhiteListDeleteClient";
            this.btnDeleteClient.UseVisualStyleBackColor = true;
            // 
            // tcServer
            // 
            this.tcServer.ContextMenuStrip = this.cmRechte;
            this.tcServer.Controls.Add(this.tpClient);
            this.tcServer.Controls.Add(this.tpWeb);
            this.tcServer.Controls.Add(this.tpCALROZO);
            this.tcServer.Controls.Add(this.tpISO);
            this.tcServer.Controls.Add(this.tpModbusTCP);
            this.tcServer.Controls.Add(this.tpSnmp);
            this.tcServer.Controls.Add(this.tpBacNet);
            this.tcServer.Controls.Add(this.tpCALLARO);
            this.tcServer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tcServer.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed;
            this.tcServer.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tcServer.Location = new System.Drawing.Point(0, 0);
            this.tcServer.Margin = new System.Windows.Forms.Padding(4);
            this.tcServer.Name = "tcServer";
            this.tcServer.Padding = new System.Drawing.Point(3, 3);
            this.tcServer.SelectedIndex = 0;
            this.tcServer.Size = new System.Drawing.Size(889, 585);
            this.tcServer.TabIndex = 10;
            // 
            // tpClient
            // 
            this.tpClient.BackColor = System.Drawing.Color.Transparent;
            this.tpClient.Controls.Add(this.lblAdressHelp);
            this.tpClient.Controls.Add(this.btnGetArp);
            this.tpClient.Controls.Add(this.txtIp);
            this.tpClient.Controls.Add(this.chkWhiteClientAktiv);
            this.tpClient.Controls.Add(this.btnPing);
            this.tpClient.Controls.Add(this.lblIp);
            this.tpClient.Controls.Add(this.txtName);
            this.tpClient.Controls.Add(this.lblName);
            this.tpClient.Location = new System.Drawing.Point(4, 25);
            this.tpClient.Margin = new System.Windows.Forms.Padding(4);
            this.tpClient.Name = "tpClient";
            this.tpClient.Size = new System.Drawing.Size(881, 556);
            this.tpClient.TabIndex = 5;
            this.tpClient.Text = "*WhiteListClient";
            this.tpClient.UseVisualStyleBackColor = true;
            // 
            // lblAdressHelp
            // 
            this.lblAdressHelp.Location = new System.Drawing.Point(204, 146);
            this.lblAdressHelp.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblAdressHelp.Name = "lblAdressHelp";
            this.lblAdressHelp.Size = new System.Drawing.Size(505, 145);
            this.lblAdressHelp.TabIndex = 205;
            this.lblAdressHelp.Text = "*WhiteListAdressHelp";
            this.lblAdressHelp.Visible = false;
            // 
            // btnGetArp
            // 
            this.btnGetArp.Image = My.Resources.Resources.Network_Client_2_schwarz_32px;
            this.btnGetArp.Location = new System.Drawing.Point(543, 107);
            this.btnGetArp.Margin = new System.Windows.Forms.Padding(4);
            this.btnGetArp.Name = "btnGetArp";
            this.btnGetArp.Size = new System.Drawing.Size(47, 28);
            this.btnGetArp.TabIndex = 204;
            this.btnGetArp.UseVisualStyleBackColor = true;
            // 
            // txtIp
            // 
            this.txtIp.Location = new System.Drawing.Point(204, 73);
            this.txtIp.Margin = new System.Windows.Forms.Padding(4);
            this.txtIp.Name = "txtIp";
            this.txtIp.Size = new System.Drawing.Size(331, 22);
            this.txtIp.TabIndex = 2;
            // 
            // chkWhiteClientAktiv
            // 
            this.chkWhiteClientAktiv.AutoSize = true;
            this.chkWhiteClientAktiv.Location = new System.Drawing.Point(204, 107);
            this.chkWhiteClientAktiv.Margin = new System.Windows.Forms.Padding(4);
            this.chkWhiteClientAktiv.Name = "chkWhiteClientAktiv";
            this.chkWhiteClientAktiv.Size = new System.Drawing.Size(128, 20);
            this.chkWhiteClientAktiv.TabIndex = 203;
            this.chkWhiteClientAktiv.Text = "*WhiteClientAktiv";
            this.chkWhiteClientAktiv.UseVisualStyleBackColor = true;
            // 
            // btnPing
            // 
            this.btnPing.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnPing.Location = new System.Drawing.Point(343, 107);
            this.btnPing.Margin = new System.Windows.Forms.Padding(4);
            this.btnPing.Name = "btnPing";
            this.btnPing.Size = new System.Drawing.Size(192, 28);
            this.btnPing.TabIndex = 100;
            this.btnPing.Text = "*frmDBConnections_btnTestConnection";
            this.btnPing.UseVisualStyleBackColor = true;
            // 
            // lblIp
            // 
            this.lblIp.AutoSize = true;
            this.lblIp.Location = new System.Drawing.Point(20, 74);
            this.lblIp.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblIp.Name = "lblIp";
            this.lblIp.Size = new System.Drawing.Size(116, 16);
            this.lblIp.TabIndex = 202;
            this.lblIp.Text = "*btnWhiteAddress";
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(204, 38);
            this.txtName.Margin = new System.Windows.Forms.Padding(4);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(331, 22);
            this.txtName.TabIndex = 0;
            // 
            // lblName
            // 
            this.lblName.AutoSize = true;
            this.lblName.Location = new System.Drawing.Point(20, 42);
            this.lblName.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(132, 16);
            this.lblName.TabIndex = 200;
            this.lblName.Text = "*btnWhiteNameAlias";
            // 
            // tpWeb
            // 
            this.tpWeb.Controls.Add(this.dgvWeb);
            this.tpWeb.Location = new System.Drawing.Point(4, 25);
            this.tpWeb.Margin = new System.Windows.Forms.Padding(4);
            this.tpWeb.Name = "tpWeb";
            this.tpWeb.Size = new System.Drawing.Size(881, 556);
            this.tpWeb.TabIndex = 0;
            this.tpWeb.Text = "*Project_Properties_HTML_Aktiv";
            this.tpWeb.UseVisualStyleBackColor = true;
            // 
            // dgvWeb
            // 
            this.dgvWeb.AllowUserToAddRows = false;
            this.dgvWeb.AllowUserToDeleteRows = false;
            this.dgvWeb.AllowUserToResizeColumns = false;
            this.dgvWeb.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.dgvWeb.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvWeb.BackgroundColor = System.Drawing.Color.White;
            this.dgvWeb.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvWeb.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dgvWebC1,
            this.dgvWebC2,
            this.dgvWebC3,
            this.dgvWebC4,
            this.dgvWebC5,
            this.dgvWebC6,
            this.dgvWebC7,
            this.dgvWebC8,
            this.dgvWebC9,
            this.dgvWebC10,
            this.dgvWebC11,
            this.dgvWebC12,
            this.dgvWebC13,
            this.dgvWebC14,
            this.dgvWebC15,
            this.dgvWebC16});
            this.dgvWeb.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvWeb.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgvWeb.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvWeb.Location = new System.Drawing.Point(0, 0);
            this.dgvWeb.Margin = new System.Windows.Forms.Padding(4);
            this.dgvWeb.Name = "dgvWeb";
            this.dgvWeb.ReadOnly = true;
            this.dgvWeb.RowHeadersWidth = 25;
            this.dgvWeb.Size = new System.Drawing.Size(881, 556);
            this.dgvWeb.TabIndex = 0;
            // 
            // dgvWebC1
            // 
            this.dgvWebC1.HeaderText = "C1";
            this.dgvWebC1.Name = "dgvWebC1";
            this.dgvWebC1.ReadOnly = true;
            this.dgvWebC1.Width = 25;
            // 
            // dgvWebC2
            // 
            this.dgvWebC2.HeaderText = "C2";
            this.dgvWebC2.Name = "dgvWebC2";
            this.dgvWebC2.ReadOnly = true;
            this.dgvWebC2.Width = 25;
            // 
            // dgvWebC3
            // 
            this.dgvWebC3.HeaderText = "C3";
            this.dgvWebC3.Name = "dgvWebC3";
            this.dgvWebC3.ReadOnly = true;
            this.dgvWebC3.Width = 25;
            // 
            // dgvWebC4
            // 
            this.dgvWebC4.HeaderText = "C4";
            this.dgvWebC4.Name = "dgvWebC4";
            this.dgvWebC4.ReadOnly = true;
            this.dgvWebC4.Width = 25;
            // 
            // dgvWebC5
            // 
            this.dgvWebC5.HeaderText = "C5";
            this.dgvWebC5.Name = "dgvWebC5";
            this.dgvWebC5.ReadOnly = true;
            this.dgvWebC5.Width = 25;
            // 
            // dgvWebC6
            // 
            this.dgvWebC6.HeaderText = "C6";
            this.dgvWebC6.Name = "dgvWebC6";
            this.dgvWebC6.ReadOnly = true;
            this.dgvWebC6.Width = 25;
            // 
            // dgvWebC7
            // 
            this.dgvWebC7.HeaderText = "C7";
            this.dgvWebC7.Name = "dgvWebC7";
            this.dgvWebC7.ReadOnly = true;
            this.dgvWebC7.Width = 25;
            // 
            // dgvWebC8
            // 
            this.dgvWebC8.HeaderText = "C8";
            this.dgvWebC8.Name = "dgvWebC8";
            this.dgvWebC8.ReadOnly = true;
            this.dgvWebC8.Width = 25;
            // 
            // dgvWebC9
            // 
            this.dgvWebC9.HeaderText = "C9";
            this.dgvWebC9.Name = "dgvWebC9";
            this.dgvWebC9.ReadOnly = true;
            this.dgvWebC9.Width = 25;
            // 
            // dgvWebC10
            // 
            this.dgvWebC10.HeaderText = "C10";
            this.dgvWebC10.Name = "dgvWebC10";
            this.dgvWebC10.ReadOnly = true;
            this.dgvWebC10.Width = 25;
            // 
            // dgvWebC11
            // 
            this.dgvWebC11.HeaderText = "C11";
            this.dgvWebC11.Name = "dgvWebC11";
            this.dgvWebC11.ReadOnly = true;
            this.dgvWebC11.Width = 25;
            // 
            // dgvWebC12
            // 
            this.dgvWebC12.HeaderText = "C12";
            this.dgvWebC12.Name = "dgvWebC12";
            this.dgvWebC12.ReadOnly = true;
            this.dgvWebC12.Width = 25;
            // 
            // dgvWebC13
            // 
            this.dgvWebC13.HeaderText = "C13";
            this.dgvWebC13.Name = "dgvWebC13";
            this.dgvWebC13.ReadOnly = true;
            this.dgvWebC13.Width = 25;
            // 
            // dgvWebC14
            // 
            this.dgvWebC14.HeaderText = "C14";
            this.dgvWebC14.Name = "dgvWebC14";
            this.dgvWebC14.ReadOnly = true;
            this.dgvWebC14.Width = 25;
            // 
            // dgvWebC15
            // 
            this.dgvWebC15.HeaderText = "C15";
            this.dgvWebC15.Name = "dgvWebC15";
            this.dgvWebC15.ReadOnly = true;
            this.dgvWebC15.Width = 25;
            // 
            // dgvWebC16
            // 
            this.dgvWebC16.HeaderText = "C16";
            this.dgvWebC16.Name = "dgvWebC16";
            this.dgvWebC16.ReadOnly = true;
            this.dgvWebC16.Width = 25;
            // 
            // tpCALROZO
            // 
            this.tpCALROZO.Controls.Add(this.dgvCALROZO);
            this.tpCALROZO.Location = new System.Drawing.Point(4, 25);
            this.tpCALROZO.Margin = new System.Windows.Forms.Padding(4);
            this.tpCALROZO.Name = "tpCALROZO";
            this.tpCALROZO.Size = new System.Drawing.Size(881, 556);
            this.tpCALROZO.TabIndex = 1;
            this.tpCALROZO.Text = "*Project_Properties_TCPIPServer_Aktiv";
            this.tpCALROZO.UseVisualStyleBackColor = true;
            // 
            // dgvCALROZO
            // 
            this.dgvCALROZO.AllowUserToAddRows = false;
            this.dgvCALROZO.AllowUserToDeleteRows = false;
            this.dgvCALROZO.AllowUserToResizeColumns = false;
            this.dgvCALROZO.AllowUserToResizeRows = false;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.dgvCALROZO.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvCALROZO.BackgroundColor = System.Drawing.Color.White;
            this.dgvCALROZO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvCALROZO.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumn81,
            this.DataGridViewTextBoxColumn82,
            this.DataGridViewTextBoxColumn83,
            this.DataGridViewTextBoxColumn84,
            this.DataGridViewTextBoxColumn85,
            this.DataGridViewTextBoxColumn86,
            this.DataGridViewTextBoxColumn87,
            this.DataGridViewTextBoxColumn88,
            this.DataGridViewTextBoxColumn89,
            this.DataGridViewTextBoxColumn90,
            this.DataGridViewTextBoxColumn91,
            this.DataGridViewTextBoxColumn92,
            this.DataGridViewTextBoxColumn93,
            this.DataGridViewTextBoxColumn94,
            this.DataGridViewTextBoxColumn95,
            this.DataGridViewTextBoxColumn96});
            this.dgvCALROZO.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvCALROZO.DefaultCellStyle = dataGridViewCellStyle4;
            this.dgvCALROZO.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvCALROZO.Location = new System.Drawing.Point(0, 0);
            this.dgvCALROZO.Margin = new System.Windows.Forms.Padding(4);
            this.dgvCALROZO.Name = "dgvCALROZO";
            this.dgvCALROZO.ReadOnly = true;
            this.dgvCALROZO.RowHeadersWidth = 25;
            this.dgvCALROZO.Size = new System.Drawing.Size(881, 556);
            this.dgvCALROZO.TabIndex = 1;
            // 
            // DataGridViewTextBoxColumn81
            // 
            this.DataGridViewTextBoxColumn81.HeaderText = "C1";
            this.DataGridViewTextBoxColumn81.Name = "DataGridViewTextBoxColumn81";
            this.DataGridViewTextBoxColumn81.ReadOnly = true;
            this.DataGridViewTextBoxColumn81.Width = 25;
            // 
            // DataGridViewTextBoxColumn82
            // 
            this.DataGridViewTextBoxColumn82.HeaderText = "C2";
            this.DataGridViewTextBoxColumn82.Name = "DataGridViewTextBoxColumn82";
            this.DataGridViewTextBoxColumn82.ReadOnly = true;
            this.DataGridViewTextBoxColumn82.Width = 25;
            // 
            // DataGridViewTextBoxColumn83
            // 
            this.DataGridViewTextBoxColumn83.HeaderText = "C3";
            this.DataGridViewTextBoxColumn83.Name = "DataGridViewTextBoxColumn83";
            this.DataGridViewTextBoxColumn83.ReadOnly = true;
            this.DataGridViewTextBoxColumn83.Width = 25;
            // 
            // DataGridViewTextBoxColumn84
            // 
            this.DataGridViewTextBoxColumn84.HeaderText = "C4";
            this.DataGridViewTextBoxColumn84.Name = "DataGridViewTextBoxColumn84";
            this.DataGridViewTextBoxColumn84.ReadOnly = true;
            this.DataGridViewTextBoxColumn84.Width = 25;
            // 
            // DataGridViewTextBoxColumn85
            // 
            this.DataGridViewTextBoxColumn85.HeaderText = "C5";
            this.DataGridViewTextBoxColumn85.Name = "DataGridViewTextBoxColumn85";
            this.DataGridViewTextBoxColumn85.ReadOnly = true;
            this.DataGridViewTextBoxColumn85.Width = 25;
            // 
            // DataGridViewTextBoxColumn86
            // 
            this.DataGridViewTextBoxColumn86.HeaderText = "C6";
            this.DataGridViewTextBoxColumn86.Name = "DataGridViewTextBoxColumn86";
            this.DataGridViewTextBoxColumn86.ReadOnly = true;
            this.DataGridViewTextBoxColumn86.Width = 25;
            // 
            // DataGridViewTextBoxColumn87
            // 
            this.DataGridViewTextBoxColumn87.HeaderText = "C7";
            this.DataGridViewTextBoxColumn87.Name = "DataGridViewTextBoxColumn87";
            this.DataGridViewTextBoxColumn87.ReadOnly = true;
            this.DataGridViewTextBoxColumn87.Width = 25;
            // 
            // DataGridViewTextBoxColumn88
            // 
            this.DataGridViewTextBoxColumn88.HeaderText = "C8";
            this.DataGridViewTextBoxColumn88.Name = "DataGridViewTextBoxColumn88";
            this.DataGridViewTextBoxColumn88.ReadOnly = true;
            this.DataGridViewTextBoxColumn88.Width = 25;
            // 
            // DataGridViewTextBoxColumn89
            // 
            this.DataGridViewTextBoxColumn89.HeaderText = "C9";
            this.DataGridViewTextBoxColumn89.Name = "DataGridViewTextBoxColumn89";
            this.DataGridViewTextBoxColumn89.ReadOnly = true;
            this.DataGridViewTextBoxColumn89.Width = 25;
            // 
            // DataGridViewTextBoxColumn90
            // 
            this.DataGridViewTextBoxColumn90.HeaderText = "C10";
            this.DataGridViewTextBoxColumn90.Name = "DataGridViewTextBoxColumn90";
            this.DataGridViewTextBoxColumn90.ReadOnly = true;
            this.DataGridViewTextBoxColumn90.Width = 25;
            // 
            // DataGridViewTextBoxColumn91
            // 
            this.DataGridViewTextBoxColumn91.HeaderText = "C11";
            this.DataGridViewTextBoxColumn91.Name = "DataGridViewTextBoxColumn91";
            this.DataGridViewTextBoxColumn91.ReadOnly = true;
            this.DataGridViewTextBoxColumn91.Width = 25;
            // 
            // DataGridViewTextBoxColumn92
            // 
            this.DataGridViewTextBoxColumn92.HeaderText = "C12";
            this.DataGridViewTextBoxColumn92.Name = "DataGridViewTextBoxColumn92";
            this.DataGridViewTextBoxColumn92.ReadOnly = true;
            this.DataGridViewTextBoxColumn92.Width = 25;
            // 
            // DataGridViewTextBoxColumn93
            // 
            this.DataGridViewTextBoxColumn93.HeaderText = "C13";
            this.DataGridViewTextBoxColumn93.Name = "DataGridViewTextBoxColumn93";
            this.DataGridViewTextBoxColumn93.ReadOnly = true;
            this.DataGridViewTextBoxColumn93.Width = 25;
            // 
            // DataGridViewTextBoxColumn94
            // 
            this.DataGridViewTextBoxColumn94.HeaderText = "C14";
            this.DataGridViewTextBoxColumn94.Name = "DataGridViewTextBoxColumn94";
            this.DataGridViewTextBoxColumn94.ReadOnly = true;
            this.DataGridViewTextBoxColumn94.Width = 25;
            // 
            // DataGridViewTextBoxColumn95
            // 
            this.DataGridViewTextBoxColumn95.HeaderText = "C15";
            this.DataGridViewTextBoxColumn95.Name = "DataGridViewTextBoxColumn95";
            this.DataGridViewTextBoxColumn95.ReadOnly = true;
            this.DataGridViewTextBoxColumn95.Width = 25;
            // 
            // DataGridViewTextBoxColumn96
            // 
            this.DataGridViewTextBoxColumn96.HeaderText = "C16";
            this.DataGridViewTextBoxColumn96.Name = "DataGridViewTextBoxColumn96";
            this.DataGridViewTextBoxColumn96.ReadOnly = true;
            this.DataGridViewTextBoxColumn96.Width = 25;
            // 
            // tpISO
            // 
            this.tpISO.Controls.Add(this.dgvISO);
            this.tpISO.Location = new System.Drawing.Point(4, 25);
            this.tpISO.Margin = new System.Windows.Forms.Padding(4);
            this.tpISO.Name = "tpISO";
            this.tpISO.Size = new System.Drawing.Size(881, 556);
            this.tpISO.TabIndex = 2;
            this.tpISO.Text = "*Project_Properties_Iso over TCP SERVER";
            this.tpISO.UseVisualStyleBackColor = true;
            // 
            // dgvISO
            // 
            this.dgvISO.AllowUserToAddRows = false;
            this.dgvISO.AllowUserToDeleteRows = false;
            this.dgvISO.AllowUserToResizeColumns = false;
            this.dgvISO.AllowUserToResizeRows = false;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.dgvISO.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle5;
            this.dgvISO.BackgroundColor = System.Drawing.Color.White;
            this.dgvISO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvISO.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumn97,
            this.DataGridViewTextBoxColumn98,
            this.DataGridViewTextBoxColumn99,
            this.DataGridViewTextBoxColumn100,
            this.DataGridViewTextBoxColumn101,
            this.DataGridViewTextBoxColumn102,
            this.DataGridViewTextBoxColumn103,
            this.DataGridViewTextBoxColumn104,
            this.DataGridViewTextBoxColumn105,
            this.DataGridViewTextBoxColumn106,
            this.DataGridViewTextBoxColumn107,
            this.DataGridViewTextBoxColumn108,
            this.DataGridViewTextBoxColumn109,
            this.DataGridViewTextBoxColumn110,
            this.DataGridViewTextBoxColumn111,
            this.DataGridViewTextBoxColumn112});
            this.dgvISO.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvISO.DefaultCellStyle = dataGridViewCellStyle6;
            this.dgvISO.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvISO.Location = new System.Drawing.Point(0, 0);
            this.dgvISO.Margin = new System.Windows.Forms.Padding(4);
            this.dgvISO.Name = "dgvISO";
            this.dgvISO.ReadOnly = true;
            this.dgvISO.RowHeadersWidth = 25;
            this.dgvISO.Size = new System.Drawing.Size(881, 556);
            this.dgvISO.TabIndex = 1;
            // 
            // DataGridViewTextBoxColumn97
            // 
            this.DataGridViewTextBoxColumn97.HeaderText = "C1";
            this.DataGridViewTextBoxColumn97.Name = "DataGridViewTextBoxColumn97";
            this.DataGridViewTextBoxColumn97.ReadOnly = true;
            this.DataGridViewTextBoxColumn97.Width = 25;
            // 
            // DataGridViewTextBoxColumn98
            // 
            this.DataGridViewTextBoxColumn98.HeaderText = "C2";
            this.DataGridViewTextBoxColumn98.Name = "DataGridViewTextBoxColumn98";
            this.DataGridViewTextBoxColumn98.ReadOnly = true;
            this.DataGridViewTextBoxColumn98.Width = 25;
            // 
            // DataGridViewTextBoxColumn99
            // 
            this.DataGridViewTextBoxColumn99.HeaderText = "C3";
            this.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99";
            this.DataGridViewTextBoxColumn99.ReadOnly = true;
            this.DataGridViewTextBoxColumn99.Width = 25;
            // 
            // DataGridViewTextBoxColumn100
            // 
            this.DataGridViewTextBoxColumn100.HeaderText = "C4";
            this.DataGridViewTextBoxColumn100.Name = "DataGridViewTextBoxColumn100";
            this.DataGridViewTextBoxColumn100.ReadOnly = true;
            this.DataGridViewTextBoxColumn100.Width = 25;
            // 
            // DataGridViewTextBoxColumn101
            // 
            this.DataGridViewTextBoxColumn101.HeaderText = "C5";
            this.DataGridViewTextBoxColumn101.Name = "DataGridViewTextBoxColumn101";
            this.DataGridViewTextBoxColumn101.ReadOnly = true;
            this.DataGridViewTextBoxColumn101.Width = 25;
            // 
            // DataGridViewTextBoxColumn102
            // 
            this.DataGridViewTextBoxColumn102.HeaderText = "C6";
            this.DataGridViewTextBoxColumn102.Name = "DataGridViewTextBoxColumn102";
            this.DataGridViewTextBoxColumn102.ReadOnly = true;
            this.DataGridViewTextBoxColumn102.Width = 25;
            // 
            // DataGridViewTextBoxColumn103
            // 
            this.DataGridViewTextBoxColumn103.HeaderText = "C7";
            this.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103";
            this.DataGridViewTextBoxColumn103.ReadOnly = true;
            this.DataGridViewTextBoxColumn103.Width = 25;
            // 
            // DataGridViewTextBoxColumn104
            // 
            this.DataGridViewTextBoxColumn104.HeaderText = "C8";
            this.DataGridViewTextBoxColumn104.Name = "DataGridViewTextBoxColumn104";
            this.DataGridViewTextBoxColumn104.ReadOnly = true;
            this.DataGridViewTextBoxColumn104.Width = 25;
            // 
            // DataGridViewTextBoxColumn105
            // 
            this.DataGridViewTextBoxColumn105.HeaderText = "C9";
            this.DataGridViewTextBoxColumn105.Name = "DataGridViewTextBoxColumn105";
            this.DataGridViewTextBoxColumn105.ReadOnly = true;
            this.DataGridViewTextBoxColumn105.Width = 25;
            // 
            // DataGridViewTextBoxColumn106
            // 
            this.DataGridViewTextBoxColumn106.HeaderText = "C10";
            this.DataGridViewTextBoxColumn106.Name = "DataGridViewTextBoxColumn106";
            this.DataGridViewTextBoxColumn106.ReadOnly = true;
            this.DataGridViewTextBoxColumn106.Width = 25;
            // 
            // DataGridViewTextBoxColumn107
            // 
            this.DataGridViewTextBoxColumn107.HeaderText = "C11";
            this.DataGridViewTextBoxColumn107.Name = "DataGridViewTextBoxColumn107";
            this.DataGridViewTextBoxColumn107.ReadOnly = true;
            this.DataGridViewTextBoxColumn107.Width = 25;
            // 
            // DataGridViewTextBoxColumn108
            // 
            this.DataGridViewTextBoxColumn108.HeaderText = "C12";
            this.DataGridViewTextBoxColumn108.Name = "DataGridViewTextBoxColumn108";
            this.DataGridViewTextBoxColumn108.ReadOnly = true;
            this.DataGridViewTextBoxColumn108.Width = 25;
            // 
            // DataGridViewTextBoxColumn109
            // 
            this.DataGridViewTextBoxColumn109.HeaderText = "C13";
            this.DataGridViewTextBoxColumn109.Name = "DataGridViewTextBoxColumn109";
            this.DataGridViewTextBoxColumn109.ReadOnly = true;
            this.DataGridViewTextBoxColumn109.Width = 25;
            // 
            // DataGridViewTextBoxColumn110
            // 
            this.DataGridViewTextBoxColumn110.HeaderText = "C14";
            this.DataGridViewTextBoxColumn110.Name = "DataGridViewTextBoxColumn110";
            this.DataGridViewTextBoxColumn110.ReadOnly = true;
            this.DataGridViewTextBoxColumn110.Width = 25;
            // 
            // DataGridViewTextBoxColumn111
            // 
            this.DataGridViewTextBoxColumn111.HeaderText = "C15";
            this.DataGridViewTextBoxColumn111.Name = "DataGridViewTextBoxColumn111";
            this.DataGridViewTextBoxColumn111.ReadOnly = true;
            this.DataGridViewTextBoxColumn111.Width = 25;
            // 
            // DataGridViewTextBoxColumn112
            // 
            this.DataGridViewTextBoxColumn112.HeaderText = "C16";
            this.DataGridViewTextBoxColumn112.Name = "DataGridViewTextBoxColumn112";
            this.DataGridViewTextBoxColumn112.ReadOnly = true;
            this.DataGridViewTextBoxColumn112.Width = 25;
            // 
            // tpModbusTCP
            // 
            this.tpModbusTCP.Controls.Add(this.DGVModbusTCP);
            this.tpModbusTCP.Location = new System.Drawing.Point(4, 25);
            this.tpModbusTCP.Margin = new System.Windows.Forms.Padding(4);
            this.tpModbusTCP.Name = "tpModbusTCP";
            this.tpModbusTCP.Size = new System.Drawing.Size(881, 556);
            this.tpModbusTCP.TabIndex = 3;
            this.tpModbusTCP.Text = "*Project_Properties_MODBUS_SERVER";
            this.tpModbusTCP.UseVisualStyleBackColor = true;
            // 
            // DGVModbusTCP
            // 
            this.DGVModbusTCP.AllowUserToAddRows = false;
            this.DGVModbusTCP.AllowUserToDeleteRows = false;
            this.DGVModbusTCP.AllowUserToResizeColumns = false;
            this.DGVModbusTCP.AllowUserToResizeRows = false;
            dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.DGVModbusTCP.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle7;
            this.DGVModbusTCP.BackgroundColor = System.Drawing.Color.White;
            this.DGVModbusTCP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.DGVModbusTCP.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumn129,
            this.DataGridViewTextBoxColumn130,
            this.DataGridViewTextBoxColumn131,
            this.DataGridViewTextBoxColumn132,
            this.DataGridViewTextBoxColumn133,
            this.DataGridViewTextBoxColumn134,
            this.DataGridViewTextBoxColumn135,
            this.DataGridViewTextBoxColumn136,
            this.DataGridViewTextBoxColumn137,
            this.DataGridViewTextBoxColumn138,
            this.DataGridViewTextBoxColumn139,
            this.DataGridViewTextBoxColumn140,
            this.DataGridViewTextBoxColumn141,
            this.DataGridViewTextBoxColumn142,
            this.DataGridViewTextBoxColumn143,
            this.DataGridViewTextBoxColumn144});
            this.DGVModbusTCP.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle8.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.DGVModbusTCP.DefaultCellStyle = dataGridViewCellStyle8;
            this.DGVModbusTCP.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DGVModbusTCP.Location = new System.Drawing.Point(0, 0);
            this.DGVModbusTCP.Margin = new System.Windows.Forms.Padding(4);
            this.DGVModbusTCP.Name = "DGVModbusTCP";
            this.DGVModbusTCP.ReadOnly = true;
            this.DGVModbusTCP.RowHeadersWidth = 25;
            this.DGVModbusTCP.Size = new System.Drawing.Size(881, 556);
            this.DGVModbusTCP.TabIndex = 1;
            // 
            // DataGridViewTextBoxColumn129
            // 
            this.DataGridViewTextBoxColumn129.HeaderText = "C1";
            this.DataGridViewTextBoxColumn129.Name = "DataGridViewTextBoxColumn129";
            this.DataGridViewTextBoxColumn129.ReadOnly = true;
            this.DataGridViewTextBoxColumn129.Width = 25;
            // 
            // DataGridViewTextBoxColumn130
            // 
            this.DataGridViewTextBoxColumn130.HeaderText = "C2";
            this.DataGridViewTextBoxColumn130.Name = "DataGridViewTextBoxColumn130";
            this.DataGridViewTextBoxColumn130.ReadOnly = true;
            this.DataGridViewTextBoxColumn130.Width = 25;
            // 
            // DataGridViewTextBoxColumn131
            // 
            this.DataGridViewTextBoxColumn131.HeaderText = "C3";
            this.DataGridViewTextBoxColumn131.Name = "DataGridViewTextBoxColumn131";
            this.DataGridViewTextBoxColumn131.ReadOnly = true;
            this.DataGridViewTextBoxColumn131.Width = 25;
            // 
            // DataGridViewTextBoxColumn132
            // 
            this.DataGridViewTextBoxColumn132.HeaderText = "C4";
            this.DataGridViewTextBoxColumn132.Name = "DataGridViewTextBoxColumn132";
            this.DataGridViewTextBoxColumn132.ReadOnly = true;
            this.DataGridViewTextBoxColumn132.Width = 25;
            // 
            // DataGridViewTextBoxColumn133
            // 
            this.DataGridViewTextBoxColumn133.HeaderText = "C5";
            this.DataGridViewTextBoxColumn133.Name = "DataGridViewTextBoxColumn133";
            this.DataGridViewTextBoxColumn133.ReadOnly = true;
            this.DataGridViewTextBoxColumn133.Width = 25;
            // 
            // DataGridViewTextBoxColumn134
            // 
            this.DataGridViewTextBoxColumn134.HeaderText = "C6";
            this.DataGridViewTextBoxColumn134.Name = "DataGridViewTextBoxColumn134";
            this.DataGridViewTextBoxColumn134.ReadOnly = true;
            this.DataGridViewTextBoxColumn134.Width = 25;
            // 
            // DataGridViewTextBoxColumn135
            // 
            this.DataGridViewTextBoxColumn135.HeaderText = "C7";
            this.DataGridViewTextBoxColumn135.Name = "DataGridViewTextBoxColumn135";
            this.DataGridViewTextBoxColumn135.ReadOnly = true;
            this.DataGridViewTextBoxColumn135.Width = 25;
            // 
            // DataGridViewTextBoxColumn136
            // 
            this.DataGridViewTextBoxColumn136.HeaderText = "C8";
            this.DataGridViewTextBoxColumn136.Name = "DataGridViewTextBoxColumn136";
            this.DataGridViewTextBoxColumn136.ReadOnly = true;
            this.DataGridViewTextBoxColumn136.Width = 25;
            // 
            // DataGridViewTextBoxColumn137
            // 
            this.DataGridViewTextBoxColumn137.HeaderText = "C9";
            this.DataGridViewTextBoxColumn137.Name = "DataGridViewTextBoxColumn137";
            this.DataGridViewTextBoxColumn137.ReadOnly = true;
            this.DataGridViewTextBoxColumn137.Width = 25;
            // 
            // DataGridViewTextBoxColumn138
            // 
            this.DataGridViewTextBoxColumn138.HeaderText = "C10";
            this.DataGridViewTextBoxColumn138.Name = "DataGridViewTextBoxColumn138";
            this.DataGridViewTextBoxColumn138.ReadOnly = true;
            this.DataGridViewTextBoxColumn138.Width = 25;
            // 
            // DataGridViewTextBoxColumn139
            // 
            this.DataGridViewTextBoxColumn139.HeaderText = "C11";
            this.DataGridViewTextBoxColumn139.Name = "DataGridViewTextBoxColumn139";
            this.DataGridViewTextBoxColumn139.ReadOnly = true;
            this.DataGridViewTextBoxColumn139.Width = 25;
            // 
            // DataGridViewTextBoxColumn140
            // 
            this.DataGridViewTextBoxColumn140.HeaderText = "C12";
            this.DataGridViewTextBoxColumn140.Name = "DataGridViewTextBoxColumn140";
            this.DataGridViewTextBoxColumn140.ReadOnly = true;
            this.DataGridViewTextBoxColumn140.Width = 25;
            // 
            // DataGridViewTextBoxColumn141
            // 
            this.DataGridViewTextBoxColumn141.HeaderText = "C13";
            this.DataGridViewTextBoxColumn141.Name = "DataGridViewTextBoxColumn141";
            this.DataGridViewTextBoxColumn141.ReadOnly = true;
            this.DataGridViewTextBoxColumn141.Width = 25;
            // 
            // DataGridViewTextBoxColumn142
            // 
            this.DataGridViewTextBoxColumn142.HeaderText = "C14";
            this.DataGridViewTextBoxColumn142.Name = "DataGridViewTextBoxColumn142";
            this.DataGridViewTextBoxColumn142.ReadOnly = true;
            this.DataGridViewTextBoxColumn142.Width = 25;
            // 
            // DataGridViewTextBoxColumn143
            // 
            this.DataGridViewTextBoxColumn143.HeaderText = "C15";
            this.DataGridViewTextBoxColumn143.Name = "DataGridViewTextBoxColumn143";
            this.DataGridViewTextBoxColumn143.ReadOnly = true;
            this.DataGridViewTextBoxColumn143.Width = 25;
            // 
            // DataGridViewTextBoxColumn144
            // 
            this.DataGridViewTextBoxColumn144.HeaderText = "C16";
            this.DataGridViewTextBoxColumn144.Name = "DataGridViewTextBoxColumn144";
            this.DataGridViewTextBoxColumn144.ReadOnly = true;
            this.DataGridViewTextBoxColumn144.Width = 25;
            // 
            // tpSnmp
            // 
            this.tpSnmp.Controls.Add(this.dgvSNMP);
            this.tpSnmp.Location = new System.Drawing.Point(4, 25);
            this.tpSnmp.Margin = new System.Windows.Forms.Padding(4);
            this.tpSnmp.Name = "tpSnmp";
            this.tpSnmp.Size = new System.Drawing.Size(881, 556);
            this.tpSnmp.TabIndex = 4;
            this.tpSnmp.Text = "*Project_Properties_SNMP_SERVER";
            this.tpSnmp.UseVisualStyleBackColor = true;
            // 
            // dgvSNMP
            // 
            this.dgvSNMP.AllowUserToAddRows = false;
            this.dgvSNMP.AllowUserToDeleteRows = false;
            this.dgvSNMP.AllowUserToResizeColumns = false;
            this.dgvSNMP.AllowUserToResizeRows = false;
            dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle9.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.dgvSNMP.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle9;
            this.dgvSNMP.BackgroundColor = System.Drawing.Color.White;
            this.dgvSNMP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSNMP.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumn113,
            this.DataGridViewTextBoxColumn114,
            this.DataGridViewTextBoxColumn115,
            this.DataGridViewTextBoxColumn116,
            this.DataGridViewTextBoxColumn117,
            this.DataGridViewTextBoxColumn118,
            this.DataGridViewTextBoxColumn119,
            this.DataGridViewTextBoxColumn120,
            this.DataGridViewTextBoxColumn121,
            this.DataGridViewTextBoxColumn122,
            this.DataGridViewTextBoxColumn123,
            this.DataGridViewTextBoxColumn124,
            this.DataGridViewTextBoxColumn125,
            this.DataGridViewTextBoxColumn126,
            this.DataGridViewTextBoxColumn127,
            this.DataGridViewTextBoxColumn128});
            this.dgvSNMP.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle10.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvSNMP.DefaultCellStyle = dataGridViewCellStyle10;
            this.dgvSNMP.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvSNMP.Location = new System.Drawing.Point(0, 0);
            this.dgvSNMP.Margin = new System.Windows.Forms.Padding(4);
            this.dgvSNMP.Name = "dgvSNMP";
            this.dgvSNMP.ReadOnly = true;
            this.dgvSNMP.RowHeadersWidth = 25;
            this.dgvSNMP.Size = new System.Drawing.Size(881, 556);
            this.dgvSNMP.TabIndex = 1;
            // 
            // DataGridViewTextBoxColumn113
            // 
            this.DataGridViewTextBoxColumn113.HeaderText = "C1";
            this.DataGridViewTextBoxColumn113.Name = "DataGridViewTextBoxColumn113";
            this.DataGridViewTextBoxColumn113.ReadOnly = true;
            this.DataGridViewTextBoxColumn113.Width = 25;
            // 
            // DataGridViewTextBoxColumn114
            // 
            this.DataGridViewTextBoxColumn114.HeaderText = "C2";
            this.DataGridViewTextBoxColumn114.Name = "DataGridViewTextBoxColumn114";
            this.DataGridViewTextBoxColumn114.ReadOnly = true;
            this.DataGridViewTextBoxColumn114.Width = 25;
            // 
            // DataGridViewTextBoxColumn115
            // 
            this.DataGridViewTextBoxColumn115.HeaderText = "C3";
            this.DataGridViewTextBoxColumn115.Name = "DataGridViewTextBoxColumn115";
            this.DataGridViewTextBoxColumn115.ReadOnly = true;
            this.DataGridViewTextBoxColumn115.Width = 25;
            // 
            // DataGridViewTextBoxColumn116
            // 
            this.DataGridViewTextBoxColumn116.HeaderText = "C4";
            this.DataGridViewTextBoxColumn116.Name = "DataGridViewTextBoxColumn116";
            this.DataGridViewTextBoxColumn116.ReadOnly = true;
            this.DataGridViewTextBoxColumn116.Width = 25;
            // 
            // DataGridViewTextBoxColumn117
            // 
            this.DataGridViewTextBoxColumn117.HeaderText = "C5";
            this.DataGridViewTextBoxColumn117.Name = "DataGridViewTextBoxColumn117";
            this.DataGridViewTextBoxColumn117.ReadOnly = true;
            this.DataGridViewTextBoxColumn117.Width = 25;
            // 
            // DataGridViewTextBoxColumn118
            // 
            this.DataGridViewTextBoxColumn118.HeaderText = "C6";
            this.DataGridViewTextBoxColumn118.Name = "DataGridViewTextBoxColumn118";
            this.DataGridViewTextBoxColumn118.ReadOnly = true;
            this.DataGridViewTextBoxColumn118.Width = 25;
            // 
            // DataGridViewTextBoxColumn119
            // 
            this.DataGridViewTextBoxColumn119.HeaderText = "C7";
            this.DataGridViewTextBoxColumn119.Name = "DataGridViewTextBoxColumn119";
            this.DataGridViewTextBoxColumn119.ReadOnly = true;
            this.DataGridViewTextBoxColumn119.Width = 25;
            // 
            // DataGridViewTextBoxColumn120
            // 
            this.DataGridViewTextBoxColumn120.HeaderText = "C8";
            this.DataGridViewTextBoxColumn120.Name = "DataGridViewTextBoxColumn120";
            this.DataGridViewTextBoxColumn120.ReadOnly = true;
            this.DataGridViewTextBoxColumn120.Width = 25;
            // 
            // DataGridViewTextBoxColumn121
            // 
            this.DataGridViewTextBoxColumn121.HeaderText = "C9";
            this.DataGridViewTextBoxColumn121.Name = "DataGridViewTextBoxColumn121";
            this.DataGridViewTextBoxColumn121.ReadOnly = true;
            this.DataGridViewTextBoxColumn121.Width = 25;
            // 
            // DataGridViewTextBoxColumn122
            // 
            this.DataGridViewTextBoxColumn122.HeaderText = "C10";
            this.DataGridViewTextBoxColumn122.Name = "DataGridViewTextBoxColumn122";
            this.DataGridViewTextBoxColumn122.ReadOnly = true;
            this.DataGridViewTextBoxColumn122.Width = 25;
            // 
            // DataGridViewTextBoxColumn123
            // 
            this.DataGridViewTextBoxColumn123.HeaderText = "C11";
            this.DataGridViewTextBoxColumn123.Name = "DataGridViewTextBoxColumn123";
            this.DataGridViewTextBoxColumn123.ReadOnly = true;
            this.DataGridViewTextBoxColumn123.Width = 25;
            // 
            // DataGridViewTextBoxColumn124
            // 
            this.DataGridViewTextBoxColumn124.HeaderText = "C12";
            this.DataGridViewTextBoxColumn124.Name = "DataGridViewTextBoxColumn124";
            this.DataGridViewTextBoxColumn124.ReadOnly = true;
            this.DataGridViewTextBoxColumn124.Width = 25;
            // 
            // DataGridViewTextBoxColumn125
            // 
            this.DataGridViewTextBoxColumn125.HeaderText = "C13";
            this.DataGridViewTextBoxColumn125.Name = "DataGridViewTextBoxColumn125";
            this.DataGridViewTextBoxColumn125.ReadOnly = true;
            this.DataGridViewTextBoxColumn125.Width = 25;
            // 
            // DataGridViewTextBoxColumn126
            // 
            this.DataGridViewTextBoxColumn126.HeaderText = "C14";
            this.DataGridViewTextBoxColumn126.Name = "DataGridViewTextBoxColumn126";
            this.DataGridViewTextBoxColumn126.ReadOnly = true;
            this.DataGridViewTextBoxColumn126.Width = 25;
            // 
            // DataGridViewTextBoxColumn127
            // 
            this.DataGridViewTextBoxColumn127.HeaderText = "C15";
            this.DataGridViewTextBoxColumn127.Name = "DataGridViewTextBoxColumn127";
            this.DataGridViewTextBoxColumn127.ReadOnly = true;
            this.DataGridViewTextBoxColumn127.Width = 25;
            // 
            // DataGridViewTextBoxColumn128
            // 
            this.DataGridViewTextBoxColumn128.HeaderText = "C16";
            this.DataGridViewTextBoxColumn128.Name = "DataGridViewTextBoxColumn128";
            this.DataGridViewTextBoxColumn128.ReadOnly = true;
            this.DataGridViewTextBoxColumn128.Width = 25;
            // 
            // tpBacNet
            // 
            this.tpBacNet.Controls.Add(this.dgvBacnet);
            this.tpBacNet.Location = new System.Drawing.Point(4, 25);
            this.tpBacNet.Name = "tpBacNet";
            this.tpBacNet.Size = new System.Drawing.Size(881, 556);
            this.tpBacNet.TabIndex = 6;
            this.tpBacNet.Text = "*Project_Properties_BACNET_SERVER";
            this.tpBacNet.UseVisualStyleBackColor = true;
            // 
            // dgvBacnet
            // 
            this.dgvBacnet.AllowUserToAddRows = false;
            this.dgvBacnet.AllowUserToDeleteRows = false;
            this.dgvBacnet.AllowUserToResizeColumns = false;
            this.dgvBacnet.AllowUserToResizeRows = false;
            dataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle11.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.dgvBacnet.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle11;
            this.dgvBacnet.BackgroundColor = System.Drawing.Color.White;
            this.dgvBacnet.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvBacnet.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumn145,
            this.DataGridViewTextBoxColumn146,
            this.DataGridViewTextBoxColumn147,
            this.DataGridViewTextBoxColumn148,
            this.DataGridViewTextBoxColumn149,
            this.DataGridViewTextBoxColumn150,
            this.DataGridViewTextBoxColumn151,
            this.DataGridViewTextBoxColumn152,
            this.DataGridViewTextBoxColumn153,
            this.DataGridViewTextBoxColumn154,
            this.DataGridViewTextBoxColumn155,
            this.DataGridViewTextBoxColumn156,
            this.DataGridViewTextBoxColumn157,
            this.DataGridViewTextBoxColumn158,
            this.DataGridViewTextBoxColumn159,
            this.DataGridViewTextBoxColumn160});
            this.dgvBacnet.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle12.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle12.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvBacnet.DefaultCellStyle = dataGridViewCellStyle12;
            this.dgvBacnet.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvBacnet.Location = new System.Drawing.Point(0, 0);
            this.dgvBacnet.Margin = new System.Windows.Forms.Padding(4);
            this.dgvBacnet.Name = "dgvBacnet";
            this.dgvBacnet.ReadOnly = true;
            this.dgvBacnet.RowHeadersWidth = 25;
            this.dgvBacnet.Size = new System.Drawing.Size(881, 556);
            this.dgvBacnet.TabIndex = 2;
            // 
            // DataGridViewTextBoxColumn145
            // 
            this.DataGridViewTextBoxColumn145.HeaderText = "C1";
            this.DataGridViewTextBoxColumn145.Name = "DataGridViewTextBoxColumn145";
            this.DataGridViewTextBoxColumn145.ReadOnly = true;
            this.DataGridViewTextBoxColumn145.Width = 25;
            // 
            // DataGridViewTextBoxColumn146
            // 
            this.DataGridViewTextBoxColumn146.HeaderText = "C2";
            this.DataGridViewTextBoxColumn146.Name = "DataGridViewTextBoxColumn146";
            this.DataGridViewTextBoxColumn146.ReadOnly = true;
            this.DataGridViewTextBoxColumn146.Width = 25;
            // 
            // DataGridViewTextBoxColumn147
            // 
            this.DataGridViewTextBoxColumn147.HeaderText = "C3";
            this.DataGridViewTextBoxColumn147.Name = "DataGridViewTextBoxColumn147";
            this.DataGridViewTextBoxColumn147.ReadOnly = true;
            this.DataGridViewTextBoxColumn147.Width = 25;
            // 
            // DataGridViewTextBoxColumn148
            // 
            this.DataGridViewTextBoxColumn148.HeaderText = "C4";
            this.DataGridViewTextBoxColumn148.Name = "DataGridViewTextBoxColumn148";
            this.DataGridViewTextBoxColumn148.ReadOnly = true;
            this.DataGridViewTextBoxColumn148.Width = 25;
            // 
            // DataGridViewTextBoxColumn149
            // 
            this.DataGridViewTextBoxColumn149.HeaderText = "C5";
            this.DataGridViewTextBoxColumn149.Name = "DataGridViewTextBoxColumn149";
            this.DataGridViewTextBoxColumn149.ReadOnly = true;
            this.DataGridViewTextBoxColumn149.Width = 25;
            // 
            // DataGridViewTextBoxColumn150
            // 
            this.DataGridViewTextBoxColumn150.HeaderText = "C6";
            this.DataGridViewTextBoxColumn150.Name = "DataGridViewTextBoxColumn150";
            this.DataGridViewTextBoxColumn150.ReadOnly = true;
            this.DataGridViewTextBoxColumn150.Width = 25;
            // 
            // DataGridViewTextBoxColumn151
            // 
            this.DataGridViewTextBoxColumn151.HeaderText = "C7";
            this.DataGridViewTextBoxColumn151.Name = "DataGridViewTextBoxColumn151";
            this.DataGridViewTextBoxColumn151.ReadOnly = true;
            this.DataGridViewTextBoxColumn151.Width = 25;
            // 
            // DataGridViewTextBoxColumn152
            // 
            this.DataGridViewTextBoxColumn152.HeaderText = "C8";
            this.DataGridViewTextBoxColumn152.Name = "DataGridViewTextBoxColumn152";
            this.DataGridViewTextBoxColumn152.ReadOnly = true;
            this.DataGridViewTextBoxColumn152.Width = 25;
            // 
            // DataGridViewTextBoxColumn153
            // 
            this.DataGridViewTextBoxColumn153.HeaderText = "C9";
            this.DataGridViewTextBoxColumn153.Name = "DataGridViewTextBoxColumn153";
            this.DataGridViewTextBoxColumn153.ReadOnly = true;
            this.DataGridViewTextBoxColumn153.Width = 25;
            // 
            // DataGridViewTextBoxColumn154
            // 
            this.DataGridViewTextBoxColumn154.HeaderText = "C10";
            this.DataGridViewTextBoxColumn154.Name = "DataGridViewTextBoxColumn154";
            this.DataGridViewTextBoxColumn154.ReadOnly = true;
            this.DataGridViewTextBoxColumn154.Width = 25;
            // 
            // DataGridViewTextBoxColumn155
            // 
            this.DataGridViewTextBoxColumn155.HeaderText = "C11";
            this.DataGridViewTextBoxColumn155.Name = "DataGridViewTextBoxColumn155";
            this.DataGridViewTextBoxColumn155.ReadOnly = true;
            this.DataGridViewTextBoxColumn155.Width = 25;
            // 
            // DataGridViewTextBoxColumn156
            // 
            this.DataGridViewTextBoxColumn156.HeaderText = "C12";
            this.DataGridViewTextBoxColumn156.Name = "DataGridViewTextBoxColumn156";
            this.DataGridViewTextBoxColumn156.ReadOnly = true;
            this.DataGridViewTextBoxColumn156.Width = 25;
            // 
            // DataGridViewTextBoxColumn157
            // 
            this.DataGridViewTextBoxColumn157.HeaderText = "C13";
            this.DataGridViewTextBoxColumn157.Name = "DataGridViewTextBoxColumn157";
            this.DataGridViewTextBoxColumn157.ReadOnly = true;
            this.DataGridViewTextBoxColumn157.Width = 25;
            // 
            // DataGridViewTextBoxColumn158
            // 
            this.DataGridViewTextBoxColumn158.HeaderText = "C14";
            this.DataGridViewTextBoxColumn158.Name = "DataGridViewTextBoxColumn158";
            this.DataGridViewTextBoxColumn158.ReadOnly = true;
            this.DataGridViewTextBoxColumn158.Width = 25;
            // 
            // DataGridViewTextBoxColumn159
            // 
            this.DataGridViewTextBoxColumn159.HeaderText = "C15";
            this.DataGridViewTextBoxColumn159.Name = "DataGridViewTextBoxColumn159";
            this.DataGridViewTextBoxColumn159.ReadOnly = true;
            this.DataGridViewTextBoxColumn159.Width = 25;
            // 
            // DataGridViewTextBoxColumn160
            // 
            this.DataGridViewTextBoxColumn160.HeaderText = "C16";
            this.DataGridViewTextBoxColumn160.Name = "DataGridViewTextBoxColumn160";
            this.DataGridViewTextBoxColumn160.ReadOnly = true;
            this.DataGridViewTextBoxColumn160.Width = 25;
            // 
            // tpCALLARO
            // 
            this.tpCALLARO.Controls.Add(this.dgvCALLARO);
            this.tpCALLARO.Location = new System.Drawing.Point(4, 25);
            this.tpCALLARO.Name = "tpCALLARO";
            this.tpCALLARO.Size = new System.Drawing.Size(881, 556);
            this.tpCALLARO.TabIndex = 7;
            this.tpCALLARO.Text = "*Project_Properties_CALLARO_SERVER";
            this.tpCALLARO.UseVisualStyleBackColor = true;
            // 
            // dgvCALLARO
            // 
            this.dgvCALLARO.AllowUserToAddRows = false;
            this.dgvCALLARO.AllowUserToDeleteRows = false;
            this.dgvCALLARO.AllowUserToResizeColumns = false;
            this.dgvCALLARO.AllowUserToResizeRows = false;
            dataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle13.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle13.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            this.dgvCALLARO.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle13;
            this.dgvCALLARO.BackgroundColor = System.Drawing.Color.White;
            this.dgvCALLARO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvCALLARO.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumn161,
            this.DataGridViewTextBoxColumn162,
            this.DataGridViewTextBoxColumn163,
            this.DataGridViewTextBoxColumn164,
            this.DataGridViewTextBoxColumn165,
            this.DataGridViewTextBoxColumn166,
            this.DataGridViewTextBoxColumn167,
            this.DataGridViewTextBoxColumn168,
            this.DataGridViewTextBoxColumn169,
            this.DataGridViewTextBoxColumn170,
            this.DataGridViewTextBoxColumn171,
            this.DataGridViewTextBoxColumn172,
            this.DataGridViewTextBoxColumn173,
            this.DataGridViewTextBoxColumn174,
            this.DataGridViewTextBoxColumn175,
            this.DataGridViewTextBoxColumn176});
            this.dgvCALLARO.ContextMenuStrip = this.cmRechte;
            dataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle14.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle14.SelectionBackColor = System.Drawing.Color.Transparent;
            dataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvCALLARO.DefaultCellStyle = dataGridViewCellStyle14;
            this.dgvCALLARO.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvCALLARO.Location = new System.Drawing.Point(0, 0);
            this.dgvCALLARO.Margin = new System.Windows.Forms.Padding(4);
            this.dgvCALLARO.Name = "dgvCALLARO";
            this.dgvCALLARO.ReadOnly = true;
            this.dgvCALLARO.RowHeadersWidth = 25;
            this.dgvCALLARO.Size = new System.Drawing.Size(881, 556);
            this.dgvCALLARO.TabIndex = 2;
            // 
            // DataGridViewTextBoxColumn161
            // 
            this.DataGridViewTextBoxColumn161.HeaderText = "C1";
            this.DataGridViewTextBoxColumn161.Name = "DataGridViewTextBoxColumn161";
            this.DataGridViewTextBoxColumn161.ReadOnly = true;
            this.DataGridViewTextBoxColumn161.Width = 25;
            // 
            // DataGridViewTextBoxColumn162
            // 
            this.DataGridViewTextBoxColumn162.HeaderText = "C2";
            this.DataGridViewTextBoxColumn162.Name = "DataGridViewTextBoxColumn162";
            this.DataGridViewTextBoxColumn162.ReadOnly = true;
            this.DataGridViewTextBoxColumn162.Width = 25;
            // 
            // DataGridViewTextBoxColumn163
            // 
            this.DataGridViewTextBoxColumn163.HeaderText = "C3";
            this.DataGridViewTextBoxColumn163.Name = "DataGridViewTextBoxColumn163";
            this.DataGridViewTextBoxColumn163.ReadOnly = true;
            this.DataGridViewTextBoxColumn163.Width = 25;
            // 
            // DataGridViewTextBoxColumn164
            // 
            this.DataGridViewTextBoxColumn164.HeaderText = "C4";
            this.DataGridViewTextBoxColumn164.Name = "DataGridViewTextBoxColumn164";
            this.DataGridViewTextBoxColumn164.ReadOnly = true;
            this.DataGridViewTextBoxColumn164.Width = 25;
            // 
            // DataGridViewTextBoxColumn165
            // 
            this.DataGridViewTextBoxColumn165.HeaderText = "C5";
            this.DataGridViewTextBoxColumn165.Name = "DataGridViewTextBoxColumn165";
            this.DataGridViewTextBoxColumn165.ReadOnly = true;
            this.DataGridViewTextBoxColumn165.Width = 25;
            // 
            // DataGridViewTextBoxColumn166
            // 
            this.DataGridViewTextBoxColumn166.HeaderText = "C6";
            this.DataGridViewTextBoxColumn166.Name = "DataGridViewTextBoxColumn166";
            this.DataGridViewTextBoxColumn166.ReadOnly = true;
            this.DataGridViewTextBoxColumn166.Width = 25;
            // 
            // DataGridViewTextBoxColumn167
            // 
            this.DataGridViewTextBoxColumn167.HeaderText = "C7";
            this.DataGridViewTextBoxColumn167.Name = "DataGridViewTextBoxColumn167";
            this.DataGridViewTextBoxColumn167.ReadOnly = true;
            this.DataGridViewTextBoxColumn167.Width = 25;
            // 
            // DataGridViewTextBoxColumn168
            // 
            this.DataGridViewTextBoxColumn168.HeaderText = "C8";
            this.DataGridViewTextBoxColumn168.Name = "DataGridViewTextBoxColumn168";
            this.DataGridViewTextBoxColumn168.ReadOnly = true;
            this.DataGridViewTextBoxColumn168.Width = 25;
            // 
            // DataGridViewTextBoxColumn169
            // 
            this.DataGridViewTextBoxColumn169.HeaderText = "C9";
            this.DataGridViewTextBoxColumn169.Name = "DataGridViewTextBoxColumn169";
            this.DataGridViewTextBoxColumn169.ReadOnly = true;
            this.DataGridViewTextBoxColumn169.Width = 25;
            // 
            // DataGridViewTextBoxColumn170
            // 
            this.DataGridViewTextBoxColumn170.HeaderText = "C10";
            this.DataGridViewTextBoxColumn170.Name = "DataGridViewTextBoxColumn170";
            this.DataGridViewTextBoxColumn170.ReadOnly = true;
            this.DataGridViewTextBoxColumn170.Width = 25;
            // 
            // DataGridViewTextBoxColumn171
            // 
            this.DataGridViewTextBoxColumn171.HeaderText = "C11";
            this.DataGridViewTextBoxColumn171.Name = "DataGridViewTextBoxColumn171";
            this.DataGridViewTextBoxColumn171.ReadOnly = true;
            this.DataGridViewTextBoxColumn171.Width = 25;
            // 
            // DataGridViewTextBoxColumn172
            // 
            this.DataGridViewTextBoxColumn172.HeaderText = "C12";
            this.DataGridViewTextBoxColumn172.Name = "DataGridViewTextBoxColumn172";
            this.DataGridViewTextBoxColumn172.ReadOnly = true;
            this.DataGridViewTextBoxColumn172.Width = 25;
            // 
            // DataGridViewTextBoxColumn173
            // 
            this.DataGridViewTextBoxColumn173.HeaderText = "C13";
            this.DataGridViewTextBoxColumn173.Name = "DataGridViewTextBoxColumn173";
            this.DataGridViewTextBoxColumn173.ReadOnly = true;
            this.DataGridViewTextBoxColumn173.Width = 25;
            // 
            // DataGridViewTextBoxColumn174
            // 
            this.DataGridViewTextBoxColumn174.HeaderText = "C14";
            this.DataGridViewTextBoxColumn174.Name = "DataGridViewTextBoxColumn174";
            this.DataGridViewTextBoxColumn174.ReadOnly = true;
            this.DataGridViewTextBoxColumn174.Width = 25;
            // 
            // DataGridViewTextBoxColumn175
            // 
            this.DataGridViewTextBoxColumn175.HeaderText = "C15";
            this.DataGridViewTextBoxColumn175.Name = "DataGridViewTextBoxColumn175";
            this.DataGridViewTextBoxColumn175.ReadOnly = true;
            this.DataGridViewTextBoxColumn175.Width = 25;
            // 
            // DataGridViewTextBoxColumn176
            // 
            this.DataGridViewTextBoxColumn176.HeaderText = "C16";
            this.DataGridViewTextBoxColumn176.Name = "DataGridViewTextBoxColumn176";
            this.DataGridViewTextBoxColumn176.ReadOnly = true;
            this.DataGridViewTextBoxColumn176.Width = 25;
            // 
            // ToolTip1
            // 
            this.ToolTip1.ToolTipTitle = "GruppenInfo";
            // 
            // DataGridViewTextBoxColumn1
            // 
            this.DataGridViewTextBoxColumn1.HeaderText = "C1";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.Width = 25;
            // 
            // DataGridViewTextBoxColumn2
            // 
            this.DataGridViewTextBoxColumn2.HeaderText = "C2";
            this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this.DataGridViewTextBoxColumn2.ReadOnly = true;
            this.DataGridViewTextBoxColumn2.Width = 25;
            // 
            // DataGridViewTextBoxColumn3
            // 
            this.DataGridViewTextBoxColumn3.HeaderText = "C3";
            this.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            this.DataGridViewTextBoxColumn3.ReadOnly = true;
            this.DataGridViewTextBoxColumn3.Width = 25;
            // 
            // DataGridViewTextBoxColumn4
            // 
            this.DataGridViewTextBoxColumn4.HeaderText = "C4";
            this.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            this.DataGridViewTextBoxColumn4.ReadOnly = true;
            this.DataGridViewTextBoxColumn4.Width = 25;
            // 
            // DataGridViewTextBoxColumn5
            // 
            this.DataGridViewTextBoxColumn5.HeaderText = "C5";
            this.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
            this.DataGridViewTextBoxColumn5.ReadOnly = true;
            this.DataGridViewTextBoxColumn5.Width = 25;
            // 
            // DataGridViewTextBoxColumn6
            // 
            this.DataGridViewTextBoxColumn6.HeaderText = "C6";
            this.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6";
            this.DataGridViewTextBoxColumn6.ReadOnly = true;
            this.DataGridViewTextBoxColumn6.Width = 25;
            // 
            // DataGridViewTextBoxColumn7
            // 
            this.DataGridViewTextBoxColumn7.HeaderText = "C7";
            this.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7";
            this.DataGridViewTextBoxColumn7.ReadOnly = true;
            this.DataGridViewTextBoxColumn7.Width = 25;
            // 
            // DataGridViewTextBoxColumn8
            // 
            this.DataGridViewTextBoxColumn8.HeaderText = "C8";
            this.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8";
            this.DataGridViewTextBoxColumn8.ReadOnly = true;
            this.DataGridViewTextBoxColumn8.Width = 25;
            // 
            // DataGridViewTextBoxColumn9
            // 
            this.DataGridViewTextBoxColumn9.HeaderText = "C9";
            this.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9";
            this.DataGridViewTextBoxColumn9.ReadOnly = true;
            this.DataGridViewTextBoxColumn9.Width = 25;
            // 
            // DataGridViewTextBoxColumn10
            // 
            this.DataGridViewTextBoxColumn10.HeaderText = "C10";
            this.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10";
            this.DataGridViewTextBoxColumn10.ReadOnly = true;
            this.DataGridViewTextBoxColumn10.Width = 25;
            // 
            // DataGridViewTextBoxColumn11
            // 
            this.DataGridViewTextBoxColumn11.HeaderText = "C11";
            this.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11";
            this.DataGridViewTextBoxColumn11.ReadOnly = true;
            this.DataGridViewTextBoxColumn11.Width = 25;
            // 
            // DataGridViewTextBoxColumn12
            // 
            this.DataGridViewTextBoxColumn12.HeaderText = "C12";
            this.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12";
            this.DataGridViewTextBoxColumn12.ReadOnly = true;
            this.DataGridViewTextBoxColumn12.Width = 25;
            // 
            // DataGridViewTextBoxColumn13
            // 
            this.DataGridViewTextBoxColumn13.HeaderText = "C13";
            this.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13";
            this.DataGridViewTextBoxColumn13.ReadOnly = true;
            this.DataGridViewTextBoxColumn13.Width = 25;
            // 
            // DataGridViewTextBoxColumn14
            // 
            this.DataGridViewTextBoxColumn14.HeaderText = "C14";
            this.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14";
            this.DataGridViewTextBoxColumn14.ReadOnly = true;
            this.DataGridViewTextBoxColumn14.Width = 25;
            // 
            // DataGridViewTextBoxColumn15
            // 
            this.DataGridViewTextBoxColumn15.HeaderText = "C15";
            this.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15";
            this.DataGridViewTextBoxColumn15.ReadOnly = true;
            this.DataGridViewTextBoxColumn15.Width = 25;
            // 
            // DataGridViewTextBoxColumn16
            // 
            this.DataGridViewTextBoxColumn16.HeaderText = "C16";
            this.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16";
            this.DataGridViewTextBoxColumn16.ReadOnly = true;
            this.DataGridViewTextBoxColumn16.Width = 25;
            // 
            // DataGridViewTextBoxColumn17
            // 
            this.DataGridViewTextBoxColumn17.HeaderText = "C1";
            this.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17";
            this.DataGridViewTextBoxColumn17.ReadOnly = true;
            this.DataGridViewTextBoxColumn17.Width = 25;
            // 
            // DataGridViewTextBoxColumn18
            // 
            this.DataGridViewTextBoxColumn18.HeaderText = "C2";
            this.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18";
            this.DataGridViewTextBoxColumn18.ReadOnly = true;
            this.DataGridViewTextBoxColumn18.Width = 25;
            // 
            // DataGridViewTextBoxColumn19
            // 
            this.DataGridViewTextBoxColumn19.HeaderText = "C3";
            this.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19";
            this.DataGridViewTextBoxColumn19.ReadOnly = true;
            this.DataGridViewTextBoxColumn19.Width = 25;
            // 
            // DataGridViewTextBoxColumn20
            // 
            this.DataGridViewTextBoxColumn20.HeaderText = "C4";
            this.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20";
            this.DataGridViewTextBoxColumn20.ReadOnly = true;
            this.DataGridViewTextBoxColumn20.Width = 25;
            // 
            // DataGridViewTextBoxColumn21
            // 
            this.DataGridViewTextBoxColumn21.HeaderText = "C5";
            this.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21";
            this.DataGridViewTextBoxColumn21.ReadOnly = true;
            this.DataGridViewTextBoxColumn21.Width = 25;
            // 
            // DataGridViewTextBoxColumn22
            // 
            this.DataGridViewTextBoxColumn22.HeaderText = "C6";
            this.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22";
            this.DataGridViewTextBoxColumn22.ReadOnly = true;
            this.DataGridViewTextBoxColumn22.Width = 25;
            // 
            // DataGridViewTextBoxColumn23
            // 
            this.DataGridViewTextBoxColumn23.HeaderText = "C7";
            this.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23";
            this.DataGridViewTextBoxColumn23.ReadOnly = true;
            this.DataGridViewTextBoxColumn23.Width = 25;
            // 
            // DataGridViewTextBoxColumn24
            // 
            this.DataGridViewTextBoxColumn24.HeaderText = "C8";
            this.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24";
            this.DataGridViewTextBoxColumn24.ReadOnly = true;
            this.DataGridViewTextBoxColumn24.Width = 25;
            // 
            // DataGridViewTextBoxColumn25
            // 
            this.DataGridViewTextBoxColumn25.HeaderText = "C9";
            this.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25";
            this.DataGridViewTextBoxColumn25.ReadOnly = true;
            this.DataGridViewTextBoxColumn25.Width = 25;
            // 
            // DataGridViewTextBoxColumn26
            // 
            this.DataGridViewTextBoxColumn26.HeaderText = "C10";
            this.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26";
            this.DataGridViewTextBoxColumn26.ReadOnly = true;
            this.DataGridViewTextBoxColumn26.Width = 25;
            // 
            // DataGridViewTextBoxColumn27
            // 
            this.DataGridViewTextBoxColumn27.HeaderText = "C11";
            this.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27";
            this.DataGridViewTextBoxColumn27.ReadOnly = true;
            this.DataGridViewTextBoxColumn27.Width = 25;
            // 
            // DataGridViewTextBoxColumn28
            // 
            this.DataGridViewTextBoxColumn28.HeaderText = "C12";
            this.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28";
            this.DataGridViewTextBoxColumn28.ReadOnly = true;
            this.DataGridViewTextBoxColumn28.Width = 25;
            // 
            // DataGridViewTextBoxColumn29
            // 
            this.DataGridViewTextBoxColumn29.HeaderText = "C13";
            this.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29";
            this.DataGridViewTextBoxColumn29.ReadOnly = true;
            this.DataGridViewTextBoxColumn29.Width = 25;
            // 
            // DataGridViewTextBoxColumn30
            // 
            this.DataGridViewTextBoxColumn30.HeaderText = "C14";
            this.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30";
            this.DataGridViewTextBoxColumn30.ReadOnly = true;
            this.DataGridViewTextBoxColumn30.Width = 25;
            // 
            // DataGridViewTextBoxColumn31
            // 
            this.DataGridViewTextBoxColumn31.HeaderText = "C15";
            this.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31";
            this.DataGridViewTextBoxColumn31.ReadOnly = true;
            this.DataGridViewTextBoxColumn31.Width = 25;
            // 
            // DataGridViewTextBoxColumn32
            // 
            this.DataGridViewTextBoxColumn32.HeaderText = "C16";
            this.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32";
            this.DataGridViewTextBoxColumn32.ReadOnly = true;
            this.DataGridViewTextBoxColumn32.Width = 25;
            // 
            // DataGridViewTextBoxColumn33
            // 
            this.DataGridViewTextBoxColumn33.HeaderText = "C1";
            this.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33";
            this.DataGridViewTextBoxColumn33.ReadOnly = true;
            this.DataGridViewTextBoxColumn33.Width = 25;
            // 
            // DataGridViewTextBoxColumn34
            // 
            this.DataGridViewTextBoxColumn34.HeaderText = "C2";
            this.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34";
            this.DataGridViewTextBoxColumn34.ReadOnly = true;
            this.DataGridViewTextBoxColumn34.Width = 25;
            // 
            // DataGridViewTextBoxColumn35
            // 
            this.DataGridViewTextBoxColumn35.HeaderText = "C3";
            this.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35";
            this.DataGridViewTextBoxColumn35.ReadOnly = true;
            this.DataGridViewTextBoxColumn35.Width = 25;
            // 
            // DataGridViewTextBoxColumn36
            // 
            this.DataGridViewTextBoxColumn36.HeaderText = "C4";
            this.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36";
            this.DataGridViewTextBoxColumn36.ReadOnly = true;
            this.DataGridViewTextBoxColumn36.Width = 25;
            // 
            // DataGridViewTextBoxColumn37
            // 
            this.DataGridViewTextBoxColumn37.HeaderText = "C5";
            this.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37";
            this.DataGridViewTextBoxColumn37.ReadOnly = true;
            this.DataGridViewTextBoxColumn37.Width = 25;
            // 
            // DataGridViewTextBoxColumn38
            // 
            this.DataGridViewTextBoxColumn38.HeaderText = "C6";
            this.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38";
            this.DataGridViewTextBoxColumn38.ReadOnly = true;
            this.DataGridViewTextBoxColumn38.Width = 25;
            // 
            // DataGridViewTextBoxColumn39
            // 
            this.DataGridViewTextBoxColumn39.HeaderText = "C7";
            this.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39";
            this.DataGridViewTextBoxColumn39.ReadOnly = true;
            this.DataGridViewTextBoxColumn39.Width = 25;
            // 
            // DataGridViewTextBoxColumn40
            // 
            this.DataGridViewTextBoxColumn40.HeaderText = "C8";
            this.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40";
            this.DataGridViewTextBoxColumn40.ReadOnly = true;
            this.DataGridViewTextBoxColumn40.Width = 25;
            // 
            // DataGridViewTextBoxColumn41
            // 
            this.DataGridViewTextBoxColumn41.HeaderText = "C9";
            this.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41";
            this.DataGridViewTextBoxColumn41.ReadOnly = true;
            this.DataGridViewTextBoxColumn41.Width = 25;
            // 
            // DataGridViewTextBoxColumn42
            // 
            this.DataGridViewTextBoxColumn42.HeaderText = "C10";
            this.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42";
            this.DataGridViewTextBoxColumn42.ReadOnly = true;
            this.DataGridViewTextBoxColumn42.Width = 25;
            // 
            // DataGridViewTextBoxColumn43
            // 
            this.DataGridViewTextBoxColumn43.HeaderText = "C11";
            this.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43";
            this.DataGridViewTextBoxColumn43.ReadOnly = true;
            this.DataGridViewTextBoxColumn43.Width = 25;
            // 
            // DataGridViewTextBoxColumn44
            // 
            this.DataGridViewTextBoxColumn44.HeaderText = "C12";
            this.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44";
            this.DataGridViewTextBoxColumn44.ReadOnly = true;
            this.DataGridViewTextBoxColumn44.Width = 25;
            // 
            // DataGridViewTextBoxColumn45
            // 
            this.DataGridViewTextBoxColumn45.HeaderText = "C13";
            this.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45";
            this.DataGridViewTextBoxColumn45.ReadOnly = true;
            this.DataGridViewTextBoxColumn45.Width = 25;
            // 
            // DataGridViewTextBoxColumn46
            // 
            this.DataGridViewTextBoxColumn46.HeaderText = "C14";
            this.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46";
            this.DataGridViewTextBoxColumn46.ReadOnly = true;
            this.DataGridViewTextBoxColumn46.Width = 25;
            // 
            // DataGridViewTextBoxColumn47
            // 
            this.DataGridViewTextBoxColumn47.HeaderText = "C15";
            this.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47";
            this.DataGridViewTextBoxColumn47.ReadOnly = true;
            this.DataGridViewTextBoxColumn47.Width = 25;
            // 
            // DataGridViewTextBoxColumn48
            // 
            this.DataGridViewTextBoxColumn48.HeaderText = "C16";
            this.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48";
            this.DataGridViewTextBoxColumn48.ReadOnly = true;
            this.DataGridViewTextBoxColumn48.Width = 25;
            // 
            // DataGridViewTextBoxColumn49
            // 
            this.DataGridViewTextBoxColumn49.HeaderText = "C1";
            this.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49";
            this.DataGridViewTextBoxColumn49.ReadOnly = true;
            this.DataGridViewTextBoxColumn49.Width = 25;
            // 
            // DataGridViewTextBoxColumn50
            // 
            this.DataGridViewTextBoxColumn50.HeaderText = "C2";
            this.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50";
            this.DataGridViewTextBoxColumn50.ReadOnly = true;
            this.DataGridViewTextBoxColumn50.Width = 25;
            // 
            // DataGridViewTextBoxColumn51
            // 
            this.DataGridViewTextBoxColumn51.HeaderText = "C3";
            this.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51";
            this.DataGridViewTextBoxColumn51.ReadOnly = true;
            this.DataGridViewTextBoxColumn51.Width = 25;
            // 
            // DataGridViewTextBoxColumn52
            // 
            this.DataGridViewTextBoxColumn52.HeaderText = "C4";
            this.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52";
            this.DataGridViewTextBoxColumn52.ReadOnly = true;
            this.DataGridViewTextBoxColumn52.Width = 25;
            // 
            // DataGridViewTextBoxColumn53
            // 
            this.DataGridViewTextBoxColumn53.HeaderText = "C5";
            this.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53";
            this.DataGridViewTextBoxColumn53.ReadOnly = true;
            this.DataGridViewTextBoxColumn53.Width = 25;
            // 
            // DataGridViewTextBoxColumn54
            // 
            this.DataGridViewTextBoxColumn54.HeaderText = "C6";
            this.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54";
            this.DataGridViewTextBoxColumn54.ReadOnly = true;
            this.DataGridViewTextBoxColumn54.Width = 25;
            // 
            // DataGridViewTextBoxColumn55
            // 
            this.DataGridViewTextBoxColumn55.HeaderText = "C7";
            this.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55";
            this.DataGridViewTextBoxColumn55.ReadOnly = true;
            this.DataGridViewTextBoxColumn55.Width = 25;
            // 
            // DataGridViewTextBoxColumn56
            // 
            this.DataGridViewTextBoxColumn56.HeaderText = "C8";
            this.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56";
            this.DataGridViewTextBoxColumn56.ReadOnly = true;
            this.DataGridViewTextBoxColumn56.Width = 25;
            // 
            // DataGridViewTextBoxColumn57
            // 
            this.DataGridViewTextBoxColumn57.HeaderText = "C9";
            this.DataGridViewTextBoxColumn57.Name = "DataGridViewTextBoxColumn57";
            this.DataGridViewTextBoxColumn57.ReadOnly = true;
            this.DataGridViewTextBoxColumn57.Width = 25;
            // 
            // DataGridViewTextBoxColumn58
            // 
            this.DataGridViewTextBoxColumn58.HeaderText = "C10";
            this.DataGridViewTextBoxColumn58.Name = "DataGridViewTextBoxColumn58";
            this.DataGridViewTextBoxColumn58.ReadOnly = true;
            this.DataGridViewTextBoxColumn58.Width = 25;
            // 
            // DataGridViewTextBoxColumn59
            // 
            this.DataGridViewTextBoxColumn59.HeaderText = "C11";
            this.DataGridViewTextBoxColumn59.Name = "DataGridViewTextBoxColumn59";
            this.DataGridViewTextBoxColumn59.ReadOnly = true;
            this.DataGridViewTextBoxColumn59.Width = 25;
            // 
            // DataGridViewTextBoxColumn60
            // 
            this.DataGridViewTextBoxColumn60.HeaderText = "C12";
            this.DataGridViewTextBoxColumn60.Name = "DataGridViewTextBoxColumn60";
            this.DataGridViewTextBoxColumn60.ReadOnly = true;
            this.DataGridViewTextBoxColumn60.Width = 25;
            // 
            // DataGridViewTextBoxColumn61
            // 
            this.DataGridViewTextBoxColumn61.HeaderText = "C13";
            this.DataGridViewTextBoxColumn61.Name = "DataGridViewTextBoxColumn61";
            this.DataGridViewTextBoxColumn61.ReadOnly = true;
            this.DataGridViewTextBoxColumn61.Width = 25;
            // 
            // DataGridViewTextBoxColumn62
            // 
            this.DataGridViewTextBoxColumn62.HeaderText = "C14";
            this.DataGridViewTextBoxColumn62.Name = "DataGridViewTextBoxColumn62";
            this.DataGridViewTextBoxColumn62.ReadOnly = true;
            this.DataGridViewTextBoxColumn62.Width = 25;
            // 
            // DataGridViewTextBoxColumn63
            // 
            this.DataGridViewTextBoxColumn63.HeaderText = "C15";
            this.DataGridViewTextBoxColumn63.Name = "DataGridViewTextBoxColumn63";
            this.DataGridViewTextBoxColumn63.ReadOnly = true;
            this.DataGridViewTextBoxColumn63.Width = 25;
            // 
            // DataGridViewTextBoxColumn64
            // 
            this.DataGridViewTextBoxColumn64.HeaderText = "C16";
            this.DataGridViewTextBoxColumn64.Name = "DataGridViewTextBoxColumn64";
            this.DataGridViewTextBoxColumn64.ReadOnly = true;
            this.DataGridViewTextBoxColumn64.Width = 25;
            // 
            // DataGridViewTextBoxColumn65
            // 
            this.DataGridViewTextBoxColumn65.HeaderText = "C1";
            this.DataGridViewTextBoxColumn65.Name = "DataGridViewTextBoxColumn65";
            this.DataGridViewTextBoxColumn65.ReadOnly = true;
            this.DataGridViewTextBoxColumn65.Width = 25;
            // 
            // DataGridViewTextBoxColumn66
            // 
            this.DataGridViewTextBoxColumn66.HeaderText = "C2";
            this.DataGridViewTextBoxColumn66.Name = "DataGridViewTextBoxColumn66";
            this.DataGridViewTextBoxColumn66.ReadOnly = true;
            this.DataGridViewTextBoxColumn66.Width = 25;
            // 
            // DataGridViewTextBoxColumn67
            // 
            this.DataGridViewTextBoxColumn67.HeaderText = "C3";
            this.DataGridViewTextBoxColumn67.Name = "DataGridViewTextBoxColumn67";
            this.DataGridViewTextBoxColumn67.ReadOnly = true;
            this.DataGridViewTextBoxColumn67.Width = 25;
            // 
            // DataGridViewTextBoxColumn68
            // 
            this.DataGridViewTextBoxColumn68.HeaderText = "C4";
            this.DataGridViewTextBoxColumn68.Name = "DataGridViewTextBoxColumn68";
            this.DataGridViewTextBoxColumn68.ReadOnly = true;
            this.DataGridViewTextBoxColumn68.Width = 25;
            // 
            // DataGridViewTextBoxColumn69
            // 
            this.DataGridViewTextBoxColumn69.HeaderText = "C5";
            this.DataGridViewTextBoxColumn69.Name = "DataGridViewTextBoxColumn69";
            this.DataGridViewTextBoxColumn69.ReadOnly = true;
            this.DataGridViewTextBoxColumn69.Width = 25;
            // 
            // DataGridViewTextBoxColumn70
            // 
            this.DataGridViewTextBoxColumn70.HeaderText = "C6";
            this.DataGridViewTextBoxColumn70.Name = "DataGridViewTextBoxColumn70";
            this.DataGridViewTextBoxColumn70.ReadOnly = true;
            this.DataGridViewTextBoxColumn70.Width = 25;
            // 
            // DataGridViewTextBoxColumn71
            // 
            this.DataGridViewTextBoxColumn71.HeaderText = "C7";
            this.DataGridViewTextBoxColumn71.Name = "DataGridViewTextBoxColumn71";
            this.DataGridViewTextBoxColumn71.ReadOnly = true;
            this.DataGridViewTextBoxColumn71.Width = 25;
            // 
            // DataGridViewTextBoxColumn72
            // 
            this.DataGridViewTextBoxColumn72.HeaderText = "C8";
            this.DataGridViewTextBoxColumn72.Name = "DataGridViewTextBoxColumn72";
            this.DataGridViewTextBoxColumn72.ReadOnly = true;
            this.DataGridViewTextBoxColumn72.Width = 25;
            // 
            // DataGridViewTextBoxColumn73
            // 
            this.DataGridViewTextBoxColumn73.HeaderText = "C9";
            this.DataGridViewTextBoxColumn73.Name = "DataGridViewTextBoxColumn73";
            this.DataGridViewTextBoxColumn73.ReadOnly = true;
            this.DataGridViewTextBoxColumn73.Width = 25;
            // 
            // DataGridViewTextBoxColumn74
            // 
            this.DataGridViewTextBoxColumn74.HeaderText = "C10";
            this.DataGridViewTextBoxColumn74.Name = "DataGridViewTextBoxColumn74";
            this.DataGridViewTextBoxColumn74.ReadOnly = true;
            this.DataGridViewTextBoxColumn74.Width = 25;
            // 
            // DataGridViewTextBoxColumn75
            // 
            this.DataGridViewTextBoxColumn75.HeaderText = "C11";
            this.DataGridViewTextBoxColumn75.Name = "DataGridViewTextBoxColumn75";
            this.DataGridViewTextBoxColumn75.ReadOnly = true;
            this.DataGridViewTextBoxColumn75.Width = 25;
            // 
            // DataGridViewTextBoxColumn76
            // 
            this.DataGridViewTextBoxColumn76.HeaderText = "C12";
            this.DataGridViewTextBoxColumn76.Name = "DataGridViewTextBoxColumn76";
            this.DataGridViewTextBoxColumn76.ReadOnly = true;
            this.DataGridViewTextBoxColumn76.Width = 25;
            // 
            // DataGridViewTextBoxColumn77
            // 
            this.DataGridViewTextBoxColumn77.HeaderText = "C13";
            this.DataGridViewTextBoxColumn77.Name = "DataGridViewTextBoxColumn77";
            this.DataGridViewTextBoxColumn77.ReadOnly = true;
            this.DataGridViewTextBoxColumn77.Width = 25;
            // 
            // DataGridViewTextBoxColumn78
            // 
            this.DataGridViewTextBoxColumn78.HeaderText = "C14";
            this.DataGridViewTextBoxColumn78.Name = "DataGridViewTextBoxColumn78";
            this.DataGridViewTextBoxColumn78.ReadOnly = true;
            this.DataGridViewTextBoxColumn78.Width = 25;
            // 
            // DataGridViewTextBoxColumn79
            // 
            this.DataGridViewTextBoxColumn79.HeaderText = "C15";
            this.DataGridViewTextBoxColumn79.Name = "DataGridViewTextBoxColumn79";
            this.DataGridViewTextBoxColumn79.ReadOnly = true;
            this.DataGridViewTextBoxColumn79.Width = 25;
            // 
            // DataGridViewTextBoxColumn80
            // 
            this.DataGridViewTextBoxColumn80.HeaderText = "C16";
            this.DataGridViewTextBoxColumn80.Name = "DataGridViewTextBoxColumn80";
            this.DataGridViewTextBoxColumn80.ReadOnly = true;
            this.DataGridViewTextBoxColumn80.Width = 25;
            // 
            // frmWhitelistEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1168, 705);
            this.Controls.Add(this.TabControl1);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnOK);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "frmWhitelistEditor";
            this.Text = "*frmWhitelist1";
            this.cmRechte.ResumeLayout(false);
            this.TabControl1.ResumeLayout(false);
            this.TabPage1.ResumeLayout(false);
            this.Project_Properties_notice.ResumeLayout(false);
            this.Project_Properties_notice.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).EndInit();
            this.GrB_BACNET.ResumeLayout(false);
            this.GrB_BACNET.PerformLayout();
            this.GrB_SC.ResumeLayout(false);
            this.GrB_SC.PerformLayout();
            this.GrB_SNMPTrap.ResumeLayout(false);
            this.GrB_SNMPTrap.PerformLayout();
            this.GrB_SM.ResumeLayout(false);
            this.GrB_SM.PerformLayout();
            this.GrB_SNMP.ResumeLayout(false);
            this.GrB_SNMP.PerformLayout();
            this.Grb_Modbus.ResumeLayout(false);
            this.Grb_Modbus.PerformLayout();
            this.GrB_ISO.ResumeLayout(false);
            this.GrB_ISO.PerformLayout();
            this.Grb_TCP.ResumeLayout(false);
            this.Grb_TCP.PerformLayout();
            this.GrB_HTML.ResumeLayout(false);
            this.GrB_HTML.PerformLayout();
            this.TabPage2.ResumeLayout(false);
            this.TabPage2.PerformLayout();
            this.Panel1.ResumeLayout(false);
            this.scMain.Panel1.ResumeLayout(false);
            this.scMain.Panel2.ResumeLayout(false);
            this.scMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvClients)).EndInit();
            this.tcServer.ResumeLayout(false);
            this.tpClient.ResumeLayout(false);
            this.tpClient.PerformLayout();
            this.tpWeb.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvWeb)).EndInit();
            this.tpCALROZO.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvCALROZO)).EndInit();
            this.tpISO.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvISO)).EndInit();
            this.tpModbusTCP.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DGVModbusTCP)).EndInit();
            this.tpSnmp.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvSNMP)).EndInit();
            this.tpBacNet.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvBacnet)).EndInit();
            this.tpCALLARO.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvCALLARO)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
