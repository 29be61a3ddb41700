using System.Runtime.CompilerServices;
namespace ValvoTra
{
	public partial class frmWhitelistEditor : System.Windows.Forms.Form
	{
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn73 {
			get { return _DataGridViewTextBoxColumn73; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn73 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn74 {
			get { return _DataGridViewTextBoxColumn74; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn74 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn75 {
			get { return _DataGridViewTextBoxColumn75; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn75 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn76 {
			get { return _DataGridViewTextBoxColumn76; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn76 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn77 {
			get { return _DataGridViewTextBoxColumn77; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn77 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn78 {
			get { return _DataGridViewTextBoxColumn78; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn78 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn79 {
			get { return _DataGridViewTextBoxColumn79; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn79 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn80 {
			get { return _DataGridViewTextBoxColumn80; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn80 = value; }
		}

		internal virtual System.Windows.Forms.TabControl TabControl1 {
			get { return _TabControl1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_TabControl1 != null) {
					_TabControl1.SelectedIndexChanged -= TabControl1_SelectedIndexChanged;
				}
				_TabControl1 = value;
				if (_TabControl1 != null) {
					_TabControl1.SelectedIndexChanged += TabControl1_SelectedIndexChanged;
				}
			}
		}

		internal virtual System.Windows.Forms.TabPage TabPage1 {
			get { return _TabPage1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_TabPage1 != null) {
					_TabPage1.Click -= TabPage1_Click;
				}
				_TabPage1 = value;
				if (_TabPage1 != null) {
					_TabPage1.Click += TabPage1_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.TabPage TabPage2 {
			get { return _TabPage2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _TabPage2 = value; }
		}

		internal virtual System.Windows.Forms.SplitContainer scMain {
			get { return _scMain; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_scMain != null) {
					_scMain.SplitterMoved -= scMain_SplitterMoved;
				}
				_scMain = value;
				if (_scMain != null) {
					_scMain.SplitterMoved += scMain_SplitterMoved;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnImportClient {
			get { return _btnImportClient; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnImportClient != null) {
					_btnImportClient.Click -= btnImportClient_Click;
				}
				_btnImportClient = value;
				if (_btnImportClient != null) {
					_btnImportClient.Click += btnImportClient_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.DataGridView dgvClients {
			get { return _dgvClients; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_dgvClients != null) {
					_dgvClients.CellClick -= dgvClients_CellClick;
					_dgvClients.SelectionChanged -= dgvClients_SelectionChanged;
					_dgvClients.CellMouseUp -= dgvClients_CellMouseUp;
				}
				_dgvClients = value;
				if (_dgvClients != null) {
					_dgvClients.CellClick += dgvClients_CellClick;
					_dgvClients.SelectionChanged += dgvClients_SelectionChanged;
					_dgvClients.CellMouseUp += dgvClients_CellMouseUp;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnExportClient {
			get { return _btnExportClient; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnExportClient != null) {
					_btnExportClient.Click -= btnExportClient_Click;
				}
				_btnExportClient = value;
				if (_btnExportClient != null) {
					_btnExportClient.Click += btnExportClient_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnNewClient {
			get { return _btnNewClient; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnNewClient != null) {
					_btnNewClient.Click -= btnNewClient_Click;
				}
				_btnNewClient = value;
				if (_btnNewClient != null) {
					_btnNewClient.Click += btnNewClient_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnCopyClient {
			get { return _btnCopyClient; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnCopyClient != null) {
					_btnCopyClient.Click -= btnCopyClient_Click;
				}
				_btnCopyClient = value;
				if (_btnCopyClient != null) {
					_btnCopyClient.Click += btnCopyClient_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnDeleteClient {
			get { return _btnDeleteClient; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnDeleteClient != null) {
					_btnDeleteClient.Click -= btnDeleteClient_Click;
				}
				_btnDeleteClient = value;
				if (_btnDeleteClient != null) {
					_btnDeleteClient.Click += btnDeleteClient_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.TabControl tcServer {
			get { return _tcServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_tcServer != null) {
					_tcServer.DrawItem -= tcServer_DrawItem;
					_tcServer.SelectedIndexChanged -= tcServer_SelectedIndexChanged;
				}
				_tcServer = value;
				if (_tcServer != null) {
					_tcServer.DrawItem += tcServer_DrawItem;
					_tcServer.SelectedIndexChanged += tcServer_SelectedIndexChanged;
				}
			}
		}

		internal virtual System.Windows.Forms.TabPage tpClient {
			get { return _tpClient; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpClient = value; }
		}

		internal virtual System.Windows.Forms.Label lblAdressHelp {
			get { return _lblAdressHelp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblAdressHelp = value; }
		}

		internal virtual System.Windows.Forms.Button btnGetArp {
			get { return _btnGetArp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnGetArp != null) {
					_btnGetArp.Click -= btnGetArp_Click;
				}
				_btnGetArp = value;
				if (_btnGetArp != null) {
					_btnGetArp.Click += btnGetArp_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox txtIp {
			get { return _txtIp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_txtIp != null) {
					_txtIp.TextChanged -= txtIp_TextChanged;
					_txtIp.LostFocus -= txtIp_LostFocus;
					_txtIp.GotFocus -= txtIp_GotFocus;
				}
				_txtIp = value;
				if (_txtIp != null) {
					_txtIp.TextChanged += txtIp_TextChanged;
					_txtIp.LostFocus += txtIp_LostFocus;
					_txtIp.GotFocus += txtIp_GotFocus;
				}
			}
		}

		internal virtual System.Windows.Forms.CheckBox chkWhiteClientAktiv {
			get { return _chkWhiteClientAktiv; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_chkWhiteClientAktiv != null) {
					_chkWhiteClientAktiv.CheckedChanged -= chkWhiteClientAktiv_CheckedChanged;
				}
				_chkWhiteClientAktiv = value;
				if (_chkWhiteClientAktiv != null) {
					_chkWhiteClientAktiv.CheckedChanged += chkWhiteClientAktiv_CheckedChanged;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnPing {
			get { return _btnPing; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_btnPing != null) {
					_btnPing.Click -= btnPing_Click;
				}
				_btnPing = value;
				if (_btnPing != null) {
					_btnPing.Click += btnPing_Click;
				}
			}
		}

		internal virtual System.Windows.Forms.Label lblIp {
			get { return _lblIp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblIp = value; }
		}

		internal virtual System.Windows.Forms.TextBox txtName {
			get { return _txtName; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_txtName != null) {
					_txtName.Leave -= txtName_Leave;
				}
				_txtName = value;
				if (_txtName != null) {
					_txtName.Leave += txtName_Leave;
				}
			}
		}

		internal virtual System.Windows.Forms.Label lblName {
			get { return _lblName; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblName = value; }
		}

		internal virtual System.Windows.Forms.TabPage tpWeb {
			get { return _tpWeb; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpWeb = value; }
		}

		internal virtual System.Windows.Forms.DataGridView dgvWeb {
			get { return _dgvWeb; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_dgvWeb != null) {
					_dgvWeb.DoubleClick -= dgvWeb_DoubleClick;
					_dgvWeb.CellLeave -= dgvWeb_CellLeave;
					_dgvWeb.SelectionChanged -= dgvWeb_SelectionChanged;
				}
				_dgvWeb = value;
				if (_dgvWeb != null) {
					_dgvWeb.DoubleClick += dgvWeb_DoubleClick;
					_dgvWeb.CellLeave += dgvWeb_CellLeave;
					_dgvWeb.SelectionChanged += dgvWeb_SelectionChanged;
				}
			}
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC1 {
			get { return _dgvWebC1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC1 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC2 {
			get { return _dgvWebC2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC2 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC3 {
			get { return _dgvWebC3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC3 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC4 {
			get { return _dgvWebC4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC4 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC5 {
			get { return _dgvWebC5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC5 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC6 {
			get { return _dgvWebC6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC6 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC7 {
			get { return _dgvWebC7; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC7 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC8 {
			get { return _dgvWebC8; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC8 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC9 {
			get { return _dgvWebC9; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC9 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC10 {
			get { return _dgvWebC10; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC10 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC11 {
			get { return _dgvWebC11; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC11 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC12 {
			get { return _dgvWebC12; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC12 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC13 {
			get { return _dgvWebC13; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC13 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC14 {
			get { return _dgvWebC14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC14 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC15 {
			get { return _dgvWebC15; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC15 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn dgvWebC16 {
			get { return _dgvWebC16; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _dgvWebC16 = value; }
		}

		internal virtual System.Windows.Forms.TabPage tpCALROZO {
			get { return _tpCALROZO; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpCALROZO = value; }
		}

		internal virtual System.Windows.Forms.DataGridView dgvCALROZO {
			get { return _dgvCALROZO; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_dgvCALROZO != null) {
					_dgvCALROZO.DoubleClick -= dgvCALROZO_DoubleClick;
					_dgvCALROZO.SelectionChanged -= dgvCALROZO_SelectionChanged;
					_dgvCALROZO.CellLeave -= dgvCALROZO_CellLeave;
				}
				_dgvCALROZO = value;
				if (_dgvCALROZO != null) {
					_dgvCALROZO.DoubleClick += dgvCALROZO_DoubleClick;
					_dgvCALROZO.SelectionChanged += dgvCALROZO_SelectionChanged;
					_dgvCALROZO.CellLeave += dgvCALROZO_CellLeave;
				}
			}
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn81 {
			get { return _DataGridViewTextBoxColumn81; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn81 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn82 {
			get { return _DataGridViewTextBoxColumn82; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn82 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn83 {
			get { return _DataGridViewTextBoxColumn83; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn83 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn84 {
			get { return _DataGridViewTextBoxColumn84; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn84 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn85 {
			get { return _DataGridViewTextBoxColumn85; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn85 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn86 {
			get { return _DataGridViewTextBoxColumn86; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn86 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn87 {
			get { return _DataGridViewTextBoxColumn87; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn87 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn88 {
			get { return _DataGridViewTextBoxColumn88; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn88 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn89 {
			get { return _DataGridViewTextBoxColumn89; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn89 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn90 {
			get { return _DataGridViewTextBoxColumn90; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn90 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn91 {
			get { return _DataGridViewTextBoxColumn91; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn91 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn92 {
			get { return _DataGridViewTextBoxColumn92; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn92 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn93 {
			get { return _DataGridViewTextBoxColumn93; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn93 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn94 {
			get { return _DataGridViewTextBoxColumn94; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn94 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn95 {
			get { return _DataGridViewTextBoxColumn95; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn95 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn96 {
			get { return _DataGridViewTextBoxColumn96; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn96 = value; }
		}

		internal virtual System.Windows.Forms.TabPage tpISO {
			get { return _tpISO; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpISO = value; }
		}

		internal virtual System.Windows.Forms.DataGridView dgvISO {
			get { return _dgvISO; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_dgvISO != null) {
					_dgvISO.SelectionChanged -= dgvISO_SelectionChanged;
					_dgvISO.CellLeave -= dgvISO_CellLeave;
					_dgvISO.DoubleClick -= dgvISO_DoubleClick;
				}
				_dgvISO = value;
				if (_dgvISO != null) {
					_dgvISO.SelectionChanged += dgvISO_SelectionChanged;
					_dgvISO.CellLeave += dgvISO_CellLeave;
					_dgvISO.DoubleClick += dgvISO_DoubleClick;
				}
			}
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn97 {
			get { return _DataGridViewTextBoxColumn97; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn97 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn98 {
			get { return _DataGridViewTextBoxColumn98; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn98 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn99 {
			get { return _DataGridViewTextBoxColumn99; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn99 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn100 {
			get { return _DataGridViewTextBoxColumn100; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn100 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn101 {
			get { return _DataGridViewTextBoxColumn101; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn101 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn102 {
			get { return _DataGridViewTextBoxColumn102; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn102 = value; }
		}

		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn103 {
			get { return _DataGridViewTextBoxColumn103; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn103 = value; }
		}
	}
}
