using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Der Aufbau des Dialogs, den keine Datei der Klasse hält: jedes Steuerelement, das die Teile
	/// deklarieren, entsteht unter seinem Namen (die Setter der Deklarationen hängen seine Ereignisse
	/// an); je Seite stehen die Gruppen untereinander, in ihnen die Steuerelemente zeilenweise ("|"
	/// beginnt eine neue Zeile). Die Texte sind die Schlüssel, unter denen der Ausdruck (frmPrint)
	/// dieselben Einstellungen nennt, sonst "frmProjektEigenschaften_" und der Name.
	/// </summary>
	public partial class frmProjektEigenschaften
	{
		public frmProjektEigenschaften()
		{
			FormClosing += frmProjektEigenschaften_FormClosing;
			HelpRequested += frmProjektEigenschaften_HelpRequested;
			KeyUp += frmProjektEigenschaften_KeyUp;
			Load += frmProjektEigenschaften_Load;
			InitializeComponent();
		}

		private static readonly string[,] Texte =
		{
			{ "Label8", "Project_Properties_Projekt_Info_Bezeichnung" }, { "Label9", "Project_Properties_Projekt_Info_Firma" }, { "Label10", "Project_Properties_Projekt_Info_Sitz" }, { "Label11", "Project_Properties_Projekt_Info_Name" },
			{ "lblStartbild", "Project_Properties_Startbild" }, { "lblCALROZOTakt", "Project_Properties_System_Takt" }, { "lblTempOrdner", "Project_Properties_TempOrdner" }, { "lblSprachsteuerung", "Project_Properties_Sprachsteuerung" },
			{ "chkSprachUmschaltung", "Project_Properties_Sprachumschaltung_Aktiv" }, { "chkWindowMode", "Project_Properties_WindowMode" }, { "chkSaveVDF", "Project_Properties_SaveVDF_Aktiv" }, { "chkVDFRemanent", "Project_Properties_VDF_Remanent_Aktiv" },
			{ "chkInvalidOnlineValues", "Project_Properties_InvalidOnlineValues" }, { "chkHardCopy", "Project_Properties_BildschirmHardcopy_Aktiv" }, { "chkMehrfachInstanzen", "Project_Properties_Mehrfachinstanzen_Aktiv" },
			{ "chkWinSperren", "Project_Properties_WinSystemSperren_Aktiv" }, { "chkInfoTexte", "Project_Properties_InfoTexte_Aktiv" }, { "chkSymbolsUnload", "Project_Properties_SymbolsUnload_Aktiv" }, { "chkAdminTool", "Project_Properties_AdminTool_Aktiv" },
			{ "chkSprachEingabe", "Project_Properties_SpeechRecognition" }, { "chkIdleBlocker", "Project_Properties_IdleBlocker" }, { "chkPasswortVerwaltung", "Project_Properties_Passwortverwaltung_Aktiv" }, { "chkRezeptur", "Project_Properties_Rezeptur_Aktiv" },
			{ "chkProtokollierung", "Project_Properties_Protokollierung_Aktiv" }, { "chkMeldeSystem", "Project_Properties_Meldesystem_Aktiv" }, { "chkScriptEngine", "Project_Properties_ScriptEngine_Aktiv" }, { "chkFB", "Project_Properties_FB_Aktiv" },
			{ "Label4", "Project_Properties_Projekt_Zeit_Tag_Monat" }, { "Label12", "Project_Properties_Projekt_Zeit_Stunde_Minute" }, { "rdbVDFToRemote", "Project_Properties_Projekt_Zeit_VDF_Remote" }, { "rdbRemoteToVDF", "Project_Properties_Projekt_Zeit_Remote_VDF" },
			{ "Label17", "Project_Properties_Projekt_Log_ordner" }, { "chkBedienerLog", "Project_Properties_Projekt_Log_Bediener" }, { "chkSystemLog", "Project_Properties_Projekt_Log_System" }, { "rdbLOGMGD", "Project_Properties_Projekt_Log_MGD" },
			{ "chkStatusLeiste", "Project_Properties_Projekt_Statusleiste_Klein" }, { "lblShortCut", "Project_Properties_Projekt_Statusleiste_shortcut" }, { "Label2", "Project_Properties_Steuerwort_BildNR" }, { "Label5", "Project_Properties_Steuerwort_RemoteBild" },
			{ "Label7", "Project_Properties_Steuerwort_FeldNR" }, { "Label18", "Project_Properties_Steuerwort_SystemTimer" }, { "Label21", "Project_Properties_Steuerwort_VDFRefresh" }, { "Label23", "Project_Properties_Steuerwort_SystemEreignisse" },
			{ "Label1", "Project_Properties_Steuerwort_Layer" }, { "Label19_0", "Project_Properties_Passwort" }, { "chkBerechtigungen", "Project_Properties_PasswortBerechtigungen" }, { "TabPage7", "Project_Properties_TabCALROZO" }, { "btnOK", "btnOK" }, { "Button2", "btnCancel" }
		};

		private void InitializeComponent()
		{
			foreach (PropertyInfo p in typeof(frmProjektEigenschaften).GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
			{
				if (!(typeof(Control).IsAssignableFrom(p.PropertyType) || typeof(DataGridViewColumn).IsAssignableFrom(p.PropertyType)) || !p.CanWrite) continue;
				object c = Activator.CreateInstance(p.PropertyType);
				string text = "*frmProjektEigenschaften_" + p.Name;
				for (int i = 0; i < Texte.GetLength(0); i++)
					if (Texte[i, 0] == p.Name) text = "*" + Texte[i, 1];
				if (c is Control k)
				{
					k.Name = p.Name;
					// übersetzt hier: die Übersetzung in Load reicht nicht so tief
					k.Text = k is TextBox || k is ComboBox || k is NumericUpDown || k is Panel && !(k is TabPage) ? string.Empty : GlobalFile.Language.GetString(text);
					k.AutoSize = k is Label || k is CheckBox || k is RadioButton || k is Button;
				}
				else if (c is DataGridViewColumn s)
				{
					s.Name = p.Name;
					s.HeaderText = GlobalFile.Language.GetString(text);
					s.Width = 200;
				}
				p.SetValue(this, c);
			}
			txtResolutionX.Width = txtResolutionY.Width = 50;
			nudCALROZOTakt.Maximum = 999;
			nudIdleTime.Maximum = 255;
			txtSysPass.UseSystemPasswordChar = true;
			// Schnittstelle und Geschwindigkeit des SMS-Modems (LORBEVEX.INI); ohne Angabe wählt loadMessagingSettings die fünfte, 9600 wie die Laufzeit
			for (int n = 1; n <= 16; n++) cmbCOM.Items.Add("COM" + n);
			cmbSpeed.Items.AddRange(new object[] { "300", "1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200" });
			dgvFonts.Columns.AddRange(new DataGridViewColumn[] { clmSchrift, clmActive });
			dgvFonts.Size = new Size(440, 220);
			dgvFonts.AllowUserToAddRows = false;

			Seite(tabProjectInfo, "Frame1: Label8 txtBez | Label9 txtFirma | Label10 txtSitz | Label11 txtName", "grpProjectInfo: lblZielsystem cmbZielsysteme | lblResolution txtResolutionX Label35 txtResolutionY | lblStyle cmbStyle btnStyle | txtChangeLog");
			Seite(TabPage1, "grpGeneral: lblStartbild cmbStartBild | lblIdle1 cmbIdlePicture lblIdle2 nudIdleTime | lblCALROZOTakt nudCALROZOTakt | lblTempOrdner txtTempOrdner btnTempOrdner | lblSprachen nudSprachen | chkSprachUmschaltung | lblSprachsteuerung cmdSprache");
			Seite(TabPage2, "grpFunctions: chkPasswortVerwaltung chkRezeptur | chkProtokollierung chkMeldeSystem | chkHardCopy chkScriptEngine | chkFB chkAdminTool | chkInfoTexte chkInfoTextePlusGlobalNamen | chkSprachEingabe btnSprachEingabe",
				"grpOptions: chkWinSperren chkMehrfachInstanzen | chkSaveVDF chkVDFRemanent | chkSymbolsUnload chkEingabeRahmen | chkHideMouse chkWindowMode | chkInvalidOnlineValues chkLogoutUser | chkIdleBlocker chkMenueInActive | chkOhneStatusleiste chkStatusLeiste | lblShortCut btnShortCut");
			Seite(TabPage3, "Frame5: Label2 chkBildToVDF lblBildToVDF | Label5 chkRemoteBild lblRemoteBild | Label7 chkFeldNrVDF lblFeldNrVDF | Label18 chkSysTimerVDF lblSysTimerVDF | Label21 chkVDFRefresh lblVDFRefresh | Label23 chkSysEvents lblSysEvents | Label1 chkLayer lblLayer",
				"Frame2: Label4 chkTagMonat lblTagMonat | Label12 chkStundeMinute lblStundeMinute | rdbVDFToRemote rdbRemoteToVDF");
			Seite(TabPage4, "Frame4: chkSystemLog chkBedienerLog | Label17 txtLogOrdner Button1 | rdbLOGASCII rdbLOGMGD rdbLOGDBConnection cmbSysLogDB");
			Seite(TabPage5, "Panel1: Label19_0 txtSysPass chkHide | lblPwdSafety prgPasswordStrength lblSafety | chkBerechtigungen");
			Seite(TabPage6, "Panel2: dgvFonts | btnSpracheFontKopieren");
			Seite(TabPage7, "grpCALROZOSettings: lblCALROZOVersion | rdbCALROZODotNetPro rdbCALROZODotNetCompactPlus rdbCALROZODotNetServer | rdbCALROZODotNetLight rdbCALROZODotNet_EMBEDDED_C | txtCALROZOProperties");
			txtCALROZOProperties.Multiline = true;
			txtCALROZOProperties.Size = new Size(440, 160);
			Seite(tabLORBEVEX, "grpEMAIL: lblSMTPServer txtSMTPServer chkESMTP chkUseSSL | lblPOPServer txtPOPServer | lblPOPUser txtPOPUser lblPOPPass txtPOPPass | lblSender txtSender | lblSubject txtSubject | lblMaxTriesEMAIL nudMaxTriesEMAIL",
				"grpSMS: lblModem txtModem | lblCOM cmbCOM lblSpeed cmbSpeed | lblDialSeq txtDialSeq chkNebenstelle txtNebenstelle | lblHangUp txtHangUp | lblServer txtServer | lblmaxTriesSMS nudMaxTriesSMS",
				"GroupBox2: frmOption_chk_GSM_Receive Btn_GSM_Liste | Label37 txtGSM_MODEM_Port Label27 txtGSM_MODEM_Address | Label29 txtGSM_MODEM_Init1 Label30 txtGSM_MODEM_Init2 | Label31 txtGSM_MODEM_Dial Label32 txtGSM_MODEM_HangUp | Label34 txtGSM_MODEM_field_intensity | frmOption_chk_GSM_Check4Balance Label33 txtGSM_MODEM_Credit_Balance | Label36 txtGSM_MODEM_confirmation");

			TabControl1.Dock = DockStyle.Fill;
			TabControl1.TabPages.AddRange(new[] { tabProjectInfo, TabPage1, TabPage2, TabPage3, TabPage4, TabPage5, TabPage6, TabPage7, tabLORBEVEX });
			FlowLayoutPanel unten = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
			unten.Controls.AddRange(new Control[] { Button2, btnOK });
			Controls.Add(TabControl1);
			Controls.Add(unten);
			Text = "*frmProjektEigenschaften";
			ClientSize = new Size(720, 560);
			StartPosition = FormStartPosition.CenterParent;
			KeyPreview = true;
			AcceptButton = btnOK;
		}

		// Eine Seite: ihre Gruppen untereinander; je Gruppe "Name: Zeile | Zeile", eine Zeile die Namen ihrer Steuerelemente.
		private void Seite(TabPage seite, params string[] gruppen)
		{
			FlowLayoutPanel spalte = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
			foreach (string gruppe in gruppen)
			{
				int i = gruppe.IndexOf(':');
				Control rahmen = (Control)GetType().GetProperty(gruppe.Substring(0, i), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).GetValue(this);
				rahmen.AutoSize = true;
				FlowLayoutPanel zeilen = new FlowLayoutPanel { Location = new Point(6, 18), AutoSize = true, WrapContents = true, MaximumSize = new Size(660, 0) };
				foreach (string zeile in gruppe.Substring(i + 1).Split('|'))
				{
					Control letztes = null;
					foreach (string name in zeile.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
					{
						letztes = (Control)GetType().GetProperty(name, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).GetValue(this);
						zeilen.Controls.Add(letztes);
					}
					zeilen.SetFlowBreak(letztes, true);
				}
				rahmen.Controls.Add(zeilen);
				spalte.Controls.Add(rahmen);
			}
			seite.Controls.Add(spalte);
		}
	}
}
