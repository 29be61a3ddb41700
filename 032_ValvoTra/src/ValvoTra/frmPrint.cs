/*
 * Holds the print dialog's working state: step and page counters, per-section counts and start
 * positions, per-page line limits, temporary key lists and fixed label tables. The constructor
 * wires the form's closing, help, key-up and load handlers and then builds the controls.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmPrint
	{
		private Font pf;
		MemoryStream ms;
		StreamReader sr;
		private string printer;
		private PrintDocument pd;
		private int DruckSchritt;
		private int CurrentPage;
		private int DruckSchritt_SUB;
		private int MaximalSeiten;
		private int AnzBilder;
		private int AnzBilder3;
		private int AnzahlMeldetexte;
		private int AnfangMeldetexte;
		private int AnzahlMeldetexteAct;
		private int MaxAnzahlMeldetexteSeite;
		private int MeldungenNrOffset;
		private int MeldungenSpracheOffset;
		private List<TextKey> tmpKeyListMeldungen = new List<TextKey>();
		private int AnzahlFeldtexte;
		private int AnfangFeldtexte;
		private int AnzahlFeldtexteAct;
		/// <summary>
		/// Field texts and fields default to 52 lines per page, channels to 5 and VDF entries to
		/// 64. The other per-page maxima start at the int default of 0.
		/// </summary>
		private int MaxAnzahlFeldtexteSeite = 52;
		private int FeldSprachen;
		private List<TextKey> tmpKeyListFeldtexte = new List<TextKey>();
		private int FeldtextNrOffset;
		private int AnzahlKanäleDruck;
		private int AnzahlInfotexte;
		private int AnfangInfotexte;
		private int AnzahlInfotexteAct;
		private int MaxAnzahlInfotexteSeite;
		private List<TextKey> tmpKeyListInfotexte = new List<TextKey>();
		private int InfotextNrOffset;
		private int AnzahlBilderAusdrucken;
		private int AnzahlBilderAusdrucken2;
		private int AnzahlBilderAusdrucken3;
		private int AnzahlNamelist;
		private int MaxAnzahlNamelistSeite;
		private System.Collections.ArrayList NameList = new System.Collections.ArrayList();
		private int AnfangNameList;
		private int AnzahlBilderHTML;
		private int MaxAnzahlBilderHTMLSeite;
		private int AnzahlBilderHtmlAct;
		private int AnzahlKanäle;
		private int AnzahlKanäleAct;
		private int AnzahlKanäleActBCK;
		private int MaxAnzahlKanäleSeite = 5;
		private int AnzahlVDF;
		private int AnzahlVDFAct;
		private int MaxAnzahlvdfSeite = 64;
		private System.Collections.ArrayList VDFList = new System.Collections.ArrayList();
		/// <summary>
		/// Ten interval labels, each exactly six characters wide so they line up in a column. For
		/// example, "  max." and "10 min" both have six characters.
		/// </summary>
		private string[] Intervall_Stringfield = new[] {"  max.", " 1 sek", " 5 sek", "10 sek", "30 sek", " 1 min", " 5 min", "10 min", "30 min", "60 min"};
		private string[] Modus_Stringfield = new[] {"*VDFMode_Cyclic", "*VDFMode_PicCyclicNoStart", "*VDFMode_Event", "*VDFMode_FIFOTable", "*VDFMode_WriteOnly", "*VDFMode_WriteReadOnce", "*VDFMode_DDEBlock", "*VDFMode_PicCyclic", "*VDFMode_PicCyclicNoStartIndex"};
		private string[] VarTyp_Stringfield = new[] {"VDF Absolut", "BOOLEAN", "BYTE", "INTEGER", "DINT", "REAL", "STRING", "WORD", "ARRAY OF INTEGER"};
		/// <summary>
		/// Fifteen channel entries in which index n holds the text n for n from 1 to 8, so a
		/// numbered channel's position equals its number.
		/// </summary>
		private string[] Kanal_Stringfield = new[] {"*Channelname_Offline", "1", "2", "3", "4", "5", "6", "7", "8", "*Channelname_VOKTCP/IPClient)", "*Channelname_DDE-DirektClient", "*Channelname_VDF-Intern", "12 (FiFo)", "*Channelname_Remanent", "*Channelname_DBConnection"};
		private int StartFeld = 0;
		private int MaxAnzahlFelderSeite = 52;
		private const int MaxDruckSchritte = 15;
		/// <summary>
		/// Sixteen slots cover indices 0 through MaxDruckSchritte (15), which is one slot for each
		/// step number in that range.
		/// </summary>
		private int[] StartseiteKapitel = new int[16];
		private System.Windows.Forms.PropertyGrid pgrid;
		private Channel.pr_ch_type ch_type;

		#region Windows Form Designer generated code

		public frmPrint()
		{
			// The handlers are attached before InitializeComponent. Load is raised only when the
			// form is first shown, so attaching it here still catches that event.
			FormClosing += frmPrint_FormClosing;
			HelpRequested += frmPrint_HelpRequested;
			KeyUp += frmPrint_KeyUp;
			Load += frmPrint_Load;
			InitializeComponent();
		}

		#endregion

	}
}
