/*
 * Collects variable address blocks for one coupling in a ten-column grid. The caller sets PV,
 * which also sets KanalNr, before the form loads. Load builds the grid columns and fills three
 * lists that share indices: ComboBox1 holds range names, ListBox2 their specs and ListBox3 the
 * number currently chosen for each. It also presets the first free VDF group and PV. Each edit
 * writes into the shared m_pv struct and calls CheckKanalNR to redraw the labels, Button4_Click
 * checks the input and appends a row, and btnOK_Click hands the grid back through Liste with
 * Changed set to true.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
// ///////////////////////////////   VARIABLEN-WIZARD
namespace ValvoTra
{
	public partial class frmVariablenWizard : System.Windows.Forms.Form
	{
		/// <summary>
		/// The event handlers are wired before InitializeComponent. Load therefore runs after the
		/// caller has set PV and KanalNr, so those values are already in place when the columns and
		/// lists are built.
		/// </summary>
		public frmVariablenWizard()
		{
			Load += new System.EventHandler(frmVariablenWizard_Load);
			FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmVariablenWizard_FormClosing);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(frmVariablenWizard_KeyUp);
			InitializeComponent();
		}

		#region Deklarationen
		/// <summary>
		/// Channel number; it selects the captions, the offset prefixes and the station field in
		/// CheckKanalNR and Load.
		/// </summary>
		private int m_KanalNR;
		/// <summary>
		/// Working copy of the variable being edited. The text boxes, the combo box and the
		/// double-click handler write into it, and Button4_Click reads it to build each row.
		/// </summary>
		private PV_Struct m_pv;
		private int m_OLDB;
		private bool m_Changed;
		/// <summary>
		/// Largest count allowed for one block, set by the PV setter as 256 minus the start PV. For
		/// example, PV 10 allows 246.
		/// </summary>
		private int m_MaxPV;
		/// <summary>
		/// Bounds of the most recently parsed "min-max" spec from ListBox2. TextBox1_KeyUp clamps
		/// the typed data range to them.
		/// </summary>
		private int MinBereich;
		private int MaxBereich;
		private bool m_Mode;
		//false=einlesen Variablenassistent aus Edior.vb
		//true=einlesen Variablenassistent aus Adresspanel.vb
		private ListView m_Listview;
		private bool m_GlobalNamenÜberschreiben;
		private bool m_GlobalNamenGenerieren;
		/// <summary>
		/// Last number of the remote address as read in Load. TextBox4_KeyUp uses it to shift the
		/// grid's station entries and then resets it to 0.
		/// </summary>
		private int m_lastip;
		/// <summary>
		/// Set after the first station-number change has rewritten the remote name and the grid, so
		/// that rewrite happens at most once per form instance.
		/// </summary>
		private bool m_IPRuecksetzen;
		#endregion
		#region Public-Properties
		/// <summary>
		/// The btnOK handler sets this to the form's own grid, so after closing the caller reads
		/// the rows through this property.
		/// </summary>
		public ListView Liste
		{
			get
			{
				return m_Listview;
			}
			set
			{
				m_Listview = value;
			}
		}
		public bool GlobalNamenÜberschreiben
		{
			get
			{
				return m_GlobalNamenÜberschreiben;
			}
			set
			{
				m_GlobalNamenÜberschreiben = value;
			}
		}
		public bool GlobalNamenGenerieren
		{
			get
			{
				return m_GlobalNamenGenerieren;
			}
			set
			{
				m_GlobalNamenGenerieren = value;
				// Turning generation off also turns overwriting off, so overwriting never stays
				// enabled while generation is disabled.
				if (!value)
				{
					// wenn GlobalNamenGenerieren = False --> GlobalNamenÜberschreiben auch auf False
					GlobalNamenÜberschreiben = false;
				}
			}
		}

		public bool Mode
		{
			get
			{
				return m_Mode;
			}
			set
			{
				m_Mode = value;
			}
		}
		public bool Changed
		{
			get
			{
				return m_Changed;
			}
			set
			{
				m_Changed = value;
			}
		}
		public int KanalNr
		{
			get
			{
				return m_KanalNR;
			}
			set
			{
				m_KanalNR = value;
				// Every assignment redraws the channel-dependent labels at once, so m_pv must
				// already hold the current variable when this runs.
				CheckKanalNR();
			}
		}
		public PV_Struct PV
		{
			get
			{
				return m_pv;
			}
			set
			{
				// m_pv is stored before KanalNr is assigned because the KanalNr setter calls
				// CheckKanalNR, which reads m_pv. A Kopplung of 0 leaves KanalNr unchanged.
				m_pv = value;
				if (m_pv.Kopplung > 0)
				{
					// Kopplung is 1-based, so coupling 1 reads row 0 of the project's channel
					// table.
					KanalNr = GlobalFile.glbProject.Kanal[m_pv.Kopplung - 1, 0];
				}
				m_MaxPV = 256 - m_pv.PV;
			}
		}
		#endregion
		/// <summary>
		/// Redraws the type label, offset and count boxes, group caption and offset prefix from
		/// m_pv and m_KanalNR. The offset prefix depends on the text currently shown in ComboBox1.
		/// </summary>
		private void CheckKanalNR()
		{
			PVADR pvadr = new PVADR(m_pv.GR, m_pv.PV, m_pv.Offset, m_pv.Anzahl, 0);
			// A count of 0 is stored as 1, so the count box never shows 0 for a new variable.
			if (m_pv.Anzahl == 0)
			{
				m_pv.Anzahl = 1;
			}
			// Type codes 0 to 7 each map to a localized name. Any other code leaves lblVarType
			// with its previous text.
			switch (m_pv.VariablenTyp)
			{
				case 0:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFAbsolut");
					break;
				case 1:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFBoolean");
					break;
				case 2:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFByte");
					break;
				case 3:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFInt");
					break;
				case 4:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFDInt");
					break;
				case 5:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFReal");
					break;
				case 6:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFString");
					break;
				case 7:
					lblVarType.Text = GlobalFile.Language.GetString("*VDFWord");
					break;
			}
			TextBox2.Text = m_pv.Offset.ToString();
			TextBox3.Text = m_pv.Anzahl.ToString();
			GroupBox1.Visible = true;
			// Channels 9 and 998 get a fixed TCP/IP caption. Every other channel number indexes
			// ChannelNames directly.
			if (m_KanalNR == 9 || m_KanalNR == 998)
			{
				GroupBox1.Text = GlobalFile.Language.GetString("*frmChannels_VOKTCPIP");
			}
			else
			{
				GroupBox1.Text = GlobalFile.ChannelNames[m_KanalNR].Name;
			}
			// The switch is on KanalNr minus 5, so case 1 is channel 6, case 8 is channel 13, case
			// 52 is channel 57 and case 67 is channel 72. Channels not listed, and listed cases
			// that only break, keep the previous LblOffset text.
			switch (KanalNr - 5)
			{
				case 0:
				case 1:
				case 2:
				case 3:
				case 4:
				case 6:
				case 9:
				case 17:
				case 20:
				case 30:
				case 31:
				case 32:
				case 40:
				case 51:
				case 54:
				case 59:
				case 60:
				case 66:
					TextBox3.Enabled = true;
					// SelectCase is declared in this case section, but its scope is the whole
					// switch, which is why the later sections can assign it without declaring it.
					// Matching uses the localized names with a binary compare, so the names must
					// equal the combo text exactly.
					string SelectCase = ComboBox1.Text;
					if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Datenbaustein"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "DW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Merker"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "MW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Eingang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "EW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Ausgang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "AW";
					}
					else
					{
						LblOffset.Text = string.Empty;
					}
					break;
				case 5:
					break;
				case 7:
					break;
				case 8:
					SelectCase = ComboBox1.Text;
					if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Datenbaustein"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "DW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Register"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "R";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Eingang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "E";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Ausgang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "A";
					}
					else
					{
						LblOffset.Text = string.Empty;
					}
					// Only this channel group relabels the count field with the group-count
					// caption.
					Label2.Text = GlobalFile.Language.GetString("*frmVDFGruppe_Anzahl");
					break;
				case 10:
					break;
				case 11:
					break;
				case 12:
					break;
				case 13:
					break;
				case 14:
					break;
				case 15:
					break;
				case 16:
					break;
				case 18:
					break;
				case 19:
					break;
				case 21:
					break;
				case 22:
					break;
				case 23:
					break;
				case 24:
					break;
				case 25:
					break;
				case 26:
					break;
				case 27:
					break;
				case 28:
					break;
				case 29:
					break;
				case 33:
					break;
				case 34:
					break;
				case 35:
					break;
				case 36:
					break;
				case 37:
					break;
				case 38:
					break;
				case 39:
					break;
				case 41:
					break;
				case 42:
					break;
				case 43:
					break;
				case 44:
					break;
				case 45:
					break;
				case 46:
					break;
				case 47:
					break;
				case 48:
					break;
				case 49:
					break;
				case 50:
					break;
				case 52:
					// This group uses "%" word prefixes. Both the plain and the PFC input and
					// output names map to the same prefix.
					SelectCase = ComboBox1.Text;
					if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Eingang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "%IW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Ausgang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "%QW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*PFCEingang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "%IW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*PFCAusgang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "%QW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Merker"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "%MW";
					}
					else
					{
						LblOffset.Text = string.Empty;
					}
					break;
				case 53:
					break;
				case 55:
					break;
				case 56:
					break;
				case 57:
					break;
				case 58:
					break;
				case 61:
					break;
				case 62:
					break;
				case 63:
					break;
				case 64:
				case 65:
					break;
				case 67:
					TextBox3.Enabled = true;
					SelectCase = ComboBox1.Text;
					if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Datenbaustein"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "VW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Merker"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "MW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Eingang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "EW";
					}
					else if (Strings.StrComp(SelectCase, GlobalFile.Language.GetString("*Ausgang"), CompareMethod.Binary) == 0)
					{
						LblOffset.Text = "AW";
					}
					else
					{
						LblOffset.Text = string.Empty;
					}
					break;
			}
			// The description label is rebuilt from m_pv last, after all of its fields have been
			// normalized above.
			LblBezeichnung.Text = GlobalFile.tMakeInfoFromPV(m_pv);
		}
		/// <summary>
		/// Saves the window position and size so that LoadFormState in Load can restore them next
		/// time.
		/// </summary>
		private void frmVariablenWizard_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}
		private void frmVariablenWizard_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// KeyPreview is on in the designer, so Escape closes the form even while a text box or
			// the grid has focus.
			if (e.KeyCode == Keys.Escape)
			{
				Close();
			}
		}
		private void frmVariablenWizard_Load(System.Object sender, System.EventArgs e)
		{
			GlobalFile.SetLanguageInForm(this);
			GlobalFile.LoadFormState(this, "");
			Text = GlobalFile.Language.GetString(Text);
			grpVDF.Text = GlobalFile.Language.GetString(grpVDF.Text);
			// Channel 12 closes the form at once, before any columns or lists are built.
			if (m_KanalNR == 12)
			{
				Close();
				return;
			}
			if (GlobalFile.VarWiz_ExpertMode)
			{
				grpVDF.Visible = true;
				MinimumSize = new Size(784, 200);
			}
			else
			{
				// Without expert mode the group box on the right is hidden. Button4 moves to 13
				// pixels from the form's right edge, and GroupBox1 widens by the same shift so it
				// fills the freed space.
				MinimumSize = new Size(610, 200);
				grpVDF.Visible = false;
				int OldLeft = Button4.Left;
				Button4.Left = (this.Width - Button4.Width) - 13;
				GroupBox1.Width = GroupBox1.Width + (Button4.Left - OldLeft);
			}
			// Ten columns in a fixed order: 0 station, 1 data range, 2 offset, 3 count, 4
			// description, 5 type, 6 mode, 7 data range number, 8 group, 9 PV. The collision
			// check, duplicate check and double-click handler read cells by these indices.
			System.Windows.Forms.ColumnHeader[] ush = new System.Windows.Forms.ColumnHeader[10];
			ush[0] = new System.Windows.Forms.ColumnHeader();
			ush[1] = new System.Windows.Forms.ColumnHeader();
			ush[2] = new System.Windows.Forms.ColumnHeader();
			ush[3] = new System.Windows.Forms.ColumnHeader();
			ush[4] = new System.Windows.Forms.ColumnHeader();
			ush[5] = new System.Windows.Forms.ColumnHeader();
			ush[6] = new System.Windows.Forms.ColumnHeader();
			ush[7] = new System.Windows.Forms.ColumnHeader();
			ush[8] = new System.Windows.Forms.ColumnHeader();
			ush[9] = new System.Windows.Forms.ColumnHeader();
			System.Windows.Forms.ColumnHeader[] UnusedStations = ush;
			// Only column 0 depends on the channel: a remote name, an MPI or PPI number or a
			// station caption. Width 0 hides it for the other channels.
			switch (m_KanalNR)
			{
				case 0:
				case 25:
				case 26:
				case 30:
				case 41:
				case 42:
				case 57:
				case 59:
				case 60:
				case 64:
				case 65:
					UnusedStations[0].Text = GlobalFile.Language.GetString("*frmChannels_RemoteName");
					UnusedStations[0].Width = 120;
					break;
				case 1:
				case 2:
				case 3:
				case 4:
				case 5:
				case 7:
				case 9:
				case 10:
				case 11:
				case 12:
				case 13:
				case 14:
				case 15:
				case 16:
				case 17:
				case 18:
				case 19:
				case 20:
				case 21:
				case 22:
				case 23:
				case 24:
				case 27:
				case 28:
				case 29:
				case 31:
				case 32:
				case 33:
				case 34:
				case 36:
				case 38:
				case 39:
				case 40:
				case 43:
				case 46:
				case 47:
				case 48:
				case 49:
				case 51:
				case 52:
				case 53:
				case 54:
				case 55:
				case 56:
				case 58:
				case 61:
				case 62:
				case 63:
				case 66:
				case 67:
				case 68:
				case 69:
				case 70:
					UnusedStations[0].Text = "";
					UnusedStations[0].Width = 0;
					break;
				case 6:
				case 37:
				case 71:
					//S7-300-400
					UnusedStations[0].Text = "SPS-MPI-NR";
					UnusedStations[0].Width = 100;
					break;
				case 8:
				case 35:
				case 44:
				case 45:
				case 50:
					UnusedStations[0].Text = GlobalFile.Language.GetString("*VDFHeader_Station");
					UnusedStations[0].Width = 100;
					break;
				case 72:
					//S7-200
					UnusedStations[0].Text = "SPS-PPI-NR";
					UnusedStations[0].Width = 100;
					break;
				default:
					UnusedStations[0].Text = "";
					UnusedStations[0].Width = 0;
					break;
			}
			UnusedStations[1].Text = GlobalFile.Language.GetString("*VDFHeader_DataRange");
			UnusedStations[1].Width = 120;
			if (m_KanalNR == 9 | m_KanalNR == 998)
			{
				UnusedStations[1].Text = GlobalFile.Language.GetString("*VDFGruppe");
			}
			UnusedStations[2].Text = GlobalFile.Language.GetString("*VDFHeader_Offset");
			UnusedStations[2].Width = 80;
			UnusedStations[2].TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			if (m_KanalNR == 9 | m_KanalNR == 998)
			{
				UnusedStations[2].Text = GlobalFile.Language.GetString("*VDFPV");
			}
			UnusedStations[3].Text = GlobalFile.Language.GetString("*VDFHeader_Count");
			UnusedStations[3].Width = 60;
			UnusedStations[3].TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			UnusedStations[4].Text = GlobalFile.Language.GetString("*VDFHeader_GlbNames");
			UnusedStations[4].Width = 250;
			// Columns 5 to 7 are zero-width, so they carry values for the caller and the handlers
			// without being seen.
			UnusedStations[5].Text = "";
			UnusedStations[5].Width = 0;
			UnusedStations[6].Text = "";
			UnusedStations[6].Width = 0;
			UnusedStations[7].Text = "";
			UnusedStations[7].Width = 0;
			UnusedStations[8].Name = "colGroup";
			UnusedStations[8].Text = GlobalFile.Language.GetString("*VDFGruppe");
			UnusedStations[9].Name = "colPV";
			UnusedStations[9].Text = GlobalFile.Language.GetString("*VDFPV");
			// Group and PV columns are only visible in expert mode, matching the visibility of
			// grpVDF.
			if (GlobalFile.VarWiz_ExpertMode)
			{
				UnusedStations[8].Width = 50;
				UnusedStations[9].Width = 50;
			}
			else
			{
				UnusedStations[8].Width = 0;
				UnusedStations[9].Width = 0;
			}
			int i = 0;
			int loopTo = UnusedStations.Length - 1;
			// This loop centers every column header, so the right alignment set on columns 2 and 3
			// above does not remain.
			for (i = 0; i <= loopTo; i++)
			{
				UnusedStations[i].TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			}
			ListView1.Columns.AddRange(UnusedStations);
			// With no coupling there is nothing to assign, so the form closes after the columns
			// are added.
			if (m_pv.Kopplung == 0)
			{
				Close();
				return;
			}
			// This channel list also covers cases 8 and 67. For these channels a data range of 0
			// becomes 1, so at least the first numbered block is preselected.
			switch (KanalNr - 5)
			{
				case 0:
				case 1:
				case 2:
				case 3:
				case 4:
				case 6:
				case 8:
				case 9:
				case 17:
				case 20:
				case 30:
				case 31:
				case 32:
				case 40:
				case 51:
				case 54:
				case 59:
				case 60:
				case 66:
				case 67:
					if (m_pv.DatenBereich == 0)
					{
						m_pv.DatenBereich = 1;
					}
					break;
			}
			// The station field is hidden and reset by default. Only the channels in the switch
			// below show it again.
			LblStation.Visible = false;
			TextBox4.Text = "000";
			Label3.Visible = false;
			TextBox4.Visible = false;
			m_lastip = 0;
			switch (KanalNr)
			{
				case 6:
				case 35:
				case 37:
				case 45:
				case 71:
					//S7-300-400
					LblStation.Text = "SPS-MPI-NR";
					LblStation.Visible = true;
					Label3.Visible = true;
					TextBox4.Visible = true;
					break;
				case 72:
					//S7-200
					LblStation.Text = "SPS-PPI-NR";
					LblStation.Visible = true;
					Label3.Visible = true;
					TextBox4.Visible = true;
					break;
				case 8:
					LblStation.Text = "Knoten";
					LblStation.Visible = true;
					Label3.Visible = true;
					TextBox4.Visible = true;
					break;
				case 0:
				case 25:
				case 26:
				case 30:
				case 41:
				case 42:
				case 57:
				case 59:
				case 60:
				case 64:
				case 65:
				case 9:
				case 998:
					// For IP channels the label shows the first three parts of the remote name,
					// zero-padded to three digits, and TextBox4 shows the last part. With no
					// remote name, m_lastip stays 0 and the box shows "000".
					if (Strings.StrComp(GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1], "", CompareMethod.Binary) == 0)
					{
						LblStation.Text = "000.000.000.";
						TextBox4.Text = Strings.Format(m_lastip, "000");
					}
					else
					{
						LblStation.Text = GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1];
						string temp = GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1];
						m_lastip = GlobalFile.GetLastNR_from_IP(temp);
						string ipparts = GetIPComponents(GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1]);
						if (Strings.StrComp(ipparts, string.Empty, CompareMethod.Binary) != 0)
						{
							LblStation.Text = ipparts;
						}
						TextBox4.Text = Strings.Format(m_lastip, "000");
					}
					LblStation.Visible = true;
					Label3.Visible = true;
					TextBox4.Visible = true;
					break;
				case 44:
					LblStation.Text = "COM-Port";
					LblStation.Visible = true;
					Label3.Visible = true;
					TextBox4.Visible = true;
					break;
				case 50:
					LblStation.Text = "Station";
					LblStation.Visible = true;
					Label3.Visible = true;
					TextBox4.Visible = true;
					break;
			}
			PV_Struct pw = default(PV_Struct);
			pw.Kopplung = m_pv.Kopplung;
			// Only Kopplung is set on the query struct, so the list depends on the coupling alone.
			ArrayList dbListe = GlobalFile.GetDatenbereichListe(pw);
			// Each entry has the form "name#spec", where the spec is a single number or "min-max".
			// Entries without "#" are skipped, and every kept entry adds one item to each of the
			// three lists, so their indices stay aligned.
			if (dbListe.Count > 0)
			{
				ComboBox1.Items.Clear();
				ListBox2.Items.Clear();
				ListBox3.Items.Clear();
				int Index = -1;
				int pos;
				string svv;
				int k;
				int loopTo2 = dbListe.Count - 1;
				for (i = 0; i <= loopTo2; i++)
				{
					svv = "";
					svv = Conversions.ToString(dbListe[i]);
					pos = Strings.InStr(1, svv, "#", CompareMethod.Binary);
					if (pos != 0)
					{
						ComboBox1.Items.Add(Strings.Left(svv, pos - 1));
						ListBox2.Items.Add(Strings.Right(svv, svv.Length - pos));
						// A range spec stores its lower bound as the current number. For example,
						// "A#5-40" adds "A", "5-40" and "5".
						if (Strings.InStr(pos + 1, svv, "-", CompareMethod.Binary) != 0)
						{
							svv = Strings.Right(svv, svv.Length - pos);
							k = (int)Math.Round(Conversion.Val(Strings.Left(svv, Strings.InStr(svv, "-", CompareMethod.Binary) - 1)));
							ListBox3.Items.Add(k.ToString());
						}
						else
						{
							// A single-number spec stores that number. If it equals the variable's
							// data range, this entry becomes the preselection.
							k = (int)Math.Round(Conversion.Val(Strings.Right(svv, svv.Length - Strings.InStr(1, svv, "#", CompareMethod.Binary))));
							ListBox3.Items.Add(k.ToString());
							if (k == m_pv.DatenBereich)
							{
								Index = i;
							}
						}
					}
				}
				TextBox1.Visible = false;
				// If no single number matched, the first range that contains the data range is
				// chosen. Its ListBox3 slot then holds the actual number, and TextBox1 shows it
				// for editing.
				if (Index == -1 && m_pv.DatenBereich != 0)
				{
					int j;
					int loopTo3 = ListBox2.Items.Count - 1;
					int upperBound;
					for (upperBound = 0; upperBound <= loopTo3; upperBound++)
					{
						j = upperBound;
						svv = Conversions.ToString(ListBox2.Items[j]);
						if (Strings.InStr(1, svv, "-", CompareMethod.Binary) != 0)
						{
							MinBereich = Conversions.ToInteger(Strings.Left(svv, Strings.InStr(svv, "-", CompareMethod.Binary) - 1));
							MaxBereich = Conversions.ToInteger(Strings.Right(svv, svv.Length - Strings.InStr(svv, "-", CompareMethod.Binary)));
							if (m_pv.DatenBereich >= MinBereich && m_pv.DatenBereich <= MaxBereich)
							{
								Index = j;
								TextBox1.Visible = true;
								ListBox3.Items[j] = m_pv.DatenBereich.ToString();
								TextBox1.Text = m_pv.DatenBereich.ToString();
								break;
							}
						}
					}
				}
				if (Index != -1)
				{
					// Setting SelectedIndex raises ComboBox1_SelectedIndexChanged, which reloads
					// MinBereich, MaxBereich and the data range from the lists.
					ComboBox1.SelectedIndex = Index;
					ComboBox1.Text = Conversions.ToString(ComboBox1.Items[Index]);
				}
			}
			else
			{
				// SPS-Remote ohne Datenbereich ??
				Interaction.MsgBox(GlobalFile.Language.GetString("*frmVariablenWizard_KeinAssistentVorhanden"));
				Close();
			}
			CheckKanalNR();
			// For channels 9 and 998 the offset field is the PV, and the first data range is
			// always selected.
			if (m_KanalNR == 9 | m_KanalNR == 998)
			{
				LblOffset.Text = "PV";
				ComboBox1.SelectedIndex = 0;
			}
			bool blnFoundVDF = false;
			int foundGR = 0;
			int foundPV = 0;
			checked
			{
				// Scans groups 0 to 255 and, within each, PVs 0 to 255. The first slot with no
				// coupling becomes the suggested start. For example, if group 0 is full and group
				// 1 PV 0 is free, the result is 1 and 0. If every slot is taken, both fields keep
				// their values.
				for (foundGR = 0; foundGR <= 255; foundGR++)
				{
					for (foundPV = 0; foundPV <= 255; foundPV++)
					{
						if (GlobalFile.glbProject.VDF[foundGR, foundPV].Kopplung == 0)
						{
							blnFoundVDF = true;
							break;
						}
					}
					if (blnFoundVDF)
					{
						break;
					}
				}
				if (blnFoundVDF)
				{
					nudGroup.Value = foundGR;
					nudPV.Value = foundPV;
				}
			}
		}
		/// <summary>
		/// Returns the first three dot-separated parts, each zero-padded to three digits, so "7"
		/// becomes "007". It returns an empty string for null or empty input, for anything other
		/// than four parts, or when one of the first three parts is not a value from 0 to 255. The
		/// fourth part is not checked.
		/// </summary>
		private string GetIPComponents(string ip)
		{
			if (ip != null && Strings.StrComp(ip, string.Empty, CompareMethod.Binary) != 0)
			{
				string[] ipparts = ip.Split(new string[] { "." }, StringSplitOptions.None);
				if (ipparts.Length == 4)
				{
					if (byte.TryParse(ipparts[0], out byte _) && byte.TryParse(ipparts[1], out byte _) && byte.TryParse(ipparts[2], out byte _))
					{
						return Strings.Format(Conversions.ToByte(ipparts[0]), "000") + "." + Strings.Format(Conversions.ToByte(ipparts[1]), "000") + "." + Strings.Format(Conversions.ToByte(ipparts[2]), "000");
					}
				}
			}
			return string.Empty;
		}
		/// <summary>
		/// Selects the combo entry that matches m_pv.DatenBereich. It walks ComboBox1 and ListBox2
		/// by the same index and stops at the first match.
		/// </summary>
		public void SucheinListe()
		{
			string svv;
			int k;
			int i;
			var loopTo = ComboBox1.Items.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				svv = "";
				svv = Conversions.ToString(ListBox2.Items[i]);
				if (Strings.InStr(1, svv, "-", CompareMethod.Binary) != 0)
				{
					//Datenbereich
					MinBereich = Conversions.ToInteger(Strings.Left(svv, Strings.InStr(svv, "-", CompareMethod.Binary) - 1));
					MaxBereich = Conversions.ToInteger(Strings.Right(svv, svv.Length - Strings.InStr(svv, "-", CompareMethod.Binary)));
					// The number is written into ListBox3 before SelectedIndex is set. The
					// selection-changed handler reloads the data range from that slot, so the
					// value survives the reselection.
					if (m_pv.DatenBereich >= MinBereich && m_pv.DatenBereich <= MaxBereich)
					{
						TextBox1.Visible = true;
						ListBox3.Items[i] = m_pv.DatenBereich.ToString();
						TextBox1.Text = m_pv.DatenBereich.ToString();
						ComboBox1.SelectedIndex = i;
						ComboBox1.Focus();
						break;
					}
				}
				else
				{
					// Datengruppe
					k = (int)Math.Round(Conversion.Val(svv));
					if (k == m_pv.DatenBereich)
					{
						TextBox1.Visible = false;
						ComboBox1.SelectedIndex = i;
						ComboBox1.Focus();
						break;
					}
				}
			}
		}
		/// <summary>
		/// Returns true if the block at checkGr/checkPV with checkCount entries overlaps a grid row
		/// in the same group. The row's count, group and PV come from columns 3, 8 and 9.
		/// </summary>
		private bool CheckAddressCollisions(int checkGr, int checkPV, int checkCount)
		{
			ListView o = ListView1;
			if (o.Items.Count > 0)
			{
				checked
				{
					int loopTo = o.Items.Count - 1;
					for (int i = 0; i <= loopTo; i++)
					{
						int ExistingCount = (int)Math.Round(Conversion.Val(o.Items[i].SubItems[3].Text));
						int ExistingGR = (int)Math.Round(Conversion.Val(o.Items[i].SubItems[8].Text));
						int ExistingPV = (int)Math.Round(Conversion.Val(o.Items[i].SubItems[9].Text));
						if (ExistingGR == checkGr)
						{
							// Three overlap tests. Take an existing row with PV 10 and count 5,
							// covering 10 to 14. A check at PV 12 hits the first test, because it
							// starts inside the row. PV 8 with count 3 ends at 10 and hits the
							// second test. PV 8 with count 10 covers 8 to 17, spans the whole row
							// and hits the third test.
							if (checkPV >= ExistingPV & checkPV <= ExistingPV + ExistingCount - 1)
							{
								return true;
							}
							if (checkPV + checkCount - 1 >= ExistingPV & checkPV + checkCount <= ExistingPV + ExistingCount - 1)
							{
								return true;
							}
							if (checkPV < ExistingPV & checkPV + checkCount > ExistingPV + ExistingCount - 1)
							{
								return true;
							}
						}
					}
				}
			}
			o = null;
			return false;
		}

		private bool CheckVDFCollisions(int checkGr, int checkPV, int checkCount)
		{
			// Input outside the 256 by 256 table gives false without looking at the table. For
			// example, PV 250 with count 10 ends at 259 and is not checked. A count of 0 also
			// gives false, because the loop below never runs.
			var rangeValid = (checkGr >= 0 && checkGr <= 255 && checkPV >= 0 && checkCount >= 0 && checked(checkPV + checkCount - 1) <= 255);

			if (rangeValid)
			{
				int loopTo = checkPV + checkCount - 1;
				for (int i = checkPV; i <= loopTo; i++)
				{
					// A slot with a nonzero Kopplung is already assigned in the project's VDF
					// table.
					if (GlobalFile.glbProject.VDF[checkGr, i].Kopplung > 0)
					{
						return true;
					}
				}
			}

			return false;
		}

		/// <summary>
		/// Adds one row from the current inputs. Nothing is added without a selected data range,
		/// after a collision, or when the offset limit is exceeded. In those cases the inputs stay
		/// as they are for correction.
		/// </summary>
		private void Button4_Click(System.Object sender, System.EventArgs e)
		{
			if (ComboBox1.SelectedIndex < 0)
			{
				return;
			}
			// Conversion.Val reads non-numeric text as 0. The offset is clamped to 0 through 32767
			// before it is converted to short.
			if (Conversion.Val(TextBox2.Text) > 32767.0)
			{
				TextBox2.Text = Conversions.ToString(32767);
			}
			if (Conversion.Val(TextBox2.Text) < 0.0)
			{
				TextBox2.Text = Conversions.ToString(0);
			}
			if (Strings.StrComp(TextBox2.Text.Trim(), "", CompareMethod.Binary) == 0)
			{
				m_pv.Offset = 0;
			}
			else
			{
				m_pv.Offset = (short)Math.Round(Conversion.Val(TextBox2.Text));
			}
			// An unparsable count becomes 1. The count is then clamped to 1 through m_MaxPV and
			// finally passed to GetMaxAnzahl for the coupling and data range.
			if (short.TryParse(TextBox3.Text, out short tempcount))
			{
				m_pv.Anzahl = tempcount;
			}
			else
			{
				m_pv.Anzahl = 1;
			}
			if (m_pv.Anzahl < 1)
			{
				m_pv.Anzahl = 1;
			}
			if (m_pv.Anzahl > m_MaxPV)
			{
				m_pv.Anzahl = (short)m_MaxPV;
			}
			m_pv.Anzahl = checked((short)GlobalFile.GetMaxAnzahl(m_pv.Anzahl, m_pv.Kopplung, m_pv.DatenBereich));
			if (GlobalFile.VarWiz_ExpertMode)
			{
				// On a VDF collision nothing is added. Instead the nearest free block at or after
				// the current group and PV is written into the two fields, and the user adds
				// again.
				if (CheckVDFCollisions(Convert.ToInt32(nudGroup.Value), Convert.ToInt32(nudPV.Value), m_pv.Anzahl))
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmVariablenWizard_VDFCollision"), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*frmVariablenWizard"));
					// naechsten freien Block suchen
					int startPV = Convert.ToInt32(nudPV.Value);
					bool freeFound = false;
					int freeGR;
					int freePV = 0;
					checked
					{
						// The search starts at the current PV in the current group and at PV 0 in
						// each later group. A start PV counts only if Anzahl slots from it in the
						// same group are all free. For example, with Anzahl 4 and PV 11 taken, a
						// start at 10 is blocked.
						for (freeGR = Convert.ToInt32(nudGroup.Value); freeGR <= 255; freeGR++)
						{
							for (freePV = startPV; freePV <= 255; freePV++)
							{
								if (GlobalFile.glbProject.VDF[freeGR, freePV].Kopplung == 0)
								{
									bool blocked = false;
									int lastPV = freePV + m_pv.Anzahl - 1;
									for (int i = freePV; i <= lastPV; i++)
									{
										// The i > 255 test comes first, so the table is never
										// indexed past its last PV.
										if (i > 255 || GlobalFile.glbProject.VDF[freeGR, i].Kopplung > 0)
										{
											blocked = true;
											break;
										}
									}
									if (!blocked)
									{
										freeFound = true;
										break;
									}
								}
							}
							if (freeFound)
							{
								break;
							}
							startPV = 0;
						}
					}
					if (freeFound)
					{
						nudGroup.Value = freeGR;
						nudPV.Value = freePV;
					}
					return;
				}
				if (CheckAddressCollisions(Convert.ToInt32(nudGroup.Value), Convert.ToInt32(nudPV.Value), m_pv.Anzahl))
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmVariablenWizard_AddressCollision"), MsgBoxStyle.Exclamation, GlobalFile.Language.GetString("*frmVariablenWizard"));
					return;
				}
			}
			// The offset step for the coupling is multiplied by the count. For example, offset
			// 32700 with step 2 and count 40 reaches 32780, above 32766, and is rejected.
			if (m_pv.Offset + GlobalFile.GetOffsetStep(m_pv.Kopplung, 0) * m_pv.Anzahl > 32766f)
			{
				Interaction.MsgBox(GlobalFile.Language.GetString("*frmVariablenWizard_OffsetTooHigh"));
				return;
			}
			// For channels 9 and 998 the offset is a PV, so offset plus count may not exceed 255.
			// For example, offset 250 with count 10 gives 260 and is rejected.
			if ((m_KanalNR == 9 | m_KanalNR == 998) && checked((short)(m_pv.Offset + m_pv.Anzahl)) > 255)
			{
				Interaction.MsgBox(GlobalFile.Language.GetString("*frmVariablenWizard_OffsetTooHigh"));
				return;
			}
			ListViewItem newItem;
			switch (KanalNr)
			{
				case 25:
				case 26:
				case 30:
				case 41:
				case 42:
				case 57:
				case 59:
				case 60:
				case 64:
				case 65:
					// For these IP channels, column 0 is the remote name up to its third dot plus
					// the station number read through Val, so "005" is stored as "5". Without a
					// usable remote name, the raw box text follows "0.0.0.".
					if (Strings.StrComp(GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1], "", CompareMethod.Binary) == 0)
					{
						newItem = ListView1.Items.Add("0.0.0." + TextBox4.Text, 0);
					}
					else
					{
						string ip = GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1];
						int pos;
						checked
						{
							pos = Strings.InStr(1, ip, ".", CompareMethod.Binary);
							pos = Strings.InStr(pos + 1, ip, ".", CompareMethod.Binary);
							pos = Strings.InStr(pos + 1, ip, ".", CompareMethod.Binary);
						}
						if (pos != 0)
						{
							newItem = ListView1.Items.Add(Strings.Left(ip, pos) + Conversion.Val(TextBox4.Text).ToString(), 0);
						}
						else
						{
							newItem = ListView1.Items.Add("0.0.0." + TextBox4.Text, 0);
						}
					}
					break;
				default:
					newItem = ListView1.Items.Add(TextBox4.Text, 0);
					break;
			}
			// For a range entry the chosen number is appended to the range name, because the name
			// alone does not say which block is meant.
			string dbText = Conversions.ToString(ComboBox1.Items[ComboBox1.SelectedIndex]);
			if (Strings.InStr(Conversions.ToString(ListBox2.Items[ComboBox1.SelectedIndex]), "-", CompareMethod.Binary) != 0)
			{
				dbText = dbText + " " + m_pv.DatenBereich.ToString();
			}
			newItem.SubItems.Add(dbText);
			newItem.SubItems.Add(m_pv.Offset.ToString());
			newItem.SubItems.Add(m_pv.Anzahl.ToString());
			newItem.SubItems.Add(LblBezeichnung.Text);
			newItem.SubItems.Add(lblVarType.Text);
			newItem.SubItems.Add(GlobalFile.Language.GetString("*VDFMode_Cyclic"));
			newItem.SubItems.Add(m_pv.DatenBereich.ToString());
			newItem.SubItems.Add(nudGroup.Value.ToString());
			newItem.SubItems.Add(nudPV.Value.ToString());
			// Advances the suggested PV past the new block. PV 250 with count 4 gives 254. PV 254
			// with count 4 would give 258, so the next group at PV 0 is suggested instead. In
			// group 255 the fields stay unchanged.
			if (nudPV.Value + m_pv.Anzahl < 256)
			{
				nudPV.Value = nudPV.Value + m_pv.Anzahl;
			}
			else if (nudGroup.Value < 255)
			{
				nudGroup.Value = nudGroup.Value + 1;
				nudPV.Value = 0;
			}
			// Sorting runs before the duplicate check, which compares only neighbouring rows.
			SortGrid();
			CheckDoppelte();
			Optimiere();
			ColorListview(ListView1);
		}

		public void SortGrid()
		{
			// Assigning ListViewItemSorter makes the grid keep that order. Sort applies it to the
			// existing rows.
			ListViewItemComparer oCompare = new ListViewItemComparer();
			ListView1.ListViewItemSorter = oCompare;
			ListView1.Sort();
		}

		public void Optimiere()
		{
		}

		/// <summary>
		/// Removes one row of each neighbouring pair that matches in columns 0, 2, 4 and 7. After a
		/// removal the scan restarts, because the indices have shifted. Matching rows that are not
		/// neighbours stay in the grid.
		/// </summary>
		public void CheckDoppelte()
		{
			ListView o = ListView1;
			bool removed;
			do
			{
				removed = false;
				// With fewer than two rows there is no pair to compare. This check is repeated
				// after each removal.
				if (ListView1.Items.Count < 2)
				{
					return;
				}
				checked
				{
					int loopTo = ListView1.Items.Count - 2;
					for (int i = 0; i <= loopTo; i++)
					{
						ListViewItem e1 = o.Items[i];
						int count1 = (int)Math.Round(Conversion.Val(e1.SubItems[2].Text));
						int pv1 = (int)Math.Round(Conversion.Val(e1.SubItems[7].Text));
						string gr1 = e1.SubItems[0].Text;
						string sname1 = e1.SubItems[4].Text;
						ListViewItem e2 = o.Items[i + 1];
						int count2 = (int)Math.Round(Conversion.Val(e2.SubItems[2].Text));
						int pv2 = (int)Math.Round(Conversion.Val(e2.SubItems[7].Text));
						string gr2 = e2.SubItems[0].Text;
						string sname2 = e2.SubItems[4].Text;
						if (count1 == count2 & pv1 == pv2 & Strings.StrComp(gr1, gr2, CompareMethod.Binary) == 0 & Strings.StrComp(sname1, sname2, CompareMethod.Binary) == 0)
						{
							// The earlier row of the pair is removed and the later one kept.
							o.Items[i].Remove();
							removed = true;
							break;
						}
					}
				}
			}
			while (removed);
			o = null;
		}
		#region Controls-Events
		/// <summary>
		/// Applies the same clamping as Button4_Click when the offset box loses focus, so the
		/// labels show the offset that will be used.
		/// </summary>
		private void TextBox2_LostFocus(System.Object sender, System.EventArgs e)
		{
			if (Conversion.Val(TextBox2.Text) > 32767.0)
			{
				TextBox2.Text = Conversions.ToString(32767);
			}
			if (Conversion.Val(TextBox2.Text) < 0.0)
			{
				TextBox2.Text = Conversions.ToString(0);
			}
			if (Strings.StrComp(TextBox2.Text.Trim(), "", CompareMethod.Binary) == 0)
			{
				m_pv.Offset = 0;
			}
			else
			{
				m_pv.Offset = (short)Math.Round(Conversion.Val(TextBox2.Text));
			}
			CheckKanalNR();
		}
		private void TextBox2_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				TextBox3.Focus();
			}
		}
		/// <summary>
		/// On Enter the count is clamped to 1 through m_MaxPV. The coupling-specific limit from
		/// GetMaxAnzahl is applied only when the row is added.
		/// </summary>
		private void TextBox3_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				if (short.TryParse(TextBox3.Text, out short tempcount))
				{
					m_pv.Anzahl = tempcount;
				}
				else
				{
					m_pv.Anzahl = 1;
				}
				if (m_pv.Anzahl < 1)
				{
					m_pv.Anzahl = 1;
				}
				if (m_pv.Anzahl > m_MaxPV)
				{
					m_pv.Anzahl = (short)m_MaxPV;
				}
				CheckKanalNR();
				Button4.Focus();
			}
		}
		private void Button2_Click(System.Object sender, System.EventArgs e)
		{
			m_Changed = false;
			Close();
		}
		private void TextBox1_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
		}
		private void Button1_Click(System.Object sender, System.EventArgs e)
		{
			Changed = true;
			Close();
		}
		/// <summary>
		/// Removes all selected rows, last first, because each removal shrinks SelectedItems and
		/// would shift the lower indices.
		/// </summary>
		private void Button3_Click(System.Object sender, System.EventArgs e)
		{
			ListView o = ListView1;
			checked
			{
				if (o.Items.Count > 0 & o.SelectedItems.Count > 0)
				{
					int loopTo = o.SelectedItems.Count - 1;
					for (int i = loopTo; i >= 0; i += -1)
					{
						o.Items.Remove(o.SelectedItems[i]);
					}
				}
			}
			o = null;
			SortGrid();
			ColorListview(ListView1);
			// Nothing is selected after the removal, so the delete button is disabled until a new
			// selection is made.
			Button3.Enabled = false;
		}
		/// <summary>
		/// Colors rows alternately. Even indices, starting at 0, get the yellow tone and odd
		/// indices the green one. This is reapplied after every change because sorting and removal
		/// move rows.
		/// </summary>
		private void ColorListview(ListView LV)
		{
			checked
			{
				Color Farbe1 = Color.FromArgb(200, 255, 200);
				Color Farbe2 = Color.FromArgb(255, 255, 200);
				if (LV.Items.Count < 1)
				{
					return;
				}
				int loopTo = LV.Items.Count - 1;
				for (int j = 0; j <= loopTo; j++)
				{
					if (j % 2 != 0)
					{
						LV.Items[j].BackColor = Farbe1;
					}
					else
					{
						LV.Items[j].BackColor = Farbe2;
					}
				}
			}
		}
		private void ComboBox1_Click(System.Object sender, System.EventArgs e)
		{

		}
		private void btnClose_Click(System.Object sender, System.EventArgs e)
		{
			m_Changed = false;
			Close();
		}

		/// <summary>
		/// The designer sets DialogResult OK on this button. The caller gets the grid itself, not a
		/// copy of its rows, through Liste.
		/// </summary>
		private void btnOK_Click(System.Object sender, System.EventArgs e)
		{
			Liste = ListView1;
			Changed = true;
			Close();
		}
		/// <summary>
		/// Loads the double-clicked row back into m_pv from columns 0, 2, 3, 4, 6 and 7.
		/// SucheinListe then selects the matching data range so the values can be edited and added
		/// again.
		/// </summary>
		private void ListView1_DoubleClick(System.Object sender, System.EventArgs e)
		{
			ListView o = ListView1;
			if (o.SelectedItems.Count <= 1)
			{
				checked
				{
					// ' maximal ein Item kann ausgewählt werden für Neueingabe von Variablen
					int s = o.SelectedItems[0].Index;
					ListViewItem ew = o.Items[o.SelectedItems[0].Index];
					string gr = ew.SubItems[1].Text;
					// ' Datentyp für festzulesende Variablen...
					m_pv.Offset = (short)Math.Round(Conversion.Val(ew.SubItems[2].Text));
					m_pv.Anzahl = (short)Math.Round(Conversion.Val(ew.SubItems[3].Text));
					m_pv.GlobalName = ew.SubItems[4].Text;
					m_pv.StationsNR = (byte)Math.Round(Conversion.Val(ew.SubItems[0].Text));
					m_pv.VariablenTyp = (byte)Math.Round(Conversion.Val(ew.SubItems[6].Text));
					m_pv.DatenBereich = (short)Math.Round(Conversion.Val(ew.SubItems[7].Text));
				}
				//' Daten entsprechend in die Comboliste legen
				SucheinListe();
			}
			o = null;
		}
		private void ListView1_SelectedIndexChanged(System.Object sender, System.EventArgs e)
		{
			// The delete button is enabled exactly when at least one row is selected.
			if (ListView1.SelectedItems != null && ListView1.SelectedItems.Count > 0)
			{
				Button3.Enabled = true;
			}
			else
			{
				Button3.Enabled = false;
			}
		}
		/// <summary>
		/// Runs on every key stroke. The typed data range is clamped to the last parsed range. For
		/// range 1 to 255, "0" becomes 1 and "300" becomes 255, and an empty box gives 0 and so
		/// becomes the minimum.
		/// </summary>
		private void TextBox1_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (Strings.StrComp(TextBox1.Text.Trim(), "", CompareMethod.Binary) == 0)
			{
				m_pv.DatenBereich = 0;
			}
			else
			{
				m_pv.DatenBereich = (short)Math.Round(Conversion.Val(TextBox1.Text));
			}
			if (m_pv.DatenBereich < MinBereich)
			{
				m_pv.DatenBereich = (short)MinBereich;
			}
			if (m_pv.DatenBereich > MaxBereich)
			{
				m_pv.DatenBereich = (short)MaxBereich;
			}
			CheckKanalNR();
			if (e.KeyCode == Keys.Return)
			{
				TextBox2.Focus();
			}
		}
		/// <summary>
		/// Index of the combo entry handled last, or -1 before the first selection. It lets the
		/// handler save TextBox1 into the entry being left.
		/// </summary>
		int qt = -1;
		private void ComboBox1_SelectedIndexChanged(System.Object sender, System.EventArgs e)
		{
			string comptext;
			ComboBox o = ComboBox1;
			if (o.SelectedIndex > -1)
			{
				comptext = Conversions.ToString(ListBox2.Items[o.SelectedIndex]);
				// Reselecting the same entry returns early and skips CheckKanalNR.
				if (this.qt == o.SelectedIndex)
				{
					return;
				}
				// When leaving a range entry, the number typed in TextBox1 is stored in that
				// entry's ListBox3 slot. For example, type 7 in entry A, switch to B and back to
				// A, and TextBox1 shows 7 again.
				if (this.qt > -1 && Strings.InStr(Conversions.ToString(ListBox2.Items[this.qt]), "-", CompareMethod.Binary) != 0)
				{
					ListBox3.Items[qt] = TextBox1.Text;
				}
				qt = o.SelectedIndex;
				if (Strings.InStr(comptext, "-", CompareMethod.Binary) != 0)
				{
					TextBox1.Visible = true;
					MinBereich = Conversions.ToInteger(Strings.Left(comptext, Strings.InStr(comptext, "-", CompareMethod.Binary) - 1));
					MaxBereich = Conversions.ToInteger(Strings.Right(comptext, comptext.Length - Strings.InStr(comptext, "-", CompareMethod.Binary)));
					TextBox1.Text = Conversions.ToString(ListBox3.Items[o.SelectedIndex]);
					// For a range entry the data range comes from the number remembered for it.
					// For a single-number entry it is that fixed number.
					m_pv.DatenBereich = (short)Math.Round(Conversion.Val(ListBox3.Items[o.SelectedIndex]));
					TextBox1.Focus();
				}
				else
				{
					TextBox1.Visible = false;
					TextBox1.Text = Conversions.ToString(0);
					m_pv.DatenBereich = (short)Math.Round(Conversion.Val(ListBox3.Items[o.SelectedIndex]));
				}
			}
			o = null;
			CheckKanalNR();
			TextBox1.Focus();
		}
		private void TextBox4_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				ComboBox1.Focus();
			}
			// The box plus m_lastip may not exceed 255. With m_lastip 20, typing 240 gives 260,
			// and the box is set to 255.
			if (Conversion.Val(TextBox4.Text) + m_lastip > 255.0)
			{
				TextBox4.Text = Conversions.ToString(255);
			}
			if (Conversion.Val(TextBox4.Text) < 0.0)
			{
				TextBox4.Text = Conversions.ToString(0);
			}
			// The first change of the station number strips the last part of the remote name to
			// "0". Each grid row's column 0 becomes the prefix plus its old last number minus
			// m_lastip. With m_lastip 20, a row ending in 25 becomes prefix plus "5". m_lastip is
			// then 0 and the flag stops any repeat.
			if (Conversion.Val(TextBox4.Text) != m_lastip && !m_IPRuecksetzen)
			{
				string ip = GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1];
				int pos;
				checked
				{
					pos = Strings.InStr(1, ip, ".", CompareMethod.Binary);
					pos = Strings.InStr(pos + 1, ip, ".", CompareMethod.Binary);
					pos = Strings.InStr(pos + 1, ip, ".", CompareMethod.Binary);
				}
				string sip = string.Empty;
				if (pos != 0)
				{
					sip = Strings.Left(ip, pos);
					GlobalFile.glbProject.RemoteName[m_pv.Kopplung - 1] = sip + "0";
				}
				if (ListView1.Items.Count > 0)
				{
					int i;
					checked
					{
						int loopTo = ListView1.Items.Count - 1;
						for (i = 0; i <= loopTo; i++)
						{
							var lvitem = ListView1.Items[i];
							ip = lvitem.SubItems[0].Text;
							int lastipinListview = GlobalFile.GetLastNR_from_IP(ip);
							lvitem.SubItems[0].Text = sip + (lastipinListview - m_lastip);
						}
					}
				}
				m_lastip = 0;
				m_IPRuecksetzen = true;
			}
		}

		/// <summary>
		/// Zero-pads a value from 0 to 255 to three digits, so "5" becomes "005". Other text is
		/// left unchanged.
		/// </summary>
		private void TextBox4_LostFocus(System.Object sender, System.EventArgs e)
		{
			if (byte.TryParse(TextBox4.Text, out byte lastip))
			{
				TextBox4.Text = Strings.Format(lastip, "000");
			}
		}
		#endregion
	}
}
