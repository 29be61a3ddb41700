/*
 * Moves the project between Projekt_Type and its files: the fixed-layout .Prj byte image,
 * Channels256.bin, MeldeBer, VDF.bin, and the text files in the project folder. LoadProject reads
 * the .Prj first, then the channel, alias, rights, MeldeBer, database, VDF, text, picture and
 * field files, and finally refreshes the main form. SaveProject writes these back and clears the
 * change flag, while Channels256.bin is written by SaveProjectDotNet. Loading and saving share the
 * byte helpers Text, SchreibText, SchreibI, Bits, LiesPV and SchreibPV, so every field goes to the
 * same offset in both directions. Datei caches one folder listing in m_DateiListe, and LoadProject
 * resets it before it starts.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace ValvoTra
{
	/// <summary>
	/// Projekt laden und speichern, in den Dateien, die die Laufzeit liest (ModGlobal LoadProject):
	/// die .Prj-Datei neben dem Projektordner (feste Byte-Stellen), im Ordner MeldeBer,
	/// DBConnections.xml, Channels256.bin, VDF.bin mit VDF_Globalnamen.txt und VDF_Gruppennamen.txt,
	/// Feldtexte.txt, Infotexte.txt, Meldetexte.TXT, ChannelsAlias.txt, VREBEZ.TXT, PictureNames.TXT, Container.txt und je Bild FeldBnnn.
	/// </summary>
	internal static partial class GlobalFile
	{
		/// <summary>
		/// Size of the .Prj byte image. The last block, RemoteZusatz for ten channels, starts at
		/// 2899 and ends at 2899 + 10 * 60 = 3499.
		/// </summary>
		private const int PrjLänge = 3499;
		/// <summary>
		/// One group holds 256 bytes each of type, coupling and station, the low data-area bytes,
		/// and 512 for offsets. Then come 256 each for the count byte, mode and interval, 512 for
		/// defaults, 512 for the data-area high bytes and 512 for the count words: 3840 in all.
		/// </summary>
		private const int VDFGruppeLänge = 3840;

		public static bool LoadProject(ref Projekt_Type p)
		{
			try
			{
				// A missing file returns false without a message.
				if (!File.Exists(p.Filename)) return false;
				// Clearing the cached folder makes Datei list the project folder again.
				m_DateiOrdner = null;
				if (p.Path.Length > 0) SymbolPath = Path.Combine(p.Path, "VISSYMBO") + Path.DirectorySeparatorChar;
				byte[] d = File.ReadAllBytes(p.Filename);
				// Padding with zeros lets shorter files load, with the absent fields read as 0.
				if (d.Length < PrjLänge) Array.Resize(ref d, PrjLänge);
				// The start picture is stored zero-based: byte 4 gives picture 5, and SaveProject
				// subtracts one again.
				p.Startbild = d[0] + 1;
				// Byte 1 packs seven server flags from bit 0 (TCP/IP) to bit 6 (BACnet). For
				// example, 0x05 switches on the TCP/IP and Modbus servers.
				p.TCPIP_Server = (byte)(d[1] & 1);
				p.IsoServer = (byte)((d[1] & 2) >> 1);
				p.Modbusserver = (byte)((d[1] & 4) >> 2);
				p.SNMPServer = (byte)((d[1] & 8) >> 3);
				p.SNMPTrapServer = (byte)((d[1] & 16) >> 4);
				p.SCServer = (byte)((d[1] & 32) >> 5);
				p.BACNETServer = (byte)((d[1] & 64) >> 6);
				p.SprachUmSchaltung = d[2];
				p.Sprache_PV = LiesPV(d, 3, 4, 5, 6);
				p.PasswortVerwaltung = d[8];
				// Nine passwords of 12 bytes each fill 159 through 266, with NULs and trailing
				// spaces removed.
				for (int i = 0; i <= 8; i++) p.PassWort[i] = Encoding.Default.GetString(d, 159 + i * 12, 12).TrimEnd('\0', ' ');
				p.Rezept = d[69];
				p.Proto = d[70];
				p.Melde = d[71];
				p.Hardcopy = d[72];
				p.TagMon = LiesPV(d, 73, 74, 75, 76);
				p.StdMin = LiesPV(d, 78, 79, 80, 81);
				p.LOG_Kat = Text(d, 83, 60);
				p.Sys_LOG = d[143];
				p.Bedien_LOG = d[144];
				p.BildNr_PV = LiesPV(d, 145, 146, 147, 148);
				p.RemoteBildNr_PV = LiesPV(d, 150, 151, 152, 153);
				// FeldNR_PV has no offset byte (-1 is passed). Its bit count is the single byte
				// 158, not a 16-bit value.
				p.FeldNR_PV = LiesPV(d, 155, 156, 157, -1);
				p.FeldNR_PV.BitAnzahl = d[158];
				p.Info_Bezeichnung = Text(d, 267, 60);
				p.Info_Firma = Text(d, 327, 60);
				p.Info_Sitz = Text(d, 387, 60);
				p.Info_Name = Text(d, 447, 60);
				p.Systemtakt = B2I(d[507], d[508]);
				p.VDFSichern = d[509];
				p.SymboleEntladen = (byte)B2I(d[511], d[512]);
				p.MeldeStatistikTexteStart = B2I(d[513], d[514]);
				p.OhneStatusleiste = d[518];
				p.KleineStatusleiste = d[519];
				p.Zeit_VDF_REMOTE = d[520];
				p.Rezept_Aktualisieren = d[521];
				p.WinMenüSperren = d[522];
				p.Scripte = d[524];
				Array.Copy(d, 525, p.Rezept1, 0, 16);
				Array.Copy(d, 541, p.Rezept2, 0, 16);
				Array.Copy(d, 557, p.Rezept3, 0, 16);
				for (int i = 0; i <= 15; i++)
				{
					p.Rezept4[i] = B2I(d[573 + i * 2], d[574 + i * 2]);
					p.Rezept5[i] = B2I(d[605 + i * 2], d[606 + i * 2]);
				}
				p.RezeptOrdner = Text(d, 637, 60);
				p.Tastenkombination_StatusLeiste = Text(d, 697, 60);
				// "Datum|Editorversion" (935-994), wie die Laufzeit es liest: ab welcher Version die Felder ihre Ausrichtung tragen
				string version = Text(d, 935, 60);
				// Only the text after the first '|' is kept; without a '|' the saved editor
				// version is empty.
				glbSavedEditorVersion = version.Contains("|") ? version.Substring(version.IndexOf('|') + 1) : string.Empty;
				p.Layer_PV = LiesPV(d, 757, 758, -1, -1);
				// Bit 0 of byte 759 means the layer variable uses 16 bits; the other seven bits
				// are separate flags.
				p.Layer_PV.BitAnzahl = (short)((d[759] & 1) != 0 ? 16 : 0);
				p.VDF_GlobalMemory = (byte)((d[759] & 2) >> 1);
				p.VDF_Remanent = (byte)((d[759] & 4) >> 2);
				p.EingaberahmenUnSichtbar = (byte)((d[759] & 8) >> 3);
				p.HideMouse = (byte)((d[759] & 16) >> 4);
				p.WindowMode = (byte)((d[759] & 32) >> 5);
				p.markInvalidOnlineValues = (byte)((d[759] & 64) >> 6);
				p.logoutUser = (byte)((d[759] & 128) >> 7);
				p.useInfoText = d[761];
				p.MehrfachInstanzen = (byte)(d[762] & 1);
				p.FB = (byte)((d[762] & 2) >> 1);
				p.SpeechRecognition = (byte)((d[762] & 4) >> 2);
				p.GSM_Receive = (byte)((d[762] & 8) >> 3);
				p.Idle_Blocker = (byte)((d[762] & 16) >> 4);
				p.MenueInActive = (byte)((d[762] & 32) >> 5);
				Array.Copy(d, 763, p.Protok1, 0, 16);
				// das Steuerwort der Protokollierung (Protok4 der Laufzeit): GR, PV, Offset, Bits je Int16
				p.ProtokollPV = new PVADR(B2I(d[811], d[812]), B2I(d[813], d[814]), B2I(d[815], d[816]), B2I(d[817], d[818]));
				for (int i = 0; i <= 6; i++) p.Protok5[i] = B2I(d[843 + i * 2], d[844 + i * 2]);
				p.Protok6[0] = Encoding.Default.GetString(d, 875, 60);
				p.Protok8[0] = d[999];
				p.LanguageCount = B2I(d[819], d[820]);
				// A stored count of 0 is read as three languages.
				if (p.LanguageCount == 0) p.LanguageCount = 3;
				p.idlePictureNr = d[821];
				p.idlePictureTime = d[822];
				// Each of these addresses is spread across blocks: group bytes from 1001, PV bytes
				// from 1017, offset bytes from 1033, and bit-count words from 1049 upward.
				p.MeldeBits_PV = LiesPV(d, 1001, 1017, 1033, 1049);
				p.MeldeQuittierung_PV = LiesPV(d, 1002, 1018, 1034, 1051);
				p.MeldeRückmeldung_PV = LiesPV(d, 1003, 1019, 1035, 1053);
				p.MeldeSammelMeldung_PV = LiesPV(d, 1004, 1020, 1036, 1055);
				p.MeldeBildMeldung_PV = LiesPV(d, 1005, 1021, 1037, 1057);
				p.MeldeAkustikMeldung_PV = LiesPV(d, 1006, 1022, 1038, 1059);
				p.MeldeFernSammelquittierung_PV = LiesPV(d, 1009, 1025, 1041, 1065);
				p.Systemereignisse_PV = LiesPV(d, 1014, 1030, 1046, 1075);
				p.VDF_Auffrischen_PV = LiesPV(d, 1015, 1031, 1047, 1077);
				p.SystemTimer_PV = LiesPV(d, 1016, 1032, 1048, 1079);
				p.useHTML = d[1023];
				p.useAdminTool = d[1024];
				p.MeldeSprache = d[1039];
				p.MeldeArchiv = Text(d, 1113, 60);
				p.MeldeSammelVon = B2I(d[1233], d[1234]);
				p.MeldeSammelBis = B2I(d[1235], d[1236]);
				p.MeldeProtoDatei = d[1237];
				p.MeldeProtoDrucker = d[1238];
				for (int k = 0; k <= 9; k++)
				{
					// The channel words are interleaved: word w of channel k is at 1239 + k*2 +
					// w*20. For example, channel 2, word 3 is at 1303. The block covers 1239 to
					// 1638.
					for (int w = 0; w <= 19; w++) p.Kanal[k, w] = B2I(d[1239 + k * 2 + w * 20], d[1240 + k * 2 + w * 20]);
					p.RemoteName[k] = Text(d, 1699 + k * 60, 60);
					p.RemotePort[k] = Text(d, 2299 + k * 60, 60);
					p.RemoteZusatz[k] = Text(d, 2899 + k * 60, 60);
				}
				// The alarm folder sits between the channel words and the remote names, at 1639 to
				// 1698.
				p.Meldeordner = Text(d, 1639, 60);

				// Kanäle über zehn aus Channels256.bin (je Kanal 40 Byte, dann Namen, Ports, Zusätze zu 60 Byte)
				string kanaldatei = Path.Combine(p.Path, "Channels256.bin");
				if (File.Exists(kanaldatei))
				{
					byte[] c = File.ReadAllBytes(kanaldatei);
					// Each channel takes 220 bytes: 40 for its 20 words and 60 each for name, port
					// and extra. A file of 220 * 257 bytes therefore holds 257 channels, with
					// names starting at 257 * 40.
					int anzahl = c.Length / 220;
					// When this file exists, its channels overwrite the first ten read from the
					// .Prj, up to MaxKanäle + 1 channels.
					for (int k = 0; k < Math.Min(anzahl, Projekt_Type.MaxKanäle + 1); k++)
					{
						for (int w = 0; w <= 19; w++) p.Kanal[k, w] = B2I(c[k * 40 + w * 2], c[k * 40 + w * 2 + 1]);
						p.RemoteName[k] = Text(c, anzahl * 40 + k * 60, 60);
						p.RemotePort[k] = Text(c, anzahl * 100 + k * 60, 60);
						p.RemoteZusatz[k] = Text(c, anzahl * 160 + k * 60, 60);
					}
				}

				// Kanalnamen "Kanal:Name" (load_ChannelAliasName der Laufzeit)
				p.Channel_Alias_Names = new string[Projekt_Type.MaxKanäle + 1];
				foreach (string z in Zeilen(Path.Combine(p.Path, "ChannelsAlias.txt")))
				{
					int i = z.IndexOf(':');
					// Lines without ':', with a non-numeric channel number or with one out of
					// range are ignored.
					if (i > 0 && int.TryParse(z.Substring(0, i), out int k) && k >= 0 && k <= Projekt_Type.MaxKanäle) p.Channel_Alias_Names[k] = z.Substring(i + 1);
				}
				// Namen der Berechtigungsstufen 1 bis 32, eine Zeile je Stufe (BenutzerrechteBezeichnungen_Laden der Laufzeit)
				string[] rechte = File.Exists(Path.Combine(p.Path, "VREBEZ.TXT")) ? File.ReadAllLines(Path.Combine(p.Path, "VREBEZ.TXT"), Encoding.Default) : new string[0];
				// Line i becomes Berechtigung[i], and levels without a line get an empty name.
				for (int i = 0; i < p.Berechtigung.Length; i++) p.Berechtigung[i] = i < rechte.Length ? rechte[i] : string.Empty;
				LadeMeldeBer(ref p);
				string dbDatei = Path.Combine(p.Path, "DBConnections.xml");
				// Without the XML file the project gets an empty connection list.
				p.dbConnections = File.Exists(dbDatei) ? DBConnection.LoadConnections(dbDatei) : new List<DBConnection>();
				LadeVDF(ref p);
				// Types 0, 1 and 2 select Feldtexte.txt, Infotexte.txt and Meldetexte.TXT from
				// TextDateien.
				LoadTexte(p.Path, 0, ref p.FieldTextList);
				LoadTexte(p.Path, 1, ref p.InfoTextList);
				LoadTexte(p.Path, 2, ref p.NotificationTextList);

				// Bilder: je Nummer die Bilddatei (BILD_nnn.png, sonst .bmp) und ihr Name aus PictureNames.TXT ("Nummer - 1:Name")
				p.BildNamen = new string[9999];
				p.BildBackgroundPicture = new string[9999];
				foreach (string z in Zeilen(Path.Combine(p.Path, "PictureNames.TXT")))
				{
					int i = z.IndexOf(':');
					// The number in PictureNames.TXT is the zero-based array index, one below the
					// picture number used in file names.
					if (i > 0 && int.TryParse(z.Substring(0, i), out int nr) && nr >= 0 && nr < 9999) p.BildNamen[nr] = z.Substring(i + 1);
				}
				for (int nr = 1; nr <= 9999; nr++)
				{
					// Format(nr, "000") pads to three digits, so picture 7 looks for Bild_007.png
					// and then Bild_007.bmp; picture 1234 stays "1234". Datei matches names in any
					// case.
					string bild = Datei(p.Path, "Bild_" + Microsoft.VisualBasic.Strings.Format(nr, "000") + ".png") ?? Datei(p.Path, "Bild_" + Microsoft.VisualBasic.Strings.Format(nr, "000") + ".bmp");
					if (bild == null) continue;
					p.BildBackgroundPicture[nr - 1] = bild;
					// A picture that has a file but no name gets an empty name, so SaveProject
					// writes it to PictureNames.TXT.
					if (p.BildNamen[nr - 1] == null) p.BildNamen[nr - 1] = string.Empty;
				}
				string[] container = Zeilen(Path.Combine(p.Path, "Container.txt"));
				// The container list keeps at least one entry even when Container.txt is missing
				// or blank.
				p.ContainerNames = container.Length > 0 ? container : new string[1] { string.Empty };
				Layer.LoadFromXML();

				// Felder aller Bilder
				p.fieldProperties = new List<Feld>();
				for (int nr = 1; nr <= 9999; nr++)
				{
					// Fields are loaded only for pictures with a background file and a FeldB file.
					// A missing FeldE file is passed as null.
					if (p.BildBackgroundPicture[nr - 1] == null) continue;
					string feldDatei = Datei(p.Path, "FeldB" + Microsoft.VisualBasic.Strings.Format(nr, "000"));
					if (feldDatei == null) continue;
					string erw = Datei(p.Path, "FeldE" + Microsoft.VisualBasic.Strings.Format(nr, "000"));
					// Felder ab 10000 (10000 + 100 * laufende Nummer) sind die beim Speichern eingefügten Felder
					// der Container (FeldC); hat der Container keine eigenen, bleiben sie Felder des Bildes.
					List<Feld> felder = setFieldProperties(File.ReadAllBytes(feldDatei), erw == null ? null : File.ReadAllBytes(erw), null, nr);
					List<Container> cont = felder.OfType<Container>().OrderBy(f => f.FeldNummer).ToList();
					// A field numbered 10105 belongs to the container at index (10105 - 10000) /
					// 100 = 1, counted in FeldNummer order. It is dropped when that container
					// lists its own fields, and kept as a picture field when there is no such
					// container or its list is empty.
					p.fieldProperties.AddRange(felder.Where(f => f.FeldNummer < 10000 || (f.FeldNummer - 10000) / 100 >= cont.Count || cont[(f.FeldNummer - 10000) / 100].getData().FieldList.Count == 0));
				}
				// der Projektordner des Geräts (SaveProjectDotNet) und die Bausteine des Projekts
				Directory.CreateDirectory(Path.Combine(p.Path, "DotNet"));
				Load_FB_XML_from_Project(p);
				loadWebRemoteSettings(p);
				SetMainTitle();
				// Ein Projekt ist offen: die Menüs werden benutzbar, wie die Edition des Projekts es erlaubt.
				if (frmMain0 != null)
				{
					frmMain0.makeMenuItemsVisible();
					frmMain0.setCALROZOMode();
					frmMain0.SetToolbarItems();
				}
				return true;
			}
			catch (Exception ex)
			{
				// On any exception the error is logged, a message shows the file name, and the
				// result is false. Values already assigned to p stay as loaded.
				WriteToErrorLog(ex.ToString());
				Microsoft.VisualBasic.Interaction.MsgBox(Language.GetString("*ErrorLoadingProject") + "\r\n" + p.Filename + "\r\n" + ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Exclamation);
				return false;
			}
		}

		/// <summary>Schreibt die .Prj-Datei (fremde Bytes bleiben erhalten) und die Textdateien des Projekts.</summary>
		public static void SaveProject(ref Projekt_Type p)
		{
			try
			{
				Directory.CreateDirectory(p.Path);
				// The existing file is read first so bytes that this method does not write keep
				// their values.
				byte[] d = File.Exists(p.Filename) ? File.ReadAllBytes(p.Filename) : new byte[0];
				if (d.Length < PrjLänge) Array.Resize(ref d, PrjLänge);
				// Math.Max keeps start picture 0 from turning into a negative byte.
				d[0] = (byte)Math.Max(0, p.Startbild - 1);
				d[1] = Bits(p.TCPIP_Server, p.IsoServer, p.Modbusserver, p.SNMPServer, p.SNMPTrapServer, p.SCServer, p.BACNETServer);
				d[2] = p.SprachUmSchaltung;
				SchreibPV(d, p.Sprache_PV, 3, 4, 5, 6);
				d[8] = p.PasswortVerwaltung;
				for (int i = 0; i <= 8; i++) SchreibText(d, 159 + i * 12, 12, p.PassWort[i]);
				d[69] = p.Rezept;
				d[70] = p.Proto;
				d[71] = p.Melde;
				d[72] = p.Hardcopy;
				SchreibPV(d, p.TagMon, 73, 74, 75, 76);
				SchreibPV(d, p.StdMin, 78, 79, 80, 81);
				SchreibText(d, 83, 60, p.LOG_Kat);
				d[143] = p.Sys_LOG;
				d[144] = p.Bedien_LOG;
				SchreibPV(d, p.BildNr_PV, 145, 146, 147, 148);
				SchreibPV(d, p.RemoteBildNr_PV, 150, 151, 152, 153);
				SchreibPV(d, p.FeldNR_PV, 155, 156, 157, -1);
				d[158] = (byte)p.FeldNR_PV.BitAnzahl;
				SchreibText(d, 267, 60, p.Info_Bezeichnung);
				SchreibText(d, 327, 60, p.Info_Firma);
				SchreibText(d, 387, 60, p.Info_Sitz);
				SchreibText(d, 447, 60, p.Info_Name);
				SchreibI(d, 507, p.Systemtakt);
				d[509] = p.VDFSichern;
				SchreibI(d, 511, p.SymboleEntladen);
				SchreibI(d, 513, p.MeldeStatistikTexteStart);
				d[518] = p.OhneStatusleiste;
				d[519] = p.KleineStatusleiste;
				d[520] = p.Zeit_VDF_REMOTE;
				d[521] = p.Rezept_Aktualisieren;
				d[522] = p.WinMenüSperren;
				d[524] = (byte)p.Scripte;
				Array.Copy(p.Rezept1, 0, d, 525, 16);
				Array.Copy(p.Rezept2, 0, d, 541, 16);
				Array.Copy(p.Rezept3, 0, d, 557, 16);
				for (int i = 0; i <= 15; i++)
				{
					SchreibI(d, 573 + i * 2, p.Rezept4[i]);
					SchreibI(d, 605 + i * 2, p.Rezept5[i]);
				}
				SchreibText(d, 637, 60, p.RezeptOrdner);
				SchreibText(d, 697, 60, p.Tastenkombination_StatusLeiste);
				SchreibPV(d, p.Layer_PV, 757, 758, -1, -1);
				// Bits: ein Wert ungleich 0 setzt sie (der Eigenschaftendialog speichert 255)
				d[759] = Bits(p.Layer_PV.BitAnzahl, p.VDF_GlobalMemory, p.VDF_Remanent, p.EingaberahmenUnSichtbar, p.HideMouse, p.WindowMode, p.markInvalidOnlineValues, p.logoutUser);
				d[761] = p.useInfoText;
				d[762] = Bits(p.MehrfachInstanzen, p.FB, p.SpeechRecognition, p.GSM_Receive, p.Idle_Blocker, p.MenueInActive);
				Array.Copy(p.Protok1, 0, d, 763, 16);
				// Writes the four protocol-address words in the order LoadProject reads them:
				// group, PV, offset, bit count.
				for (int i = 0; i <= 3; i++) SchreibI(d, 811 + i * 2, new[] { p.ProtokollPV.GR, p.ProtokollPV.PV, p.ProtokollPV.Offset, p.ProtokollPV.BitAnzahl }[i]);
				for (int i = 0; i <= 6; i++) SchreibI(d, 843 + i * 2, p.Protok5[i]);
				SchreibText(d, 875, 60, p.Protok6[0]);
				// Stores today's date, then '|', then the running assembly version; LoadProject
				// keeps only the part after '|'.
				SchreibText(d, 935, 60, DateTime.Now.ToString("dd.MM.yyyy") + "|" + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version);
				d[999] = p.Protok8[0];
				SchreibI(d, 819, p.LanguageCount);
				d[821] = p.idlePictureNr;
				d[822] = p.idlePictureTime;
				SchreibPV(d, p.MeldeBits_PV, 1001, 1017, 1033, 1049);
				SchreibPV(d, p.MeldeQuittierung_PV, 1002, 1018, 1034, 1051);
				SchreibPV(d, p.MeldeRückmeldung_PV, 1003, 1019, 1035, 1053);
				SchreibPV(d, p.MeldeSammelMeldung_PV, 1004, 1020, 1036, 1055);
				SchreibPV(d, p.MeldeBildMeldung_PV, 1005, 1021, 1037, 1057);
				SchreibPV(d, p.MeldeAkustikMeldung_PV, 1006, 1022, 1038, 1059);
				SchreibPV(d, p.MeldeFernSammelquittierung_PV, 1009, 1025, 1041, 1065);
				SchreibPV(d, p.Systemereignisse_PV, 1014, 1030, 1046, 1075);
				SchreibPV(d, p.VDF_Auffrischen_PV, 1015, 1031, 1047, 1077);
				SchreibPV(d, p.SystemTimer_PV, 1016, 1032, 1048, 1079);
				d[1023] = p.useHTML;
				d[1024] = p.useAdminTool;
				d[1039] = (byte)p.MeldeSprache;
				SchreibText(d, 1113, 60, p.MeldeArchiv);
				SchreibI(d, 1233, p.MeldeSammelVon);
				SchreibI(d, 1235, p.MeldeSammelBis);
				d[1237] = p.MeldeProtoDatei;
				d[1238] = p.MeldeProtoDrucker;
				for (int k = 0; k <= 9; k++)
				{
					// Uses the same interleaved layout LoadProject reads, word w of channel k at
					// 1239 + k*2 + w*20.
					for (int w = 0; w <= 19; w++) SchreibI(d, 1239 + k * 2 + w * 20, p.Kanal[k, w]);
					SchreibText(d, 1699 + k * 60, 60, p.RemoteName[k]);
					SchreibText(d, 2299 + k * 60, 60, p.RemotePort[k]);
					SchreibText(d, 2899 + k * 60, 60, p.RemoteZusatz[k]);
				}
				SchreibText(d, 1639, 60, p.Meldeordner);
				// The .Prj is written before the other files, so a failure later leaves it saved
				// while the remaining files are not.
				File.WriteAllBytes(p.Filename, d);
				SpeichereMeldeBer(p);

				List<string> namen = new List<string>();
				for (int i = 0; i < p.BildNamen.Length; i++)
					if (p.BildNamen[i] != null) namen.Add(i + ":" + p.BildNamen[i]);
				File.WriteAllLines(Path.Combine(p.Path, "PictureNames.TXT"), namen, Encoding.Unicode);
				saveContainerNames();
				Layer.SaveAsXML();
				File.WriteAllLines(Path.Combine(p.Path, "VREBEZ.TXT"), p.Berechtigung.Select(b => b ?? string.Empty), Encoding.Default);
				// Only non-empty aliases are written, as "channel:name".
				File.WriteAllLines(Path.Combine(p.Path, "ChannelsAlias.txt"), p.Channel_Alias_Names.Select((n, k) => string.IsNullOrEmpty(n) ? null : k + ":" + n).Where(z => z != null), Encoding.Unicode);
				SchreibTexte(p.Path, TextTypen.FeldTexte, p.FieldTextList);
				SchreibTexte(p.Path, TextTypen.InfoTexte, p.InfoTextList);
				SchreibTexte(p.Path, TextTypen.MeldeTexte, p.NotificationTextList);
				SpeichereVDF(p);
				DBConnection.SaveConnections(Path.Combine(p.Path, "DBConnections.xml"), p.dbConnections);
				// die Bausteine des FB-Managers und von PV verschieben (SaveProjectDotNet gibt FB.XML der Laufzeit)
				Save_FB_XML_to_Project();

				// Arbeitskopien der Bilder (tmpImg: Assistent, Malprogramm, Spiegeln) ersetzen die Bilder des Projekts, die jüngste zuletzt
				string tmpImg = Path.Combine(p.Path, "tmpImg");
				if (Directory.Exists(tmpImg))
				{
					// Copies run oldest first, so when names collide the newest copy wins.
					// VorhandeneDatei keeps the casing of a file already in the project folder.
					foreach (string f in Directory.GetFiles(tmpImg).OrderBy(File.GetLastWriteTimeUtc))
						File.Copy(f, VorhandeneDatei(Path.Combine(p.Path, Path.GetFileName(f))), true);
					// The work folder is removed with all its contents once its files are copied.
					Directory.Delete(tmpImg, true);
				}
				if (p.loadedContainers != null)
					foreach (ContainerData c in p.loadedContainers)
						c.SaveData();

				// Felder je Bild: FELDBnnn und FELDEnnn, wie die Laufzeit sie liest (BildErstellen); ein Bild
				// ohne Felder bekommt leere Dateien, ohne sie baut die Laufzeit das Bild nicht. Auf einen
				// Container folgen seine Felder mit den Nummern 10000 + 100 * laufende Nummer + Feldnummer.
				HashSet<int> mitFeldern = new HashSet<int>(p.fieldProperties.Where(f => f.BildNr > 0 && !f.IsDisposed).Select(f => f.BildNr));
				for (int nr = 1; nr <= p.BildBackgroundPicture.Length; nr++)
				{
					// A picture with neither a background file nor fields gets no field files.
					if (p.BildBackgroundPicture[nr - 1] == null && !mitFeldern.Contains(nr)) continue;
					string bildNr = Microsoft.VisualBasic.Strings.Format(nr, "000");
					int lfd = 0;
					// File.Create truncates, so a picture without fields ends up with two empty
					// files.
					using (FileStream fs = File.Create(Path.Combine(p.Path, "FELDB" + bildNr)))
					using (FileStream fe = File.Create(Path.Combine(p.Path, "FELDE" + bildNr)))
						foreach (Feld f in p.fieldProperties.Where(x => x.BildNr == nr && !x.IsDisposed))
						{
							fs.Write(getFieldProperties(f), 0, FeldSatzLänge);
							fe.Write(f.GetExtendedFieldProperties(), 0, FeldErweitertLänge);
							Container c = f as Container;
							// Non-containers and containers without data skip the loop body, so
							// lfd is not increased for them.
							if (c == null || c.getData() == null) continue;
							foreach (Feld k in c.getData().FieldList)
								SchreibContainerFeld(fs, fe, c, k, lfd);
							// lfd counts only containers with data, in the order they appear in
							// fieldProperties.
							lfd++;
						}
				}
				// Reached only when every step succeeds; an exception leaves the change flag set.
				SetChangeFlag(false);
			}
			catch (Exception ex)
			{
				WriteToErrorLog(ex.ToString());
				Microsoft.VisualBasic.Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Exclamation);
			}
		}

		// Ein Feld des Containers c (laufende Nummer lfd im Bild) als Feld des Bildes: an der Stelle des
		// Containers, auf seine Größe gestreckt, mit seinen Offsets auf Gruppe und PV, und der
		// Containernummer in den Zusatzdaten (Byte 17).
		private static void SchreibContainerFeld(FileStream fs, FileStream fe, Container c, Feld k, int lfd)
		{
			// The scale factors are the container's size divided by its design size, or 1 when a
			// design dimension is 0.
			System.Drawing.Size s = c.getData().ContainerSize;
			double w = s.Width > 0 ? (double)c.Width / s.Width : 1, h = s.Height > 0 ? (double)c.Height / s.Height : 1;
			byte[] b = getFieldProperties(k);
			// Container index 1 and child field 7 give number 10107; only the last two digits of
			// the child's own number are kept.
			SchreibI(b, 0, 10000 + 100 * lfd + k.FeldNummer % 100);
			// For example, a container 200 wide with a design width of 100 gives w = 2, so a child
			// at Left 10 lands at the container's Left + 20.
			SchreibI(b, 34, c.Left + (int)Math.Round(k.Left * w));
			SchreibI(b, 36, c.Top + (int)Math.Round(k.Top * h));
			SchreibI(b, 38, (int)Math.Round(k.Width * w));
			SchreibI(b, 40, (int)Math.Round(k.Height * h));
			// The PV address is treated as group*256 + PV plus the container's offsets, so PV
			// carries into the group. For example, 3/250 plus 1/10 gives 1284, which is group 5,
			// PV 4. The group is capped at 255.
			int adr = b[42] * 256 + b[43] + c.Offset_GR * 256 + c.Offset_PV;
			b[42] = (byte)Math.Min(255, adr / 256);
			b[43] = (byte)(adr % 256);
			fs.Write(b, 0, FeldSatzLänge);
			byte[] e = k.GetExtendedFieldProperties();
			// The container's Nummer goes into the extended record at bytes 17 and 18.
			SchreibI(e, 17, c.Nummer);
			fe.Write(e, 0, FeldErweitertLänge);
		}

		/// <summary>
		/// Die Datei, die nur die .NET-Laufzeit liest: Channels256.bin (alle Kanäle). Was der Editor
		/// in DotNet ablegt (übersetzte Skripte, FB.XML, HTML-Seiten, ...), ist der Projektordner des
		/// Geräts: es kommt in den Projektordner, den die Laufzeit liest.
		/// </summary>
		public static void SaveProjectDotNet(Projekt_Type p, bool mitKanälen)
		{
			try
			{
				// die Web-Einstellungen und, wenn sich etwas geändert hat, die HTML-Seiten (DotNet\HTML)
				if (p.useHTML != 0) saveWebRemoteSettings();
				// HTML pages are regenerated only when glb_saveHTML is set, and the flag is then
				// cleared.
				if (glb_saveHTML && p.useHTML != 0)
				{
					ModHTML.ConvertToHTML();
					glb_saveHTML = false;
				}
				string dotNet = Path.Combine(p.Path, "DotNet");
				Directory.CreateDirectory(dotNet);
				copyDir(dotNet, p.Path);
				// Always writes MaxKanäle + 1 channels, whether or not they are in use.
				int anzahl = Projekt_Type.MaxKanäle + 1;
				// This is the layout LoadProject reads: all word blocks first, then names at
				// anzahl*40, ports at anzahl*100 and extras at anzahl*160.
				byte[] c = new byte[anzahl * 220];
				for (int k = 0; k < anzahl; k++)
				{
					for (int w = 0; w <= 19; w++) SchreibI(c, k * 40 + w * 2, p.Kanal[k, w]);
					SchreibText(c, anzahl * 40 + k * 60, 60, p.RemoteName[k]);
					SchreibText(c, anzahl * 100 + k * 60, 60, p.RemotePort[k]);
					SchreibText(c, anzahl * 160 + k * 60, 60, p.RemoteZusatz[k]);
				}
				File.WriteAllBytes(Path.Combine(p.Path, "Channels256.bin"), c);
			}
			catch (Exception ex)
			{
				// Failures are only logged; no message is shown.
				WriteToErrorLog(ex.ToString());
			}
		}

		// Die Textdateien der Laufzeit je TextTypen: Feld-, Info- und Meldetexte.
		private static readonly string[] TextDateien = { "Feldtexte.txt", "Infotexte.txt", "Meldetexte.TXT" };

		private static void SchreibTexte(string pfad, TextTypen typ, Hashtable texte)
		{
			// Writes UTF-16 lines "text:language:value", sorted by text number and then language.
			File.WriteAllLines(Path.Combine(pfad, TextDateien[(int)typ]), texte.Keys.Cast<TextKey>().OrderBy(k => k.TextNr).ThenBy(k => k.LangNr).Select(k => k.TextNr + ":" + k.LangNr + ":" + texte[k]), Encoding.Unicode);
		}

		/// <summary>Liest die Textdatei des Typs typ ("Nummer:Sprache:Text") im Ordner pfad in liste (TextKey -> Text).</summary>
		public static bool LoadTexte(string pfad, int typ, ref Hashtable liste)
		{
			// The list is cleared first, so a missing file leaves it empty and returns false.
			liste.Clear();
			string datei = Path.Combine(pfad, TextDateien[typ]);
			if (!File.Exists(datei)) return false;
			foreach (string z in Zeilen(datei))
			{
				// The line is split into at most three parts, so "12:1:Pump: on" gives text 12,
				// language 1 and "Pump: on".
				string[] t = z.Split(new[] { ':' }, 3);
				if (t.Length == 3 && int.TryParse(t[0], out int nr) && int.TryParse(t[1], out int sprache))
					liste[new TextKey(nr, sprache)] = t[2];
			}
			return true;
		}

		private static void LadeMeldeBer(ref Projekt_Type p)
		{
			string datei = Path.Combine(p.Path, "MeldeBer");
			if (!File.Exists(datei)) return;
			byte[] b = File.ReadAllBytes(datei);
			// The file must hold 672 bytes: 16 areas of 2 + 2 + 4 + 4 bytes, then 16 names of 30
			// bytes. A shorter file leaves the previous values in p.
			if (b.Length < 672) return;
			for (int i = 0; i <= 15; i++)
			{
				p.MeldeVonZeile[i] = B2I(b[i * 2], b[i * 2 + 1]);
				p.MeldeBisZeile[i] = B2I(b[32 + i * 2], b[33 + i * 2]);
				p.MeldeVGFarbe[i] = B2L(b[64 + i * 4], b[65 + i * 4], b[66 + i * 4], b[67 + i * 4]);
				p.MeldeHGFarbe[i] = B2L(b[128 + i * 4], b[129 + i * 4], b[130 + i * 4], b[131 + i * 4]);
				p.MeldeBezBereich[i] = Encoding.Default.GetString(b, 192 + i * 30, 30).Replace("\0", "").Trim();
			}
		}

		// MeldeBer wie LadeMeldeBer es liest: Zeilen von/bis, Vorder- und Hintergrundfarben, Bereichsnamen.
		private static void SpeichereMeldeBer(Projekt_Type p)
		{
			byte[] b = new byte[672];
			for (int i = 0; i <= 15; i++)
			{
				SchreibI(b, i * 2, p.MeldeVonZeile[i]);
				SchreibI(b, 32 + i * 2, p.MeldeBisZeile[i]);
				// Colours are written as four bytes in BitConverter order at the positions
				// LadeMeldeBer reads.
				BitConverter.GetBytes(p.MeldeVGFarbe[i]).CopyTo(b, 64 + i * 4);
				BitConverter.GetBytes(p.MeldeHGFarbe[i]).CopyTo(b, 128 + i * 4);
				SchreibText(b, 192 + i * 30, 30, p.MeldeBezBereich[i]);
			}
			File.WriteAllBytes(Path.Combine(p.Path, "MeldeBer"), b);
		}

		// VDF.bin: je Gruppe 3840 Byte in Spalten zu 256 PVs.
		private static void LadeVDF(ref Projekt_Type p)
		{
			// Every one of the 256×256 entries is first filled with empty names, so a missing
			// VDF.bin yields an empty table with addresses set.
			for (int g = 0; g <= 255; g++)
				for (int v = 0; v <= 255; v++)
					p.VDF[g, v] = new PV_Struct { GR = (byte)g, PV = (byte)v, BitNamen = Enumerable.Repeat(string.Empty, 16).ToArray(), GlobalName = string.Empty };
			string datei = Path.Combine(p.Path, "VDF.bin");
			if (File.Exists(datei))
			{
				byte[] b = File.ReadAllBytes(datei);
				// Only whole 3840-byte groups are read: a file of 7680 bytes loads groups 0 and 1,
				// and the rest keep their defaults.
				for (int g = 0; (g + 1) * VDFGruppeLänge <= b.Length && g <= 255; g++)
				{
					int l = g * VDFGruppeLänge;
					for (int v = 0; v <= 255; v++)
					{
						PV_Struct s = p.VDF[g, v];
						s.VariablenTyp = b[l + v];
						s.Kopplung = b[l + 256 + v];
						s.StationsNR = b[l + 512 + v];
						// The data area joins the low byte at 768 with the odd byte of the pair at
						// 2816, the two bytes SpeichereVDF writes.
						s.DatenBereich = B2I(b[l + 768 + v], b[l + 2816 + v * 2 + 1]);
						s.Offset = B2I(b[l + 1024 + v * 2], b[l + 1025 + v * 2]);
						// Types 8 to 18, except 10 and 11, read the count from the 16-bit block at
						// 3328; all others use the single byte at 1536.
						s.Anzahl = (s.VariablenTyp >= 8 && s.VariablenTyp <= 18 && s.VariablenTyp != 10 && s.VariablenTyp != 11) ? B2I(b[l + 3328 + v * 2], b[l + 3329 + v * 2]) : b[l + 1536 + v];
						s.Modus = b[l + 1792 + v];
						s.Intervall = b[l + 2048 + v];
						s.Vorgabe = B2I(b[l + 2304 + v * 2], b[l + 2305 + v * 2]);
						// The current value starts at the default.
						s.Wert = s.Vorgabe;
						p.VDF[g, v] = s;
					}
				}
			}
			// "Gruppe:PV:Bit:Name", Bit -1 ist der Name der ganzen Variablen
			foreach (string z in Zeilen(Path.Combine(p.Path, "VDF_Globalnamen.txt")))
			{
				// The line is split into at most four parts, so names may contain ':'.
				string[] t = z.Split(new[] { ':' }, 4);
				if (t.Length == 4 && int.TryParse(t[0], out int g) && int.TryParse(t[1], out int v) && int.TryParse(t[2], out int bit) && g >= 0 && g <= 255 && v >= 0 && v <= 255)
				{
					// Bit -1 sets the name of the whole variable, and bits 0 to 15 set bit names;
					// any other bit number is ignored.
					if (bit == -1) p.VDF[g, v].GlobalName = t[3];
					else if (bit >= 0 && bit <= 15) p.VDF[g, v].BitNamen[bit] = t[3];
				}
			}
			foreach (string z in Zeilen(Path.Combine(p.Path, "VDF_Gruppennamen.txt")))
			{
				int i = z.IndexOf(':');
				if (i > 0 && int.TryParse(z.Substring(0, i), out int g) && g >= 0 && g <= 255) p.GruppenNamen[g] = z.Substring(i + 1);
			}
		}

		private static void SpeichereVDF(Projekt_Type p)
		{
			byte[] b = new byte[256 * VDFGruppeLänge];
			List<string> namen = new List<string>();
			List<string> gruppen = new List<string>();
			for (int g = 0; g <= 255; g++)
			{
				int l = g * VDFGruppeLänge;
				if (!string.IsNullOrEmpty(p.GruppenNamen[g])) gruppen.Add(g + ":" + p.GruppenNamen[g]);
				for (int v = 0; v <= 255; v++)
				{
					PV_Struct s = p.VDF[g, v];
					b[l + v] = s.VariablenTyp;
					b[l + 256 + v] = s.Kopplung;
					b[l + 512 + v] = s.StationsNR;
					b[l + 768 + v] = (byte)(s.DatenBereich & 255);
					b[l + 2816 + v * 2 + 1] = (byte)((s.DatenBereich >> 8) & 255);
					SchreibI(b, l + 1024 + v * 2, s.Offset);
					// The byte column truncates: a count of 300 is stored as 44 here and in full
					// in the word column below.
					b[l + 1536 + v] = (byte)s.Anzahl;
					SchreibI(b, l + 3328 + v * 2, s.Anzahl);
					b[l + 1792 + v] = s.Modus;
					b[l + 2048 + v] = s.Intervall;
					SchreibI(b, l + 2304 + v * 2, s.Vorgabe);
					// -1 in the bit position marks the name of the whole variable.
					if (!string.IsNullOrEmpty(s.GlobalName)) namen.Add(g + ":" + v + ":-1:" + s.GlobalName);
					if (s.BitNamen != null)
						for (int bit = 0; bit < s.BitNamen.Length; bit++)
							if (!string.IsNullOrEmpty(s.BitNamen[bit])) namen.Add(g + ":" + v + ":" + bit + ":" + s.BitNamen[bit]);
				}
			}
			File.WriteAllBytes(Path.Combine(p.Path, "VDF.bin"), b);
			File.WriteAllLines(Path.Combine(p.Path, "VDF_Globalnamen.txt"), namen, Encoding.Unicode);
			File.WriteAllLines(Path.Combine(p.Path, "VDF_Gruppennamen.txt"), gruppen, Encoding.Unicode);
		}

		// Textdatei in UTF-16 oder der Systemcodepage, wie die Laufzeit sie erkennt (zweites Byte 0).
		private static string[] Zeilen(string datei)
		{
			if (!File.Exists(datei)) return new string[0];
			// Blank lines are dropped. The encoding is UTF-16 when IsUniCode finds a zero second
			// byte, otherwise the system code page.
			return File.ReadAllLines(datei, IsUniCode(datei) ? Encoding.Unicode : Encoding.Default).Where(z => z.Trim() != string.Empty).ToArray();
		}

		// Dateiname im Ordner ohne Rücksicht auf Groß-/Kleinschreibung (die Laufzeit schreibt FELDB).
		private static string[] m_DateiListe = new string[0];
		private static string m_DateiOrdner;

		private static string Datei(string ordner, string name)
		{
			if (!Directory.Exists(ordner)) return null;
			// The listing is cached per folder. A file created later in the same folder is not
			// found until another folder is asked for or m_DateiOrdner is reset.
			if (ordner != m_DateiOrdner) { m_DateiListe = Directory.GetFiles(ordner); m_DateiOrdner = ordner; }
			// Names are compared without regard to case, so "FeldB001" finds "FELDB001".
			return m_DateiListe.FirstOrDefault(f => string.Compare(Path.GetFileName(f), name, true) == 0);
		}

		/// <summary>
		/// Der Pfad, wie die Datei im Ordner heißt, ohne Rücksicht auf Groß-/Kleinschreibung (der
		/// Projektdialog hängt ".Prj" an, das Beispiel heißt ".prj"); pfad, wenn keine passt.
		/// </summary>
		public static string VorhandeneDatei(string pfad)
		{
			string ordner = pfad == null ? null : Path.GetDirectoryName(pfad);
			if (string.IsNullOrEmpty(ordner) || !Directory.Exists(ordner)) return pfad;
			// Returns the stored spelling of a case-insensitive match, so "x.Prj" yields "x.prj"
			// when that file exists. Otherwise the argument comes back unchanged.
			return Directory.GetFiles(ordner).FirstOrDefault(f => string.Compare(f, pfad, true) == 0) ?? pfad;
		}

		private static string Text(byte[] d, int start, int länge)
		{
			// NUL padding is removed and surrounding spaces trimmed.
			return Encoding.Default.GetString(d, start, länge).Replace("\0", "").Trim();
		}

		private static void SchreibText(byte[] d, int start, int länge, string s)
		{
			// A null text is written as spaces. The text is padded with spaces to länge, and
			// exactly länge bytes are copied, so longer text is cut.
			byte[] t = Encoding.Default.GetBytes((s ?? string.Empty).PadRight(länge));
			Array.Copy(t, 0, d, start, länge);
		}

		private static byte Bits(params int[] werte)
		{
			int b = 0;
			for (int i = 0; i < werte.Length; i++)
				if (werte[i] != 0) b |= 1 << i;
			return (byte)b;
		}

		private static void SchreibI(byte[] d, int start, int wert)
		{
			// The low and high bytes come from I2B with index 0 and 1.
			d[start] = I2B(wert, 0);
			d[start + 1] = I2B(wert, 1);
		}

		private static PVADR LiesPV(byte[] d, int gr, int pv, int offset, int bits)
		{
			// A negative position means the field is not stored, and it is read as 0.
			return new PVADR(d[gr], d[pv], offset < 0 ? 0 : d[offset], bits < 0 ? 0 : B2I(d[bits], d[bits + 1]));
		}

		private static void SchreibPV(byte[] d, PVADR a, int gr, int pv, int offset, int bits)
		{
			// A null address leaves the bytes unchanged.
			if (a == null) return;
			d[gr] = (byte)a.GR;
			d[pv] = (byte)a.PV;
			// Negative positions skip the offset or bit count, matching LiesPV.
			if (offset >= 0) d[offset] = (byte)a.Offset;
			if (bits >= 0) SchreibI(d, bits, a.BitAnzahl);
		}
	}
}
