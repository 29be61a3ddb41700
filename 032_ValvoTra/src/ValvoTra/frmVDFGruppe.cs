/*
 * Declares the state of a Windows Forms dialog: its tab pages, data grids, tool strip, context
 * menus, buttons and timer, plus lookup arrays, cell styles, backup holders and clipboard
 * bookkeeping. Apart from the field initializers, the one piece of logic here is Dispose, which
 * releases the components container and then the form itself.
 */
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmVDFGruppe : Form
	{
		/// <summary>
		/// Released by Dispose only when disposing is true and the reference is non-null.
		/// </summary>
		private IContainer components;

		/// <summary>
		/// Control references, each null until assigned; this part only declares them.
		/// </summary>
		private TabControl _TabControl1;
		private TabPage _TabPage2;
		private TabPage _tabNameList;
		private DataGridView _Name_List;
		private SplitContainer _splitVDF;
		private ToolStrip _tlsVDF;
		private ToolStripLabel _lblSearchVDF;
		private ToolStripTextBox _txtSearchVDF;
		private ToolStripButton _btnResetLine;
		private ToolStripDropDownButton _btnImportTexts;
		private ToolStripMenuItem _SiemensStep7ToolStripMenuItem1;
		private ToolStripMenuItem _OPCBrowserToolStripMenuItem1;
		private ToolStripMenuItem _CodeSysToolStripMenuItem1;
		private DataGridView _dgvGroups;
		private DataGridView _Gruppe_Einzel;
		private DataGridViewTextBoxColumn _clmGrp;
		private ContextMenuStrip _conMenu;
		private ToolStripMenuItem _KopierenToolStripMenuItem;
		private ToolStripMenuItem _CutToolStripMenuItem;
		private ToolStripMenuItem _EinfügenToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator1;
		private ToolStripMenuItem _DeleteToolStripMenuItem;
		private ToolStripMenuItem _VDFBereichÄndernToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator2;
		private DataGridViewTextBoxColumn _clmNameList_GlobalName;
		private DataGridViewTextBoxColumn _clmNameList_Gr;
		private DataGridViewTextBoxColumn _clmNameList_PV;
		private DataGridViewTextBoxColumn _clmNameList_Offset;
		private DataGridViewTextBoxColumn _clmNameList_BitAnzahl;
		private DataGridViewTextBoxColumn _clmNameList_Rem;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn6;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn7;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn8;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn9;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn10;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn11;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn12;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn13;
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn14;
		private Button _btnCancel;
		private Button _btnOK;
		private ToolStripMenuItem _DatabaseToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator3;
		private ToolStripMenuItem _ImportierenToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeSiemensStep7ToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeOPCBrowserToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeCodeSysToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeDatabaseToolStripMenuItem;
		private ToolStripMenuItem _SearchToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeBeckhofToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator4;
		private ToolStripMenuItem _FrmVDFGruppeTwinCatToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator5;
		private ToolStripMenuItem _FrmVDFGruppeKNXToolStripMenuItem;
		private ToolStripMenuItem _FBToolStripMenuItem;
		private ToolStripMenuItem _PVQuerverweisToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppebtnImportGroupToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator6;
		private ToolStripMenuItem _FrmVDFGruppeImportXLSToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeImportCSVToolStripMenuItem;
		private ToolStripSeparator _ToolStripSeparator7;
		private ToolStripMenuItem _FrmVDFGruppeExportXLSToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeExportCSVToolStripMenuItem;
		private ToolStripMenuItem _FBEDITORNEUAnlegenToolStripMenuItem;
		private DataGridViewTextBoxColumn _clmGlbName;
		private DataGridViewComboBoxColumn _clmVarType;
		private DataGridViewComboBoxColumn _clmKanal;
		private DataGridViewTextBoxColumn _clmStation;
		private DataGridViewTextBoxColumn _clmDatenbereich;
		private DataGridViewTextBoxColumn _clmOffset;
		private DataGridViewTextBoxColumn _clmAnzahl;
		private DataGridViewComboBoxColumn _clmModus;
		private DataGridViewComboBoxColumn _clmIntervall;
		private DataGridViewTextBoxColumn _clmVorgabe;
		private DataGridViewTextBoxColumn _clmZNr;
		private DataGridViewCheckBoxColumn _clmRemanent;
		private ToolStripMenuItem _FrmVDFGruppeBACnetToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeOPCUABrowserToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeSNMPToolStripMenuItem;
		private ToolStripMenuItem _FrmZUMTOBELRESTBToolStripMenuItem;
		private ToolStripMenuItem _FrmRDLCBrowserToolStripMenuItem;
		private ContextMenuStrip _ConMenu2;
		private ToolStripMenuItem _GruppeKopierenToolStripMenuItem;
		private ToolStripMenuItem _GruppeEinfügenToolStripMenuItem;
		private ToolStripMenuItem _GruppeRücksetzenToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeImportGroupToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeCopyGroupNameToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppePasteGroupNameToolStripMenuItem;
		private ToolStripMenuItem _FrmVDFGruppeResetGroupNameToolStripMenuItem;
		/// <summary>
		/// The fully qualified name pins this to the Windows Forms timer, whose Tick event is
		/// raised on the UI thread and so may touch the grids directly.
		/// </summary>
		private System.Windows.Forms.Timer _TimerGridHelp;
		private ToolStripMenuItem _ChannelexchangeToolStripMenuItem;
		private ToolStripMenuItem _TextexchangeToolStripMenuItem;

		/// <summary>
		/// Public, so code outside the form can read or replace the current entry directly.
		/// </summary>
		public PVADR ActualPV;

		private byte m_Mode;

		private bool m_pasteFromClipboard;

		private string sclipboardBitNames;

		private ToolStripCheckBox chkReserved;

		/// <summary>
		/// Point is a struct, so before any assignment this holds (0,0), which is also a real
		/// top-left cell and cannot be told apart from an unset value.
		/// </summary>
		private Point pasteCell;

		private bool m_openNameList;

		/// <summary>
		/// Static, so every instance of the form shares this single reference; it starts as null.
		/// </summary>
		private static frmVDFGruppe CurrentInstance = null;
		private int tFBNR;
		/// <summary>
		/// Starts as null, unlike NameList, so code must allocate it before adding entries.
		/// </summary>
		private List<string> lstRDLC = null;
		/// <summary>
		/// Fixed at 10 slots (indices 0 to 9), and this one at 9 (indices 0 to 8); every slot
		/// starts as null until filled.
		/// </summary>
		private string[] Intervall_Stringfield = new string[10];
		private string[] Modus_Stringfield = new string[9];
		// Die Variablentypen nach ihrer Nummer (VariablenTyp), wie frmPrint sie nennt.
		private string[] VarTyp_Stringfield = new[] {"VDF Absolut", "BOOLEAN", "BYTE", "INTEGER", "DINT", "REAL", "STRING", "WORD", "ARRAY OF INTEGER"};
		/// <summary>
		/// No length is set here, so indexing it before it is assigned throws
		/// NullReferenceException.
		/// </summary>
		private string[] Kanal_Stringfield = null;
		private bool ListboxFertig = false;
		private int localGruppe;
		private bool MultiPVEnabled;
		private bool GlobalNamesChanged;
		/// <summary>
		/// Public and false by default, so a caller must set it to opt in.
		/// </summary>
		public bool RememberLastGroup = false;
	private frmSearch m_searchWindow = null;
        private bool _changeFlag;

		private PVRestrictions pvRes;

		/// <summary>
		/// These styles start as null; once created, a single DataGridViewCellStyle instance can be
		/// assigned to many cells, and a change to it shows on all of them.
		/// </summary>
		private DataGridViewCellStyle Cell_Online1;
        private DataGridViewCellStyle Cell_Online2;
        private DataGridViewCellStyle Cell_Online3;
        private DataGridViewCellStyle Cell_Online4;
        private DataGridViewCellStyle Cell_NotOnline;
        private DataGridViewCellStyle Cell_Reserved;
        private DataGridViewCellStyle Cell_VDFSichern;
        private DataGridViewCellStyle Cell_Remanent1;
        private DataGridViewCellStyle Cell_Remanent2;

        private DataGridViewCellStyle Cell_FB_IN;
        private DataGridViewCellStyle Cell_FB_Out;

        private DataGridViewCellStyle Cell_RDLC;
        private DataGridViewCellStyle Cell_Alarms;
        private DataGridViewCellStyle Cell_Recept;
        private DataGridViewCellStyle Cell_protocoll;

		private PVADR FB_PV;

		/// <summary>
		/// Two-dimensional and null until allocated; its bounds are set by whatever creates it, not
		/// here.
		/// </summary>
		private PV_Struct[,] VDF_Backup;

		private string[] GroupNames_Backup;

		public byte[] Reserved_Backup;
		private bool _IsInEditMode;

        /// <summary>
        /// Created at construction, so it is never null at first use and starts empty; each entry
        /// is an int array of any length.
        /// </summary>
        private List<int[]> NameList = new List<int[]>();

        private bool WarDatenbereichAuswahl;

        /// <summary>
        /// Both default to 0, which is also a valid column or row index.
        /// </summary>
        private int CI1;
        private int RI1;

        private bool alreadyWarned;

        private int ClipboardGruppe;
        /// <summary>
        /// SortedList keeps its keys in ascending order; Add with an existing key throws
        /// ArgumentException, while the indexer overwrites the value.
        /// </summary>
        private SortedList<int, int> ClipboardGruppeSelected = new SortedList<int, int>();
        /// <summary>
        /// The attribute makes the debugger step over this method by default when Just My Code is
        /// on.
        /// </summary>
        [DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// Only the explicit-dispose path releases the container, because on the finalizer path
			// (disposing false) other managed objects may already be finalized.
			if (disposing && components != null) {
				components.Dispose();
			}
			// Runs on both paths and last, so the form's own window handle and child controls are
			// released after the container.
			base.Dispose(disposing);
		}
	}
}
