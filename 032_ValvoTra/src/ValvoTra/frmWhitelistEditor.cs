/*
 * Holds references to the editor form's controls (grids, tab pages, group boxes, check boxes,
 * buttons, labels and text boxes) and exposes many of them through internal virtual properties.
 * Most properties just get and set a backing field. The setters for the Modbus TCP, SNMP and
 * BACnet grids and for six buttons also move this form's event handlers from the old control to
 * the new one. That keeps each handler attached to whichever control the property currently holds,
 * and to nothing else. Every setter is marked synchronized, so two writes to properties of the
 * same form instance never run at once.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using ValvoTra.My;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmWhitelistEditor 
	{
		/// <summary>
		/// Backing fields start as null and hold one control reference each. Where a property with
		/// the same name minus the underscore exists below, assign through that property rather
		/// than the field, because some of those setters also attach event handlers. Writing the
		/// field directly skips that wiring and leaves the old control's handlers in place.
		/// </summary>
		private CheckBox _ChkISOServer;
		private CheckBox _Chk_LogDenied;
		private DataGridView _DGVModbusTCP;
		/// <summary>
		/// The grid column fields span the numbers 73 to 149 with no gap. Some are declared with
		/// the full System.Windows.Forms prefix and some without. Both forms name the same
		/// DataGridViewTextBoxColumn type, because that namespace is imported at the top.
		/// </summary>
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn100;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn101;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn102;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn103;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn104;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn105;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn106;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn107;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn108;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn109;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn110;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn111;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn112;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn113;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn114;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn115;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn116;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn117;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn118;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn119;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn120;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn121;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn122;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn123;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn124;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn125;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn126;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn127;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn128;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn129;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn130;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn131;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn132;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn133;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn134;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn135;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn136;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn137;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn138;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn139;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn140;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn141;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn142;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn143;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn144;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn145;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn146;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn147;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn148;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn149;
		/// <summary>
		/// Columns 73 through 103 have no property in this part. So far as these declarations go,
		/// they are reached only through their fields.
		/// </summary>
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn73;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn74;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn75;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn76;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn77;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn78;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn79;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn80;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn81;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn82;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn83;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn84;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn85;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn86;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn87;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn88;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn89;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn90;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn91;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn92;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn93;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn94;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn95;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn96;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn97;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn98;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn99;
		/// <summary>
		/// Group boxes are only held here, and none has an event wired. Their properties further
		/// down are plain get/set pairs.
		/// </summary>
		private GroupBox _GrB_HTML;
		private GroupBox _GrB_ISO;
		private GroupBox _GrB_SC;
		private GroupBox _GrB_SM;
		private GroupBox _GrB_SNMP;
		private GroupBox _GrB_SNMPTrap;
		private GroupBox _Grb_Modbus;
		private GroupBox _Grb_TCP;
		private Panel _Panel1;
		/// <summary>
		/// _TabControl1 and _tcServer are separate TabControl fields. Each tab page field below is
		/// a distinct reference, even where names look alike, such as _tpCALLARO and _tpCALROZO.
		/// </summary>
		private System.Windows.Forms.TabControl _TabControl1;
		private System.Windows.Forms.TabPage _TabPage1;
		private System.Windows.Forms.TabPage _TabPage2;
		/// <summary>
		/// One ToolTip instance is held for the form. Its property below neither attaches nor
		/// detaches anything.
		/// </summary>
		private ToolTip _ToolTip1;
		/// <summary>
		/// Button fields back the button properties. Some of those properties wire a Click handler
		/// when assigned, and some buttons have no property here at all.
		/// </summary>
		private Button _btnAllAus;
		private Button _btnAlleLesen;
		private Button _btnAlleSchreiben;
		private System.Windows.Forms.Button _btnCopyClient;
		private System.Windows.Forms.Button _btnDeleteClient;
		private System.Windows.Forms.Button _btnExportClient;
		private System.Windows.Forms.Button _btnGetArp;
		private System.Windows.Forms.Button _btnImportClient;
		private System.Windows.Forms.Button _btnNewClient;
		private System.Windows.Forms.Button _btnPing;
		private Button _btn_SNMPTrap_Eigenschaften;
		private Button _btn_SNMP_Eigenschaften;
		private Button _btn_Web;
		/// <summary>
		/// Check boxes here get no handler from their properties. Setting one through its property
		/// only stores the reference.
		/// </summary>
		private CheckBox _chkHTML;
		private CheckBox _chkModbusServer;
		private CheckBox _chkSC;
		private CheckBox _chkSNMPServer;
		private CheckBox _chkSNMPServerTrap;
		private CheckBox _chkTCPIP;
		private CheckBox _chkVDFGlobalmemory;
		private System.Windows.Forms.CheckBox _chkWhiteClientAktiv;
		/// <summary>
		/// DataGridView fields for the per-protocol grids. Only the Modbus TCP, SNMP and BACnet
		/// grids have property setters in this part, and those setters attach three handlers each.
		/// </summary>
		private DataGridView _dgvBacnet;
		private System.Windows.Forms.DataGridView _dgvCALROZO;
		private System.Windows.Forms.DataGridView _dgvClients;
		private System.Windows.Forms.DataGridView _dgvISO;
		private DataGridView _dgvSNMP;
		private System.Windows.Forms.DataGridView _dgvWeb;
		/// <summary>
		/// The sixteen web grid column fields are listed in text order, so C10 to C16 come before
		/// C2. The number in the name is the column's identity; its place in this list is not.
		/// </summary>
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC1;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC10;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC11;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC12;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC13;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC14;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC15;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC16;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC2;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC3;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC4;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC5;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC6;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC7;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC8;
		private System.Windows.Forms.DataGridViewTextBoxColumn _dgvWebC9;
		/// <summary>
		/// Labels, text boxes and the split container are stored here without properties or event
		/// wiring in this part.
		/// </summary>
		private System.Windows.Forms.Label _lblAdressHelp;
		private System.Windows.Forms.Label _lblIp;
		private System.Windows.Forms.Label _lblName;
		private System.Windows.Forms.SplitContainer _scMain;
		private System.Windows.Forms.TabControl _tcServer;
		private TabPage _tpBacNet;
		private TabPage _tpCALLARO;
		private System.Windows.Forms.TabPage _tpCALROZO;
		private System.Windows.Forms.TabPage _tpClient;
		private System.Windows.Forms.TabPage _tpISO;
		private TabPage _tpModbusTCP;
		private TabPage _tpSnmp;
		private System.Windows.Forms.TabPage _tpWeb;
		private System.Windows.Forms.TextBox _txtIp;
		private System.Windows.Forms.TextBox _txtName;

		/// <summary>
		/// Plain accessor pattern, repeated for most columns and containers: the getter returns the
		/// backing field as is, and the setter overwrites it. Assigning null is allowed and just
		/// clears the reference. Neither side touches the control itself.
		/// </summary>
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn104 {
			get { return _DataGridViewTextBoxColumn104; }
			// MethodImplOptions.Synchronized on an instance setter takes the lock on this form
			// object for the length of the setter. All setters in the class carry it, so they
			// serialize against each other per form instance. The getters carry no attribute and
			// take no lock.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn104 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn105 {
			get { return _DataGridViewTextBoxColumn105; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn105 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn106 {
			get { return _DataGridViewTextBoxColumn106; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn106 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn107 {
			get { return _DataGridViewTextBoxColumn107; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn107 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn108 {
			get { return _DataGridViewTextBoxColumn108; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn108 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn109 {
			get { return _DataGridViewTextBoxColumn109; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn109 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn110 {
			get { return _DataGridViewTextBoxColumn110; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn110 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn111 {
			get { return _DataGridViewTextBoxColumn111; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn111 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn112 {
			get { return _DataGridViewTextBoxColumn112; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn112 = value; }
		}
		/// <summary>
		/// Stores the Modbus TCP tab page reference only. Assigning it does not add or remove the
		/// page from any tab control.
		/// </summary>
		internal virtual TabPage tpModbusTCP {
			get { return _tpModbusTCP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpModbusTCP = value; }
		}
		/// <summary>
		/// Swaps the Modbus TCP grid while keeping its three handlers (SelectionChanged, CellLeave,
		/// DoubleClick) attached to exactly one grid. For example, assigning grid B while grid A is
		/// held removes the three handlers from A, then stores B and adds them to B. Assigning the
		/// same grid again removes and re-adds them, so each still fires once. Assigning null
		/// removes them from the old grid and adds them nowhere.
		/// </summary>
		internal virtual DataGridView DGVModbusTCP {
			get { return _DGVModbusTCP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// The delegates are built fresh on each call. Removing them with -= still works,
				// because delegates compare equal when they share the same target object and
				// method.
				System.EventHandler eventHandler = dgvModBusTCP_SelectionChanged;
				DataGridViewCellEventHandler dataGridViewCellEventHandler = dgvModBusTCP_CellLeave;
				System.EventHandler eventHandler2 = dgvModBusTCP_DoubleClick;
				// Detaching from the previous grid must happen before the field is overwritten.
				// Otherwise the old grid would keep calling this form's handlers and hold a
				// reference back to it.
				if (_DGVModbusTCP != null) {
					_DGVModbusTCP.SelectionChanged -= eventHandler;
					_DGVModbusTCP.CellLeave -= dataGridViewCellEventHandler;
					_DGVModbusTCP.DoubleClick -= eventHandler2;
				}
				// Storing between the detach and attach steps means the field never holds a grid
				// that lacks the handlers, except while a setter is running.
				_DGVModbusTCP = value;
				// The null check lets callers clear the property without raising a
				// NullReferenceException from the += calls.
				if (_DGVModbusTCP != null) {
					_DGVModbusTCP.SelectionChanged += eventHandler;
					_DGVModbusTCP.CellLeave += dataGridViewCellEventHandler;
					_DGVModbusTCP.DoubleClick += eventHandler2;
				}
			}
		}
		/// <summary>
		/// Columns 129 to 144 follow the plain pattern. Replacing one through its property does not
		/// change which grid it belongs to; that depends on the grid's Columns collection.
		/// </summary>
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn129 {
			get { return _DataGridViewTextBoxColumn129; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn129 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn130 {
			get { return _DataGridViewTextBoxColumn130; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn130 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn131 {
			get { return _DataGridViewTextBoxColumn131; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn131 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn132 {
			get { return _DataGridViewTextBoxColumn132; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn132 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn133 {
			get { return _DataGridViewTextBoxColumn133; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn133 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn134 {
			get { return _DataGridViewTextBoxColumn134; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn134 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn135 {
			get { return _DataGridViewTextBoxColumn135; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn135 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn136 {
			get { return _DataGridViewTextBoxColumn136; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn136 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn137 {
			get { return _DataGridViewTextBoxColumn137; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn137 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn138 {
			get { return _DataGridViewTextBoxColumn138; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn138 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn139 {
			get { return _DataGridViewTextBoxColumn139; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn139 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn140 {
			get { return _DataGridViewTextBoxColumn140; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn140 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn141 {
			get { return _DataGridViewTextBoxColumn141; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn141 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn142 {
			get { return _DataGridViewTextBoxColumn142; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn142 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn143 {
			get { return _DataGridViewTextBoxColumn143; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn143 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn144 {
			get { return _DataGridViewTextBoxColumn144; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn144 = value; }
		}
		/// <summary>
		/// Stores the SNMP tab page reference only, like the other tab page properties.
		/// </summary>
		internal virtual TabPage tpSnmp {
			get { return _tpSnmp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpSnmp = value; }
		}
		/// <summary>
		/// Same swap-and-rewire rule as the Modbus TCP grid, here for DoubleClick, SelectionChanged
		/// and CellLeave on the SNMP grid. The handler names use "Snmp" while the property uses
		/// "SNMP"; both refer to the members shown here as written. Because each event gets exactly
		/// one handler from this setter, the order of the three += lines has no effect on the order
		/// in which the events fire.
		/// </summary>
		internal virtual DataGridView dgvSNMP {
			get { return _dgvSNMP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// Built before the null checks, so the same three delegate values are used for
				// both removal and addition within one call.
				System.EventHandler eventHandler = dgvSnmp_DoubleClick;
				System.EventHandler eventHandler2 = dgvSnmp_SelectionChanged;
				DataGridViewCellEventHandler dataGridViewCellEventHandler = dgvSnmp_CellLeave;
				// With no previous grid (the first assignment), this block is skipped and only the
				// attach step below runs.
				if (_dgvSNMP != null) {
					_dgvSNMP.DoubleClick -= eventHandler;
					_dgvSNMP.SelectionChanged -= eventHandler2;
					_dgvSNMP.CellLeave -= dataGridViewCellEventHandler;
				}
				_dgvSNMP = value;
				// Assigning null leaves the SNMP grid with no handlers from this form until a
				// non-null grid is set.
				if (_dgvSNMP != null) {
					_dgvSNMP.DoubleClick += eventHandler;
					_dgvSNMP.SelectionChanged += eventHandler2;
					_dgvSNMP.CellLeave += dataGridViewCellEventHandler;
				}
			}
		}
		/// <summary>
		/// Columns 113 to 128 use the plain pattern. Getter and setter affect only the backing
		/// field.
		/// </summary>
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn113 {
			get { return _DataGridViewTextBoxColumn113; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn113 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn114 {
			get { return _DataGridViewTextBoxColumn114; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn114 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn115 {
			get { return _DataGridViewTextBoxColumn115; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn115 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn116 {
			get { return _DataGridViewTextBoxColumn116; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn116 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn117 {
			get { return _DataGridViewTextBoxColumn117; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn117 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn118 {
			get { return _DataGridViewTextBoxColumn118; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn118 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn119 {
			get { return _DataGridViewTextBoxColumn119; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn119 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn120 {
			get { return _DataGridViewTextBoxColumn120; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn120 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn121 {
			get { return _DataGridViewTextBoxColumn121; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn121 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn122 {
			get { return _DataGridViewTextBoxColumn122; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn122 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn123 {
			get { return _DataGridViewTextBoxColumn123; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn123 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn124 {
			get { return _DataGridViewTextBoxColumn124; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn124 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn125 {
			get { return _DataGridViewTextBoxColumn125; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn125 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn126 {
			get { return _DataGridViewTextBoxColumn126; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn126 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn127 {
			get { return _DataGridViewTextBoxColumn127; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn127 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn128 {
			get { return _DataGridViewTextBoxColumn128; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn128 = value; }
		}
		/// <summary>
		/// The panel is a container reference only. Setting it does not move any child controls.
		/// </summary>
		internal virtual Panel Panel1 {
			get { return _Panel1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Panel1 = value; }
		}
		/// <summary>
		/// Rewires the Click handler btnAllAus_Click whenever the button is replaced. The handler
		/// stays on exactly one button, and setting null detaches it from the old one.
		/// </summary>
		internal virtual Button btnAllAus {
			get { return _btnAllAus; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// Removing a handler that was never added is a no-op for .NET events, so the
				// detach step is harmless on the first assignment as well.
				System.EventHandler eventHandler = btnAllAus_Click;
				if (_btnAllAus != null) {
					_btnAllAus.Click -= eventHandler;
				}
				_btnAllAus = value;
				if (_btnAllAus != null) {
					_btnAllAus.Click += eventHandler;
				}
			}
		}
		/// <summary>
		/// Same Click rewiring, with btnAlleLesen_Click. A second assignment of the same button
		/// leaves one subscription, not two.
		/// </summary>
		internal virtual Button btnAlleLesen {
			get { return _btnAlleLesen; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnAlleLesen_Click;
				if (_btnAlleLesen != null) {
					_btnAlleLesen.Click -= eventHandler;
				}
				_btnAlleLesen = value;
				if (_btnAlleLesen != null) {
					_btnAlleLesen.Click += eventHandler;
				}
			}
		}
		/// <summary>
		/// Same Click rewiring, with btnAlleSchreiben_Click. The old button loses the handler
		/// before the new one gains it.
		/// </summary>
		internal virtual Button btnAlleSchreiben {
			get { return _btnAlleSchreiben; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btnAlleSchreiben_Click;
				if (_btnAlleSchreiben != null) {
					_btnAlleSchreiben.Click -= eventHandler;
				}
				_btnAlleSchreiben = value;
				if (_btnAlleSchreiben != null) {
					_btnAlleSchreiben.Click += eventHandler;
				}
			}
		}
		/// <summary>
		/// Group boxes from here on are plain stores. No events are wired when they are assigned.
		/// </summary>
		internal virtual GroupBox GrB_HTML {
			get { return _GrB_HTML; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GrB_HTML = value; }
		}
		internal virtual GroupBox Grb_TCP {
			get { return _Grb_TCP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Grb_TCP = value; }
		}
		/// <summary>
		/// No handler is attached here. Toggling this check box raises nothing through this
		/// property.
		/// </summary>
		internal virtual CheckBox chkTCPIP {
			get { return _chkTCPIP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkTCPIP = value; }
		}
		internal virtual GroupBox GrB_ISO {
			get { return _GrB_ISO; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GrB_ISO = value; }
		}
		internal virtual GroupBox GrB_SM {
			get { return _GrB_SM; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GrB_SM = value; }
		}
		/// <summary>
		/// Plain store for this check box. No CheckedChanged or other handler is attached when it
		/// is assigned.
		/// </summary>
		internal virtual CheckBox chkVDFGlobalmemory {
			get { return _chkVDFGlobalmemory; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkVDFGlobalmemory = value; }
		}
		internal virtual GroupBox GrB_SNMP {
			get { return _GrB_SNMP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GrB_SNMP = value; }
		}
		/// <summary>
		/// Moves btn_SNMP_Eigenschaften_Click from the previous button to the new one. As with the
		/// other button setters, the method name is fixed in code, so renaming the handler means
		/// changing this setter too.
		/// </summary>
		internal virtual Button btn_SNMP_Eigenschaften {
			get { return _btn_SNMP_Eigenschaften; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btn_SNMP_Eigenschaften_Click;
				if (_btn_SNMP_Eigenschaften != null) {
					_btn_SNMP_Eigenschaften.Click -= eventHandler;
				}
				_btn_SNMP_Eigenschaften = value;
				if (_btn_SNMP_Eigenschaften != null) {
					_btn_SNMP_Eigenschaften.Click += eventHandler;
				}
			}
		}
		/// <summary>
		/// Plain store. Assigning a different check box carries no checked state or handlers over
		/// from the old one.
		/// </summary>
		internal virtual CheckBox chkSNMPServer {
			get { return _chkSNMPServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkSNMPServer = value; }
		}
		internal virtual GroupBox Grb_Modbus {
			get { return _Grb_Modbus; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Grb_Modbus = value; }
		}
		internal virtual CheckBox chkModbusServer {
			get { return _chkModbusServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkModbusServer = value; }
		}
		/// <summary>
		/// The name starts with a capital "Chk", unlike most check boxes here. Use it as written,
		/// since it is a separate member from any lower-case name.
		/// </summary>
		internal virtual CheckBox ChkISOServer {
			get { return _ChkISOServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ChkISOServer = value; }
		}
		/// <summary>
		/// Moves btn_Web_Click to the new button and off the old one. The detach step runs only
		/// when a button was already held.
		/// </summary>
		internal virtual Button btn_Web {
			get { return _btn_Web; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btn_Web_Click;
				if (_btn_Web != null) {
					_btn_Web.Click -= eventHandler;
				}
				_btn_Web = value;
				if (_btn_Web != null) {
					_btn_Web.Click += eventHandler;
				}
			}
		}
		internal virtual CheckBox chkHTML {
			get { return _chkHTML; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkHTML = value; }
		}
		/// <summary>
		/// Plain store for the check box named Chk_LogDenied. Nothing is wired to its events here.
		/// </summary>
		internal virtual CheckBox Chk_LogDenied {
			get { return _Chk_LogDenied; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Chk_LogDenied = value; }
		}
		/// <summary>
		/// Replacing the ToolTip through this setter does not copy tooltip texts already set on the
		/// old instance. The old ToolTip is also not disposed here.
		/// </summary>
		internal virtual ToolTip ToolTip1 {
			get { return _ToolTip1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolTip1 = value; }
		}
		internal virtual GroupBox GrB_SNMPTrap {
			get { return _GrB_SNMPTrap; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GrB_SNMPTrap = value; }
		}
		/// <summary>
		/// Moves btn_SNMPTrap_Eigenschaften_Click between buttons on each assignment. This is a
		/// separate handler from the one on btn_SNMP_Eigenschaften.
		/// </summary>
		internal virtual Button btn_SNMPTrap_Eigenschaften {
			get { return _btn_SNMPTrap_Eigenschaften; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler eventHandler = btn_SNMPTrap_Eigenschaften_Click;
				if (_btn_SNMPTrap_Eigenschaften != null) {
					_btn_SNMPTrap_Eigenschaften.Click -= eventHandler;
				}
				_btn_SNMPTrap_Eigenschaften = value;
				if (_btn_SNMPTrap_Eigenschaften != null) {
					_btn_SNMPTrap_Eigenschaften.Click += eventHandler;
				}
			}
		}
		/// <summary>
		/// Plain store for the trap check box. It has no handler link to its sibling chkSNMPServer
		/// in this code.
		/// </summary>
		internal virtual CheckBox chkSNMPServerTrap {
			get { return _chkSNMPServerTrap; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkSNMPServerTrap = value; }
		}
		/// <summary>
		/// Group box and check box for the "SC" section, both stored as plain references.
		/// </summary>
		internal virtual GroupBox GrB_SC {
			get { return _GrB_SC; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GrB_SC = value; }
		}
		internal virtual CheckBox chkSC {
			get { return _chkSC; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkSC = value; }
		}
		/// <summary>
		/// Tab page references for the BACnet and CALLARO tabs. These are stored only, with no
		/// wiring.
		/// </summary>
		internal virtual TabPage tpBacNet {
			get { return _tpBacNet; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpBacNet = value; }
		}
		internal virtual TabPage tpCALLARO {
			get { return _tpCALLARO; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tpCALLARO = value; }
		}
		/// <summary>
		/// Swap-and-rewire for the BACnet grid. The handler names spell the protocol "BACNET" while
		/// the property spells it "Bacnet", so search for both spellings when tracing. The old grid
		/// loses DoubleClick, SelectionChanged and CellLeave before the new grid gains them.
		/// </summary>
		internal virtual DataGridView dgvBacnet {
			get { return _dgvBacnet; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// All three delegates are created up front, so the same values serve both the -=
				// and += steps below.
				System.EventHandler eventHandler = dgvBACNET_DoubleClick;
				System.EventHandler eventHandler2 = dgvBACNET_SelectionChanged;
				DataGridViewCellEventHandler dataGridViewCellEventHandler = dgvBACNET_CellLeave;
				if (_dgvBacnet != null) {
					_dgvBacnet.DoubleClick -= eventHandler;
					_dgvBacnet.SelectionChanged -= eventHandler2;
					_dgvBacnet.CellLeave -= dataGridViewCellEventHandler;
				}
				// Between the two null-guarded blocks, the field briefly holds the new grid before
				// its handlers are added. The synchronized setter keeps another setter call on
				// this form from running in that gap.
				_dgvBacnet = value;
				if (_dgvBacnet != null) {
					_dgvBacnet.DoubleClick += eventHandler;
					_dgvBacnet.SelectionChanged += eventHandler2;
					_dgvBacnet.CellLeave += dataGridViewCellEventHandler;
				}
			}
		}
		/// <summary>
		/// Columns 145 to 149 close the numbered column range with the plain get/set pattern and no
		/// event wiring.
		/// </summary>
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn145 {
			get { return _DataGridViewTextBoxColumn145; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn145 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn146 {
			get { return _DataGridViewTextBoxColumn146; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn146 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn147 {
			get { return _DataGridViewTextBoxColumn147; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn147 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn148 {
			get { return _DataGridViewTextBoxColumn148; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn148 = value; }
		}
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn149 {
			get { return _DataGridViewTextBoxColumn149; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn149 = value; }
		}
    }
}
