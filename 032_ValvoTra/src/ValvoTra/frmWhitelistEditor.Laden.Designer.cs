using System;
using System.Data;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmWhitelistEditor : System.Windows.Forms.Form
    {
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn150 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn151 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn152 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn153 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn154 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn155 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn156 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn157 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn158 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn159 { get; set; }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn160 { get; set; }
        private DataGridView _dgvCALLARO;

        internal virtual DataGridView dgvCALLARO
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _dgvCALLARO;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = dgvCALLARO_DoubleClick;
                EventHandler eventHandler1 = dgvCALLARO_SelectionChanged;
                DataGridViewCellEventHandler dataGridViewCellEventHandler = dgvCALLARO_CellLeave;
                if (_dgvCALLARO != null)
                {
                    _dgvCALLARO.DoubleClick -= eventHandler;
                    _dgvCALLARO.SelectionChanged -= eventHandler1;
                    _dgvCALLARO.CellLeave -= dataGridViewCellEventHandler;
                }

                _dgvCALLARO = value;
                if (_dgvCALLARO != null)
                {
                    _dgvCALLARO.DoubleClick += eventHandler;
                    _dgvCALLARO.SelectionChanged += eventHandler1;
                    _dgvCALLARO.CellLeave += dataGridViewCellEventHandler;
                }
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn161 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn162 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn163 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn164 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn165 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn166 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn167 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn168 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn169 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn170 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn171 { get; set; }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn172 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn173 { get; set; }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn174 { get; set; }
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn175 { get; set; }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn176 { get; set; }

        internal virtual GroupBox GrB_BACNET { get; set; }
        internal virtual GroupBox Project_Properties_notice { get; set; }
        private CheckBox _chkBACNETServer;

        internal virtual CheckBox chkBACNETServer
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _chkBACNETServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = chkBACNETServer_CheckedChanged;
                if (_chkBACNETServer != null)
                {
                    _chkBACNETServer.CheckedChanged -= eventHandler;
                }

                _chkBACNETServer = value;
                if (_chkBACNETServer != null)
                {
                    _chkBACNETServer.CheckedChanged += eventHandler;
                }
            }
        }

        private Button _btn_BACNET_Eigenschaften;

        internal virtual Button btn_BACNET_Eigenschaften
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btn_BACNET_Eigenschaften;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btn_BACNET_Eigenschaften_Click;
                if (_btn_BACNET_Eigenschaften != null)
                {
                    _btn_BACNET_Eigenschaften.Click -= eventHandler;
                }

                _btn_BACNET_Eigenschaften = value;
                if (_btn_BACNET_Eigenschaften != null)
                {
                    _btn_BACNET_Eigenschaften.Click += eventHandler;
                }
            }
        }

        internal virtual PictureBox PictureBox1 { get; set; }

        internal virtual TextBox Project_Properties_notice_content { get; set; }

        public static frmWhitelistEditor getInstance()
        {
            if (CurrentInstance != null && !CurrentInstance.IsDisposed)
            {
                return CurrentInstance;
            }

            CurrentInstance = new frmWhitelistEditor();
            return CurrentInstance;
        }

        public void SetPath(string Path)
        {
            lstrPath = Path.Trim().Replace('\\', System.IO.Path.DirectorySeparatorChar);
            if (!lstrPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                lstrPath = lstrPath + System.IO.Path.DirectorySeparatorChar;
            }
        }

        public void SetFilename(string Filename)
        {
            lstrFilename = Filename.Trim();
        }

        public void SetTrennzeichen(string Trennzeichen)
        {
            lstrTrennzeichen = Trennzeichen;
        }

        private void frmWhitelistEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Beim Schließen wird nichts mehr aus den Rastern übernommen (Mono meldet beim Freigeben der Raster noch Auswahlwechsel).
            NoSave = true;
            GlobalFile.SaveFormState(this, "");
            SaveSplitterWidth(this.Name);
        }

        private void frmWhitelistEditor_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 20649);
        }

        private void frmWhitelistEditor_Load(object sender, EventArgs e)
        {
            NoSave = true;
            SetCALROZOSettings();

            if (GlobalFile.glbProject.TCPIP_Server == 1)
            {
                chkTCPIP.Checked = true;
            }

            chkHTML.Checked = GlobalFile.glbProject.useHTML == 1;
            chkVDFGlobalmemory.Checked = GlobalFile.glbProject.VDF_GlobalMemory != 0;
            chkModbusServer.Checked = GlobalFile.glbProject.Modbusserver != 0;
            ChkISOServer.Checked = GlobalFile.glbProject.IsoServer != 0;
            chkSNMPServer.Checked = GlobalFile.glbProject.SNMPServer != 0;
            chkSNMPServerTrap.Checked = GlobalFile.glbProject.SNMPTrapServer != 0;
            chkSC.Checked = GlobalFile.glbProject.SCServer != 0;
            chkBACNETServer.Checked = GlobalFile.glbProject.BACNETServer != 0;

            GlobalFile.SetLanguageInForm(this);
            TabPage1.Text = GlobalFile.Language.GetString(TabPage1.Text);
            TabPage2.Text = GlobalFile.Language.GetString(TabPage2.Text);
            Text = GlobalFile.Language.GetString(Text);
            btnPing.Text = GlobalFile.Language.GetString(btnPing.Text);
            tpClient.Text = GlobalFile.Language.GetString(tpClient.Text);
            GrB_HTML.Text = GlobalFile.Language.GetString(GrB_HTML.Text);
            GrB_ISO.Text = GlobalFile.Language.GetString(GrB_ISO.Text);
            Grb_TCP.Text = GlobalFile.Language.GetString(Grb_TCP.Text);
            Grb_Modbus.Text = GlobalFile.Language.GetString(Grb_Modbus.Text);
            GrB_SNMP.Text = GlobalFile.Language.GetString(GrB_SNMP.Text);
            GrB_SM.Text = GlobalFile.Language.GetString(GrB_SM.Text);
            chkTCPIP.Text = GlobalFile.Language.GetString(chkTCPIP.Text);
            chkHTML.Text = GlobalFile.Language.GetString(chkHTML.Text);
            ChkISOServer.Text = GlobalFile.Language.GetString(ChkISOServer.Text);
            chkVDFGlobalmemory.Text = GlobalFile.Language.GetString(chkVDFGlobalmemory.Text);
            chkSNMPServer.Text = GlobalFile.Language.GetString(chkSNMPServer.Text);
            chkModbusServer.Text = GlobalFile.Language.GetString(chkModbusServer.Text);
            chkBACNETServer.Text = GlobalFile.Language.GetString(chkBACNETServer.Text);
            chkWhiteClientAktiv.Text = GlobalFile.Language.GetString(chkWhiteClientAktiv.Text);
            tpWeb.Text = GlobalFile.Language.GetString(tpWeb.Text);
            tpCALROZO.Text = GlobalFile.Language.GetString(tpCALROZO.Text);
            tpISO.Text = GlobalFile.Language.GetString(tpISO.Text);
            tpModbusTCP.Text = GlobalFile.Language.GetString(tpModbusTCP.Text);
            tpSnmp.Text = GlobalFile.Language.GetString(tpSnmp.Text);
            tpBacNet.Text = GlobalFile.Language.GetString(tpBacNet.Text);
            tpCALLARO.Text = GlobalFile.Language.GetString(tpCALLARO.Text);
            lblName.Text = GlobalFile.Language.GetString(lblName.Text);
            lblIp.Text = GlobalFile.Language.GetString(lblIp.Text);
            lblAdressHelp.Text = GlobalFile.Language.GetString(lblAdressHelp.Text);
            miWhiteListOff.Text = GlobalFile.Language.GetString(miWhiteListOff.Text);
            miWhiteListRead.Text = GlobalFile.Language.GetString(miWhiteListRead.Text);
            miWhiteListReadWrite.Text = GlobalFile.Language.GetString(miWhiteListReadWrite.Text);

            ldtClients = new DataTable();
            ldtClients.Columns.Add(new DataColumn("Client", typeof(string)));
            ldtClients.PrimaryKey = new DataColumn[] { ldtClients.Columns["Client"] };
            ReadClients();

            dgvClients.DataSource = ldtClients;
            dgvClients.Columns[0].HeaderCell.Value = GlobalFile.Language.GetString("*WhiteListClients");
            dgvClients.Columns[0].Width = dgvClients.Width - 50;

            DataGridView[] groupGrids = new DataGridView[] { dgvWeb, dgvCALROZO, dgvISO, DGVModbusTCP, dgvSNMP, dgvBacnet, dgvCALLARO };
            foreach (DataGridView grid in groupGrids)
            {
                grid.ColumnHeadersVisible = false;
            }

            foreach (DataGridView grid in groupGrids)
            {
                grid.Rows.Add(16);
            }

            for (int group = 0; group <= 255; group++)
            {
                int row = group / 16;
                int column = group % 16;
                foreach (DataGridView grid in groupGrids)
                {
                    grid.Rows[row].Cells[column].Value = group.ToString("000");
                }

                foreach (DataGridView grid in groupGrids)
                {
                    grid.Rows[row].Cells[column].ToolTipText = GlobalFile.glbProject.GruppenNamen[group];
                }
            }

            Project_Properties_notice.Text = GlobalFile.Language.GetString(Project_Properties_notice.Text);
            Project_Properties_notice_content.Text = GlobalFile.Language.GetString(Project_Properties_notice_content.Text);

            if (dgvClients.RowCount > 0)
            {
                strOldName = dgvClients.Rows[0].Cells[0].Value.ToString();
                dgvClients.CurrentCell = dgvClients.Rows[0].Cells[0];
                ShowClient(strOldName);
            }

            btnAllAus.BackColor = ColorNoRights;
            btnAlleLesen.BackColor = ColorReadOnly;
            btnAlleSchreiben.BackColor = ColorReadWrite;

            GlobalFile.LoadFormState(this, "");
            LoadSplitterWidth(this.Name);

            foreach (DataGridView grid in groupGrids)
            {
                grid.RowHeadersVisible = false;
            }

            switch ((int)GlobalFile.glbProject.CALROZOVersion)
            {
                case 4:
                    chkBACNETServer.Enabled = false;
                    break;
                case 6:
                    chkTCPIP.Enabled = false;
                    chkHTML.Enabled = false;
                    ChkISOServer.Enabled = false;
                    chkModbusServer.Enabled = false;
                    chkBACNETServer.Enabled = false;
                    chkSNMPServerTrap.Enabled = false;
                    chkSNMPServer.Enabled = false;
                    break;
                case 8:
                    ChkISOServer.Enabled = false;
                    chkModbusServer.Enabled = false;
                    chkBACNETServer.Enabled = false;
                    chkSNMPServerTrap.Enabled = false;
                    chkSNMPServer.Enabled = false;
                    break;
            }

            frmWhitelistEditor_Resize(null, null);
            NoSave = false;
        }

        private void btnPing_Click(object sender, EventArgs e)
        {
            bool reachable = false;
            try
            {
                string address = txtIp.Text.Trim();
                if (address.Length > 0 && !address.Contains("*"))
                {
                    lblAdressHelp.Text = GlobalFile.Language.GetString("*WhiteListAdressScan");
                    lblAdressHelp.Visible = true;
                    lblAdressHelp.Refresh();

                    if (GlobalFile.IsMACID(address))
                    {
                        if (GlobalFile.IsMacInList(address))
                        {
                            reachable = true;
                        }
                    }
                    else
                    {
                        reachable = new Microsoft.VisualBasic.Devices.Network().Ping(address, 1000);
                    }

                    if (reachable)
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*WhiteListPingTestOk"), MsgBoxStyle.Information, null);
                    }
                    else
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*WhiteListPingTestNOk"), MsgBoxStyle.Critical, null);
                    }
                }
            }
            catch (Exception)
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*WhiteListPingTestNOk"), MsgBoxStyle.Critical, null);
            }
            finally
            {
                lblAdressHelp.Text = GlobalFile.Language.GetString("*WhiteListAdressHelp");
                lblAdressHelp.Visible = false;
            }
        }

        private void btnAlleLesen_Click(object sender, EventArgs e)
        {
            for (int group = 0; group <= 255; group++)
            {
                DataGridView grid = GetSelectedServerGrid();
                if (grid != null)
                {
                    DataGridViewCell cell = grid.Rows[group / 16].Cells[group % 16];
                    cell.Style.BackColor = ColorReadOnly;
                    cell.Style.SelectionBackColor = ColorReadOnly;
                }
            }
        }

        private void btnAlleSchreiben_Click(object sender, EventArgs e)
        {
            for (int group = 0; group <= 255; group++)
            {
                DataGridView grid = GetSelectedServerGrid();
                if (grid != null)
                {
                    DataGridViewCell cell = grid.Rows[group / 16].Cells[group % 16];
                    cell.Style.BackColor = ColorReadWrite;
                    cell.Style.SelectionBackColor = ColorReadWrite;
                }
            }
        }

        private DataGridView GetSelectedServerGrid()
        {
            switch (tcServer.SelectedIndex)
            {
                case 1:
                    return dgvWeb;
                case 2:
                    return dgvCALROZO;
                case 3:
                    return dgvISO;
                case 4:
                    return DGVModbusTCP;
                case 5:
                    return dgvSNMP;
                case 6:
                    return dgvBacnet;
                case 7:
                    return dgvCALLARO;
                default:
                    return null;
            }
        }
    }
}
