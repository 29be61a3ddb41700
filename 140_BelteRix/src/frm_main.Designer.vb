Partial Class frm_main
    Inherits System.Windows.Forms.Form

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn_Zone_Name As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Zones_id As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Devices_Name As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Devices_Type As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Device_Subtype As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Device_Address As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Device_ID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Devices_Status As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Zones_Level As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Services_Name As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn_Services_Type As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents B_importScan As Button
    Friend WithEvents B_exportScan As Button
    Friend WithEvents B_Rescan As Button
    Friend WithEvents L_Progress As Label
    Friend WithEvents L_CurrentScan As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Public WithEvents TB_Debug As TextBox
    Friend WithEvents TreeListBand_Zones As DevExpress.XtraTreeList.Columns.TreeListBand
    Friend WithEvents TreeListBand_Devices As DevExpress.XtraTreeList.Columns.TreeListBand
    Friend WithEvents TreeListBand_Services As DevExpress.XtraTreeList.Columns.TreeListBand
    Public WithEvents CB_scanDevices As CheckBox
    Friend WithEvents TB_Token As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents CB_completeScan As CheckBox
    Friend WithEvents TB_IP As TextBox
    Friend WithEvents B_Connect As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TB_Port_REST As TextBox
    Friend WithEvents TB_Port_MQTT As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents CB_scan_Services As CheckBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_main))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.B_importScan = New System.Windows.Forms.Button()
        Me.B_exportScan = New System.Windows.Forms.Button()
        Me.B_Rescan = New System.Windows.Forms.Button()
        Me.L_Progress = New System.Windows.Forms.Label()
        Me.L_CurrentScan = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.TB_Debug = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CB_scan_Services = New System.Windows.Forms.CheckBox()
        Me.CB_scanDevices = New System.Windows.Forms.CheckBox()
        Me.TB_Token = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CB_completeScan = New System.Windows.Forms.CheckBox()
        Me.TB_IP = New System.Windows.Forms.TextBox()
        Me.B_Connect = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TB_Port_REST = New System.Windows.Forms.TextBox()
        Me.TB_Port_MQTT = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListBand_Zones = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn_Zone_Name = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Zones_Level = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Zones_id = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand_Devices = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn_Devices_Name = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Devices_Type = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Device_Subtype = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Device_Address = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Device_ID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Devices_Status = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand_Services = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn_Services_Name = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn_Services_Type = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.XtraTabControl1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TreeList1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1755, 932)
        Me.SplitContainer1.SplitterDistance = 401
        Me.SplitContainer1.TabIndex = 0
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraTabControl1.Location = New System.Drawing.Point(12, 253)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(374, 667)
        Me.XtraTabControl1.TabIndex = 8
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Appearance.Header.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPage1.Appearance.Header.Options.UseFont = True
        Me.XtraTabPage1.Appearance.HeaderActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPage1.Appearance.HeaderActive.Options.UseFont = True
        Me.XtraTabPage1.Controls.Add(Me.B_importScan)
        Me.XtraTabPage1.Controls.Add(Me.B_exportScan)
        Me.XtraTabPage1.Controls.Add(Me.B_Rescan)
        Me.XtraTabPage1.Controls.Add(Me.L_Progress)
        Me.XtraTabPage1.Controls.Add(Me.L_CurrentScan)
        Me.XtraTabPage1.Controls.Add(Me.ProgressBar1)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(372, 639)
        Me.XtraTabPage1.Text = "Status"
        '
        'B_importScan
        '
        Me.B_importScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_importScan.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_importScan.Image = My.Resources.Rezept_Laden
        Me.B_importScan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B_importScan.Location = New System.Drawing.Point(168, 583)
        Me.B_importScan.Name = "B_importScan"
        Me.B_importScan.Size = New System.Drawing.Size(186, 42)
        Me.B_importScan.TabIndex = 9
        Me.B_importScan.Text = "Import saved scan"
        Me.B_importScan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.B_importScan.UseVisualStyleBackColor = True
        '
        'B_exportScan
        '
        Me.B_exportScan.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_exportScan.Image = My.Resources.Rezept_Speichern
        Me.B_exportScan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B_exportScan.Location = New System.Drawing.Point(168, 96)
        Me.B_exportScan.Name = "B_exportScan"
        Me.B_exportScan.Size = New System.Drawing.Size(186, 43)
        Me.B_exportScan.TabIndex = 8
        Me.B_exportScan.Text = "Export current scan"
        Me.B_exportScan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.B_exportScan.UseVisualStyleBackColor = True
        Me.B_exportScan.Visible = False
        '
        'B_Rescan
        '
        Me.B_Rescan.Enabled = False
        Me.B_Rescan.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Rescan.Image = My.Resources.Kreis_2_einfach_grün_32px
        Me.B_Rescan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B_Rescan.Location = New System.Drawing.Point(14, 96)
        Me.B_Rescan.Name = "B_Rescan"
        Me.B_Rescan.Size = New System.Drawing.Size(109, 43)
        Me.B_Rescan.TabIndex = 7
        Me.B_Rescan.Text = "Rescan"
        Me.B_Rescan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.B_Rescan.UseVisualStyleBackColor = True
        Me.B_Rescan.Visible = False
        '
        'L_Progress
        '
        Me.L_Progress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_Progress.AutoSize = True
        Me.L_Progress.Location = New System.Drawing.Point(331, 69)
        Me.L_Progress.Name = "L_Progress"
        Me.L_Progress.Size = New System.Drawing.Size(23, 13)
        Me.L_Progress.TabIndex = 2
        Me.L_Progress.Text = "0/0"
        Me.L_Progress.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.L_Progress.Visible = False
        '
        'L_CurrentScan
        '
        Me.L_CurrentScan.AutoSize = True
        Me.L_CurrentScan.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_CurrentScan.Location = New System.Drawing.Point(11, 17)
        Me.L_CurrentScan.Name = "L_CurrentScan"
        Me.L_CurrentScan.Size = New System.Drawing.Size(97, 16)
        Me.L_CurrentScan.TabIndex = 1
        Me.L_CurrentScan.Text = "Current scan:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 36)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(340, 30)
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.Visible = False
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Appearance.Header.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPage2.Appearance.Header.Options.UseFont = True
        Me.XtraTabPage2.Appearance.HeaderActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XtraTabPage2.Appearance.HeaderActive.Options.UseFont = True
        Me.XtraTabPage2.Controls.Add(Me.TB_Debug)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(372, 639)
        Me.XtraTabPage2.Text = "DEBUG"
        '
        'TB_Debug
        '
        Me.TB_Debug.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Debug.Location = New System.Drawing.Point(0, 0)
        Me.TB_Debug.Multiline = True
        Me.TB_Debug.Name = "TB_Debug"
        Me.TB_Debug.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_Debug.Size = New System.Drawing.Size(372, 639)
        Me.TB_Debug.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CB_scan_Services)
        Me.GroupBox1.Controls.Add(Me.CB_scanDevices)
        Me.GroupBox1.Controls.Add(Me.TB_Token)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CB_completeScan)
        Me.GroupBox1.Controls.Add(Me.TB_IP)
        Me.GroupBox1.Controls.Add(Me.B_Connect)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TB_Port_REST)
        Me.GroupBox1.Controls.Add(Me.TB_Port_MQTT)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(374, 235)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Connection:"
        '
        'CB_scan_Services
        '
        Me.CB_scan_Services.AutoSize = True
        Me.CB_scan_Services.Checked = True
        Me.CB_scan_Services.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_scan_Services.Location = New System.Drawing.Point(21, 204)
        Me.CB_scan_Services.Name = "CB_scan_Services"
        Me.CB_scan_Services.Size = New System.Drawing.Size(93, 17)
        Me.CB_scan_Services.TabIndex = 11
        Me.CB_scan_Services.Text = "scan Services"
        Me.CB_scan_Services.UseVisualStyleBackColor = True
        '
        'CB_scanDevices
        '
        Me.CB_scanDevices.AutoSize = True
        Me.CB_scanDevices.Checked = True
        Me.CB_scanDevices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_scanDevices.Location = New System.Drawing.Point(21, 181)
        Me.CB_scanDevices.Name = "CB_scanDevices"
        Me.CB_scanDevices.Size = New System.Drawing.Size(91, 17)
        Me.CB_scanDevices.TabIndex = 10
        Me.CB_scanDevices.Text = "scan Devices"
        Me.CB_scanDevices.UseVisualStyleBackColor = True
        '
        'TB_Token
        '
        Me.TB_Token.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Token.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Token.Location = New System.Drawing.Point(103, 113)
        Me.TB_Token.Name = "TB_Token"
        Me.TB_Token.Size = New System.Drawing.Size(265, 22)
        Me.TB_Token.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 116)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Token:"
        '
        'CB_completeScan
        '
        Me.CB_completeScan.AutoSize = True
        Me.CB_completeScan.Checked = True
        Me.CB_completeScan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_completeScan.Location = New System.Drawing.Point(15, 158)
        Me.CB_completeScan.Name = "CB_completeScan"
        Me.CB_completeScan.Size = New System.Drawing.Size(97, 17)
        Me.CB_completeScan.TabIndex = 7
        Me.CB_completeScan.Text = "complete Scan"
        Me.CB_completeScan.UseVisualStyleBackColor = True
        '
        'TB_IP
        '
        Me.TB_IP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_IP.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_IP.Location = New System.Drawing.Point(103, 29)
        Me.TB_IP.Name = "TB_IP"
        Me.TB_IP.Size = New System.Drawing.Size(265, 22)
        Me.TB_IP.TabIndex = 0
        '
        'B_Connect
        '
        Me.B_Connect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Connect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Connect.Image = My.Resources.Style_4_Grau_32px
        Me.B_Connect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B_Connect.Location = New System.Drawing.Point(259, 186)
        Me.B_Connect.Name = "B_Connect"
        Me.B_Connect.Size = New System.Drawing.Size(109, 43)
        Me.B_Connect.TabIndex = 6
        Me.B_Connect.Text = "Connect"
        Me.B_Connect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.B_Connect.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "IP:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(204, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Port MQTT:"
        '
        'TB_Port_REST
        '
        Me.TB_Port_REST.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Port_REST.Location = New System.Drawing.Point(103, 68)
        Me.TB_Port_REST.Name = "TB_Port_REST"
        Me.TB_Port_REST.Size = New System.Drawing.Size(73, 22)
        Me.TB_Port_REST.TabIndex = 2
        Me.TB_Port_REST.Text = "443"
        '
        'TB_Port_MQTT
        '
        Me.TB_Port_MQTT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Port_MQTT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Port_MQTT.Location = New System.Drawing.Point(295, 68)
        Me.TB_Port_MQTT.Name = "TB_Port_MQTT"
        Me.TB_Port_MQTT.Size = New System.Drawing.Size(73, 22)
        Me.TB_Port_MQTT.TabIndex = 4
        Me.TB_Port_MQTT.Text = "8883"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Port REST:"
        '
        'TreeList1
        '
        Me.TreeList1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeList1.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.TreeListBand_Zones, Me.TreeListBand_Devices, Me.TreeListBand_Services})
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn_Zone_Name, Me.TreeListColumn_Zones_Level, Me.TreeListColumn_Zones_id, Me.TreeListColumn_Devices_Name, Me.TreeListColumn_Devices_Type, Me.TreeListColumn_Device_Subtype, Me.TreeListColumn_Device_Address, Me.TreeListColumn_Device_ID, Me.TreeListColumn_Devices_Status, Me.TreeListColumn_Services_Name, Me.TreeListColumn_Services_Type})
        Me.TreeList1.CustomizationFormBounds = New System.Drawing.Rectangle(1544, 843, 266, 228)
        Me.TreeList1.KeyFieldName = "id"
        Me.TreeList1.Location = New System.Drawing.Point(3, 0)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsBehavior.Editable = False
        Me.TreeList1.OptionsBehavior.EditorShowMode = DevExpress.XtraTreeList.TreeListEditorShowMode.DoubleClick
        Me.TreeList1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.TreeList1.OptionsSelection.MultiSelect = True
        Me.TreeList1.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.TreeList1.ParentFieldName = "name"
        Me.TreeList1.Size = New System.Drawing.Size(1347, 932)
        Me.TreeList1.TabIndex = 0
        '
        'TreeListBand_Zones
        '
        Me.TreeListBand_Zones.Caption = "Zones"
        Me.TreeListBand_Zones.Columns.Add(Me.TreeListColumn_Zone_Name)
        Me.TreeListBand_Zones.Columns.Add(Me.TreeListColumn_Zones_Level)
        Me.TreeListBand_Zones.Columns.Add(Me.TreeListColumn_Zones_id)
        Me.TreeListBand_Zones.Name = "TreeListBand_Zones"
        '
        'TreeListColumn_Zone_Name
        '
        Me.TreeListColumn_Zone_Name.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Zone_Name.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Zone_Name.Caption = "Name"
        Me.TreeListColumn_Zone_Name.FieldName = "Name_Zones"
        Me.TreeListColumn_Zone_Name.Name = "TreeListColumn_Zone_Name"
        Me.TreeListColumn_Zone_Name.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Zone_Name.Visible = True
        Me.TreeListColumn_Zone_Name.VisibleIndex = 0
        '
        'TreeListColumn_Zones_Level
        '
        Me.TreeListColumn_Zones_Level.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Zones_Level.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Zones_Level.Caption = "Level"
        Me.TreeListColumn_Zones_Level.FieldName = "Level_Zones"
        Me.TreeListColumn_Zones_Level.Name = "TreeListColumn_Zones_Level"
        Me.TreeListColumn_Zones_Level.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Zones_Level.Visible = True
        Me.TreeListColumn_Zones_Level.VisibleIndex = 1
        '
        'TreeListColumn_Zones_id
        '
        Me.TreeListColumn_Zones_id.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Zones_id.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Zones_id.Caption = "ID"
        Me.TreeListColumn_Zones_id.FieldName = "ID_Zones"
        Me.TreeListColumn_Zones_id.Name = "TreeListColumn_Zones_id"
        Me.TreeListColumn_Zones_id.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Zones_id.Visible = True
        Me.TreeListColumn_Zones_id.VisibleIndex = 2
        '
        'TreeListBand_Devices
        '
        Me.TreeListBand_Devices.Caption = "Devices"
        Me.TreeListBand_Devices.Columns.Add(Me.TreeListColumn_Devices_Name)
        Me.TreeListBand_Devices.Columns.Add(Me.TreeListColumn_Devices_Type)
        Me.TreeListBand_Devices.Columns.Add(Me.TreeListColumn_Device_Subtype)
        Me.TreeListBand_Devices.Columns.Add(Me.TreeListColumn_Device_Address)
        Me.TreeListBand_Devices.Columns.Add(Me.TreeListColumn_Device_ID)
        Me.TreeListBand_Devices.Columns.Add(Me.TreeListColumn_Devices_Status)
        Me.TreeListBand_Devices.Name = "TreeListBand_Devices"
        '
        'TreeListColumn_Devices_Name
        '
        Me.TreeListColumn_Devices_Name.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Devices_Name.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Devices_Name.Caption = "Name"
        Me.TreeListColumn_Devices_Name.FieldName = "Name_Device"
        Me.TreeListColumn_Devices_Name.Name = "TreeListColumn_Devices_Name"
        Me.TreeListColumn_Devices_Name.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Devices_Name.Visible = True
        Me.TreeListColumn_Devices_Name.VisibleIndex = 3
        '
        'TreeListColumn_Devices_Type
        '
        Me.TreeListColumn_Devices_Type.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Devices_Type.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Devices_Type.Caption = "Type"
        Me.TreeListColumn_Devices_Type.FieldName = "Type_Device"
        Me.TreeListColumn_Devices_Type.Name = "TreeListColumn_Devices_Type"
        Me.TreeListColumn_Devices_Type.OptionsColumn.ReadOnly = True
        '
        'TreeListColumn_Device_Subtype
        '
        Me.TreeListColumn_Device_Subtype.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Device_Subtype.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Device_Subtype.Caption = "Subtype"
        Me.TreeListColumn_Device_Subtype.FieldName = "Subtype_Device"
        Me.TreeListColumn_Device_Subtype.Name = "TreeListColumn_Device_Subtype"
        Me.TreeListColumn_Device_Subtype.OptionsColumn.ReadOnly = True
        '
        'TreeListColumn_Device_Address
        '
        Me.TreeListColumn_Device_Address.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Device_Address.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Device_Address.Caption = "Address"
        Me.TreeListColumn_Device_Address.FieldName = "Address_Device"
        Me.TreeListColumn_Device_Address.Name = "TreeListColumn_Device_Address"
        Me.TreeListColumn_Device_Address.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Device_Address.Visible = True
        Me.TreeListColumn_Device_Address.VisibleIndex = 4
        '
        'TreeListColumn_Device_ID
        '
        Me.TreeListColumn_Device_ID.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Device_ID.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Device_ID.Caption = "ID"
        Me.TreeListColumn_Device_ID.FieldName = "ID_Device"
        Me.TreeListColumn_Device_ID.Name = "TreeListColumn_Device_ID"
        Me.TreeListColumn_Device_ID.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Device_ID.Visible = True
        Me.TreeListColumn_Device_ID.VisibleIndex = 5
        '
        'TreeListColumn_Devices_Status
        '
        Me.TreeListColumn_Devices_Status.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Devices_Status.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Devices_Status.Caption = "Status"
        Me.TreeListColumn_Devices_Status.FieldName = "Status"
        Me.TreeListColumn_Devices_Status.Name = "TreeListColumn_Devices_Status"
        Me.TreeListColumn_Devices_Status.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Devices_Status.Visible = True
        Me.TreeListColumn_Devices_Status.VisibleIndex = 6
        '
        'TreeListBand_Services
        '
        Me.TreeListBand_Services.Caption = "Services"
        Me.TreeListBand_Services.Columns.Add(Me.TreeListColumn_Services_Name)
        Me.TreeListBand_Services.Columns.Add(Me.TreeListColumn_Services_Type)
        Me.TreeListBand_Services.Name = "TreeListBand_Services"
        '
        'TreeListColumn_Services_Name
        '
        Me.TreeListColumn_Services_Name.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Services_Name.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Services_Name.Caption = "Name"
        Me.TreeListColumn_Services_Name.FieldName = "Name_Service"
        Me.TreeListColumn_Services_Name.Name = "TreeListColumn_Services_Name"
        Me.TreeListColumn_Services_Name.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Services_Name.Visible = True
        Me.TreeListColumn_Services_Name.VisibleIndex = 7
        '
        'TreeListColumn_Services_Type
        '
        Me.TreeListColumn_Services_Type.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn_Services_Type.AppearanceHeader.Options.UseFont = True
        Me.TreeListColumn_Services_Type.Caption = "Type"
        Me.TreeListColumn_Services_Type.FieldName = "Type_Services"
        Me.TreeListColumn_Services_Type.Name = "TreeListColumn_Services_Type"
        Me.TreeListColumn_Services_Type.OptionsColumn.ReadOnly = True
        Me.TreeListColumn_Services_Type.Visible = True
        Me.TreeListColumn_Services_Type.VisibleIndex = 8
        '
        'frm_main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1755, 932)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_main"
        Me.Text = "CALLARO LITECOM Browser"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage1.PerformLayout()
        Me.XtraTabPage2.ResumeLayout(False)
        Me.XtraTabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
