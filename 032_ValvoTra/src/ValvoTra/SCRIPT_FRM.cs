/*
 * Hosts a tabbed editor for the project's .sci script files. Each open script is a
 * SCRIPT_FRM_SCRIPT_CLIENT docked in dockPanel, and the toolbar and menu commands act on the
 * client held in ScriptClient, which the dockPanel activation handlers set whenever the active
 * document changes. Opening goes through laden, which checks the file with Can_File_Be_Loaded and
 * reuses an existing tab via SetTab before it creates a new client. Saving goes through Speichern,
 * which writes the file, compiles it with Compilieren and shows the result in the status strip.
 * ModusSetzen copies the active client's condition, timeout, name and changed flag into the
 * toolbar, and EnableFunctions switches the editing commands as a group. A one-second timer keeps
 * the Save button in step with the editor, editor options are stored in VSettings.xml, and a
 * static CurrentInstance keeps one live form reachable through getInstance.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	public partial class SCRIPT_FRM : System.Windows.Forms.Form
	{
		/// <summary>
		/// The client that the commands work on. GetActiveFRM reads it, and the dockPanel
		/// activation handlers write it on the instance returned by getInstance. It stays null
		/// until a document has been activated, which ModusSetzen and ZeitlichChecken check for.
		/// </summary>
		public SCRIPT_FRM_SCRIPT_CLIENT ScriptClient {
			get { return m_FRM_Client; }
			set { m_FRM_Client = value; }
		}
		private string p_Pfad = "";
		private bool p_Zyklisch;
		/// <summary>
		/// Script name without folder or extension, as given to the constructor. Form1_Load opens
		/// it directly when it is longer than one character.
		/// </summary>
		private string p_Filename = "";
		private SCRIPT_FRM_SCRIPT_CLIENT m_FRM_Client;
		/// <summary>
		/// The single live editor form handed out by getInstance. A disposed instance is replaced
		/// on the next call.
		/// </summary>
		private static SCRIPT_FRM CurrentInstance;
		/// <summary>
		/// Counter behind the Neu_N names of new scripts. It keeps growing across calls, so a name
		/// is not offered twice in one session, even if the earlier script was never saved.
		/// </summary>
		private int m_NeuNummer;
		/// <summary>
		/// Re-entry guard for Speichern. While a save is running, a second call returns at once.
		/// </summary>
		private bool m_SpeichernLaeuft = false;
		/// <summary>
		/// Last line number entered in the Go To prompt, offered as the default next time. It
		/// starts at 1.
		/// </summary>
		private int m_LetzteZeile = 1;

		public SCRIPT_FRM()
		{
			// The form's own events are attached here, before InitializeComponent. The designer's
			// property setters attach the control events separately.
			FormClosing += SCRIPT_FRM_FormClosing;
			Load += Form1_Load;
			ResizeEnd += SCRIPT_FRM_ResizeEnd;
			p_Pfad = "";
			p_Filename = "";

			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		public SCRIPT_FRM(string Filename)
		{
			FormClosing += SCRIPT_FRM_FormClosing;
			Load += Form1_Load;
			ResizeEnd += SCRIPT_FRM_ResizeEnd;
			p_Pfad = "";
			// Kept for Form1_Load, which then opens this script instead of scanning the project
			// folder.
			p_Filename = Filename;

			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		private void SCRIPT_FRM_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Stores the window state under an empty key, the counterpart of LoadFormState in
			// Form1_Load.
			GlobalFile.SaveFormState(this, "");
			// Only the top folder of the project is searched. If it holds any .sci files while the
			// project's Scripte value is 0, the user is asked to switch it on. Yes sets it to 1;
			// on No it stays 0, and the form closes either way.
			System.Collections.ObjectModel.ReadOnlyCollection<string> Dateien = My.MyProject.Computer.FileSystem.GetFiles(GlobalFile.glbProject.Path, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.sci");
			if (Dateien.Count > 0 && GlobalFile.glbProject.Scripte == 0) {
				if (Interaction.MsgBox(GlobalFile.Language.GetString("*CALLARO_BASIC_ENGINE_not_activated") + "\r\n\r\n" + GlobalFile.Language.GetString("*CALLARO_BASIC_ENGINE_activate_now"), MsgBoxStyle.YesNo | MsgBoxStyle.Information) == MsgBoxResult.Yes) {
					GlobalFile.glbProject.Scripte = 1;
				}
			}
		}

		private void Form1_Load(object sender, System.EventArgs e)
		{
			// Most designer texts are resource keys starting with an asterisk, and each one is
			// replaced here by its localized text. This loop covers only the top-level controls
			// and their direct children.
			this.Text = GlobalFile.Language.GetString(this.Text);
			foreach (System.Windows.Forms.Control Control in this.Controls) {
				Control.Text = GlobalFile.Language.GetString(Control.Text);
				foreach (System.Windows.Forms.Control TeilControl in Control.Controls) {
					TeilControl.Text = GlobalFile.Language.GetString(TeilControl.Text);
				}
			}
			NeuToolStripButton.ToolTipText = GlobalFile.Language.GetString(NeuToolStripButton.ToolTipText);
			ÖffnenToolStripButton.ToolTipText = GlobalFile.Language.GetString(ÖffnenToolStripButton.ToolTipText);
			SpeichernToolStripButton.ToolTipText = GlobalFile.Language.GetString(SpeichernToolStripButton.ToolTipText);
			DruckenToolStripButton.ToolTipText = GlobalFile.Language.GetString(DruckenToolStripButton.ToolTipText);
			KopierenToolStripButton.ToolTipText = GlobalFile.Language.GetString(KopierenToolStripButton.ToolTipText);
			AusschneidenToolStripButton.ToolTipText = GlobalFile.Language.GetString(AusschneidenToolStripButton.ToolTipText);
			EinfügenToolStripButton.ToolTipText = GlobalFile.Language.GetString(EinfügenToolStripButton.ToolTipText);
			CommentToolstripButton.ToolTipText = GlobalFile.Language.GetString(CommentToolstripButton.ToolTipText);
			UnCommentToolStripButton.ToolTipText = GlobalFile.Language.GetString(UnCommentToolStripButton.ToolTipText);
			HilfeToolStripButton.ToolTipText = GlobalFile.Language.GetString(HilfeToolStripButton.ToolTipText);
			CompileToolStripButton.ToolTipText = GlobalFile.Language.GetString(CompileToolStripButton.ToolTipText);
			BlockFormatToolStripButton.ToolTipText = GlobalFile.Language.GetString(BlockFormatToolStripButton.ToolTipText);
			// Top-level menu entries get an ampersand prefix, so their first letter becomes the
			// access key. The nested loops translate dropdown items up to three levels below them,
			// and the type checks skip separators.
			foreach (System.Windows.Forms.ToolStripMenuItem Control in MenuStrip1.Items) {
				Control.Text = "&" + GlobalFile.Language.GetString(Control.Text);
				foreach (System.Windows.Forms.ToolStripItem TeilControl in Control.DropDownItems) {
					if (TeilControl is System.Windows.Forms.ToolStripDropDownItem) {
						System.Windows.Forms.ToolStripDropDownItem TeilControl1 = (System.Windows.Forms.ToolStripDropDownItem)TeilControl;
						TeilControl1.Text = GlobalFile.Language.GetString(TeilControl.Text);
						foreach (System.Windows.Forms.ToolStripItem TeilControl2C in TeilControl1.DropDownItems) {
							if (TeilControl2C is System.Windows.Forms.ToolStripMenuItem) {
								System.Windows.Forms.ToolStripMenuItem TeilControl2 = (System.Windows.Forms.ToolStripMenuItem)TeilControl2C;
								TeilControl2.Text = GlobalFile.Language.GetString(TeilControl2.Text);
								foreach (System.Windows.Forms.ToolStripItem T2iTei in TeilControl2.DropDownItems) {
									if (T2iTei is System.Windows.Forms.ToolStripMenuItem) {
										T2iTei.Text = GlobalFile.Language.GetString(T2iTei.Text);
									}
								}
							}
						}
					}
				}
			}
			// The index equals the number of seconds. Item 0 is "0" and items 1 to 60 read "1 s"
			// to "60 s", 61 items in all. ModusSetzen and Time_ComboBox1_Click rely on this
			// mapping of timeout milliseconds = index × 1000.
			ToolStripComboBox1.Items.Clear();
			ToolStripComboBox1.Items.Add("0");
			int ii = 1;
			do {
				ToolStripComboBox1.Items.Add(ii + " s");
				ii += 1;
			} while (ii <= 60);
			ToolStripLabel1.Text = GlobalFile.Language.GetString(ToolStripLabel1.Text);
			// Editing commands start disabled and are switched on only once a script client has
			// been opened below.
			EnableFunctions(false);
			GlobalFile.LoadFormState(this, "");
			// A name of one character, or none, falls through to the folder scan.
			if (p_Filename.Length > 1) {
				SCRIPT_FRM_SCRIPT_CLIENT frm = new SCRIPT_FRM_SCRIPT_CLIENT(p_Filename);
				frm.Show(dockPanel);
				frm.Activate();
				frm.TabText = Conversions.ToString(frm.Tag);
				frm.Filename = p_Filename;
				frm.Laden(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + p_Filename + ".sci");
				EnableFunctions(true);
			} else {
				// Without a given name: an empty project gets a fresh Neu_N script, a single
				// script is opened directly, and two or more bring up the selection dialog through
				// laden.
				string[] Dateien = System.IO.Directory.GetFiles(GlobalFile.glbProject.Path, "*.sci");
				if (Dateien.Length == 0) {
					ScriptNeuAnlegen();
				} else if (Dateien.Length == 1) {
					string S = Path.GetFileNameWithoutExtension(Dateien[0]);
					SCRIPT_FRM_SCRIPT_CLIENT frm = new SCRIPT_FRM_SCRIPT_CLIENT(S);
					frm.Show(dockPanel);
					frm.Activate();
					frm.TabText = Conversions.ToString(frm.Tag);
					frm.Filename = Path.GetFileNameWithoutExtension(Dateien[0]);
					frm.Laden(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + frm.Filename + ".sci");
					EnableFunctions(true);
				} else {
					laden();
				}
			}
			//Variablennamen Bereich
			if (GetActiveFRM() != null) {
				GetActiveFRM().FillVarNames();
			}
			// The compare command needs winmergeu.exe in the application folder. Its menu item is
			// enabled only if that file exists at load time.
			if (File.Exists(GlobalFile.AppPath + "winmergeu.exe") == true) {
				FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Enabled = true;
			} else {
				FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Enabled = false;
			}
		}

		/// <summary>
		/// Switches the commands that need an open script as a group. New, Open, Import, Delete,
		/// Help and the block format button are not touched and stay available with no script open.
		/// </summary>
		public void EnableFunctions(bool Value)
		{
			SpeichernToolStripButton.Enabled = Value;
			DruckenToolStripButton.Enabled = Value;
			AusschneidenToolStripButton.Enabled = Value;
			KopierenToolStripButton.Enabled = Value;
			EinfügenToolStripButton.Enabled = Value;
			CommentToolstripButton.Enabled = Value;
			UnCommentToolStripButton.Enabled = Value;
			CompileToolStripButton.Enabled = Value;
			ScriptFilenameBox.Enabled = Value;
			ToolStripComboBox1.Enabled = Value;
			SpeichernToolStripMenuItem.Enabled = Value;
			SpeichernUnterToolStripMenuItem.Enabled = Value;
			DruckenToolStripMenuItem.Enabled = Value;
			RückgängigToolStripMenuItem.Enabled = Value;
			AusschneidenToolStripMenuItem.Enabled = Value;
			KopierenToolStripMenuItem.Enabled = Value;
			EinfügenToolStripMenuItem.Enabled = Value;
			AllesMarkierenToolStripMenuItem.Enabled = Value;
			ToolStripMenuItem5.Enabled = Value;
			ToolStripMenuItem6.Enabled = Value;
			SuchenToolStripMenuItem.Enabled = Value;
			ToolStripMenuItem3.Enabled = Value;
			ErsetzenToolStripMenuItem.Enabled = Value;
			GeheZuZeileToolStripMenuItem.Enabled = Value;
			SyntaxCheckToolStripMenuItem.Enabled = Value;
		}

		/// <summary>
		/// Builds a header of comment lines (project folder name and the Windows user name) and
		/// opens it in a new tab under the first free Neu_N name. Nothing is written to disk here;
		/// the file only appears on the first save.
		/// </summary>
		private void ScriptNeuAnlegen()
		{
			string Sc = "";
			Sc += "'\n";
			Sc += "' Project=" + Path.GetFileName(GlobalFile.glbProject.Path) + "\n";
			Sc += "'\n";
			Sc += "' Author =" + Environment.UserName + "\n";
			Sc += "'\n";
			Sc += "'-------------------------\n";
			string S;
			// Example: with m_NeuNummer at 0 and Neu_1.sci present, the loop tries Neu_1, finds it
			// taken and settles on Neu_2. Past 32000 it returns without opening anything.
			do {
				if (m_NeuNummer > 32000)
					return;
				m_NeuNummer += 1;
				S = "Neu_" + m_NeuNummer.ToString();
			} while (File.Exists(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + S + ".sci"));

			SCRIPT_FRM_SCRIPT_CLIENT frm = new SCRIPT_FRM_SCRIPT_CLIENT(S);
			frm.Tag = S;
			frm.TabText = Conversions.ToString(frm.Tag);
			frm.CodeBox1.Text = Sc;
			frm.Show(dockPanel);
			frm.Activate();
			// Cleared after the header text was set, so a new untouched script does not count as
			// changed and Save stays disabled.
			frm.CodeBox1.HasChanged = false;
			frm.FillVarNames();
			ModusSetzen();
			EnableFunctions(true);
			this.SetTab(S);
		}

		/// <summary>
		/// Reads the first two bytes and treats a zero second byte as UTF-16 little-endian text, as
		/// with an ASCII letter stored in that encoding ("A" is 41 00). Missing files and files
		/// shorter than two bytes count as not Unicode.
		/// </summary>
		private bool IsUniCode(string Filename)
		{
			FileStream f;
			if (File.Exists(Filename) == true) {
				f = new FileStream(Filename, FileMode.Open, FileAccess.Read);
				if (f.Length >= 2) {
					byte[] bArray = new byte[3];
					f.Read(bArray, 0, 2);
					f.Close();
					if (bArray[1] == 0) {
						return true;
					}
				}
				return false;
			}
			return false;
		}

		/// <summary>
		/// Lets a script client switch the Save button directly. While a client is active, the next
		/// timer tick sets the button again from the changed flag.
		/// </summary>
		public void SpeichernFlagSetzen(bool Flag)
		{
			SpeichernToolStripButton.Enabled = Flag;
		}

		/// <summary>
		/// Copies the option flags into the menu check marks, then mirrors the active client into
		/// the toolbar, name box and title. Any exception inside is swallowed, leaving the
		/// remaining controls as they were.
		/// </summary>
		private void ModusSetzen()
		{
			chk_AutoCompleter_verwenden_script.Checked = GlobalFile.Script_use_AutoCompleter;
			chk_GlobalNamen_verwenden.Checked = GlobalFile.Script_use_GlobalNames;
			chk_AutoFormat_verwenden_script.Checked = GlobalFile.Script_use_AutoFormat;
			chk_Intellisense_verwenden_SCRIPT.Checked = GlobalFile.Script_use_Intellisense;
			try {
				if (GetActiveFRM() != null) {
					GetActiveFRM().Icon = null;
					// A Bedingung of 0 shows the cyclic label on a green button. Any other value
					// rebuilds BedingungString from its parts and shows it with the condition name
					// on an orange button; for example, GR 3, pv 10 and offset 2 give "3/10/2/1 =
					// 1".
					if (Conversions.ToInteger(GetActiveFRM().Bedingung) == 0) {
						BedingungToolStripButton.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_rdbCyclic");
						BedingungToolStripButton.BackColor = Color.FromArgb(230, 255, 200);
					} else {
						GetActiveFRM().BedingungString = GetActiveFRM().BedingungStringGR + "/" + GetActiveFRM().BedingungStringpv + "/" + GetActiveFRM().BedingungStringoff + "/" + "1 = 1";
						BedingungToolStripButton.Text = "VDF " + GetActiveFRM().BedingungString + " " + GetActiveFRM().BedingungName;
						BedingungToolStripButton.BackColor = Color.FromArgb(255, 230, 200);
					}
					//Zeiten bereich
					int Wert = Convert.ToInt32(GetActiveFRM().Timeout);
					// Converts the timeout in milliseconds to a combo index. Values below 1000
					// give 0; otherwise the value is capped at 60000 and divided by 1000, and
					// Convert.ToInt32 rounds halves to even. Example: 2500 gives 2, 3500 gives 4,
					// and 90000 gives 60.
					if (Wert < 1) {
						ToolStripComboBox1.SelectedIndex = 0;
					} else if (Wert >= 1000) {
						if (Wert > 60000)
							Wert = 60000;
						//Ganzzahliges Ergebnis des Gleitkommawerts in Wert / 1000 umwandeln
						int No = Convert.ToInt32(Wert / 1000d);
						if (No < 1)
							No = 1;
						if (No > ToolStripComboBox1.Items.Count - 1) {
							No = ToolStripComboBox1.Items.Count - 1;
						}
						ToolStripComboBox1.SelectedIndex = No;
					} else {
						ToolStripComboBox1.SelectedIndex = 0;
					}
					this.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main") + "  " + GetActiveFRM().Filename;
					this.ScriptFilenameBox.Text = GetActiveFRM().Filename;
					if (GetActiveFRM().CodeBox1.HasChanged == true) {
						SpeichernToolStripButton.Enabled = true;
					} else {
						SpeichernToolStripButton.Enabled = false;
					}
					// Highlights the script in the project tree if that window exists.
					if (GlobalFile.frm_ProjectTreeview0 != null) {
						GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry_VB(GetActiveFRM().Filename);
					}
				} else {
					// With no active client, clears the title, name box and timeout and disables
					// the editing commands.
					this.Text = "";
					this.ScriptFilenameBox.Text = "";
					ToolStripComboBox1.Text = "";
					EnableFunctions(false);
				}
			} catch (Exception) {
			}
		}

		/// <summary>
		/// Returns the live form or creates a new one. A newly created form is not shown here.
		/// </summary>
		public static SCRIPT_FRM getInstance()
		{
			if ((CurrentInstance != null) && (!CurrentInstance.IsDisposed))
				return CurrentInstance;
			CurrentInstance = new SCRIPT_FRM();
			return CurrentInstance;
		}

		/// <summary>
		/// With a live form, the script is opened in it through laden and that form is returned.
		/// Otherwise the name goes to the new form's constructor and is opened in Form1_Load.
		/// </summary>
		public static SCRIPT_FRM getInstance(string Filename)
		{
			if (CurrentInstance != null && !CurrentInstance.IsDisposed) {
				CurrentInstance.laden(Filename);
				return CurrentInstance;
			}
			CurrentInstance = new SCRIPT_FRM(Filename);
			return CurrentInstance;
		}

		/// <summary>
		/// Runs on each Timer1 tick (1000 ms interval). It keeps Save in step with the editor's
		/// changed flag and refreshes the variable names while global names are on and
		/// GlobalFile.h_GlobalNames_Update is false.
		/// </summary>
		public void ZeitlichChecken()
		{
			if ((GetActiveFRM() != null)) {
				if ((GetActiveFRM().CodeBox1.HasChanged == true)) {
					SpeichernToolStripButton.Enabled = true;
				} else {
					SpeichernToolStripButton.Enabled = false;
				}
				if (GlobalFile.Script_use_GlobalNames & !GlobalFile.h_GlobalNames_Update)
					GetActiveFRM().FillVarNames();
			}
		}

		/// <summary>
		/// Writes the four editor flags as "True" or "False" under
		/// ValvoTra_Settings/EditorSettings/Scripteditor in VSettings.xml in the system folder.
		/// Missing elements are created, and the rest of the file is kept.
		/// </summary>
		private void ScriptEditor_Einstellungen_speichern()
		{
			try {
				XmlDocument NewXMLDoc = new XmlDocument();
				// With no resolver, loading the document does not fetch external DTDs or entities.
				NewXMLDoc.XmlResolver = null;
				XmlNode x = null;
				XmlNode xschule = null;
				string F = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
				// An existing settings file is updated in place. If its root is not
				// "ValvoTra_Settings", xschule stays null, and the access below throws into the
				// general error branch.
				if (File.Exists(F)) {
					NewXMLDoc.Load(F);
					x = NewXMLDoc["ValvoTra_Settings"];
					if (x != null) {
						xschule = x["EditorSettings"];
						if (xschule == null) {
							xschule = x.AppendChild(NewXMLDoc.CreateElement("EditorSettings"));
						}
					}
				} else {
					x = NewXMLDoc.AppendChild(NewXMLDoc.CreateElement("ValvoTra_Settings"));
					xschule = x.AppendChild(NewXMLDoc.CreateElement("EditorSettings"));
				}
				XmlNode xscripteditor = xschule["Scripteditor"];
				if (xscripteditor == null) {
					xscripteditor = xschule.AppendChild(NewXMLDoc.CreateElement("Scripteditor"));
				}
				XmlNode xvalue = xscripteditor["UseIntellisense"];
				if (xvalue == null) {
					xvalue = xscripteditor.AppendChild(NewXMLDoc.CreateElement("UseIntellisense"));
				}
				xvalue.InnerText = GlobalFile.Script_use_Intellisense.ToString();
				xvalue = xscripteditor["UseGlobalNames"];
				if (xvalue == null) {
					xvalue = xscripteditor.AppendChild(NewXMLDoc.CreateElement("UseGlobalNames"));
				}
				xvalue.InnerText = GlobalFile.Script_use_GlobalNames.ToString();
				xvalue = xscripteditor["UseAutoCompleter"];
				if (xvalue == null) {
					xvalue = xscripteditor.AppendChild(NewXMLDoc.CreateElement("UseAutoCompleter"));
				}
				xvalue.InnerText = GlobalFile.Script_use_AutoCompleter.ToString();
				xvalue = xscripteditor["UseAutoFormat"];
				if (xvalue == null) {
					xvalue = xscripteditor.AppendChild(NewXMLDoc.CreateElement("UseAutoFormat"));
				}
				xvalue.InnerText = GlobalFile.Script_use_AutoFormat.ToString();
				NewXMLDoc.Save(F);
			} catch (UnauthorizedAccessException ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
			}
		}

		/// <summary>
		/// Asks the user which project script to open and passes the choice to laden(string). A
		/// cancelled dialog opens nothing.
		/// </summary>
		private void laden()
		{
			SCRIPT_FRM_LOAD frm = new SCRIPT_FRM_LOAD();
			frm.FillListBox(GlobalFile.glbProject.Path);
			// With no scripts in the project the form is closed and the selection dialog is not
			// shown.
			if (frm.ListBox1.Items.Count == 0) {
				this.Close();
				return;
			}
			System.Windows.Forms.DialogResult ret = frm.ShowDialog();
			if (ret == System.Windows.Forms.DialogResult.OK) {
				laden(frm.FileName);
			}
			frm = null;
		}

		private bool Can_File_Be_Loaded(string Filename)
		{
			if (File.Exists(Filename) == true) {
				StreamReader fi;
				if (IsUniCode(Filename) == true) {
					fi = new StreamReader(Filename, System.Text.Encoding.Unicode);
				} else {
					fi = new StreamReader(Filename, System.Text.Encoding.Default);
				}
				string S = " ";
				int zl = 0;
				bool encrypted = false;
				while (!fi.EndOfStream) {
					S = fi.ReadLine();
					zl += 1;
					switch (zl) {
						case 1:
							break;
						case 2:
							break;
						case 3:
							break;
						case 4:
							break;
						case 5:
							break;
						case 6:
							break;
						case 7:
							break;
						case 8:
							break;
						case 9:
							break;
						case 10:
						case 11:
						case 12:
						case 13:
						case 14:
						case 15:
							if (Strings.InStr(S, "(C)opyright") > 0)
								encrypted = true;
							break;
						case 16:
							break;
					}
				}
				fi.Close();
				if (encrypted == true) {
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_chkEncryption"), MsgBoxStyle.Critical, "CALLARO");
					return false;
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Opens a script by name, without extension. Nothing happens for an empty name or a file
		/// that Can_File_Be_Loaded refuses. A script that is already open is brought to the front
		/// by SetTab instead. Any error is swallowed, and the wait cursor is always reset.
		/// </summary>
		public void laden(string Filename)
		{
			try {
				this.Cursor = Cursors.WaitCursor;
				if (Filename.Length > 0 && Can_File_Be_Loaded(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + Filename + ".sci") && !SetTab(Filename)) {
					SCRIPT_FRM_SCRIPT_CLIENT frm = new SCRIPT_FRM_SCRIPT_CLIENT();
					frm.Tag = Filename;
					frm.TabText = Conversions.ToString(frm.Tag);
					frm.Filename = Filename;
					frm.Laden(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + frm.Filename + ".sci");
					ScriptFilenameBox.Text = Conversions.ToString(frm.Tag);
					frm.Show(dockPanel);
					frm.Activate();
					ModusSetzen();
					EnableFunctions(true);
					GetActiveFRM().FillVarNames();
					// The changed flag is cleared after loading, so the check below always leaves
					// Save disabled for a freshly opened script.
					GetActiveFRM().CodeBox1.HasChanged = false;
					if (GetActiveFRM().CodeBox1.HasChanged == true) {
						SpeichernToolStripButton.Enabled = true;
					} else {
						SpeichernToolStripButton.Enabled = false;
					}
					//Focus Window/ Anzeige
					this.SetTab(Filename);
					// The status shows the script name followed by the client's LastSave value.
					this.ToolStripStatusLabel2.Text = " -> " + GetActiveFRM().Filename + "          " + GetActiveFRM().LastSave;
				}
			} catch (Exception) {
			} finally {
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Brings forward the first tab whose Filename equals the name and returns true. The
		/// comparison is case-sensitive, so "Pump" and "pump" are different tabs.
		/// </summary>
		private bool SetTab(string Tab)
		{
			bool ret = false;
			foreach (IDockContent item in dockPanel.Contents) {
				Form frm = (Form)item;
				if (frm is SCRIPT_FRM_SCRIPT_CLIENT) {
					if (Operators.CompareString(((SCRIPT_FRM_SCRIPT_CLIENT)frm).Filename, Tab, false) == 0) {
						((SCRIPT_FRM_SCRIPT_CLIENT)frm).Show();
						((SCRIPT_FRM_SCRIPT_CLIENT)frm).Activate();
						ret = true;
						break;
					}
				}
			}
			return ret;
		}

		private void ÖffnenToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			laden();
		}

		/// <summary>
		/// Saves the active script to its .sci file in the project folder, clears its changed flag,
		/// refreshes the toolbar and compiles the saved file to show errors. An empty name only
		/// prompts and focuses the name box. The project tree is refreshed in both cases.
		/// </summary>
		private void Speichern()
		{
			if (m_SpeichernLaeuft)
				return;
			// Reset in finally, so an exception during the save or compile does not block later
			// saves.
			m_SpeichernLaeuft = true;
			try {
				if (GetActiveFRM().Filename.Length == 0) {
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Missing_Filename"), MsgBoxStyle.OkOnly);
					this.ScriptFilenameBox.Focus();
				}
				if (GetActiveFRM().Filename.Length > 0) {
					GetActiveFRM().Speichern(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + GetActiveFRM().Filename + ".sci");
					GetActiveFRM().CodeBox1.HasChanged = false;
					ModusSetzen();
					Compilieren();
					this.ToolStripStatusLabel2.Text = " -> " + GetActiveFRM().Filename + "          " + GetActiveFRM().LastSave;
				}
				if (GlobalFile.frm_ProjectTreeview0 != null) {
					GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
				}
			} finally {
				m_SpeichernLaeuft = false;
			}
		}

		private void SpeichernToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			Speichern();
		}

		private void ToolStripLabel2_Click(System.Object sender, System.EventArgs e)
		{
		}

		private void ToolStripButton1_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.CommentCode();
		}

		private void ToolStripButton2_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.UnCommentCode();
		}

		/// <summary>
		/// Single access point for the active client, used by the commands below.
		/// </summary>
		private SCRIPT_FRM_SCRIPT_CLIENT GetActiveFRM()
		{
			try {
				return ScriptClient;
			} catch (Exception) {
				return null;
			}
		}

		public object Muell()
		{
			try {
				object o = null;
				return o;
			} catch (Exception) {
				return null;
			}
		}

		/// <summary>
		/// Compiles the saved .sci of the active script and shows the outcome in
		/// ToolStripStatusLabel2. The label is first reset to the compile message. On failure it
		/// turns yellow on red with "line N: message"; otherwise it shows the OK text.
		/// </summary>
		private void Compilieren()
		{
			try {
				string Filename = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + GetActiveFRM().Filename + ".sci";
				this.ToolStripStatusLabel2.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile");
				this.ToolStripStatusLabel2.ForeColor = Color.Black;
				this.ToolStripStatusLabel2.BackColor = Color.FromName("Control");
				this.ToolStripStatusLabel2.Invalidate();
				string Es = "";
				int Zeile = -1;
				bool ret = false;
				ret = GetActiveFRM().Compilieren(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + GetActiveFRM().Filename + ".sci", ref Zeile, ref Es, false);
				// An error is shown when compilation returns false, or when it leaves a message
				// longer than one character even though it returned true.
				if (ret == false | Es.Trim().Length > 1) {
					// Line breaks and tabs become spaces, so the message fits on the single-line
					// status label.
					Es = Strings.Replace(Es, "\r"," ",1,-1,Microsoft.VisualBasic.CompareMethod.Binary);
					Es = Strings.Replace(Es, "\n"," ",1,-1,Microsoft.VisualBasic.CompareMethod.Binary);
					Es = Strings.Replace(Es, "\t"," ",1,-1, Microsoft.VisualBasic.CompareMethod.Binary);
					this.ToolStripStatusLabel2.AutoToolTip = true;
					this.ToolStripStatusLabel2.Select();
					this.ToolStripStatusLabel2.BackColor = Color.Red;
					this.ToolStripStatusLabel2.ForeColor = Color.Yellow;
					Es = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Line") + " " + Zeile + ": " + Es;
					// The full message stays in the tooltip, while the label text may be cut.
					this.ToolStripStatusLabel2.ToolTipText = Es;
					//Begrenzen auf Bildschirmbreite
					try {
						int ZeichenZahl = this.Width;
						// A rough character cap from the form width: 1300 px gives 1300/9 + 40 =
						// 184 characters. AdjustTooStripLabel then refits the text from the full
						// tooltip by measured pixels.
						ZeichenZahl = ZeichenZahl / 9 + 40;
						if (Es.Length > ZeichenZahl) {
							Es = Strings.Left(Es, ZeichenZahl);
						}
					} catch (Exception) {
					}
					this.ToolStripStatusLabel2.Text = Es;
					AdjustTooStripLabel();
				} else {
					this.ToolStripStatusLabel2.ToolTipText = "";
					this.ToolStripStatusLabel2.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile_OK");
				}
			} catch (Exception ex) {
				// Errors while compiling are shown in the label together with the exception text.
				this.ToolStripStatusLabel2.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile_Error") + ex.ToString();
			}
		}

		/// <summary>
		/// Same display as the parameterless overload, but it compiles the given file and passes
		/// temporär on to the client.
		/// </summary>
		private void Compilieren(string tmpFilename, bool temporär = false)
		{
			try {
				this.ToolStripStatusLabel2.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile");
				this.ToolStripStatusLabel2.ForeColor = Color.Black;
				this.ToolStripStatusLabel2.BackColor = Color.FromName("Control");
				this.ToolStripStatusLabel2.Invalidate();
				string Es = "";
				int Zeile = -1;
				bool ret = false;
				ret = GetActiveFRM().Compilieren(tmpFilename, ref Zeile, ref Es, temporär);
				if (ret == false | Es.Trim().Length > 1) {
					Es = Strings.Replace(Es, "\r"," ",1,-1, Microsoft.VisualBasic.CompareMethod.Binary);
					Es = Strings.Replace(Es, "\n"," ",1,-1, Microsoft.VisualBasic.CompareMethod.Binary);
					Es = Strings.Replace(Es, "\t"," ",1,-1, Microsoft.VisualBasic.CompareMethod.Binary);
					this.ToolStripStatusLabel2.AutoToolTip = true;
					this.ToolStripStatusLabel2.Select();
					this.ToolStripStatusLabel2.BackColor = Color.Red;
					this.ToolStripStatusLabel2.ForeColor = Color.Yellow;
					Es = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Line") + " " + Zeile + ": " + Es;
					this.ToolStripStatusLabel2.ToolTipText = Es;
					//Begrenzen auf Bildschirmbreite
					try {
						int ZeichenZahl = this.Width;
						ZeichenZahl = ZeichenZahl / 9 + 40;
						if (Es.Length > ZeichenZahl) {
							Es = Strings.Left(Es, ZeichenZahl);
						}
					} catch (Exception) {
					}
					this.ToolStripStatusLabel2.Text = Es;
					AdjustTooStripLabel();
				} else {
					this.ToolStripStatusLabel2.ToolTipText = "";
					this.ToolStripStatusLabel2.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile_OK");
				}
			} catch (Exception ex) {
				this.ToolStripStatusLabel2.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Compile_Error") + ex.ToString();
			}
		}

		/// <summary>
		/// Syntax check button. The current editor text is written to a tmp___ copy in the project
		/// folder, compiled with the temporary flag, and the copy is deleted, so the script's own
		/// .sci file is not rewritten.
		/// </summary>
		private void ToolStripButton6_Click(System.Object sender, System.EventArgs e)
		{
			string tmpFilename = null;
			if (GetActiveFRM().Filename.Length > 0) {
				tmpFilename = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + "tmp___" + GetActiveFRM().Filename + ".sci";
				GetActiveFRM().Speichern(tmpFilename);
				Compilieren(tmpFilename, true);
				if (File.Exists(tmpFilename)) {
					File.Delete(tmpFilename);
				}
			}
		}

		private void BeendenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Flips the check mark and applies it to the line-number panel of every open script tab.
		/// </summary>
		private void ZeilennummernToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			ZeilennummernToolStripMenuItem.Checked = !ZeilennummernToolStripMenuItem.Checked;
			foreach (IDockContent item in dockPanel.Contents) {
				Form frm = (Form)item;
				if (frm is SCRIPT_FRM_SCRIPT_CLIENT) {
					((SCRIPT_FRM_SCRIPT_CLIENT)frm).CodeBox1.Panel_LineNumbers.Visible = ZeilennummernToolStripMenuItem.Checked;
				}
			}
		}

		private void StatusleisteToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			StatusleisteToolStripMenuItem.Checked = !StatusleisteToolStripMenuItem.Checked;
			this.StatusStrip1.Visible = StatusleisteToolStripMenuItem.Checked;
		}

		private void SymbolleisteToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			SymbolleisteToolStripMenuItem.Checked = !SymbolleisteToolStripMenuItem.Checked;
			this.ToolStrip1.Visible = SymbolleisteToolStripMenuItem.Checked;
		}

		private void AusschneidenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Cut();
		}

		private void KopierenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Copy();
		}

		private void EinfügenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Paste();
		}

		private void AllesMarkierenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.SelectAll();
		}

		private void SuchenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.ShowFindDialog();
		}

		private void ErsetzenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.ShowFindReplaceDialog();
		}

		private void GeheZuZeileToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			string S = "";
			S = Interaction.InputBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Line"), GlobalFile.Language.GetString("*frmScriptEditor_Main_Edit_GoTo"), m_LetzteZeile.ToString());
			if (S.Length > 0 && IsNumeric(S)) {
				m_LetzteZeile = Conversions.ToInteger(S);
				if (m_LetzteZeile < 1)
					m_LetzteZeile = 1;
				if (m_LetzteZeile > GetActiveFRM().CodeBox1.LineCount())
					m_LetzteZeile = GetActiveFRM().CodeBox1.LineCount();
				GetActiveFRM().CodeBox1.GoToLine(m_LetzteZeile);
			}
		}

		/// <summary>
		/// True when every character is a digit 0 to 9; signs, spaces and decimal points make it
		/// false. An empty string returns true, which is why the caller checks the length first.
		/// </summary>
		private bool IsNumeric(string instring)
		{
			for (int i = 1; i <= instring.Length; i++) {
				string S = Strings.Mid(instring, i, 1);
				if (Strings.InStr(1, "0123456789", S, CompareMethod.Binary) == 0)
					return false;
			}
			return true;
		}

		/// <summary>
		/// Passes a step of +0.2 to the editor's Zoom. Zoom minus passes -0.2, and reset passes 0.
		/// </summary>
		private void ZoomToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Zoom(0.2F);
		}

		private void ZoomToolStripMenuItem1_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Zoom(-0.2F);
		}

		/// <summary>
		/// The column is the caret offset from the line start plus one: SelectionStart 120 on a
		/// line starting at 115 gives column 6. The line number is shown one-based.
		/// </summary>
		private void UpdateStatusLabel()
		{
			ToolStripStatusLabel1.Text = "" + (GetActiveFRM().CodeBox1.RTF.SelectionStart - GetActiveFRM().CodeBox1.LineStartPosition() + 1) + "  Line " + (GetActiveFRM().CodeBox1.LineNumber() + 1) + " / " + GetActiveFRM().CodeBox1.LineCount();
		}

		private void HilfeToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			GlobalFile.CallHelp(this.ParentForm, 100);
		}

		/// <summary>
		/// Opens a non-modal report over all scripts in the project folder. Each call creates a new
		/// report window.
		/// </summary>
		private void ScriptReportToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			SCRIPT_FRM_Report frm = new SCRIPT_FRM_Report();
			frm.FillTreeView(GlobalFile.glbProject.Path);
			frm.Show();
		}

		private void ZoomResetToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Zoom(0);
		}

		private void NeuErstellenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			ScriptNeuAnlegen();
		}

		private void NeuToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			ScriptNeuAnlegen();
		}

		private void ToolStripMenuItem6_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.UnCommentCode();
		}

		private void ToolStripMenuItem5_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.CommentCode();
		}

		private void ToolStripMenuItem1_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Print();
		}

		private void DruckenToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Print();
		}

		/// <summary>
		/// Toggles the active client's Crypt flag and refreshes the toolbar.
		/// </summary>
		private void CryptButton_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().Crypt = !GetActiveFRM().Crypt;
			ModusSetzen();
		}

		private void ÖffnenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			laden();
		}

		private void SpeichernToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			Speichern();
		}

		/// <summary>
		/// Asks for a new name, defaulting to the current one; an empty answer counts as cancel. A
		/// valid name is saved as a new file and opened through laden, which adds a new tab unless
		/// one with that name is already open. The tab with the old name stays as it was.
		/// </summary>
		private void SpeichernUnterToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			string Name = GetActiveFRM().Filename;
			Name = Interaction.InputBox("Name", GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_SaveAs"), Name);
			if (Name.Length > 0) {
				if (IsValidFilename(Name) == true) {
					GetActiveFRM().Speichern(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + Name + ".sci");
					laden(Name);
				} else {
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Invalid_Filename") + "\r\n\r\n" + Name, MsgBoxStyle.OkOnly);
				}
			}
		}

		/// <summary>
		/// Repeats a delete dialog until it is cancelled or no scripts are left. The list is
		/// refilled each round, the chosen .sci file is deleted, and the first open tab with that
		/// name is closed. Errors while deleting are swallowed.
		/// </summary>
		private void LöschenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			SCRIPT_FRM_LOAD frm = new SCRIPT_FRM_LOAD();
			while (true) {
				frm.FillListBox(GlobalFile.glbProject.Path);
				if (frm.ListBox1.Items.Count == 0) {
					frm.Close();
					return;
				}
				frm.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Delete");
				frm.Button1.Text = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Delete");
				System.Windows.Forms.DialogResult ret = frm.ShowDialog();
				if (ret == System.Windows.Forms.DialogResult.OK) {
					try {
						File.Delete(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + frm.FileName + ".sci");
						foreach (var item in dockPanel.Contents) {
							Form frm1 = (Form)item;
							if (frm1 is SCRIPT_FRM_SCRIPT_CLIENT && Operators.CompareString(((SCRIPT_FRM_SCRIPT_CLIENT)frm1).Filename, frm.FileName, false) == 0) {
								((SCRIPT_FRM_SCRIPT_CLIENT)frm1).Close();
								break;
							}
						}
					} catch (Exception) {
					}

				} else {
					break;
				}
			}
		}

		/// <summary>
		/// Rejects names that hold any character of the set : / \ &lt; &gt; | ? ´ '. The same set
		/// is blocked as keystrokes in ScriptFilenameBox_KeyPress.
		/// </summary>
		private bool IsValidFilename(string Instring)
		{
			for (int i = 1; i <= Instring.Length; i++) {
				string S = Strings.Mid(Instring, i, 1);
				if (Strings.InStr(1, ":/\\<>|?´´'", S, CompareMethod.Binary) > 0)
					return false;
			}
			return true;
		}

		/// <summary>
		/// Filters keys typed in the name box and turns Enter into a rename of the active script.
		/// </summary>
		private void ScriptFilenameBox_KeyPress(object sender, KeyPressEventArgs e)
		{
			//< Umgehen Pfad Angaben >
			if (Strings.InStr(1, ":/\\<>|?´´'", e.KeyChar.ToString(), CompareMethod.Binary) > 0) {
				e.Handled = true;
				return;
			}

			if (Operators.CompareString(e.KeyChar.ToString(), "\r", false) == 0) {
				Scriptumbenennen();
			}
		}

		/// <summary>
		/// Renames the active script to the name box text; if the target file exists, the user must
		/// confirm overwriting it. An existing file is first saved under its old name, then copied
		/// to the new name, and the old file is deleted. A script that was never saved only changes
		/// its name in memory. The tab, tag and project tree follow the new name.
		/// </summary>
		public void Scriptumbenennen()
		{
			try {
				string Neu = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + ScriptFilenameBox.Text + ".sci";
				string Alt = GetActiveFRM().Filename;
				string AltPF = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + GetActiveFRM().Filename + ".sci";
				if (Operators.CompareString(AltPF, Neu, false) != 0) {
					if (File.Exists(Neu) && Interaction.MsgBox(GlobalFile.Language.GetString("*OverwriteNotificationFile").Replace("XXX", ScriptFilenameBox.Text + ".sci"), MsgBoxStyle.YesNo | MsgBoxStyle.Exclamation) != MsgBoxResult.Yes) {
						return;
					}
					if (File.Exists(AltPF)) {
						GetActiveFRM().Speichern(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + GetActiveFRM().Filename + ".sci");
						File.Copy(AltPF, Neu, true);
						File.Delete(AltPF);
					}
					GetActiveFRM().Filename = ScriptFilenameBox.Text;
					GetActiveFRM().Tag = ScriptFilenameBox.Text;
					GetActiveFRM().TabText = ScriptFilenameBox.Text;
					Interaction.MsgBox(Alt + "\r\n\r\n" + GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Renamed") + "\r\n\r\n" + ScriptFilenameBox.Text, MsgBoxStyle.Information);
					if (GlobalFile.frm_ProjectTreeview0 != null) {
						GlobalFile.frm_ProjectTreeview0.ChangeName_in_Structure(Path.GetFileNameWithoutExtension(AltPF), Path.GetFileNameWithoutExtension(Neu));
						GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
					}
				}
			} catch (Exception ex) {
				Interaction.MsgBox("Error Rename Script" + "\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}

		private void AusschneidenToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Cut();
		}

		private void KopierenToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Copy();
		}

		private void EinfügenToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			GetActiveFRM().CodeBox1.Paste();
		}

		/// <summary>
		/// Menu version of the syntax check. It uses the same tmp___ copy and deletes it, but
		/// compiles without the temporary flag.
		/// </summary>
		private void SyntaxCheckToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			string ts = null;
			if (GetActiveFRM().Filename.Length > 0) {
				ts = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + "tmp___" + GetActiveFRM().Filename + ".sci";
				GetActiveFRM().Speichern(ts);
				Compilieren(ts);
				if (System.IO.File.Exists(ts)) {
					System.IO.File.Delete(ts);
				}
			}
		}

		private void ToolStripMenuItem2_Click(System.Object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// These menu items do not check themselves, so each option handler flips Checked by hand,
		/// stores the value in GlobalFile and writes the settings file. Turning auto format on also
		/// formats the active script at once.
		/// </summary>
		private void chk_AutoFormat_verwenden_script_Click(System.Object sender, System.EventArgs e)
		{
			chk_AutoFormat_verwenden_script.Checked = !chk_AutoFormat_verwenden_script.Checked;
			GlobalFile.Script_use_AutoFormat = chk_AutoFormat_verwenden_script.Checked;
			ScriptEditor_Einstellungen_speichern();
			if (chk_AutoFormat_verwenden_script.Checked == true) {
				GetActiveFRM().CodeBox1.BlockFormat();
			}
		}

		/// <summary>
		/// Turning global names on refreshes the variable names of the active script.
		/// </summary>
		private void chk_GlobalNamen_verwenden_Click(System.Object sender, System.EventArgs e)
		{
			chk_GlobalNamen_verwenden.Checked = !chk_GlobalNamen_verwenden.Checked;
			GlobalFile.Script_use_GlobalNames = chk_GlobalNamen_verwenden.Checked;
			ScriptEditor_Einstellungen_speichern();
			if (GlobalFile.Script_use_GlobalNames)
				GetActiveFRM().FillVarNames();
		}

		private void chk_Intellisense_verwenden_SCRIPT_Click(System.Object sender, System.EventArgs e)
		{
			chk_Intellisense_verwenden_SCRIPT.Checked = !chk_Intellisense_verwenden_SCRIPT.Checked;
			GlobalFile.Script_use_Intellisense = chk_Intellisense_verwenden_SCRIPT.Checked;
			ScriptEditor_Einstellungen_speichern();
			if (GlobalFile.Script_use_Intellisense)
				GetActiveFRM().FillVarNames();
		}

		private void chk_AutoCompleter_verwenden_script_Click(System.Object sender, System.EventArgs e)
		{
			chk_AutoCompleter_verwenden_script.Checked = !chk_AutoCompleter_verwenden_script.Checked;
			ScriptEditor_Einstellungen_speichern();
			GlobalFile.Script_use_AutoCompleter = chk_AutoCompleter_verwenden_script.Checked;
		}

		/// <summary>
		/// Tracks the active tab: its form becomes ScriptClient on the instance from getInstance,
		/// and the toolbar is refreshed. With no active document, nothing changes.
		/// </summary>
		private void dockPanel_ActiveDocumentChanged(object sender, System.EventArgs e)
		{
			SCRIPT_FRM frm = SCRIPT_FRM.getInstance();
			IDockContent IDC = dockPanel.ActiveDocument;
			if (IDC != null) {
				SCRIPT_FRM_SCRIPT_CLIENT A = (SCRIPT_FRM_SCRIPT_CLIENT)IDC.DockHandler.Form;
				frm.ScriptClient = A;
				ModusSetzen();
			}
		}

		/// <summary>
		/// Asks for a left and then a right file and starts winmergeu.exe with both paths quoted.
		/// Cancelling either dialog stops there.
		/// </summary>
		private void FrmScriptEditorMainScriptDifferenceToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			if (File.Exists(GlobalFile.AppPath + "winmergeu.exe") == true) {
				OpenFileDialog1.ShowReadOnly = true;
				OpenFileDialog1.Filter = "Lannetec Scripts|*.sci|All Files|*.*";
				OpenFileDialog1.FilterIndex = 0;
				OpenFileDialog1.Title = GlobalFile.Language.GetString("*frmScriptEditor_Main_ScriptDifference_LEFT");
				OpenFileDialog1.FileName = "";
				OpenFileDialog1.CheckFileExists = true;
				OpenFileDialog1.Multiselect = false;
				OpenFileDialog1.InitialDirectory = GlobalFile.glbProject.Path;
				if (OpenFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
					string F1 = OpenFileDialog1.FileName;
					OpenFileDialog1.Title = GlobalFile.Language.GetString("*frmScriptEditor_Main_ScriptDifference_Right");
					if (OpenFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
						string F2 = OpenFileDialog1.FileName;
						if (File.Exists(F1) && File.Exists(F2)) {
							Process p = new Process();
							p.StartInfo.FileName = GlobalFile.AppPath + "winmergeu.exe";
							p.StartInfo.Arguments = "\"" + F1 + "\" \"" + F2 + "\"";
							p.StartInfo.UseShellExecute = true;
							p.StartInfo.RedirectStandardOutput = false;
							p.Start();
						}
					}
				}
			} else {
				Interaction.MsgBox(GlobalFile.AppPath + "winmergeu.exe" + "\r\n" + "not found !", MsgBoxStyle.OkOnly);
			}
		}

		/// <summary>
		/// Copies a chosen .sci file into the project folder, then opens the selection dialog
		/// through laden. If a file with that name already exists, an overwrite dialog offers
		/// overwrite (Yes), rename (Ignore) or cancel.
		/// </summary>
		private void ImportierenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			OpenFileDialog1.ShowReadOnly = true;
			OpenFileDialog1.Filter = "Lannetec Scripts|*.sci";
			OpenFileDialog1.FilterIndex = 0;
			OpenFileDialog1.Title = GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Import");
			OpenFileDialog1.FileName = "";
			OpenFileDialog1.CheckFileExists = true;
			OpenFileDialog1.Multiselect = false;
			OpenFileDialog1.InitialDirectory = GlobalFile.glbProject.Path;
			if (OpenFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
				string newF = OpenFileDialog1.FileName;
				if (!System.IO.File.Exists(newF)) {
					return;
				}
				if (System.IO.File.Exists(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + OpenFileDialog1.SafeFileName)) {
					while (true) {
						// The all-yes button is relabelled Rename. An Ignore result leads to the
						// rename branch below; any other result except Yes ends the import.
						frmOverwriteDialog frm = new frmOverwriteDialog("IMPORT " + OpenFileDialog1.SafeFileName, GlobalFile.Language.GetString("*OverwriteNotificationFile").Replace("XXX", OpenFileDialog1.SafeFileName));
						frm.btnYesAll.Visible = true;
						frm.btnYesAll.Text = GlobalFile.Language.GetString("*Rename");
						frm.btnNoAll.Visible = false;
						System.Windows.Forms.DialogResult toret = frm.ShowDialog();
						frm.Dispose();
						frm = null;
						if (toret == System.Windows.Forms.DialogResult.Yes) {
							try {
								File.Copy(OpenFileDialog1.FileName, GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + OpenFileDialog1.SafeFileName, true);
								laden();
							} catch (Exception ex) {
								Interaction.MsgBox("error importing file " + OpenFileDialog1.FileName + "\r\n\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
							}
							return;
						}
						if (toret != System.Windows.Forms.DialogResult.Ignore) {
							return;
						}
						try {
							// Suggests the base name plus "1", so Pump.sci gives Pump1. If the
							// entered name is also taken, the loop shows the overwrite dialog
							// again.
							string newR = Path.GetFileNameWithoutExtension(OpenFileDialog1.SafeFileName) + "1";
							newR = Interaction.InputBox(GlobalFile.Language.GetString("*frmScriptEditor_Main_lblName"), "", newR);
							newR = newR + ".sci";
							if (!File.Exists(GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + newR)) {
								try {
									File.Copy(OpenFileDialog1.FileName, GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + newR);
									laden();
								} catch (Exception ex) {
									Interaction.MsgBox("error importing file " + OpenFileDialog1.FileName + "\r\n\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
								}
								return;
							}
						} catch (Exception ex) {
							Interaction.MsgBox("error importing file " + OpenFileDialog1.FileName + "\r\n\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
							return;
						}
					}
				} else {
					try {
						File.Copy(OpenFileDialog1.FileName, GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + OpenFileDialog1.SafeFileName);
						laden();
					} catch (Exception) {
					}
				}
			}
		}

		/// <summary>
		/// Edits the run condition of the active script in a modal dialog. The string fields are
		/// converted to integers for the dialog and written back as strings on OK, which also marks
		/// the script as changed so the next save stores it.
		/// </summary>
		public void Bedingung_Ändern()
		{
			if (GetActiveFRM() != null) {
				SCRIPT_FRM_VDF_BEDINGUNG frm = new SCRIPT_FRM_VDF_BEDINGUNG();
				frm.GR = Conversions.ToInteger(GetActiveFRM().BedingungStringGR);
				frm.PV = Conversions.ToInteger(GetActiveFRM().BedingungStringpv);
				frm.Offset = Conversions.ToInteger(GetActiveFRM().BedingungStringoff);
				frm.Modus = Conversions.ToInteger(GetActiveFRM().Bedingung);
				frm.GlobalName = GetActiveFRM().BedingungName;
				frm.anzeige();
				System.Windows.Forms.DialogResult ret = frm.ShowDialog();
				if (ret == System.Windows.Forms.DialogResult.OK) {
					GetActiveFRM().BedingungStringGR = frm.GR.ToString();
					GetActiveFRM().BedingungStringpv = frm.PV.ToString();
					GetActiveFRM().BedingungStringoff = frm.Offset.ToString();
					GetActiveFRM().Bedingung = frm.Modus.ToString();
					GetActiveFRM().BedingungName = frm.GlobalName;
					GetActiveFRM().CodeBox1.HasChanged = true;
					ModusSetzen();
				}
			}
		}

		private void BedingungToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			Bedingung_Ändern();
		}

		private void ToolStripButton1_Click_1(System.Object sender, System.EventArgs e)
		{
			Bedingung_Ändern();
		}

		private void LannetecHilfeAufrufenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GlobalFile.CallHelp(this.ParentForm, 7400);
		}

		/// <summary>
		/// Converts the combo index to milliseconds: index 5 gives "5000" and index 0 gives "0".
		/// Only a value that differs from the stored Timeout is written and marks the script
		/// changed, so choosing the current value again leaves the script untouched.
		/// </summary>
		private void Time_ComboBox1_Click()
		{
			if (GetActiveFRM() != null) {
				int Selected = ToolStripComboBox1.SelectedIndex;
				string Zeit = GetActiveFRM().Timeout;
				string Neuezeit = "";
				if (Selected < 1) {
					Neuezeit = "0";
				} else {
					int iNzt = Selected * 1000;
					Neuezeit = iNzt.ToString();
				}
				if (Operators.CompareString(Zeit, Neuezeit, false) != 0) {
					GetActiveFRM().Timeout = Neuezeit;
					GetActiveFRM().CodeBox1.HasChanged = true;
					ModusSetzen();
				}
			}
		}

		private void ToolStripComboBox1_SelectedIndexChanged(System.Object sender, System.EventArgs e)
		{
			Time_ComboBox1_Click();
		}

		private void FrmScriptEditorMainhelpCommandsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			GlobalFile.CallHelp(this.ParentForm, 15000);
		}

		/// <summary>
		/// Refits the status label to the form. The full message kept in the tooltip is put back,
		/// then shortened one character at a time until its measured width fits Width - 60 pixels,
		/// for example 1240 px on a 1300 px form. It runs after each compile error and each resize.
		/// </summary>
		private void AdjustTooStripLabel()
		{
			string L = ToolStripStatusLabel2.ToolTipText;
			if (L.Length > 0) {
				int Breite = this.Width - 60;
				this.ToolStripStatusLabel2.Text = this.ToolStripStatusLabel2.ToolTipText;
				this.ToolStripStatusLabel2.Invalidate();
				SizeF Size = new SizeF(0, 0);
				var Fonty = ToolStripStatusLabel2.Font;
				Size = System.Windows.Forms.TextRenderer.MeasureText(L,Fonty);
				if (Size.Width > Breite) {
					while (Size.Width > Breite) {
						L = Strings.Left(L, L.Length - 1);
						Size = System.Windows.Forms.TextRenderer.MeasureText(L, Fonty);
					}
					if (L.Length > 0) {
						this.ToolStripStatusLabel2.Text = L;
					}
				}
			}
		}

		private void SCRIPT_FRM_ResizeEnd(object sender, EventArgs e)
		{
			AdjustTooStripLabel();
		}

		/// <summary>
		/// Undoes when possible and otherwise redoes, so repeated use toggles the last change.
		/// </summary>
		private void RückgängigToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			if (GetActiveFRM().CodeBox1.RTF.CanUndo) {
				GetActiveFRM().CodeBox1.RTF.Undo();
			} else {
				GetActiveFRM().CodeBox1.RTF.Redo();
			}
		}

		private void FrmScriptEditorMainredoToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			if (GetActiveFRM().CodeBox1.RTF.CanRedo) {
				GetActiveFRM().CodeBox1.RTF.Redo();
			}
		}

		private void BlockFormatToolStripButton_Click(System.Object sender, System.EventArgs e)
		{
			try {
				GetActiveFRM().CodeBox1.BlockFormat();
			} catch (Exception) {
			}
		}

		private void Timer1_Tick(object sender, EventArgs e)
		{
			ZeitlichChecken();
		}

		/// <summary>
		/// Walks the documents backwards because each Close removes a tab from Contents, which
		/// would shift the indexes of a forward loop.
		/// </summary>
		private void FrmScriptEditorCloseallTabsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{

			for (int i = dockPanel.Contents.Count - 1; i >= 0; i += -1) {
				Form frm = (Form)dockPanel.Contents[i];
				if (frm is SCRIPT_FRM_SCRIPT_CLIENT) {
					((SCRIPT_FRM_SCRIPT_CLIENT)frm).Close();
				}
			}
		}

		/// <summary>
		/// Same update as for a changed active document, so switching panes also refreshes the
		/// toolbar.
		/// </summary>
		private void dockPanel_ActivePaneChanged(object sender, System.EventArgs e)
		{
			SCRIPT_FRM frm = SCRIPT_FRM.getInstance();
			IDockContent IDC = dockPanel.ActiveDocument;
			if (IDC != null) {
				SCRIPT_FRM_SCRIPT_CLIENT A = (SCRIPT_FRM_SCRIPT_CLIENT)IDC.DockHandler.Form;
				frm.ScriptClient = A;
				ModusSetzen();
			}
		}

		/// <summary>
		/// Saves and then compiles again; Speichern has already compiled once when the script has a
		/// name.
		/// </summary>
		private void FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			Speichern();
			Compilieren();
		}
	}
}
