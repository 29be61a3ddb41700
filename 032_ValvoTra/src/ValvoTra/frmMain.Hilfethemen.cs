/*
 * Maps the main form's menu and toolbar items to help topic numbers and handles a few menu
 * commands. Nearly every handler here runs on MouseMove and only overwrites the shared
 * m_HelpTopicID field, so the field holds the topic of the last item the pointer moved over, and
 * code elsewhere that reads it sees that value. Several items share one number, such as the five
 * zoom entries at 8050 and the three numbering entries at 2155. The remaining handlers do four
 * kinds of work: they enable the variable wizard by scanning project channel slots, route zoom
 * choices to the open picture or the paint window, open modal dialogs and dispose them, and start
 * an external executable from the application folder.
 */
#pragma warning disable 0109

using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmMain : Form
	{




		/// <summary>
		/// MouseMove fires repeatedly while the pointer moves over the item, not once on entry, so
		/// the same constant is written many times; the write is idempotent, so repeated calls
		/// change nothing.
		/// </summary>
		private void LayerAllToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		/// <summary>
		/// Shares 1900 with the item above, so hovering either one leaves the same topic in
		/// m_HelpTopicID.
		/// </summary>
		private void LayerGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void LayereigenschaftenToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1910;
		}

		/// <summary>
		/// The toolbar-style handlers named Feld_* reuse the numbers of the matching Field menu
		/// items, e.g. Feld_Cut and FieldCut both write 2120.
		/// </summary>
		private void Feld_Editieren_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2000;
		}

		private void Feld_Cut_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2120;
		}

		private void Feld_kopieren_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2115;
		}

		private void Feld_Löschen_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2135;
		}

		private void Feld_Neu_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2110;
		}

		private void Feld_Paste_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2125;
		}

		/// <summary>
		/// The three burn-in entries (border, full and the parent item) all write 2140, so they
		/// cannot be told apart by topic.
		/// </summary>
		private void FieldBurnInBorderToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2140;
		}

		private void FieldBurnInFullToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2140;
		}

		private void FieldBurnInToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2140;
		}

		private void FieldCopyDirectToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2130;
		}

		/// <summary>
		/// Copy to clipboard writes 2115, the same value as Feld_kopieren and
		/// FieldPastefromClipboard further down.
		/// </summary>
		private void FieldCopytoClipToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2115;
		}

		private void FieldCountToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2150;
		}

		private void FieldCutToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2120;
		}

		private void FieldDeleteToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2135;
		}

		private void FieldGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2000;
		}

		private void FieldMacroDeleteToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2890;
		}

		private void FieldMacroLoadToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2870;
		}

		private void FieldMacroSaveToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2880;
		}

		private void FieldNewToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2110;
		}

		/// <summary>
		/// Horizontal, vertical and the parent numbering item all resolve to 2155.
		/// </summary>
		private void FieldNumberingHorizontalToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2155;
		}

		private void FieldNumberingToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2155;
		}

		private void FieldNumberingVertikalToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2155;
		}

		private void FieldPastefromClipboardToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2115;
		}

		private void FieldPropertiesToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2200;
		}

		private void FieldSaveasContainerToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2860;
		}

		private void FieldSearchToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2145;
		}

		private void FieldreportdbToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3248;
		}

		private void FieldreporttextToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3242;
		}

		private void FieldrezeptrezeptladenToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3230;
		}

		private void FieldrezeptrezeptlöschenToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3232;
		}

		private void FieldrezeptrezeptspeichernToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3228;
		}

		private void FieldtypeanalogbalkenToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3160;
		}

		private void FieldtypeapplikationendeToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3222;
		}

		private void FieldtypeasciistringToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3190;
		}

		private void FieldtypeaufrufToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3226;
		}

		private void FieldtypebezeichnungToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3210;
		}

		private void FieldtypebildformatToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3240;
		}

		private void FieldtypebitschalterToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3140;
		}

		private void FieldtypedatumToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3180;
		}

		private void FieldtypedezimalToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3110;
		}

		private void FieldtypeformfarbschalterToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3252;
		}

		private void FieldtypekreiszeigerToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3200;
		}

		private void FieldtypelinienanimationToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3234;
		}

		private void FieldtypeliniendiagrammToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3236;
		}

		private void FieldtypemediaToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3300;
		}

		private void FieldtypemeldestatistikToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3250;
		}

		private void FieldtypemeldetextToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3150;
		}

		/// <summary>
		/// The menu switch item and the plain menu item both write 3220.
		/// </summary>
		private void FieldtypemenüschalterToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3220;
		}

		private void FieldtypemenuToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3220;
		}

		private void FieldtypeproformatToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3258;
		}

		private void FieldtypeprotokollblockToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3260;
		}

		/// <summary>
		/// Reports and recipe field types both write 3000, the same topic for two different types.
		/// </summary>
		private void FieldtypereportsToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3000;
		}

		private void FieldtyperezeptToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3000;
		}

		private void FieldtypeschalterToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3120;
		}

		private void FieldtypesymbolanimationToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3254;
		}

		private void FieldtypetabelleToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3256;
		}

		private void FieldtypetastentransferToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3238;
		}

		private void FieldtypetasterToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3130;
		}

		private void FieldtypezeitToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3170;
		}

		private void FieldtypelinienschreiberToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3233;
		}

		private void FieldtypeSkalaToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 3350;
		}

		private void TextFieldToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5100;
		}

		private void TextAlarmToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5300;
		}

		private void TextAuthToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5400;
		}

		private void TextGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5000;
		}

		private void TextInfoToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5200;
		}

		/// <summary>
		/// The online item shares 5000 with TextGenerell.
		/// </summary>
		private void TextOnlineToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5000;
		}

		private void TextReport_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 5350;
		}

		/// <summary>
		/// Uses 7200, which OptionDBReportToolStripMenuItem also writes, so both items point at one
		/// topic.
		/// </summary>
		private void TextLWKopfzeilen_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7200;
		}

		private void Communication_VarWizardToolStrip_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6200;
		}

		private void CommunicationChannelToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6100;
		}

		/// <summary>
		/// Runs each time the Communication menu is about to drop down, so the wizard item's
		/// enabled state is recomputed from the current project on every opening rather than
		/// cached.
		/// </summary>
		private void CommunicationGenerellToolStripMenuItem_DropDownOpening(Object sender, EventArgs e)
		{
			
			try {
				// Starts false; if no checked channel slot holds a nonzero first entry, the wizard
				// item ends up disabled.
				bool ok = false;
				// Checks column 0 of Kanal for rows 0 through 8 inclusive and stops at the first
				// nonzero value.
				for (int i = 0; i <= 8; i++) {
					if (GlobalFile.glbProject.Kanal[i, 0] != 0) {
						ok = true;
						break;
					}
				}
				// The second range is scanned only when GetChannelCount is not 10. With a count of
				// 10 only rows 0 to 8 are looked at; with a count of 24 rows 19 to 23 are checked
				// as well.
				if (GlobalFile.GetChannelCount() != 10) {
					// Always begins at row 19; when GetChannelCount is 19 or less the upper bound
					// is below 19 and the loop body never runs.
					for (int i = 19; i <= GlobalFile.GetChannelCount() - 1; i++) {
						if (GlobalFile.glbProject.Kanal[i, 0] != 0) {
							ok = true;
							break;
						}
					}
				}
				// Reached only without an exception; if indexing Kanal throws, Enabled keeps
				// whatever value it had before.
				Communication_VarWizardToolStrip.Enabled = ok;
			}
			catch (Exception ex) {
				
				// The exception text goes into a local and is dropped, so a failure here leaves
				// the menu opening normally with no message or log entry.
				string s = ex.ToString();
				s = s;
			}
			finally {
				
			}
		}

		private void CommunicationGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6000;
		}

		private void CommunicationPVMoveToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6500;
		}

		private void CommunicationPVQueryToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6400;
		}

		private void CommunicationChannelQueryToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 20675;
		}

		private void CommunicationVDFToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6300;
		}

		private void OptionFontReplacementToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7580;
		}

		private void CommunicationDBConnections_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6800;
		}

		private void OptionAdminToolToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7500;
		}

		private void OptionDBReportToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7200;
		}

		private void OptionEditorSettingsToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7600;
		}

		private void OptionGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7000;
		}

		private void OptionHTMLToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7350;
		}

		private void OptionMeldestatistikToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7300;
		}

		private void OptionMeldesystemToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7250;
		}

		private void OptionNewsManagerToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7450;
		}

		private void OptionPrintFontsToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7550;
		}

		private void OptionProtocollToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7150;
		}

		private void OptionReceptToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7100;
		}

		private void OptionScriptEditorToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7400;
		}

		private void Appearance_IntelliVDF_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8250;
		}

		private void Appearance_Raster_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8100;
		}

		private void Appearance_ToolTipsToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8300;
		}

		private void AppearanceFieldBarToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8550;
		}

		private void AppearanceFieldPropertiesToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8500;
		}

		private void AppearanceGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8000;
		}

		private void AppearancePictureBarToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8450;
		}

		private void AppearanceRasterInactiveToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8100;
		}

		private void AppearanceRasterVisibleToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8200;
		}

		private void AppearanceResetToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8600;
		}

		private void AppearanceSymbolBarToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8350;
		}

		private void AppearanceToolboxToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8550;
		}

		private void AppearanceZoom1xToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8050;
		}

		private void AppearanceZoom2xToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8050;
		}

		private void AppearanceZoom4xToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8050;
		}

		private void AppearanceZoom8xToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8050;
		}

		private void AppearanceZoomToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 8050;
		}

		private void HelpAboutToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9200;
		}

		private void HelpContentToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9100;
		}

		private void HelpEmailToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9120;
		}

		private void HelpGenerellToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9000;
		}

		private void HelpSysInfoToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9160;
		}

		private void HelpWebsiteToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9110;
		}

		private void UpdateToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9130;
		}

		private void HelpOnlineSupportToolStripMenuItem_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 9125;
		}

		private void Projekt_Öffnen_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1220;
		}

		private void Projekt_Neuanlegen_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1210;
		}

		private void Projekt_Test_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1400;
		}

		private void Projekt_Speichern_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1230;
		}

		private void Bild_Neu_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1510;
		}

		private void Bild_Editieren_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1520;
		}

		private void Bild_Liste_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1500;
		}

		private void Kommunikation_einstellen_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6100;
		}

		private void VDF_Bearbeiten_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 6300;
		}

		private void HTML_Bearbeiten_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7350;
		}

		private void Rezeptur_Bearbeiten_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7100;
		}

		private void Protokollierung_bearbeiten_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7150;
		}

		private void Meldesystem_Bearbeiten_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7250;
		}

		private void ScriptEditor_Aufrufen_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 7400;
		}

		/// <summary>
		/// Undo and redo write adjacent numbers, 2137 and 2138.
		/// </summary>
		private void mnuUndo_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2137;
		}
		private void mnuRedo_MouseMove(Object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 2138;
		}
		/// <summary>
		/// Picks one of three zoom paths. Without a ZOOMEDIMAGE control the picture zooms itself;
		/// with one, the factor goes to the paint window if it exists, otherwise to the picture's
		/// SetZoom.
		/// </summary>
		private void AppearanceZoomToolStripMenuItem_DropDownItemClicked(Object sender, ToolStripItemClickedEventArgs e)
		{
			// With no open picture the click is ignored entirely.
			if ((currentPicture != null))
			{
				// Indexing Controls by key yields null when no child has that name, so the absence
				// of ZOOMEDIMAGE selects the direct picture path.
				if ((currentPicture.ScrollPanel.Controls["ZOOMEDIMAGE"] == null))
				{
					string name = e.ClickedItem.Name;
					// CompareString with textCompare false is a binary comparison returning 0 only
					// on an exact, case-sensitive match; a click on any item whose name matches
					// none of the four does nothing.
					if ((Operators.CompareString(name, "AppearanceZoom1xToolStripMenuItem", false) == 0)) {
                        // The 1x choice resets the cursor and sets ZoomFactor straight back to 1
                        // instead of entering a selection mode.
                        currentPicture.ResetCurrentCursor();
                        currentPicture.ZoomFactor = 1;

					}
					else if ((Operators.CompareString(name, "AppearanceZoom2xToolStripMenuItem", false) == 0)) {
						// The 2x, 4x and 8x choices only switch the picture into zoom selection
						// mode with that factor; no zoom is applied at this point.
						currentPicture.SetZoomSelectionMode(2);
					}
					else if ((Operators.CompareString(name, "AppearanceZoom4xToolStripMenuItem", false) == 0)) {
						currentPicture.SetZoomSelectionMode(4);
					}
					else if ((Operators.CompareString(name, "AppearanceZoom8xToolStripMenuItem", false) == 0)) {
						currentPicture.SetZoomSelectionMode(8);
					}
				}
				else
				{
					// HasInstance is compared with null, so it yields the paint window or null; it
					// is called again in each branch below rather than stored.
					if ((frmLanneTecPaint.HasInstance() != null))
					{
						// ZoomFactoren auf Paint schicken
						string name = e.ClickedItem.Name;
						if ((Operators.CompareString(name, "AppearanceZoom1xToolStripMenuItem", false) == 0))
						{
							// Each factor is passed together with -1 for both remaining arguments,
							// the same values used in the picture fallback further down.
							frmLanneTecPaint.HasInstance().SetZoom(1, -1, -1);
						}
						else if ((Operators.CompareString(name, "AppearanceZoom2xToolStripMenuItem", false) == 0))
						{
							frmLanneTecPaint.HasInstance().SetZoom(2, -1, -1);
						}
						else if ((Operators.CompareString(name, "AppearanceZoom4xToolStripMenuItem", false) == 0))
						{
							frmLanneTecPaint.HasInstance().SetZoom(4, -1, -1);
						}
						else if ((Operators.CompareString(name, "AppearanceZoom8xToolStripMenuItem", false) == 0))
						{
							frmLanneTecPaint.HasInstance().SetZoom(8, -1, -1);
						}
					}
					else
					{
						// Fallback when ZOOMEDIMAGE exists but HasInstance returns null: the
						// picture itself receives SetZoom with the same factor and -1 arguments.
						string name = e.ClickedItem.Name;
						if ((Operators.CompareString(name, "AppearanceZoom1xToolStripMenuItem", false) == 0))
						{
							currentPicture.SetZoom(1, -1, -1);
						}
						else if ((Operators.CompareString(name, "AppearanceZoom2xToolStripMenuItem", false) == 0))
						{
							currentPicture.SetZoom(2, -1, -1);
						}
						else if ((Operators.CompareString(name, "AppearanceZoom4xToolStripMenuItem", false) == 0))
						{
							currentPicture.SetZoom(4, -1, -1);
						}
						else if ((Operators.CompareString(name, "AppearanceZoom8xToolStripMenuItem", false) == 0))
						{
							currentPicture.SetZoom(8, -1, -1);
						}
					}
				}
			}
		}

		/// <summary>
		/// Switches the open picture to PageView; does nothing when no picture is open.
		/// </summary>
		private void AppearanceFullScreenToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			if ((currentPicture != null))
			{
				currentPicture.PageView();
			}
		}

		private void OptionFontReplacementToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			// A form shown with ShowDialog is hidden, not disposed, when it closes, so Dispose is
			// called once the dialog returns; the same pattern recurs in the dialog handlers
			// below.
			frmFontReplacement frm = new frmFontReplacement(string.Empty, null);
			frm.ShowDialog();
			frm.Dispose();
			frm = null;
		}


		private void ProjectGetFilesToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			frmGetFromDevice frm = new frmGetFromDevice();
			frm.ShowDialog();
			frm.Dispose();
			frm = null;
		}

		private void FieldMacroLoadToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			// Loading hands the current picture _currentPic to the preview, while deleting at the
			// next handler passes null.
			frmMakroPreview frm = new frmMakroPreview(_currentPic, MakroDialogMode.LoadMakro);
			frm.ShowDialog();
			frm.Dispose();
			frm = null;
		}

		private void FieldMacroDeleteToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			frmMakroPreview frm = new frmMakroPreview(null, MakroDialogMode.DeleteMakro);
			frm.ShowDialog();
			frm.Dispose();
			frm = null;
		}

		private void HelpOnlineSupportToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			
			try {
				// The German UI language selects the _de executable; every other language gets the
				// default file name, both under GlobalFile.AppPath.
				Lang sprache = GlobalFile.Language.Sprache;
				string startPath;
				if ((sprache == Lang.Deutsch)) {
					startPath = Path.Combine(GlobalFile.AppPath, "TeamViewerQS_de.exe");
				}
				else {
					startPath = Path.Combine(GlobalFile.AppPath, "TeamViewerQS.exe");
				}
				// Existence is checked first, so a missing file shows a localized exclamation
				// message looked up by key instead of attempting to start it.
				if (File.Exists(startPath)) {
					Process myProcess = new Process();
					ProcessStartInfo psi = myProcess.StartInfo;
					psi.FileName = startPath;
					// UseShellExecute true lets the shell open the file; output redirection stays
					// off, since redirection needs UseShellExecute false.
					psi.UseShellExecute = true;
					psi.RedirectStandardOutput = false;
					// Clearing psi drops only the local reference; the settings remain on
					// myProcess.StartInfo used by Start.
					psi = null;
					myProcess.Start();
				}
				else {
					Interaction.MsgBox(GlobalFile.Language.GetString("*TeamViewerNotFound"), MsgBoxStyle.Exclamation, null);
				}
				startPath = null;
			}
			catch (FileNotFoundException ex) {
				// A FileNotFoundException is logged and also reported to the user with a localized
				// message, while any other exception below is only logged.
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*NoSuchFile"), MsgBoxStyle.OkOnly, null) ;
			}
			catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally {
				
			}
		}

		private void PictureInsertContainerToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			
			// Inserting a container opens the preview in LoadMakro mode with no picture; the
			// delete handler uses DeleteMakro mode.
			frmContainerPreview frm = new frmContainerPreview(null, MakroDialogMode.LoadMakro);
			frm.ShowDialog();
			frm.Dispose();
			frm = null;
		}

		private void ContainerDeleteToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			frmContainerPreview frm = new frmContainerPreview(null, MakroDialogMode.DeleteMakro);
			frm.ShowDialog();
			frm.Dispose();
			frm = null;
			
			// After the delete dialog closes, the project tree view is told to refresh itself, but
			// only if one currently exists.
			if (GlobalFile.frm_ProjectTreeview0 != null) {
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
		}

		private void ToolStripButton1_Click2(Object sender, EventArgs e)
		{
			
			frmTransmission form = null;
			// The form is created inside try, so an exception from the constructor or ShowDialog
			// is swallowed, and finally disposes the form whenever it was constructed.
			try {
				form = new frmTransmission();
				form.ShowDialog();


			}
			catch (Exception ex) {
				// Keine Aktion
			}
			finally {
				if (form != null) {
					form.Dispose();
					form = null;
				}
			}
		}

		private void mnuUndo_Click(Object sender, EventArgs e)
		{
			// Undo and redo menu clicks delegate directly to the form's Undo and Redo methods
			// without checking for an open picture.
			Undo();

		}

		private void mnuRedo_Click(Object sender, EventArgs e)
		{
			Redo();
		}
	}
}
