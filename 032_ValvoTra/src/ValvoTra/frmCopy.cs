/*
 * Copies a picture or a container from a source project folder into the open project, which is the
 * target. The mode string passed to the constructor is compared with "Container" and "Bild". Load
 * fills the project combo and the target list. Choosing a project in the combo fills the source
 * list. Selecting entries shows previews and enables btnCopy, whose click runs copyPicture or
 * copyContainer and then resets the form. When the two folders differ, both copy routines rewrite
 * the copied 316-byte field records so that their text and symbol numbers point at matching or
 * newly added entries in the target. copyPicture also brings over referenced containers through
 * importContainers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	public partial class frmCopy
	{
		/// <summary>
		/// Mode string from the constructor. Branches compare it ordinally with "Container" and
		/// "Bild", and Load treats any value other than "Container" like the picture mode.
		/// </summary>
		private string m_Mode;
		/// <summary>
		/// Number of the source entry to select once Load ends. The constructors start it at -1,
		/// which is below nudNew.Minimum in both modes, so by default the range check in Load skips
		/// the preselection.
		/// </summary>
		private int m_preSelection;
		/// <summary>
		/// Last accepted value of nudNew. nudNew_ValueChanged compares against it to tell whether
		/// the user stepped up or down, and restores it when no free number is found. It starts at
		/// 0.
		/// </summary>
		private int m_lastValue;

		/// <summary>
		/// True from construction until the end of Load. While it is set, frmCopy_SizeChanged
		/// forces the height back to 310, so the preview area stays hidden during start-up.
		/// </summary>
		private bool m_startUp;
		/// <summary>
		/// Container numbers in use in the open project. Load fetches them once, in Container mode
		/// only, and nudNew_ValueChanged reads them to step over used numbers.
		/// </summary>
		private List<int> m_usedContainers;
		/// <summary>
		/// Folder of the project chosen in cmbProject. cmbProject_SelectedIndexChanged takes it
		/// from the combo text, and every source file path is built from it.
		/// </summary>
		private string srcProjectFolder;
		/// <summary>
		/// Folder of the open project, set in Load from GlobalFile.glbProject.Path. Every copy
		/// writes here, and comparing it with srcProjectFolder decides whether texts, symbols and
		/// containers must be carried across projects.
		/// </summary>
		private string tarProjectFolder;
		/// <summary>
		/// Unsaved-changes flag read once in Load. btnCopy_Click uses it to offer saving before a
		/// copy inside the same project.
		/// </summary>
		private bool p_Changeflag;
		/// <summary>
		/// Set while DrawFieldsToPicture builds a preview. A call made while it is true returns
		/// null at once, and every exit path of that method resets it.
		/// </summary>
		private bool pk;
		
		private void frmCopy_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Stores the form state under an empty key, the same key Load restores it with.
			GlobalFile.SaveFormState(this, "");
		}
		
		private void frmCopy_KeyUp(object sender, KeyEventArgs e)
		{
			// KeyPreview is set in the designer, so these keys reach the form even when a child
			// control has focus. Escape closes the form. F1 opens one help topic in Container mode
			// and another in any other mode.
			if (e.KeyCode == Keys.Escape) {
				Close();
			}
			if (e.KeyCode == Keys.F1) {
				if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
					GlobalFile.CallHelp(this, 1780);
				} else {
					GlobalFile.CallHelp(this, 1550);
				}
			}
		}
		
		private void frmCopy_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			p_Changeflag = GlobalFile.ChangeFlag();
			// Each direct child's Text is used as a language key and replaced by its translation.
			foreach (Control ctrl in Controls) {
				ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
			}
			//// Pfad des aktuellen Projektes holen
			tarProjectFolder = GlobalFile.glbProject.Path;
			//// ROOT-Ordner aller Projekte holen
			string aktProjektPath = GlobalFile.glbProject.Path.Substring(0, GlobalFile.glbProject.Path.LastIndexOf(Path.DirectorySeparatorChar));
			//// Projekte mit Containern holen wenn Mode Container
			if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
				// The root is the project path cut at its last separator, so root\ProjA gives
				// root. In Container mode the combo gets whatever GlobalFile.AddProjects returns
				// for that root and the pattern FeldC*.
				cmbProject.Items.AddRange(GlobalFile.AddProjects(aktProjektPath, "FeldC*"));
				//// Projektordner holen wenn bild
			} else {
				// In picture mode every subdirectory of the root is listed, the open project
				// included.
				cmbProject.Items.AddRange(Directory.GetDirectories(aktProjektPath));
			}
			//// Project als target setzen
			cmbProject.SelectedIndex = cmbProject.FindString(GlobalFile.glbProject.Path);
			//// liste der target leeren
			lstTarContainer.Items.Clear();
			//// register container und bilder laden
			if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
				// By now the SelectedIndex assignment above has raised
				// cmbProject_SelectedIndexChanged, which set srcProjectFolder and filled the
				// source list. When FindString finds nothing, the index stays -1 and the source
				// list stays empty until a project is chosen.
				Text = GlobalFile.Language.GetString("*frmCopy_Container");
				Icon = Icon.FromHandle(Properties.Resources.Container_16_16.GetHicon());
				// Container numbers are limited to 0..99 here, replacing the designer maximum of
				// 9999.
				nudNew.Minimum = 0;
				nudNew.Maximum = 99;
				//// Target container dateien holen und zur liste hinzufügen
				string[] files = Directory.GetFiles(tarProjectFolder);
				// Every file whose name starts with feldc, in any case, is listed. Characters 5 to
				// 7 of the name hold the number, so FeldC012 gives 12 and the entry "<label>
				// 0012". " - name" is appended when ContainerNames has a non-empty entry at that
				// number.
				foreach (string item in files) {
					string name = Path.GetFileName(item);
					if (name.ToLower().StartsWith("feldc")) {
						int nr = (int)Math.Round(Conversion.Val(name.Substring(5, 3)));
						string tmpName = GlobalFile.Language.GetString("*Container_Generell") + " " + Strings.Format(nr, "0000");
						// ContainerNames is indexed directly by container number. The null and
						// length checks leave numbers beyond its end without a name.
						if (GlobalFile.glbProject.ContainerNames != null && GlobalFile.glbProject.ContainerNames.Length > nr && !string.IsNullOrEmpty(GlobalFile.glbProject.ContainerNames[nr])) {
							tmpName += " - " + GlobalFile.glbProject.ContainerNames[nr];
						}
						lstTarContainer.Items.Add(tmpName);
					}
				}
				rdbNew.Text = GlobalFile.Language.GetString("*frmCopy_newContainer");
				rdbExisting.Text = GlobalFile.Language.GetString("*frmCopy_existingContainer");
				// m_usedContainers must be filled before nudNew.Value is set, because that
				// assignment raises nudNew_ValueChanged, which reads the list. Checking rdbNew
				// then hides the target preview through rdbNew_CheckedChanged.
				m_usedContainers = ValvoTra.Container.getUsedContainers();
				nudNew.Value = ValvoTra.Container.getFirstFreeContainer();
				rdbNew.Checked = true;
			} else {
				Text = GlobalFile.Language.GetString("*frmCopy_Picture");
				Icon = Icon.FromHandle(Properties.Resources.Bild_Editieren_16_16.GetHicon());
				// Picture numbers run from 1 to 9999. Picture names are stored zero-based, so
				// picture n uses BildNamen[n - 1].
				nudNew.Minimum = 1;
				nudNew.Maximum = 9999;
				//// Target bild dateien holen und zur liste hinzufügen
				string[] files = Directory.GetFiles(tarProjectFolder);
				// Files named bild_<number> with any extension are listed. The number is
				// everything after the first underscore and must parse fully, so BILD_012.png
				// gives 12, while BILD_012_2 is skipped. A picture with several files, such as bmp
				// and png, is added once because of the Contains check.
				foreach (string item in files) {
					string name = Path.GetFileNameWithoutExtension(item);
					int nr = 0;
					if (name.ToLower().StartsWith("bild_") && int.TryParse(name.Substring(name.IndexOf("_") + 1), out nr)) {
						string tmpName = GlobalFile.Language.GetString("*Picture_Generell") + " " + Strings.Format(nr, "0000");
						// The nr > 0 test keeps the index nr - 1 from going negative for a file
						// named BILD_000.
						if (nr > 0 && GlobalFile.glbProject.BildNamen != null && GlobalFile.glbProject.BildNamen[nr - 1] != null && !string.IsNullOrEmpty(GlobalFile.glbProject.BildNamen[nr - 1])) {
							tmpName += " - " + GlobalFile.glbProject.BildNamen[nr - 1];
						}
						if (!lstTarContainer.Items.Contains(tmpName)) {
							lstTarContainer.Items.Add(tmpName);
						}
					}
				}
				rdbNew.Text = GlobalFile.Language.GetString("*frmCopy_newPic");
				rdbExisting.Text = GlobalFile.Language.GetString("*frmCopy_existingPic");
				//// wenn es freie picture gibt
				if (FrmBild.freePicturesAvailable()) {
					nudNew.Value = FrmBild.getFirstFreePicture(1, false);
					rdbNew.Checked = true;
				} else {
					//// wenn nicht dann ist overwrite ausgewählt
					rdbNew.Enabled = false;
					nudNew.Enabled = false;
					rdbExisting.Checked = true;
				}
			}
			// From here on size changes are no longer pinned, so a preview opened by
			// getPreSelection can enlarge the form.
			m_startUp = false;
			if (new decimal(m_preSelection) >= nudNew.Minimum && new decimal(m_preSelection) <= nudNew.Maximum) {
				// Selecting the preset source entry raises lstSrcContainer_SelectedIndexChanged,
				// which shows its preview.
				getPreSelection();
			}
			//// resize form
			Size = new Size(613, 497 + 24);
		}
		
		/// <summary>
		/// Rebuilds the target container list the same way Load does. Copy routines call it after
		/// they have added or replaced files in the target folder.
		/// </summary>
		private void ReFillTarCntrList()
		{
			lstTarContainer.Items.Clear();
			string[] files = Directory.GetFiles(tarProjectFolder);
			foreach (string item in files) {
				string name = Path.GetFileName(item);
				if (name.ToLower().StartsWith("feldc")) {
					int nr = (int)Math.Round(Conversion.Val(name.Substring(5, 3)));
					string tmpName = GlobalFile.Language.GetString("*Container_Generell") + " " + Strings.Format(nr, "0000");
					if (GlobalFile.glbProject.ContainerNames != null && GlobalFile.glbProject.ContainerNames.Length > nr && !string.IsNullOrEmpty(GlobalFile.glbProject.ContainerNames[nr])) {
						tmpName += " - " + GlobalFile.glbProject.ContainerNames[nr];
					}
					lstTarContainer.Items.Add(tmpName);
				}
			}
		}
		
		/// <summary>
		/// Rebuilds the source container list after a copy. Names come from the open project when
		/// the folders match and from loadContainerNames otherwise.
		/// </summary>
		private void ReFillSrcCntrList()
		{
			lstSrcContainer.Items.Clear();
			string[] srcNames = null;
			if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) != 0) {
				srcNames = loadContainerNames(srcProjectFolder);
			}
			string[] files = Directory.GetFiles(srcProjectFolder);
			foreach (string item in files) {
				string name = item.Substring(item.LastIndexOf(Path.DirectorySeparatorChar) + 1, item.Length - item.LastIndexOf(Path.DirectorySeparatorChar) - 1);
				if (name.ToLower().StartsWith("feldc")) {
					// Here the whole rest after feldc goes through Conversion.Val, which reads
					// leading digits and stops at the first other character, so FeldC012 gives 12.
					int nr = (int)Math.Round(Conversion.Val(name.Substring(5)));
					string tmpName = GlobalFile.Language.GetString("*Container_Generell") + " " + Strings.Format(nr, "0000");
					//// if srcProject Path= tarProject Path
					if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0) {
						if (GlobalFile.glbProject.ContainerNames.Length > nr && !string.IsNullOrEmpty(GlobalFile.glbProject.ContainerNames[nr])) {
							tmpName += " - " + GlobalFile.glbProject.ContainerNames[nr];
						}
						//// else if src Cntr Names contain this container
					} else if (srcNames != null && srcNames.Length > nr && !string.IsNullOrEmpty(srcNames[nr])) {
						tmpName += " - " + srcNames[nr];
					}
					lstSrcContainer.Items.Add(tmpName);
				}
			}
		}
		
		/// <summary>
		/// Rebuilds the target picture list as Load does, with names from BildNamen[n - 1] of the
		/// open project.
		/// </summary>
		private void ReFillTarPictureList()
		{
			lstTarContainer.Items.Clear();
			string[] files = Directory.GetFiles(tarProjectFolder);
			foreach (string item in files) {
				string name = Path.GetFileNameWithoutExtension(item);
				int nr = 0;
				if (name.ToLower().StartsWith("bild_") && int.TryParse(name.Substring(name.IndexOf("_") + 1), out nr)) {
					string tmpName = GlobalFile.Language.GetString("*Picture_Generell") + " " + Strings.Format(nr, "0000");
					if (nr > 0 && GlobalFile.glbProject.BildNamen != null && GlobalFile.glbProject.BildNamen[nr - 1] != null && !string.IsNullOrEmpty(GlobalFile.glbProject.BildNamen[nr - 1])) {
						tmpName += " - " + GlobalFile.glbProject.BildNamen[nr - 1];
					}
					if (!lstTarContainer.Items.Contains(tmpName)) {
						lstTarContainer.Items.Add(tmpName);
					}
				}
			}
		}
		
		/// <summary>
		/// Rebuilds the source picture list. For another project it reads only the PicName1 names
		/// through loadPictureNames, not PictureNames.txt as cmbProject_SelectedIndexChanged does.
		/// A missing folder leaves the list empty.
		/// </summary>
		private void ReFillSrcPictureList()
		{
			lstSrcContainer.Items.Clear();
			if (Directory.Exists(srcProjectFolder)) {
				string[] srcNames = null;
				//// if srcProject Path != tarProject Path
				if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) != 0) {
					srcNames = loadPictureNames(srcProjectFolder);
				}
				string[] files = Directory.GetFiles(srcProjectFolder);
				foreach (string item in files) {
					string name = Path.GetFileNameWithoutExtension(item);
					int nr = 0;
					if (name.ToLower().StartsWith("bild_") && int.TryParse(name.Substring(name.IndexOf("_") + 1), out nr)) {
						string tmpName = GlobalFile.Language.GetString("*Picture_Generell") + " " + Strings.Format(nr, "0000");
						//// if srcProject Path= tarProject Path
						if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0) {
							// BildNamen.Length >= nr keeps index nr - 1 in range: a length of 10
							// allows picture 10 at index 9.
							if (GlobalFile.glbProject.BildNamen.Length >= nr && GlobalFile.glbProject.BildNamen[nr - 1] != null && !string.IsNullOrEmpty(GlobalFile.glbProject.BildNamen[nr - 1])) {
								tmpName += " - " + GlobalFile.glbProject.BildNamen[nr - 1];
							}
						} else if (srcNames != null && srcNames.Length >= nr && srcNames[nr - 1] != null && !string.IsNullOrEmpty(srcNames[nr - 1])) {
							tmpName += " - " + srcNames[nr - 1];
						}
						//// wenn es den bildeintrag in der liste noch nicht gibt --  ACHTUNG: BILD MIT SPRACHKOMPONENTE KOMMT MEHR ALS EINMAL VOR!!!
						if (!lstSrcContainer.Items.Contains(tmpName)) {
							lstSrcContainer.Items.Add(tmpName);
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Runs the copy for the current mode and moves nudNew to the next free number when a new
		/// entry was created. It then clears selections and previews and shrinks the form, so the
		/// next copy starts from a fresh choice.
		/// </summary>
		private void btnCopy_Click(object sender, EventArgs e)
		{
			//// if ChangeFlag is set and src folder = tar folder
			if (p_Changeflag && string.Compare(srcProjectFolder, tarProjectFolder, true) == 0) {
				// Asked only when copying inside the open project with unsaved changes; here the
				// folder names are compared ignoring case. Cancel stops, Yes saves the project
				// first, and any other answer copies without saving.
				switch (Interaction.MsgBox(GlobalFile.Language.GetString("*SaveBeforeCopy"), MsgBoxStyle.Question | MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore)) {
					case MsgBoxResult.Cancel:
						return;
					case MsgBoxResult.Yes:
						//// Projekt speichern
						GlobalFile.SaveProject(ref GlobalFile.glbProject);
						break;
					default:
						// Do nothing
						break;
				}
			}
			//// wenn mode = Container
			if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
				//// container copy routine aufrufen
				copyContainer();
				// Setting nudNew.Value raises nudNew_ValueChanged, which may move the value
				// further past used numbers.
				if (rdbNew.Checked) {
					nudNew.Value = ValvoTra.Container.getFirstFreeContainer();
				}
				//// wenn mode = bild
			} else if (string.Compare(m_Mode, "Bild", StringComparison.Ordinal) == 0) {
				//// bild copy routine aufrufen
				copyPicture();
				if (rdbNew.Checked) {
					// The search for the next free picture starts at the number just used.
					nudNew.Value = FrmBild.getFirstFreePicture(Convert.ToInt32(nudNew.Value), false);
				}
			}
			//// reset form
			lstSrcContainer.SelectedIndex = -1;
			// When a target was selected, clearing it raises lstTarContainer_SelectedIndexChanged,
			// which checks rdbExisting.
			lstTarContainer.SelectedIndex = -1;
			picSrcPreview.Image = null;
			picTarPreview.Image = null;
			picSrcPreview.Visible = false;
			picTarPreview.Visible = false;
			grpPreview.Visible = false;
			//// form resizen
			Height = 310;
			// The height of 310 hides the preview group. Copying stays disabled until a source is
			// selected again.
			btnCopy.Enabled = false;
		}
		
		/// <summary>
		/// Copies the selected source picture to the chosen target number. Target files are deleted
		/// and source files copied first. When the projects differ, importContainers then rewrites
		/// the target FeldB, and the code below rereads it, remaps texts and symbols, writes it
		/// back and rebuilds the field objects. Within one project the field objects are cloned
		/// instead. Open windows, the background path, the lists and the project tree are refreshed
		/// at the end.
		/// </summary>
		private void copyPicture()
		{
			string index_src = string.Empty;
			string index_tar = string.Empty;
			//// hole quell bildnr
			string tmpTXT = lstSrcContainer.SelectedItem.ToString();
			// The number is the four characters after the first space, so "<label> 0012 - name"
			// gives 12. File suffixes use three digits below 1000, giving 012, and the plain
			// number from 1000 up, giving 1234.
			int nr_src = (int)Math.Round(Conversion.Val(tmpTXT.Substring(tmpTXT.IndexOf(" ") + 1, 4)));
			//// wenn < 1000 "000" + nr
			if (nr_src < 1000) {
				index_src = Strings.Format(nr_src, "000");
			} else {
				index_src = nr_src.ToString();
			}
			int nr_tar;
			//// if new radio button checked
			if (rdbNew.Checked) {
				//// bild nr holen wenn new checked
				nr_tar = Convert.ToInt32(nudNew.Value);
				//// wenn < 1000 dann "000" + nr
				if (nudNew.Value < 1000) {
					// Strings.Format with 000 pads the number, so 7 becomes 007.
					index_tar = Strings.Format(nudNew.Value, "000");
				} else {
					index_tar = nudNew.Value.ToString();
				}
				//// wenn existing radio button checked
			} else if (rdbExisting.Checked) {
				//// index des ausgewählten eintrages
				tmpTXT = lstTarContainer.SelectedItem.ToString();
				// For an existing target, the number is parsed from the selected target text the
				// same way as the source number.
				nr_tar = (int)Math.Round(Conversion.Val(tmpTXT.Substring(tmpTXT.IndexOf(" ") + 1, 4)));
				//// wenn < 1000 dann "000" + nr
				if (nr_tar < 1000) {
					index_tar = Strings.Format(nr_tar, "000");
				} else {
					index_tar = nr_tar.ToString();
				}
			} else {
				// With neither radio button checked the method leaves at once: nothing is copied
				// and the lists are not refilled.
				return;
			}
			tmpTXT = null;
			//// check if target = source
			if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0 && nr_tar == nr_src) {
				Interaction.MsgBox(GlobalFile.Language.GetString("*PictureSrcEqualsTar"));
			} else {
				// The arrays have five parallel slots: FeldA, FELDB, the bmp, the png and FELDE.
				// Slot i of the source is copied to slot i of the target, so both arrays must keep
				// the same order.
				string[] disSArr = new string[5];
				string[] disTArr = new string[5];
				//// source und target arrays bilden
				disSArr[0] = GlobalFile.VorhandeneDatei(srcProjectFolder + "/FeldA" + index_src);
				disSArr[1] = GlobalFile.VorhandeneDatei(srcProjectFolder + "/FELDB" + index_src);
				disSArr[2] = srcProjectFolder + "/BILD_" + index_src + ".bmp";
				disSArr[3] = srcProjectFolder + "/BILD_" + index_src + ".png";
				disSArr[4] = GlobalFile.VorhandeneDatei(srcProjectFolder + "/FELDE" + index_src);
				disTArr[0] = GlobalFile.VorhandeneDatei(tarProjectFolder + "/FeldA" + index_tar);
				disTArr[1] = GlobalFile.VorhandeneDatei(tarProjectFolder + "/FELDB" + index_tar);
				disTArr[2] = tarProjectFolder + "/BILD_" + index_tar + ".bmp";
				disTArr[3] = tarProjectFolder + "/BILD_" + index_tar + ".png";
				disTArr[4] = GlobalFile.VorhandeneDatei(tarProjectFolder + "/FELDE" + index_tar);
				//// wenn nicht alle wichtigen dateien vorhanden sind (FeldA schreibt weder der Editor noch liest ihn die Laufzeit)
				if (!(File.Exists(disSArr[1]) && (File.Exists(disSArr[2]) || File.Exists(disSArr[3])))) {
					Interaction.MsgBox(GlobalFile.Language.GetString("*FilesMissing"), MsgBoxStyle.Exclamation);
					return;
				}
				//// entsprechenden bildnamen leeren
				if (rdbNew.Checked) {
					// A new target starts with an empty name. Later steps may fill it in from the
					// source.
					GlobalFile.glbProject.BildNamen[nr_tar - 1] = string.Empty;
				}
				string[] arrDT = disTArr;
				// Every target slot is deleted first, so a target file whose source counterpart is
				// missing, such as an old png when the source has only a bmp, does not survive
				// next to the copied files.
				for (int zi = 0; zi <= arrDT.Length - 1; zi++) {
					string item = arrDT[zi];
					//// loesche target dateien wenn vorhanden
					if (File.Exists(item)) {
						File.Delete(item);
					}
				}
				//// kopiert die relevanten dateien
				for (int zi = 0; zi <= disSArr.Length - 1; zi++) {
					//// copy files if source exists
					if (File.Exists(disSArr[zi])) {
						// Only source files that exist are copied. Overwrite is allowed, although
						// the targets were just deleted.
						File.Copy(disSArr[zi], disTArr[zi], true);
					}
				}
				//// source und target projekt sind unterschiedlich
				if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) != 0) {
					//// wenn es container auf diesem bild gibt diese rüberkopieren
					importContainers(Convert.ToInt32(index_src), Convert.ToInt32(index_tar));
				}
				//// create tmp Fieldlist for Picture
				List<Feld> tmpFLList = new List<Feld>();
				// The old field objects of the target picture are removed before new ones are
				// added, so fieldProperties never holds two sets for one number. Matches are
				// collected first, because removing from a list while enumerating it would throw.
				List<Feld> delFList = new List<Feld>();
				//// felder des target bildes löschen
				foreach (Feld APIRaw in GlobalFile.glbProject.fieldProperties) {
					if (APIRaw.BildNr == Conversion.Val(index_tar)) {
						delFList.Add(APIRaw);
					}
				}
				foreach (Feld delAPI in delFList) {
					GlobalFile.glbProject.fieldProperties.Remove(delAPI);
				}
				delFList = null;
				// Same project: each field of the source picture is cloned through Feld.ofType and
				// Copy, then renumbered to the target picture. Clones are collected in tmpFLList
				// and added after the loop for the same enumeration reason.
				if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0) {
					foreach (Feld APIRaw in GlobalFile.glbProject.fieldProperties) {
						if (APIRaw.BildNr == Conversion.Val(index_src)) {
							Feld srcField = APIRaw;
							Feld API = Feld.ofType(ref srcField);
							srcField.Copy(ref API);
							API.BildNr = (int)Math.Round(Conversion.Val(index_tar));
							tmpFLList.Add(API);
						}
					}
					GlobalFile.glbProject.fieldProperties.AddRange(tmpFLList);
					string tmpdial = string.Empty;
					// The name becomes the source name plus the translated copy suffix when both
					// indices fit in BildNamen; otherwise the target name is set to empty.
					if (Conversion.Val(index_tar) - 1 >= 0 && Conversion.Val(index_src) - 1 >= 0 && Conversion.Val(index_tar) - 1 < GlobalFile.glbProject.BildNamen.Length && Conversion.Val(index_src) - 1 < GlobalFile.glbProject.BildNamen.Length) {
						tmpdial = GlobalFile.glbProject.BildNamen[(int)Math.Round(Conversion.Val(index_src) - 1)] + " " + GlobalFile.Language.GetString("*frmCopy_Copy");
					}
					GlobalFile.glbProject.BildNamen[(int)Math.Round(Conversion.Val(index_tar) - 1)] = tmpdial;
				} else {
					try {
						// Different projects: the FeldB read here is the file just copied, which
						// importContainers has rewritten from the source records, less any records
						// the user declined.
						BinaryReader brField = new BinaryReader(new FileStream(tarProjectFolder + "\\FeldB" + index_tar, FileMode.Open, FileAccess.Read));
						byte[] feldB = new byte[(int)(brField.BaseStream.Length - 1) + 1];
						brField.Read(feldB, 0, (int)brField.BaseStream.Length);
						brField.Close();
						byte[] feldE = null;
						if (File.Exists(tarProjectFolder + "\\FeldE" + index_tar)) {
							brField = new BinaryReader(new FileStream(tarProjectFolder + "\\FeldE" + index_tar, FileMode.Open, FileAccess.Read));
							feldE = new byte[(int)(brField.BaseStream.Length - 1) + 1];
							brField.Read(feldE, 0, feldE.Length);
							brField.Close();
						}
						byte[] feldG = null;
						// FeldG is read only when the project has more than three languages. A
						// missing FeldE or FeldG stays null when passed to setFieldProperties.
						if (File.Exists(tarProjectFolder + "\\FeldG" + index_tar) && GlobalFile.glbProject.LanguageCount > 3) {
							brField = new BinaryReader(new FileStream(tarProjectFolder + "\\FeldG" + index_tar, FileMode.Open, FileAccess.Read));
							feldG = new byte[(int)(brField.BaseStream.Length - 1) + 1];
							brField.Read(feldG, 0, feldG.Length);
							brField.Close();
						}
						string sourcePath = "";
						sourcePath = srcProjectFolder + "\\DotNet\\Feldtexte.txt";
						Hashtable srcFieldHashTable = new Hashtable();
						//Load source field-text
						if (!GlobalFile.LoadTexte(sourcePath, 0, ref srcFieldHashTable)) {
							Interaction.MsgBox("fehler beim laden der texte");
						}
						// Records are 316 bytes long. A 632-byte file gives numFields 1, so the
						// loop handles records 0 and 1.
						int numFields = (int)Math.Round(feldB.Length / 316.0 - 1);
						int DialInput = 0;
						//// bereits übernommene Symbole: Quellnummer -> Zielnummer
						SortedList copiedSymbols = new SortedList();
						for (int curField = 0; curField <= numFields; curField++) {
							try {
								int cur = curField * 316;
								// Each record's type is read from bytes 32 and 33, and its eight
								// slot values from bytes 300 to 315, two bytes per slot.
								int Type = GlobalFile.B2I(feldB[cur + 32], feldB[cur + 33]);
								int[] textnrs = new int[8];
								for (int j = 0; j <= 7; j++) {
									textnrs[j] = GlobalFile.B2I(feldB[cur + 300 + j * 2], feldB[cur + 301 + j * 2]);
								}
								int isRot = 0;
								// Bit 128 of byte 294 sends the record to the symbol branch
								// instead of the text branch. Type 40 is forced to the text branch
								// and type 22 to the symbol branch.
								isRot = feldB[cur + 294] & 128;
								if (Type == 40) {
									isRot = 0;
								}
								if (Type == 22) {
									isRot = 1;
								}
								switch (Type) {
									case 1:
									case 2:
									case 6:
									case 7:
									case 8:
									case 9:
									case 10:
									case 11:
									case 12:
									case 19:
									case 22:
									case 25:
									case 27:
									case 28:
									case 30:
									case 31:
									case 35:
									case 36:
									case 37:
									case 40:
										if (isRot == 0) {
											int lowIndex;
											int maxIndex;
											//TEXT
											lowIndex = 0;
											//alle 8 texte der Station durchsuchen
											maxIndex = 7;
											// Type - 5 sets how many slots hold text numbers.
											// Types 35 and 37 use slots 0 to 2. Types 7 to 12, 25,
											// 28 and 36 use slots 0 and 1. Types 27 and 30 use
											// slot 0, and the other listed types use all eight.
											// For type 9, Type - 5 is 4, so maxIndex is 1.
											switch (Type - 5) {
												case 0:
												case 30:
												case 32:
													maxIndex = 2;
													break;
												case 2:
												case 3:
												case 4:
												case 5:
												case 6:
												case 7:
												case 19:
												case 20:
												case 23:
												case 31:
													maxIndex = 1;
													break;
												case 22:
												case 25:
													maxIndex = 0;
													break;
												case 35:
													//// Textnummer steht als Text im Feld, nur Index 0 übernehmen
													string tmpStr = "";
													// Type 40 keeps its text number as text in a 30-byte
													// field at offset 107, with spaces and NULs trimmed.
													// A non-numeric value throws, and the per-record
													// catch skips the record.
													tmpStr = Encoding.Default.GetString(feldB, cur + 107, 30).TrimEnd(new char[] {' ', (char)0});
													textnrs[0] = Conversions.ToInteger(tmpStr);
													maxIndex = 0;
													break;
											}
											for (int j = lowIndex; j <= maxIndex; j++) {
												int textnr = 0;
												textnr = textnrs[j];
												// A slot value of 0 means no text and is left alone.
												if (textnr != 0) {
													string neu = "";
													string text = "";
													//// Zieltext
													try {
														// Both lookups use the current language,
														// AktuelleSprache + 1, as the language number. A
														// lookup that throws counts as an empty text.
														text = (string)GlobalFile.glbProject.FieldTextList[new TextKey(textnr, GlobalFile.glbProject.AktuelleSprache + 1)];
													} catch (Exception ex) {
														ProjectData.SetProjectError(ex);
														Exception e = ex;
														text = "";
														ProjectData.ClearProjectError();
													}
													//// Quelltext
													string srcText = "";
													try {
														srcText = (string)srcFieldHashTable[new TextKey(textnr, GlobalFile.glbProject.AktuelleSprache + 1)];
													} catch (Exception ex) {
														ProjectData.SetProjectError(ex);
														Exception e = ex;
														srcText = "";
														ProjectData.ClearProjectError();
													}
													// There are four outcomes. No source text leaves the
													// slot alone. A target without text at this number
													// reuses an equal target text in the current
													// language or takes all source languages under the
													// same number. A different target text leads to
													// reuse of an equal text in any language, or to a
													// new free number. Equal texts need no change.
													if (srcText != null && srcText.Length > 0) {
														if (text == null || text.Length == 0) {
															//// Text unter dieser Nummer im Zielprojekt nicht vorhanden
															bool necessaryInsert = true;
															// Reuse: the first key whose text equals the source
															// text in the current language supplies the number.
															// It is written into the slot bytes, or into the
															// 30-byte padded string for type 40.
															if (GlobalFile.glbProject.FieldTextList.ContainsValue((object)srcText)) {
																foreach (TextKey DialId in GlobalFile.glbProject.FieldTextList.Keys) {
																	string dialLang = (string)GlobalFile.glbProject.FieldTextList[DialId];
																	//gefundener Text in Zielprojekt und Sprache stimmt überein
																	if (string.Compare(dialLang, srcText, StringComparison.Ordinal) == 0 && DialId.LangNr == GlobalFile.glbProject.AktuelleSprache + 1) {
																		if (Type == 40) {
																			string trString = DialId.TextNr.ToString();
																			System.Array.Copy(Encoding.Default.GetBytes(trString.PadRight(30)), 0, feldB, cur + 107, 30);
																		} else {
																			feldB[cur + 300 + j * 2] = GlobalFile.I2B(DialId.TextNr, 0);
																			feldB[cur + 301 + j * 2] = GlobalFile.I2B(DialId.TextNr, 1);
																		}
																		necessaryInsert = false;
																		break;
																	}
																}
															}
															if (necessaryInsert) {
																//// alle Sprachen unter gleicher Nummer übernehmen
																for (int zi = 0; zi <= GlobalFile.glbProject.LanguageCount - 1; zi++) {
																	neu = "";
																	neu = (string)srcFieldHashTable[new TextKey(textnr, zi + 1)];
																	if (neu != null && neu.Length > 0) {
																		if ( !GlobalFile.glbProject.FieldTextList.ContainsKey(new TextKey(textnr, zi + 1)) ) {
																			GlobalFile.glbProject.FieldTextList.Add(new TextKey(textnr, zi + 1), neu);
																		}
																	}
																}
															}
														} else if (string.Compare(srcText, text, StringComparison.Ordinal) != 0) {
															//bei mehrfacheintrag wird immer der erste eintrag genommen
															int firstIndex = -1;
															//gefundener Text in Zielprojekt
															if (GlobalFile.glbProject.FieldTextList.ContainsValue((object)srcText)) {
																// Here a match in any language counts. The first
																// number found is written and ends the search.
																foreach (TextKey DialKey in GlobalFile.glbProject.FieldTextList.Keys) {
																	string dialLang = (string)GlobalFile.glbProject.FieldTextList[DialKey];
																	//Quelltext im Zielprojekt gefunden (auch andere Sprache!!!)
																	if (string.Compare(dialLang, srcText, StringComparison.Ordinal) == 0) {
																		//Textnummer in das Feld-Bytearray kopieren
																		if (Type == 40) {
																			string trString = DialKey.TextNr.ToString();
																			System.Array.Copy(Encoding.Default.GetBytes(trString.PadRight(30)), 0, feldB, cur + 107, 30);
																		} else {
																			feldB[cur + 300 + j * 2] = GlobalFile.I2B(DialKey.TextNr, 0);
																			feldB[cur + 301 + j * 2] = GlobalFile.I2B(DialKey.TextNr, 1);
																		}
																		firstIndex = DialKey.TextNr;
																		break;
																	}
																}
															}
															// The lowest number from 1 to 40960 with no text in
															// any language is taken. With two languages, a
															// number 5 that has only language 1 leaves LangflagC
															// at 1 and is skipped, while a number 6 with neither
															// language brings it to 0 and is used. If none is
															// free, firstIndex stays -1 and the slot is not
															// changed.
															if (firstIndex == -1) {
																//// find first free index where no language exists
																int TextIndexC = 0x1;
																do {
																	int LangflagC = GlobalFile.glbProject.LanguageCount;
																	for (int zi = 0; zi <= GlobalFile.glbProject.LanguageCount - 1; zi++) {
																		if ( !GlobalFile.glbProject.FieldTextList.ContainsKey(new TextKey(TextIndexC, zi + 1)) ) {
																			LangflagC--;
																		}
																	}
																	if (LangflagC == 0) {
																		firstIndex = TextIndexC;
																		break;
																	}
																	TextIndexC++;
																} while (TextIndexC <= 40960);
																if (firstIndex > -1) {
																	//// save all languages on new text-index
																	for (int zi = 0; zi <= GlobalFile.glbProject.LanguageCount - 1; zi++) {
																		// All source languages of the old number are stored
																		// under the new one before the slot is pointed at
																		// it.
																		neu = (string)srcFieldHashTable[new TextKey(textnr, zi + 1)];
																		if (neu != null && neu.Length > 0) {
																			if ( !GlobalFile.glbProject.FieldTextList.ContainsKey(new TextKey(firstIndex, zi + 1)) ) {
																				GlobalFile.glbProject.FieldTextList.Add(new TextKey(firstIndex, zi + 1), neu);
																			}
																		}
																	}
																	//// Textnummer in das Feld-Bytearray kopieren
																	if (Type == 40) {
																		string trString = firstIndex.ToString();
																		System.Array.Copy(Encoding.Default.GetBytes(trString.PadRight(30)), 0, feldB, cur + 107, 30);
																	} else {
																		feldB[cur + 300 + j * 2] = GlobalFile.I2B(firstIndex, 0);
																		feldB[cur + 301 + j * 2] = GlobalFile.I2B(firstIndex, 1);
																	}
																}
															}
														}
													}
												}
											}
										} else {
											//// Symbolnummern übernehmen
											for (int DialIndex = 0; DialIndex <= 7; DialIndex++) {
												// Symbol branch: each nonzero slot is a symbol
												// number split into folder and file, so 1234 gives
												// VisSymbo\12\34.png. A number already in
												// copiedSymbols simply takes its mapped value.
												if (textnrs[DialIndex] > 0) {
													int DialogNr = textnrs[DialIndex];
													int Multiplikator = DialogNr / 100;
													int Difference = DialogNr - Multiplikator * 100;
													if (copiedSymbols.ContainsKey(DialogNr)) {
														//// Symbol wurde bereits übernommen
														int mappedNr = Conversions.ToInteger(copiedSymbols[DialogNr]);
														// A mapping to the same number leaves the bytes
														// unchanged.
														if (mappedNr != DialogNr) {
															feldB[cur + 300 + DialIndex * 2] = GlobalFile.I2B(mappedNr, 0);
															feldB[cur + 301 + DialIndex * 2] = GlobalFile.I2B(mappedNr, 1);
														}
													} else {
														string DestDestPicture = "";
														string DestSrcPicture = "";
														string[] destPng = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(Multiplikator, "00"), "\\", Strings.Format(Difference, "00"), ".png" };
														DestDestPicture = string.Concat(destPng);
														string[] srcPng = { srcProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(Multiplikator, "00"), "\\", Strings.Format(Difference, "00"), ".png" };
														DestSrcPicture = string.Concat(srcPng);
														//// gibt es das Symbol als gif, wird das gif übernommen
														string DestDestPictureTMP = "";
														string DestSrcPictureTMP = "";
														string DestChoicePicture = ".png";
														string[] destGif = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(Multiplikator, "00"), "\\", Strings.Format(Difference, "00"), ".gif" };
														DestDestPictureTMP = string.Concat(destGif);
														string[] srcGif = { srcProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(Multiplikator, "00"), "\\", Strings.Format(Difference, "00"), ".gif" };
														DestSrcPictureTMP = string.Concat(srcGif);
														// If the source has a gif under this number, the gif
														// pair replaces the png pair, and a target png of
														// the same number is deleted first.
														if (File.Exists(DestSrcPictureTMP)) {
															if (File.Exists(DestDestPicture)) {
																File.Delete(DestDestPicture);
															}
															DestSrcPicture = DestSrcPictureTMP;
															DestDestPicture = DestDestPictureTMP;
															DestChoicePicture = ".gif";
														}
														//// Symbol gibt es im Ziel unter dieser Nummer nicht
														if ( !File.Exists(DestDestPicture) ) {
															bool symbolFound;
															symbolFound = false;
															int[] crc32Table = GlobalFile.CreateCRC32Table();
															// get CRC32 of source image
															string crc32Dest;
															crc32Dest = GlobalFile.GetCRC32(DestSrcPicture, crc32Table);
															//// gleiches Symbol im Zielprojekt suchen
															int folderNr = 0;
															do {
																int fileNr = 0;
																do {
																	string destPowerPic;
																	string[] searchPath = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(folderNr, "00"), "\\", Strings.Format(fileNr, "00"), DestChoicePicture };
																	destPowerPic = string.Concat(searchPath);
																	if (File.Exists(destPowerPic)) {
																		//Compare CRC32 of both files
																		string crcFileDest = GlobalFile.GetCRC32(destPowerPic, crc32Table);
																		if (string.Compare(crcFileDest, crc32Dest, StringComparison.Ordinal) == 0) {
																			symbolFound = true;
																			int symbolNr = folderNr * 100;
																			symbolNr += fileNr;
																			feldB[cur + 300 + DialIndex * 2] = GlobalFile.I2B(symbolNr, 0);
																			feldB[cur + 301 + DialIndex * 2] = GlobalFile.I2B(symbolNr, 1);
																			copiedSymbols.Add(DialogNr, symbolNr);
																			break;
																		}
																	}
																	fileNr++;
																} while (fileNr <= 99);
																if (symbolFound) {
																	break;
																}
																folderNr++;
															} while (folderNr <= 99);
															// copy symbol
															if ( !symbolFound ) {
																//create destination directory if not exists
																if ( !Directory.Exists(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(Multiplikator, "00")) ) {
																	Directory.CreateDirectory(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(Multiplikator, "00"));
																}
																//copy file
																File.Copy(DestSrcPicture, DestDestPicture, true);
															}
														} else {
															//DestDestPicture exists
															//ask user what to do
															if (DialInput <= 2) {
																FrmOverwriteSymbol FOSD = new FrmOverwriteSymbol(GlobalFile.Language.GetString("*symbolImport"), GlobalFile.Language.GetString("*symbolExists").Replace("XXX", DestSrcPicture), DestSrcPicture, DestDestPicture);
																DialogResult result = FOSD.ShowDialog();
																FOSD.Dispose();
																FOSD = null;
																switch (result) {
																	case DialogResult.Ignore:
																		DialInput = 3;
																		break;
																	case DialogResult.Yes:
																		DialInput = 1;
																		break;
																	case DialogResult.No:
																		DialInput = 2;
																		break;
																	default:
																		//user clicked x
																		DialInput = 4;
																		break;
																}
															}
															//DialInput 1 oder 3: Zielsymbol überschreiben, sonst unter freier Nummer ablegen
															if ((DialInput == 1) | (DialInput == 3)) {
																//create destination directory if not exists
																if ( !Directory.Exists(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(Multiplikator, "00")) ) {
																	Directory.CreateDirectory(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(Multiplikator, "00"));
																}
																//copy file
																File.Copy(DestSrcPicture, DestDestPicture, true);
																copiedSymbols.Add(DialogNr, DialogNr);
															} else {
																//calculate crc32 of both pictures
																int[] crc32Table = GlobalFile.CreateCRC32Table();
																string crc32First = GlobalFile.GetCRC32(DestSrcPicture, crc32Table);
																string crc32Second = GlobalFile.GetCRC32(DestDestPicture, crc32Table);
																if (string.Compare(crc32First, crc32Second, StringComparison.Ordinal) != 0) {
																	bool symbolFound = false;
																	//// search for empty ID and save file there
																	for (int folderNr = 0; folderNr <= 99; folderNr++) {
																		for (int fileNr = 0; fileNr <= 99; fileNr++) {
																			string destDestPicExtended;
																			string[] freePath = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(folderNr, "00"), "\\", Strings.Format(fileNr, "00"), DestChoicePicture };
																			destDestPicExtended = string.Concat(freePath);
																			if ( !File.Exists(destDestPicExtended) ) {
																				symbolFound = true;
																				if ( !Directory.Exists(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(folderNr, "00")) ) {
																					Directory.CreateDirectory(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(folderNr, "00"));
																				}
																				DestDestPicture = destDestPicExtended;
																				//copy file
																				File.Copy(DestSrcPicture, DestDestPicture);
																				//set new picture ID in bytearray
																				int symbolNr = folderNr * 100;
																				symbolNr += fileNr;
																				feldB[cur + 300 + DialIndex * 2] = GlobalFile.I2B(symbolNr, 0);
																				feldB[cur + 301 + DialIndex * 2] = GlobalFile.I2B(symbolNr, 1);
																				copiedSymbols.Add(DialogNr, symbolNr);
																				break;
																			}
																		}
																		if (symbolFound) {
																			break;
																		}
																	}
																}
															}
														}
													}
												}
											}
										}
										break;
									// Records of these types, and of any type not listed, pass
									// through unchanged.
									case 15:
									case 18:
									case 24:
									case 29:
									case 32:
									case 33:
									case 34:
									case 38:
									case 39:
										break;
								}
							} catch (Exception ex) {
								// An error in one record is dropped. That record keeps its bytes
								// and the loop goes on with the next one.
								ProjectData.SetProjectError(ex);
								Exception a = ex;
								ProjectData.ClearProjectError();
							}
						}
						//Writing modified FeldB File to the target Projekt
						BinaryWriter bwFields = new BinaryWriter(new FileStream(tarProjectFolder + "\\FeldB" + index_tar, FileMode.Create, FileAccess.Write));
						bwFields.Write(feldB, 0, feldB.Length);
						bwFields.Close();
						//// Felder des Zielbildes neu aufbauen
						tmpFLList = GlobalFile.setFieldProperties(feldB, feldE, feldG, (int)Math.Round(Conversion.Val(index_tar)));
						GlobalFile.glbProject.fieldProperties.AddRange(tmpFLList);
						//// Bildname übernehmen
						if (File.Exists(Path.Combine(srcProjectFolder, "PictureNames.txt"))) {
							brField = new BinaryReader(new FileStream(Path.Combine(srcProjectFolder, "PictureNames.txt"), FileMode.Open, FileAccess.Read));
							byte[] PicNames = new byte[(int)(brField.BaseStream.Length - 1) + 1];
							brField.Read(PicNames, 0, PicNames.Length);
							brField.Close();
							brField.Dispose();
							brField = null;
							string[] tmpStringArray = Encoding.Unicode.GetString(PicNames).Split(new char[] {'\r'});
							char[] splitArray = new char[] {':'};
							foreach (string tmpStr in tmpStringArray) {
								if (!string.IsNullOrEmpty(tmpStr)) {
									string[] tmpStringArrayNested = tmpStr.Split(splitArray, 2);
									if (tmpStringArrayNested.Length == 2 && int.TryParse(tmpStringArrayNested[0], out int picNr) && picNr + 1 == nr_src) {
										// A target number outside BildNamen leaves the name unset.
										if (nr_tar - 1 < 0 || nr_tar - 1 > GlobalFile.glbProject.BildNamen.Length - 1) {
											break;
										}
										GlobalFile.glbProject.BildNamen[nr_tar - 1] = tmpStringArrayNested[1];
										break;
									}
								}
							}
							tmpStringArray = null;
							PicNames = null;
							splitArray = null;
						} else if (File.Exists(Path.Combine(srcProjectFolder, "Picname1"))) {
							brField = new BinaryReader(new FileStream(Path.Combine(srcProjectFolder, "Picname1"), FileMode.Open, FileAccess.Read));
							byte[] picName1 = new byte[(int)(brField.BaseStream.Length - 1) + 1];
							brField.Read(picName1, 0, picName1.Length);
							brField.Close();
							brField.Dispose();
							brField = null;
							string pn = string.Empty;
							if (picName1.Length >= (nr_src - 1) * 32 + 32 && nr_tar - 1 < GlobalFile.glbProject.BildNamen.Length && nr_tar - 1 >= 0) {
								pn = Encoding.Default.GetString(picName1, (nr_src - 1) * 32 + 2, 30).TrimEnd() + " " + GlobalFile.Language.GetString("*frmCopy_Copy");
							}
							// When the record lies beyond the end of PicName1, the empty pn is
							// stored as the name.
							GlobalFile.glbProject.BildNamen[nr_tar - 1] = pn;
						}
					} catch (Exception ex) {
						ProjectData.SetProjectError(ex);
						Exception e = ex;
						// Any error in the cross-project step shows one message. Files already
						// copied stay in place.
						Interaction.MsgBox(GlobalFile.Language.GetString("*frmCopy_ErrorCopyingPicture"), MsgBoxStyle.Exclamation);
						ProjectData.ClearProjectError();
					}
				}
				//schaut ob das Fenster mit dem target Bild geöffnet ist
				FrmBild FBC = GlobalFile.frmMain0.getLoadedPicture(nr_tar);
				if (FBC != null) {
					FBC.CreatePicture(tarProjectFolder + "/BILD_" + index_tar + ".bmp");
					FBC.reloadFields();
					FBC.UpdateTabText();
				}
				//// msgbox text
				string tmpA = "";
				// The target label for the message uses the four-digit number for a new target, or
				// the selected list text for an existing one.
				if (rdbNew.Checked) {
					if (nudNew.Value < 1000) {
						tmpA = GlobalFile.Language.GetString("*Picture_Generell") + " " + Strings.Format(nudNew.Value, "0000");
					} else {
						tmpA = GlobalFile.Language.GetString("*Picture_Generell") + " " + nudNew.Value.ToString();
					}
				} else if (rdbExisting.Checked) {
					tmpA = lstTarContainer.SelectedItem.ToString();
				}
				// The png is stored as the background path when it exists; otherwise the bmp path
				// is stored.
				if (File.Exists(tarProjectFolder + "/BILD_" + index_tar + ".png")) {
					GlobalFile.glbProject.BildBackgroundPicture[nr_tar - 1] = tarProjectFolder + "/BILD_" + index_tar + ".png";
				} else {
					GlobalFile.glbProject.BildBackgroundPicture[nr_tar - 1] = tarProjectFolder + "/BILD_" + index_tar + ".bmp";
				}
				// The picture list is refreshed only while it shows pictures.
				if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Picture) {
					GlobalFile.frmPictureListe0.AddProjekt2List();
				}
				if (GlobalFile.frm_ProjectTreeview0 != null) {
					GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
				}
				Interaction.MsgBox(lstSrcContainer.SelectedItem.ToString() + " " + GlobalFile.Language.GetString("*ContainerKopiertNach") + " " + tmpA + "\r\n");
			}
			//// refresh picture lists
			if (string.Compare(srcProjectFolder, tarProjectFolder) == 0) {
				// Within one project both lists change; otherwise only the target list does. This
				// compare is case-sensitive, unlike the one in btnCopy_Click.
				ReFillTarPictureList();
				ReFillSrcPictureList();
			} else {
				ReFillTarPictureList();
			}
		}
		
		/// <summary>
		/// Writes the source picture's FeldB records to the target FeldB of tarPicNr and brings
		/// along the containers they reference. A record of type 99 carries a container number in
		/// bytes 90 and 88. An unused number is fetched from the source; a used one is settled by a
		/// dialog for that record. Declined records are left out, and their indices drop the
		/// matching 128-byte records from FeldE. Nothing happens when the source FeldB does not
		/// exist.
		/// </summary>
		private void importContainers(int srcPicNr, int tarPicNr)
		{
			if (File.Exists(Path.Combine(srcProjectFolder, "FeldB" + Strings.Format(srcPicNr, "000")))) {
				FileStream fsField = null;
				try {
					List<int> tmpList = new List<int>();
					fsField = new FileStream(Path.Combine(srcProjectFolder, "FeldB" + Strings.Format(srcPicNr, "000")), FileMode.Open, FileAccess.Read);
					byte[] feldB = new byte[(int)(fsField.Length - 1) + 1];
					fsField.Read(feldB, 0, feldB.Length);
					fsField.Close();
					// Used numbers are read once, before the loop. Containers fetched during this
					// call are not added to the list, so a later record with the same unused
					// number fetches it again instead of asking.
					List<int> tmpContainerList = ValvoTra.Container.getUsedContainers();
					// FileMode.Create truncates the target FeldB that copyPicture has just copied,
					// so only the records written below end up in it.
					fsField = new FileStream(Path.Combine(tarProjectFolder, "FeldB" + Strings.Format(tarPicNr, "000")), FileMode.Create, FileAccess.Write);
					int numFields = (int)Math.Round(feldB.Length / 316.0 - 1);
					for (int curField = 0; curField <= numFields; curField++) {
						//// Feld ist ein Container
						if (GlobalFile.B2I(feldB[(curField * 316) + 32], feldB[(curField * 316) + 33]) == 99) {
							int number = GlobalFile.B2I(feldB[(curField * 316) + 90], feldB[(curField * 316) + 88]);
							//// Container existiert schon im Zielprojekt
							if (tmpContainerList.Contains(number)) {
								frmOverwriteContainer FOC = new frmOverwriteContainer(GlobalFile.Language.GetString("*confirmCopyContainer").Replace("XXX", Strings.Format(number, "000")), GlobalFile.Language.GetString("*frmOverwriteContainerTitle"));
								DialogResult DRC = FOC.ShowDialog();
								FOC.Dispose();
								FOC = null;
								// Cancel or No drops the record and remembers its index. Abort or
								// Ignore keeps the record but leaves the target container as it
								// is. Retry copies the container under the first free number, adds
								// it to loadedContainers and patches bytes 90 and 88. Yes
								// overwrites the target container with the source one and
								// refreshes loaded copies and container fields.
								switch (DRC) {
									case DialogResult.Cancel:
									case DialogResult.No:
										tmpList.Add(curField);
										break;
									case DialogResult.Abort:
									case DialogResult.Ignore:
										fsField.Write(feldB, curField * 316, 316);
										break;
									case DialogResult.Retry:
										//// Container unter neuer Nummer übernehmen
										byte Newnumber = Convert.ToByte(ValvoTra.Container.getFirstFreeContainer());
										fetchContainerWithNewNumber(number, Newnumber);
										GlobalFile.glbProject.loadedContainers.Add(new ContainerData(Newnumber, 5, 5));
										number = Newnumber;
										byte bNN = GlobalFile.I2B(Newnumber, 0);
										byte bNO = GlobalFile.I2B(Newnumber, 1);
										//Overwrite Bytearray with new Container-Number
										feldB[(curField * 316) + 90] = bNN;
										//low-Byte
										feldB[(curField * 316) + 88] = bNO;
										//high-Byte
										fsField.Write(feldB, curField * 316, 316);
										break;
									case DialogResult.Yes:
										//// Container aus dem Quellprojekt übernehmen
										fetchContainer(number);
										//// bereits geladenen Container neu laden
										if (GlobalFile.glbProject.loadedContainers != null) {
											foreach (ContainerData AD in GlobalFile.glbProject.loadedContainers) {
												if (AD.ContainerNr == number) {
													AD.LoadData(number);
													break;
												}
											}
										} else {
											GlobalFile.glbProject.loadedContainers = new List<ContainerData>();
											GlobalFile.glbProject.loadedContainers.Add(new ContainerData(number, 5, 5));
										}
										//// refresh containers
										foreach (Feld ItemC in GlobalFile.glbProject.fieldProperties) {
											if (ItemC is Container && ((Container)ItemC).Nummer == number) {
												ItemC.Refresh();
											}
										}
										fsField.Write(feldB, curField * 316, 316);
										break;
								}
							} else {
								fetchContainer(number);
								fsField.Write(feldB, curField * 316, 316);
							}
						} else {
							fsField.Write(feldB, curField * 316, 316);
						}
					}
					fsField.Close();
					tmpContainerList = null;
					try {
						// FeldE is rewritten only when records were dropped. Record i of FeldE is
						// taken to belong to record i of FeldB, so dropping index 1 of three
						// records writes records 0 and 2. Errors here are ignored.
						if (tmpList != null && tmpList.Count > 0) {
							string srcFile = Path.Combine(srcProjectFolder, "FeldE" + Strings.Format(srcPicNr, "000"));
							byte[] FeldE = null;
							fsField = new FileStream(srcFile, FileMode.Open, FileAccess.Read);
							if (fsField != null && fsField.Length > 0) {
								FeldE = new byte[(int)(fsField.Length - 1) + 1];
								fsField.Read(FeldE, 0, (int)fsField.Length);
								fsField.Close();
							}
							if (FeldE != null && FeldE.Length > 0) {
								fsField = new FileStream(Path.Combine(tarProjectFolder, "FeldE" + Strings.Format(tarPicNr, "000")), FileMode.Create, FileAccess.Write);
								// FeldE records are 128 bytes long. A 384-byte file gives
								// numFields1 = 2, so records 0 to 2 are checked.
								int numFields1 = (int)Math.Round(FeldE.Length / 128.0 - 1);
								for (int curField1 = 0; curField1 <= numFields1; curField1++) {
									if (!tmpList.Contains(curField1)) {
										fsField.Write(FeldE, curField1 * 128, 128);
									}
								}
								fsField.Close();
							}
						}
					} catch (Exception ex) {
						ProjectData.SetProjectError(ex);
						ProjectData.ClearProjectError();
					}
				} catch (Exception ex) {
					// On error the stream is closed and the exception text is shown.
					ProjectData.SetProjectError(ex);
					Exception e = ex;
					if (fsField != null) {
						fsField.Close();
					}
					Interaction.MsgBox(e.ToString());
					ProjectData.ClearProjectError();
				}
			}
		}
		
		/// <summary>
		/// Reads Containernamen.txt in Folder as UTF-16 text split at '\r', each line "nr:name". It
		/// returns the name of the first line whose number is above 0 and equals NR, or an empty
		/// string when the file or the line is missing. A non-numeric part before the colon throws
		/// to the caller.
		/// </summary>
		private string GetContainernameFromProject(int NR, string Folder)
		{
			//returns Containername of Nr in source project
			string Path = System.IO.Path.Combine(Folder, "Containernamen.txt");
			if (File.Exists(Path)) {
				BinaryReader brField = new BinaryReader(new FileStream(Path, FileMode.Open, FileAccess.Read));
				byte[] ContNames = new byte[(int)(brField.BaseStream.Length - 1) + 1];
				brField.Read(ContNames, 0, ContNames.Length);
				brField.Close();
				string[] tmpStringArray = Encoding.Unicode.GetString(ContNames).Split(new char[] {'\r'});
				if (tmpStringArray.Length > 0) {
					for (int zi = 0; zi <= tmpStringArray.Length - 1; zi++) {
						string tmpString = tmpStringArray[zi];
						int Container_nr = -1;
						string Container_name = "";
						int idxPos = Strings.InStr(1, tmpString, ":", CompareMethod.Binary);
						if (idxPos > 0) {
							Container_nr = Conversions.ToInteger(Strings.Left(tmpString, idxPos - 1));
							if (Container_nr > 0 && Container_nr == NR) {
								Container_name = Strings.Right(tmpString, tmpString.Length - idxPos);
								return Container_name;
							}
						}
					}
				}
			}
			return "";
		}
		
		/// <summary>
		/// Copies container nr from the source project to the same number in the target: FeldC,
		/// FeldF, and the Cntr_ and CntrV bitmaps, each only if present, overwriting. When
		/// ContainerNames is too short it grows to nr + 2 entries, so a length of 5 and nr 7 give
		/// 9. Entry nr then gets the name from the source's Containernamen.txt. Errors are shown as
		/// a message.
		/// </summary>
		private void fetchContainer(int nr)
		{
			//**loads container from source project to target project
			try {
				if (GlobalFile.glbProject.ContainerNames.Length <= nr) {
					GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[nr + 1 + 1]);
				}
				GlobalFile.glbProject.ContainerNames[nr] = GetContainernameFromProject(nr, srcProjectFolder);
				string srcPic = System.IO.Path.Combine(srcProjectFolder, "FeldC" + Strings.Format(nr, "000"));
				string tarPic = System.IO.Path.Combine(tarProjectFolder, "FeldC" + Strings.Format(nr, "000"));
				//** Container-File
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
				srcPic = System.IO.Path.Combine(srcProjectFolder, "FeldF" + Strings.Format(nr, "000"));
				tarPic = System.IO.Path.Combine(tarProjectFolder, "FeldF" + Strings.Format(nr, "000"));
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
				//**background-picture container
				srcPic = System.IO.Path.Combine(srcProjectFolder, "Cntr_" + Strings.Format(nr, "000") + ".bmp");
				tarPic = System.IO.Path.Combine(tarProjectFolder, "Cntr_" + Strings.Format(nr, "000") + ".bmp");
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
				//**preview-picture container
				srcPic = System.IO.Path.Combine(srcProjectFolder, "CntrV" + Strings.Format(nr, "000") + ".bmp");
				tarPic = System.IO.Path.Combine(tarProjectFolder, "CntrV" + Strings.Format(nr, "000") + ".bmp");
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				Interaction.MsgBox(e.ToString());
				ProjectData.ClearProjectError();
			}
		}
		
		/// <summary>
		/// Works like fetchContainer, but the target files and the name slot use newNr, while the
		/// source files and the name lookup use nr.
		/// </summary>
		private void fetchContainerWithNewNumber(int nr, int newNr)
		{
			//**loads container from source project to target project under the new number newNr
			try {
				if (GlobalFile.glbProject.ContainerNames.Length <= newNr) {
					GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[newNr + 1 + 1]);
				}
				GlobalFile.glbProject.ContainerNames[newNr] = GetContainernameFromProject(nr, srcProjectFolder);
				string srcPic = Path.Combine(srcProjectFolder, "FeldC" + Strings.Format(nr, "000"));
				string tarPic = Path.Combine(tarProjectFolder, "FeldC" + Strings.Format(newNr, "000"));
				//** Container-File
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
				srcPic = Path.Combine(srcProjectFolder, "FeldF" + Strings.Format(nr, "000"));
				tarPic = Path.Combine(tarProjectFolder, "FeldF" + Strings.Format(newNr, "000"));
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
				//**background-picture container
				srcPic = Path.Combine(srcProjectFolder, "Cntr_" + Strings.Format(nr, "000") + ".bmp");
				tarPic = Path.Combine(tarProjectFolder, "Cntr_" + Strings.Format(newNr, "000") + ".bmp");
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
				//**preview-picture container
				srcPic = Path.Combine(srcProjectFolder, "CntrV" + Strings.Format(nr, "000") + ".bmp");
				tarPic = Path.Combine(tarProjectFolder, "CntrV" + Strings.Format(newNr, "000") + ".bmp");
				if (File.Exists(srcPic)) {
					File.Copy(srcPic, tarPic, true);
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				Interaction.MsgBox(e.ToString());
				ProjectData.ClearProjectError();
			}
		}
		
		/// <summary>
		/// Copies the selected source container's files to the target number. Across projects it
		/// then remaps the text and symbol slots of the copied FeldC in place, much as copyPicture
		/// does for FeldB, but without the overwrite dialog or the symbol mapping. Afterwards it
		/// reloads a loaded copy, sets the target name, closes an open editor of that container and
		/// refreshes the lists.
		/// </summary>
		private void copyContainer()
		{
			try {
				string index_src = string.Empty;
				string index_tar = string.Empty;
				string lastContainerName = string.Empty;
				// The three digits start two characters after the first space, skipping the
				// leading 0 of the four-digit label, so "<label> 0012 - name" gives 012.
				index_src = lstSrcContainer.SelectedItem.ToString().Substring(lstSrcContainer.SelectedItem.ToString().IndexOf(" ") + 2, 3);
				int lastContainerPosition = -1;
				if (rdbNew.Checked) {
					// For a new target, the 000 format gives the file suffix and the 0000 format
					// gives the label for the final message.
					index_tar = Strings.Format(nudNew.Value, "000");
					lastContainerName = Strings.Format(nudNew.Value, "0000");
				} else if (rdbExisting.Checked) {
					// The position is kept so the old entry can be removed from the target list
					// once the name is set.
					lastContainerPosition = lstTarContainer.SelectedIndex;
					string tmpTXT = lstTarContainer.SelectedItem.ToString();
					index_tar = tmpTXT.Substring(tmpTXT.IndexOf(" ") + 2, 3);
					lastContainerName = tmpTXT.Substring(tmpTXT.IndexOf(" ") + 1, 4);
					tmpTXT = null;
				} else {
					return;
				}
				// Within one project, a container copied onto its own number is refused.
				if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0 && string.Compare(index_src, index_tar, StringComparison.Ordinal) == 0) {
					Interaction.MsgBox(GlobalFile.Language.GetString("*ContainerSrcEqualsTar"));
				} else {
					string[] disSArr = new string[3 + 1];
					string[] disTArr = new string[3 + 1];
					disSArr[0] = srcProjectFolder + "/FeldC" + index_src;
					disSArr[1] = srcProjectFolder + "/CntrV" + index_src + ".bmp";
					disSArr[2] = srcProjectFolder + "/Cntr_" + index_src + ".bmp";
					disSArr[3] = srcProjectFolder + "/FeldF" + index_src;
					disTArr[0] = tarProjectFolder + "/FeldC" + index_tar;
					disTArr[1] = tarProjectFolder + "/CntrV" + index_tar + ".bmp";
					disTArr[2] = tarProjectFolder + "/Cntr_" + index_tar + ".bmp";
					disTArr[3] = tarProjectFolder + "/FeldF" + index_tar;
					// Only existing source files are copied, overwriting. Target files with no
					// source counterpart remain in place.
					for (int zi = 0; zi <= disSArr.Length - 1; zi++) {
						if (File.Exists(disSArr[zi])) {
							File.Copy(disSArr[zi], disTArr[zi], true);
						}
					}
					//********************
					//if its not the same project transfer texts and symbols
					//********************
					if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) != 0) {
						string sourcePath = "";
						sourcePath = srcProjectFolder + "\\DotNet\\Feldtexte.txt";
						Hashtable FeldTextListSoll = new Hashtable();
						//Load source field-text
						if (!GlobalFile.LoadTexte(sourcePath, 0, ref FeldTextListSoll)) {
							Interaction.MsgBox("fehler beim laden der texte");
						}
						//// kopierten Container im Zielprojekt laden
						string containerPath = tarProjectFolder + "/FeldC" + index_tar;
						// The remapping works on the copied target FeldC: the file is read in full
						// here and written back after the loop.
						FileStream fsField = new FileStream(containerPath, FileMode.Open, FileAccess.Read);
						byte[] feldC = new byte[(int)(fsField.Length - 1) + 1];
						fsField.Read(feldC, 0, (int)fsField.Length);
						fsField.Close();
						//Need to iterate all records
						int numFields = (int)Math.Round(feldC.Length / 316.0 - 1);
						for (int curField = 0; curField <= numFields; curField++) {
							try {
								int cur = curField * 316;
								int Type = GlobalFile.B2I(feldC[cur + 32], feldC[cur + 33]);
								int[] textnrs = new int[8];
								for (int j = 0; j <= 7; j++) {
									textnrs[j] = GlobalFile.B2I(feldC[cur + 300 + j * 2], feldC[cur + 301 + j * 2]);
								}
								int isRot = 0;
								// Bit 128 of byte 294 chooses the symbol branch. Unlike
								// copyPicture, no type is forced to a branch, and type 22 is among
								// the types left unchanged.
								isRot = feldC[cur + 294] & 128;
								switch (Type) {
									case 1:
									case 2:
									case 6:
									case 7:
									case 8:
									case 9:
									case 10:
									case 11:
									case 12:
									case 19:
									case 25:
									case 27:
									case 28:
									case 30:
									case 31:
									case 35:
									case 36:
									case 37:
									case 40:
										if (isRot == 0) {
											int lowIndex;
											int maxIndex;
											//TEXT
											lowIndex = 0;
											//alle 8 texte der Station durchsuchen
											maxIndex = 7;
											// The slot counts per type are the same as in
											// copyPicture.
											switch (Type - 5) {
												case 0:
												case 30:
												case 32:
													maxIndex = 2;
													break;
												case 2:
												case 3:
												case 4:
												case 5:
												case 6:
												case 7:
												case 19:
												case 20:
												case 23:
												case 31:
													maxIndex = 1;
													break;
												case 22:
												case 25:
													maxIndex = 0;
													break;
												case 35:
													//// Textnummer steht als Text im Feld, nur Index 0 übernehmen
													string tmpStr = "";
													tmpStr = Encoding.Default.GetString(feldC, cur + 107, 30).TrimEnd(new char[] {' ', (char)0});
													textnrs[0] = Conversions.ToInteger(tmpStr);
													maxIndex = 0;
													break;
											}
											for (int j = lowIndex; j <= maxIndex; j++) {
												int textnr = 0;
												textnr = textnrs[j];
												if (textnr != 0) {
													string dialog = "";
													//******** Empfänger text
													try {
														dialog = (string)GlobalFile.glbProject.FieldTextList[new TextKey(textnr, GlobalFile.glbProject.AktuelleSprache + 1)];
													} catch (Exception ex) {
														ProjectData.SetProjectError(ex);
														Exception e = ex;
														dialog = "";
														ProjectData.ClearProjectError();
													}
													//******* Geber Text
													string srcDialog = "";
													try {
														srcDialog = (string)FeldTextListSoll[new TextKey(textnr, GlobalFile.glbProject.AktuelleSprache + 1)];
													} catch (Exception ex) {
														ProjectData.SetProjectError(ex);
														Exception e = ex;
														srcDialog = "";
														ProjectData.ClearProjectError();
													}
													if (srcDialog != null && srcDialog.Length > 0) {
														if (dialog == null || dialog.Length == 0) {
															//// Text im Zielprojekt vorhanden: dessen Nummer eintragen
															if (GlobalFile.glbProject.FieldTextList.ContainsValue((object)srcDialog)) {
																foreach (TextKey DialId in GlobalFile.glbProject.FieldTextList.Keys) {
																	string dialLang = (string)GlobalFile.glbProject.FieldTextList[DialId];
																	if (string.Compare(dialLang, srcDialog, StringComparison.Ordinal) == 0) {
																		if (Type == 40) {
																			string trString = DialId.TextNr.ToString();
																			System.Array.Copy(Encoding.Default.GetBytes(trString.PadRight(30)), 0, feldC, cur + 107, 30);
																		} else {
																			feldC[cur + 300 + j * 2] = GlobalFile.I2B(DialId.TextNr, 0);
																			feldC[cur + 301 + j * 2] = GlobalFile.I2B(DialId.TextNr, 1);
																		}
																		break;
																	}
																}
															} else {
																//save all languages on same text-index
																for (int zi = 0; zi <= GlobalFile.glbProject.LanguageCount - 1; zi++) {
																	dialog = "";
																	dialog = (string)FeldTextListSoll[new TextKey(textnr, zi + 1)];
																	if (dialog != null && dialog.Length > 0) {
																		if ( !GlobalFile.glbProject.FieldTextList.ContainsKey(new TextKey(textnr, zi + 1)) ) {
																			GlobalFile.glbProject.FieldTextList.Add(new TextKey(textnr, zi + 1), dialog);
																		}
																	}
																}
															}
														} else if (string.Compare(srcDialog, dialog, StringComparison.Ordinal) != 0) {
															int firstIndex = -1;
															//******* Empfängerprojekt hat eintrag für den Text
															if (GlobalFile.glbProject.FieldTextList.ContainsValue((object)srcDialog)) {
																foreach (TextKey DialId in GlobalFile.glbProject.FieldTextList.Keys) {
																	string dialLang = (string)GlobalFile.glbProject.FieldTextList[DialId];
																	//gefundener Text in Zielprojekt (auch andere Sprache!!!)
																	if (string.Compare(dialLang, srcDialog, StringComparison.Ordinal) == 0) {
																		if (Type == 40) {
																			string trString = DialId.TextNr.ToString();
																			System.Array.Copy(Encoding.Default.GetBytes(trString.PadRight(30)), 0, feldC, cur + 107, 30);
																		} else {
																			feldC[cur + 300 + j * 2] = GlobalFile.I2B(DialId.TextNr, 0);
																			feldC[cur + 301 + j * 2] = GlobalFile.I2B(DialId.TextNr, 1);
																		}
																		firstIndex = DialId.TextNr;
																		break;
																	}
																}
															}
															// Same free-number search as in copyPicture: the
															// lowest number from 1 to 40960 that has no text in
															// any language.
															if (firstIndex == -1) {
																//******** search for free text index in target project where no language exists
																int TextIndex = 0x1;
																do {
																	int Langflag = GlobalFile.glbProject.LanguageCount;
																	for (int zi = 0; zi <= GlobalFile.glbProject.LanguageCount - 1; zi++) {
																		if ( !GlobalFile.glbProject.FieldTextList.ContainsKey(new TextKey(TextIndex, zi + 1)) ) {
																			Langflag--;
																		}
																	}
																	if (Langflag == 0) {
																		//*******found free index
																		firstIndex = TextIndex;
																		break;
																	}
																	TextIndex++;
																} while (TextIndex <= 40960);
																if (firstIndex > -1) {
																	//**********save all languages on new text-index
																	for (int zi = 0; zi <= GlobalFile.glbProject.LanguageCount - 1; zi++) {
																		dialog = "";
																		dialog = (string)FeldTextListSoll[new TextKey(textnr, zi + 1)];
																		if (dialog != null && dialog.Length > 0) {
																			if ( !GlobalFile.glbProject.FieldTextList.ContainsKey(new TextKey(firstIndex, zi + 1)) ) {
																				GlobalFile.glbProject.FieldTextList.Add(new TextKey(firstIndex, zi + 1), dialog);
																			}
																		}
																	}
																	//*******neue Textnummer eintragen
																	if (Type == 40) {
																		string trString = firstIndex.ToString();
																		System.Array.Copy(Encoding.Default.GetBytes(trString.PadRight(30)), 0, feldC, cur + 107, 30);
																	} else {
																		feldC[cur + 300 + j * 2] = GlobalFile.I2B(firstIndex, 0);
																		feldC[cur + 301 + j * 2] = GlobalFile.I2B(firstIndex, 1);
																	}
																}
															}
														}
													}
												}
											}
										} else {
											//// Symbolnummern übernehmen
											int tmp;
											int Multiplikator;
											int Difference;
											for (int DialIndex = 0; DialIndex <= 7; DialIndex++) {
												if (textnrs[DialIndex] > 0) {
													int DialogNr = textnrs[DialIndex];
													Multiplikator = DialogNr / 100;
													Difference = DialogNr - Multiplikator * 100;
													string DestDestPicture = "";
													string DestSrcPicture = "";
													string DestChoicePicture = "";
													// The extension is png if the source has one, gif if
													// it has one (gif wins), and empty if it has
													// neither. The source path itself is built without
													// an extension.
													string[] srcBase = { srcProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(Multiplikator, "00"), "\\", Strings.Format(Difference, "00") };
													DestSrcPicture = string.Concat(srcBase);
													if (File.Exists(DestSrcPicture + ".png")) {
														DestChoicePicture = ".png";
													}
													if (File.Exists(DestSrcPicture + ".gif")) {
														DestChoicePicture = ".gif";
													}
													string[] destBase = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(Multiplikator, "00"), "\\", Strings.Format(Difference, "00") };
													DestDestPicture = string.Concat(destBase);
													//// Symbol gibt es im Ziel unter dieser Nummer nicht
													if ( !File.Exists(DestDestPicture + ".png") && !File.Exists(DestDestPicture + ".gif") ) {
														bool symbolFound = false;
														int[] crc32Table = GlobalFile.CreateCRC32Table();
														// get CRC32 of source image
														string crc32Dest = GlobalFile.GetCRC32(DestSrcPicture + DestChoicePicture, crc32Table);
														//// gleiches Symbol im Zielprojekt suchen
														for (int zi = 0; zi <= 99; zi++) {
															for (int zi1 = 0; zi1 <= 99; zi1++) {
																string destPowerPic;
																string[] searchPath = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(zi, "00"), "\\", Strings.Format(zi1, "00"), DestChoicePicture };
																destPowerPic = string.Concat(searchPath);
																if (File.Exists(destPowerPic)) {
																	// Compare CRC32 of both files
																	string crcFileDest = GlobalFile.GetCRC32(destPowerPic, crc32Table);
																	if (string.Compare(crcFileDest, crc32Dest, StringComparison.Ordinal) == 0) {
																		symbolFound = true;
																		int symbolNr = zi * 100;
																		symbolNr += zi1;
																		feldC[cur + 300 + DialIndex * 2] = GlobalFile.I2B(symbolNr, 0);
																		feldC[cur + 301 + DialIndex * 2] = GlobalFile.I2B(symbolNr, 1);
																		break;
																	}
																}
															}
															if (symbolFound) {
																break;
															}
														}
														// copy symbol
														if ( !symbolFound ) {
															// create destination directory if not exists
															if ( !Directory.Exists(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(Multiplikator, "00")) ) {
																Directory.CreateDirectory(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(Multiplikator, "00"));
															}
															// copy file
															File.Copy(DestSrcPicture + DestChoicePicture, DestDestPicture + DestChoicePicture);
														}
													} else {
														//calculate crc32 of both pictures
														int[] crc32Table = GlobalFile.CreateCRC32Table();
														string crc32First = GlobalFile.GetCRC32(DestSrcPicture + DestChoicePicture, crc32Table);
														string crc32Second = GlobalFile.GetCRC32(DestDestPicture + DestChoicePicture, crc32Table);
														if (string.Compare(crc32First, crc32Second, StringComparison.Ordinal) != 0) {
															bool symbolFound = false;
															//// search for empty ID and save file there
															for (int zi = 0; zi <= 99; zi++) {
																for (int zi1 = 0; zi1 <= 99; zi1++) {
																	string destDestPicExtended;
																	string[] freePath = { tarProjectFolder, "\\DotNet\\VisSymbo\\", Strings.Format(zi, "00"), "\\", Strings.Format(zi1, "00") };
																	destDestPicExtended = string.Concat(freePath);
																	if ( !File.Exists(destDestPicExtended + ".png") && !File.Exists(destDestPicExtended + ".gif") ) {
																		symbolFound = true;
																		if ( !Directory.Exists(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(zi, "00")) ) {
																			Directory.CreateDirectory(tarProjectFolder + "\\DotNet\\VisSymbo\\" + Strings.Format(zi, "00"));
																		}
																		DestDestPicture = destDestPicExtended;
																		//copy file
																		File.Copy(DestSrcPicture + DestChoicePicture, DestDestPicture + DestChoicePicture);
																		//set new picture ID in bytearray
																		tmp = zi * 100;
																		tmp += zi1;
																		feldC[cur + 300 + DialIndex * 2] = GlobalFile.I2B(tmp, 0);
																		feldC[cur + 301 + DialIndex * 2] = GlobalFile.I2B(tmp, 1);
																		break;
																	}
																}
																if (symbolFound) {
																	break;
																}
															}
														}
													}
												}
											}
										}
										break;
									case 15:
									case 18:
									case 22:
									case 24:
									case 32:
									case 33:
									case 34:
									case 38:
									case 39:
										break;
								}
							} catch (Exception ex) {
								// An error in one record is dropped, and that record keeps its
								// bytes.
								ProjectData.SetProjectError(ex);
								Exception e = ex;
								ProjectData.ClearProjectError();
							}
						}
						//*******Ende der Text- und Symbolbehandlung für feldC
						fsField = new FileStream(containerPath, FileMode.Create, FileAccess.Write);
						fsField.Write(feldC, 0, feldC.Length);
						fsField.Close();
					}
					//// geladenen Container neu laden
					foreach (var tmpContainer in GlobalFile.glbProject.loadedContainers ?? new List<ContainerData>()) {
						if (tmpContainer.ContainerNr == Conversion.Val(index_tar)) {
							tmpContainer.LoadData((int)Math.Round(Conversion.Val(index_tar)));
							//Refresh container fields too
							foreach (Feld fp in GlobalFile.glbProject.fieldProperties) {
								if (fp is Container && ((Container)fp).Nummer == tmpContainer.ContainerNr) {
									fp.Refresh();
								}
							}
							break;
						}
					}
					//********************
					//if its the same project than take the name of the source container
					//********************
					if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0) {
						// Same project: the target name is the source name plus the copy suffix.
						// ContainerNames grows to index_tar + 2 entries when needed.
						string newContName = string.Empty;
						if (Conversion.Val(index_tar) >= 0 && Conversion.Val(index_src) >= 0) {
							if (GlobalFile.glbProject.ContainerNames.Length <= Conversion.Val(index_tar)) {
								GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[(int)Math.Round(Conversion.Val(index_tar) + 1) + 1]);
							}
							newContName = GlobalFile.glbProject.ContainerNames[Convert.ToInt32(index_src)] + " " + GlobalFile.Language.GetString("*frmCopy_Copy");
						}
						//// existing target entry is removed from the list
						if (lastContainerPosition >= 0 && lastContainerPosition < lstTarContainer.Items.Count) {
							// The replaced entry is removed from the target list before the lists
							// are refilled.
							lstTarContainer.Items.RemoveAt(lastContainerPosition);
						}
						GlobalFile.glbProject.ContainerNames[Convert.ToInt32(index_tar)] = newContName;
					} else {
						//if the projects are different than read the containername file of the source project
						//the file is like numberofcontainer:CONTAINERNAME
						string newContName = string.Empty;
						// Different projects: the name comes from the source's Containernamen.txt
						// line "nr:name", taken as it stands. Without that file it comes from
						// CntrName1, whose 30-byte records are indexed by container number, so
						// container 12 sits at bytes 360 to 389; that name is trimmed and given
						// the copy suffix.
						if (Conversion.Val(index_tar) >= 0 && Conversion.Val(index_src) >= 0) {
							string trTxtFilePath;
							trTxtFilePath = "";
							trTxtFilePath = srcProjectFolder + "\\Containernamen.txt";
							//Containernamen.txt vorhanden?
							if (File.Exists(trTxtFilePath)) {
								FileStream fsNames = new FileStream(trTxtFilePath, FileMode.Open, FileAccess.Read);
								byte[] tmpContNames = new byte[(int)(fsNames.Length - 1) + 1];
								fsNames.Read(tmpContNames, 0, tmpContNames.Length);
								fsNames.Close();
								string[] tmpStringArray = Encoding.Unicode.GetString(tmpContNames).Split(new char[] {'\r'});
								foreach (string tmpString in tmpStringArray) {
									string[] tmpStringArrayNested = tmpString.Split(new char[] {':'}, 2);
									if (tmpStringArrayNested.Length == 2 && int.TryParse(tmpStringArrayNested[0], out int result) && result >= 0 && Conversion.Val(index_src) == result) {
										if (GlobalFile.glbProject.ContainerNames.Length <= Conversion.Val(index_tar)) {
											GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[(int)Math.Round(Conversion.Val(index_tar) + 1) + 1]);
										}
										newContName = tmpStringArrayNested[1];
										break;
									}
								}
							} else if (File.Exists(Path.Combine(srcProjectFolder, "CntrName1"))) {
								//CntrName1 vorhanden?
								if (GlobalFile.glbProject.ContainerNames.Length <= Conversion.Val(index_tar)) {
									GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[(int)Math.Round(Conversion.Val(index_tar) + 1) + 1]);
								}
								FileStream fsNames = new FileStream(Path.Combine(srcProjectFolder, "CntrName1"), FileMode.Open, FileAccess.Read);
								byte[] contNames = new byte[(int)(fsNames.Length - 1) + 1];
								fsNames.Read(contNames, 0, contNames.Length);
								fsNames.Close();
								if (Conversion.Val(index_src) * 30 + 30 <= contNames.Length) {
									newContName = Encoding.Default.GetString(contNames, (int)Math.Round(Conversion.Val(index_src) * 30), 30).TrimEnd() + " " + GlobalFile.Language.GetString("*frmCopy_Copy");
								}
							}
						}
						//// existing target entry is removed from the list
						if (lastContainerPosition >= 0 && lastContainerPosition < lstTarContainer.Items.Count) {
							lstTarContainer.Items.RemoveAt(lastContainerPosition);
						}
						GlobalFile.glbProject.ContainerNames[(int)Math.Round(Conversion.Val(index_tar))] = newContName;
					}
					//******schaut ob das Fenster des Containers offen ist
					FrmBild FBD = null;
					// Container editors are FrmBild windows whose Nr is the negated container
					// number, so container 12 shows as Nr -12. HideOnClose is cleared so that
					// Close removes the window instead of hiding it.
					foreach (Form item in GlobalFile.frmMain0.dockPanel.Contents) {
						if (item is FrmBild) {
							int nr = ((FrmBild)item).Nr;
							if (nr <= 0 && (nr * -1) == Conversion.Val(index_tar)) {
								FBD = (FrmBild)item;
							}
						}
					}
					if (FBD != null) {
						FBD.HideOnClose = false;
						FBD.Close();
					}
					//Add Containers to LIST if containerlist is open
					if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container) {
						GlobalFile.frmPictureListe0.AddContainers2List();
					}
					Interaction.MsgBox(lstSrcContainer.SelectedItem.ToString() + " " + GlobalFile.Language.GetString("*ContainerKopiertNach") + " " + lastContainerName + "\r\n");
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				// Any error shows one message. The lists are still refilled below.
				Interaction.MsgBox(GlobalFile.Language.GetString("*frmCopy_ErrorCopyingContainer"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
			//refresh source and target container list
			if (string.Compare(srcProjectFolder, tarProjectFolder, true) == 0) {
				ReFillSrcCntrList();
				ReFillTarCntrList();
			} else {
				ReFillTarCntrList();
			}
		}
		
		/// <summary>
		/// Takes the combo text as the source folder, clears the source list, the preview and the
		/// copy button, then refills the list from that folder. Container files need the name feldc
		/// plus a fully numeric rest, so FeldC012 gives 12. Names come from the open project when
		/// the folder is the target, and from loadContainerNames otherwise. A folder that does not
		/// exist leaves the list empty.
		/// </summary>
		private void cmbProject_SelectedIndexChanged(object sender, EventArgs e)
		{
			srcProjectFolder = cmbProject.Text;
			btnCopy.Enabled = false;
			lstSrcContainer.Items.Clear();
			picSrcPreview.Image = null;
			picSrcPreview.Visible = false;
			// Shrinking to 310 hides the preview area until a new source is picked.
			Height = 310;
			if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
				//// update lstSrcContainer
				if (Directory.Exists(srcProjectFolder)) {
					string[] srcNames = null;
					//// if srcProject Path != tarProject Path
					if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) != 0) {
						srcNames = loadContainerNames(srcProjectFolder);
					}
					string[] files = Directory.GetFiles(srcProjectFolder);
					foreach (string item in files) {
						string name = item.Substring(item.LastIndexOf(Path.DirectorySeparatorChar) + 1, item.Length - item.LastIndexOf(Path.DirectorySeparatorChar) - 1);
						int nr = 0;
						if (name.ToLower().StartsWith("feldc") && name.Length >= 6 && int.TryParse(name.Substring(5), out nr)) {
							string tmpName = GlobalFile.Language.GetString("*Container_Generell") + " " + Strings.Format(nr, "0000");
							//// if srcProject Path= tarProject Path
							if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0) {
								if (GlobalFile.glbProject.ContainerNames.Length > nr && !string.IsNullOrEmpty(GlobalFile.glbProject.ContainerNames[nr])) {
									tmpName += " - " + GlobalFile.glbProject.ContainerNames[nr];
								}
								//// else if src Cntr Names contain this container
							} else if (srcNames != null && srcNames.Length > nr && !string.IsNullOrEmpty(srcNames[nr])) {
								tmpName += " - " + srcNames[nr];
							}
							lstSrcContainer.Items.Add(tmpName);
						}
					}
				}
			} else if (string.Compare(m_Mode, "Bild", StringComparison.Ordinal) == 0) {
				// Pictures 1 to 9999 named bild_<number> are listed. For another project, the
				// UTF-16 names from PictureNames.txt are used. PicName1 names, at index nr - 1,
				// are used only when that file yielded no lines.
				if (Directory.Exists(srcProjectFolder)) {
					string[] srcNames = null;
					string[] srcNamesUnicode = null;
					//// if srcProject Path != tarProject Path
					if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) != 0) {
						srcNames = loadPictureNames(srcProjectFolder);
						srcNamesUnicode = loadPictureNamesUnicode(srcProjectFolder);
					}
					string[] files = Directory.GetFiles(srcProjectFolder);
					foreach (string item in files) {
						string name = Path.GetFileNameWithoutExtension(item);
						int nr = 0;
						//Stellt sicher, dass der Bildindex zwischen 1..9999 ist
						if (name.ToLower().StartsWith("bild_") && name.Length >= 6 && int.TryParse(name.Substring(name.IndexOf("_") + 1), out nr) && nr >= 1 && nr <= 9999) {
							string tmpName = GlobalFile.Language.GetString("*Picture_Generell") + " " + Strings.Format(nr, "0000");
							if (string.Compare(srcProjectFolder, tarProjectFolder, StringComparison.Ordinal) == 0) {
								if (GlobalFile.glbProject.BildNamen.Length >= nr && GlobalFile.glbProject.BildNamen[nr - 1] != null && !string.IsNullOrEmpty(GlobalFile.glbProject.BildNamen[nr - 1])) {
									tmpName += " - " + GlobalFile.glbProject.BildNamen[nr - 1];
								}
							} else if (srcNamesUnicode != null && srcNamesUnicode.Length > 0) {
								string[] tmpString = null;
								char[] sep = { ':' };
								for (int zi = 0; zi <= srcNamesUnicode.Length - 1; zi++) {
									if (!string.IsNullOrEmpty(srcNamesUnicode[zi])) {
										tmpString = srcNamesUnicode[zi].Split(sep, 2);
										// result + 1 == nr converts the zero-based file number, so
										// line "11:Pump" names picture 12.
										if (tmpString.Length == 2 && int.TryParse(tmpString[0], out int result) && result + 1 == nr) {
											tmpName += " - " + tmpString[1];
											break;
										}
									}
								}
								// if SourceProject doesnt contain Unicode Picture Names
							} else if (srcNames != null && srcNames.Length >= nr && srcNames[nr - 1] != null && !string.IsNullOrEmpty(srcNames[nr - 1])) {
								tmpName += " - " + srcNames[nr - 1];
							}
							//// wenn es den bildeintrag in der liste noch nicht gibt --  ACHTUNG: BILD MIT SPRACHKOMPONENTE KOMMT MEHR ALS EINMAL VOR!!!
							if (!lstSrcContainer.Items.Contains(tmpName)) {
								lstSrcContainer.Items.Add(tmpName);
							}
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Copying is enabled when a source is selected and the target side is ready: either a new
		/// number is chosen, or an existing target is selected. With a selection, the form grows to
		/// at least 613 by 525 and shows the source preview.
		/// </summary>
		private void lstSrcContainer_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (lstSrcContainer.SelectedIndex != -1 && (rdbNew.Checked || (rdbExisting.Checked && lstTarContainer.SelectedItems.Count > 0))) {
				btnCopy.Enabled = true;
			}
			if (lstSrcContainer.SelectedIndex != -1) {
				//// minimum und größe testen
				if (Width < 613) {
					Width = 613;
				}
				if (Height < 525) {
					Height = 525;
				}
				// form entsprechend ausdehnen
				picSrcPreview.Visible = true;
				grpPreview.Visible = true;
				// The number is read from the four characters after the first space. It becomes a
				// three-digit suffix below 1000, so 12 gives 012.
				int nr = (int)Math.Round(Conversion.Val(lstSrcContainer.SelectedItem.ToString().Substring(lstSrcContainer.SelectedItem.ToString().IndexOf(" ") + 1, 4)));
				string index = string.Empty;
				if (nr < 1000) {
					index = Strings.Format(nr, "000");
				} else {
					index = nr.ToString();
				}
				// For pictures the png is tried first, then the bmp. The preview is the background
				// with the picture's fields drawn by DrawFieldsToPicture, fitted to the box. When
				// that call returns null, the previous image stays.
				string postfix = ".png";
				if (string.Compare(m_Mode, "Bild", StringComparison.Ordinal) == 0) {
					//// if file exists
					if (File.Exists(srcProjectFolder + "/BILD_" + index + postfix)) {
						try {
							FileStream fs = new FileStream(srcProjectFolder + "/BILD_" + index + postfix, FileMode.Open, FileAccess.Read);
							Bitmap preview = (Bitmap)DrawFieldsToPicture(srcProjectFolder + "/BILD_" + index + postfix, srcProjectFolder + "/FeldB" + index);
							if (preview != null) {
								picSrcPreview.Image = fitImage(preview);
							}
							fs.Close();
						} catch (Exception exp) {
							ProjectData.SetProjectError(exp);
							Exception ex = exp;
							Interaction.MsgBox(ex.ToString());
							ProjectData.ClearProjectError();
						}
					} else {
						postfix = ".bmp";
						//// if file exists
						if (File.Exists(srcProjectFolder + "/BILD_" + index + postfix)) {
							try {
								FileStream fs = new FileStream(srcProjectFolder + "/BILD_" + index + postfix, FileMode.Open, FileAccess.Read);
								Bitmap preview = (Bitmap)DrawFieldsToPicture(srcProjectFolder + "/BILD_" + index + postfix, srcProjectFolder + "/FeldB" + index);
								if (preview != null) {
									picSrcPreview.Image = fitImage(preview);
								}
								fs.Close();
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exp = ex;
								Interaction.MsgBox(exp.ToString());
								ProjectData.ClearProjectError();
							}
						}
					}
				} else if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
					//// if file exists
					if (File.Exists(srcProjectFolder + "/CntrV" + index + postfix)) {
						try {
							FileStream fs = new FileStream(srcProjectFolder + "/CntrV" + index + postfix, FileMode.Open, FileAccess.Read);
							picSrcPreview.Image = fitImage(Image.FromStream(fs));
							fs.Close();
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exp = ex;
							ProjectData.ClearProjectError();
						}
					} else {
						postfix = ".bmp";
						//// if file exists
						if (File.Exists(srcProjectFolder + "/CntrV" + index + postfix)) {
							try {
								FileStream fs = new FileStream(srcProjectFolder + "/CntrV" + index + postfix, FileMode.Open, FileAccess.Read);
								picSrcPreview.Image = fitImage(Image.FromStream(fs));
								fs.Close();
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exp = ex;
								ProjectData.ClearProjectError();
							}
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Any change of the target selection, including clearing it, checks rdbExisting. Copying
		/// is enabled as soon as a source is selected.
		/// </summary>
		private void lstTarContainer_SelectedIndexChanged(object sender, EventArgs e)
		{
			rdbExisting.Checked = true;
			if (lstSrcContainer.SelectedIndex >= 0) {
				btnCopy.Enabled = true;
			}
			// With a target selected, the form grows to at least 490 by 525 and shows the target
			// preview, built like the source preview.
			if (lstTarContainer.SelectedIndex != -1 && lstTarContainer.SelectedIndex != -1) {
				//// minimum und größe testen
				if (Width < 490) {
					Width = 490;
				}
				if (Height < 525) {
					Height = 525;
				}
				// form entsprechend ausdehnen
				picTarPreview.Visible = true;
				grpPreview.Visible = true;
				string postfix = ".png";
				if (string.Compare(m_Mode, "Bild", StringComparison.Ordinal) == 0) {
					int nr = (int)Math.Round(Conversion.Val(lstTarContainer.SelectedItem.ToString().Substring(lstTarContainer.SelectedItem.ToString().IndexOf(" ") + 1, 4)));
					string index = string.Empty;
					if (nr < 1000) {
						index = Strings.Format(nr, "000");
					} else {
						index = nr.ToString();
					}
					//// if file exists
					if (File.Exists(GlobalFile.glbProject.Path + "/BILD_" + index + postfix)) {
						try {
							FileStream fs = new FileStream(GlobalFile.glbProject.Path + "/BILD_" + index + postfix, FileMode.Open, FileAccess.Read);
							Bitmap preview = (Bitmap)DrawFieldsToPicture(tarProjectFolder + "/BILD_" + index + postfix, tarProjectFolder + "/FeldB" + index);
							if (preview != null) {
								picTarPreview.Image = fitImage(preview);
							}
							fs.Close();
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exp = ex;
							ProjectData.ClearProjectError();
						}
					} else {
						postfix = ".bmp";
						//// if file exists
						if (File.Exists(GlobalFile.glbProject.Path + "/BILD_" + index + postfix)) {
							try {
								FileStream fs = new FileStream(GlobalFile.glbProject.Path + "/BILD_" + index + postfix, FileMode.Open, FileAccess.Read);
								Bitmap preview = (Bitmap)DrawFieldsToPicture(tarProjectFolder + "/BILD_" + index + postfix, tarProjectFolder + "/FeldB" + index);
								if (preview != null) {
									picTarPreview.Image = fitImage(preview);
								}
								fs.Close();
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exp = ex;
								ProjectData.ClearProjectError();
							}
						}
					}
				} else if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0) {
					int nr = (int)Math.Round(Conversion.Val(lstTarContainer.SelectedItem.ToString().Substring(lstTarContainer.SelectedItem.ToString().IndexOf(" ") + 1, 4)));
					string index = string.Empty;
					if (nr < 1000) {
						index = Strings.Format(nr, "000");
					} else {
						index = nr.ToString();
					}
					//// if file exists
					if (File.Exists(tarProjectFolder + "/CntrV" + index + postfix)) {
						try {
							FileStream fs = new FileStream(tarProjectFolder + "/CntrV" + index + postfix, FileMode.Open, FileAccess.Read);
							picTarPreview.Image = fitImage(Image.FromStream(fs));
							fs.Close();
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception exp = ex;
							ProjectData.ClearProjectError();
						}
					} else {
						postfix = ".bmp";
						//// if file exists
						if (File.Exists(tarProjectFolder + "/CntrV" + index + postfix)) {
							try {
								FileStream fs = new FileStream(tarProjectFolder + "/CntrV" + index + postfix, FileMode.Open, FileAccess.Read);
								picTarPreview.Image = fitImage(Image.FromStream(fs));
								fs.Close();
							} catch (Exception ex) {
								ProjectData.SetProjectError(ex);
								Exception exp = ex;
								ProjectData.ClearProjectError();
							}
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Scales an image down to fit the 257 by 182 preview box, keeping the aspect ratio unless
		/// it is square. A 514x182 image has the larger width, so it becomes 257 wide and round(182
		/// * 257 / 514) = 91 high. A 200x400 image becomes 182 high and round(200 * 182 / 400) = 91
		/// wide. A larger square is stretched to 257x182. Images that already fit are returned
		/// unchanged.
		/// </summary>
		private Image fitImage(Image img)
		{
			Image iReturn = img;
			int w = iReturn.Width;
			int h = iReturn.Height;
			int ww = 257;
			int wh = 182;
			// GetThumbnailImage takes an abort callback and callback data; null and a zero pointer
			// pass neither.
			System.IntPtr nothing = new System.IntPtr();
			if (w > ww | h > wh) {
				if (w > h) {
					// This branch runs when the image is wider than tall.
					return iReturn.GetThumbnailImage(ww, (int)Math.Round(h * (ww / (double)w)), null, nothing);
				} else if (h > w) {
					return iReturn.GetThumbnailImage((int)Math.Round(w * (wh / (double)h)), wh, null, nothing);
				} else {
					return iReturn.GetThumbnailImage(ww, wh, null, nothing);
				}
			} else {
				return iReturn;
			}
		}
		
		private void nudNew_Click(object sender, EventArgs e)
		{
			// Clicking the number box selects the new-number option.
			rdbNew.Checked = true;
		}
		
		/// <summary>
		/// Keeps nudNew on free numbers, judging the direction by comparison with m_lastValue. Each
		/// assignment to nudNew.Value inside this handler raises it again.
		/// </summary>
		private void nudNew_ValueChanged(object sender, EventArgs e)
		{
			if (string.Compare(m_Mode, "Bild", StringComparison.Ordinal) == 0) {
				// Pictures: a taken number is replaced by the result of getFirstFreePicture,
				// called with true when moving down and false when moving up. A result of -1
				// restores m_lastValue, and a free number is accepted.
				if ( !FrmBild.PictureIsFree(Convert.ToInt32(nudNew.Value)) ) {
					//// if work against down direction
					if (new decimal(m_lastValue) > nudNew.Value) {
						//// empty freePicture
						int tmpI = FrmBild.getFirstFreePicture(Convert.ToInt32(nudNew.Value), true);
						//// if found set value
						if (tmpI > -1) {
							nudNew.Value = tmpI;
							m_lastValue = tmpI;
						} else {
							nudNew.Value = m_lastValue;
						}
					} else //// if work against up direction
						{
						int tmpI = FrmBild.getFirstFreePicture(Convert.ToInt32(nudNew.Value), false);
						//// if found set value
						if (tmpI > -1) {
							nudNew.Value = tmpI;
							m_lastValue = tmpI;
						} else {
							nudNew.Value = m_lastValue;
						}
					}
				} else {
					m_lastValue = Convert.ToInt32(nudNew.Value);
				}
			} else if (string.Compare(m_Mode, "Container", StringComparison.Ordinal) == 0 && m_usedContainers.Contains(Convert.ToInt32(nudNew.Value))) {
				//// if work against down direction
				if (new decimal(m_lastValue) > nudNew.Value) {
					// Containers moving down: numbers are scanned down to 0 for one not in
					// m_usedContainers. With 3, 4 and 5 used, a step from 6 to 5 lands on 2. When
					// the value sits at position 0 of m_usedContainers, or nothing below is free,
					// m_lastValue is restored.
					int tmpI = m_usedContainers.IndexOf(Convert.ToInt32(nudNew.Value));
					if (tmpI > 0) {
						//// search for empty container nr
						for (int i = Convert.ToInt32(nudNew.Value); i >= 0; i--) {
							if ( !m_usedContainers.Contains(i) ) {
								nudNew.Value = i;
								m_lastValue = i;
								return;
							}
						}
						nudNew.Value = m_lastValue;
					} else {
						nudNew.Value = m_lastValue;
					}
				} else {
					// Moving up steps past every used number. Each step re-enters this handler.
					// If no free number remains up to the Maximum, the last value is restored.
					if (!Enumerable.Range(Convert.ToInt32(nudNew.Value), Convert.ToInt32(nudNew.Maximum) - Convert.ToInt32(nudNew.Value) + 1).Any(i => !m_usedContainers.Contains(i))) {
						nudNew.Value = m_lastValue;
						return;
					}
					// With 3, 4 and 5 used, a step up from 2 to 3 ends at 6, and the nested calls
					// pass through 4 and 5.
					while (m_usedContainers.Contains(Convert.ToInt32(nudNew.Value))) {
						nudNew.Value += 1;
					}
					m_lastValue = Convert.ToInt32(nudNew.Value);
				}
			}
		}
		
		private void bntSelectProject_Click(object sender, EventArgs e)
		{
			// Adds the project chosen in the dialog to the combo and selects it, which loads its
			// entries as the source.
			frmProjektDialog FPD = new frmProjektDialog(DialogMode.CopyPicOrContainer);
			if (FPD.ShowDialog() == DialogResult.OK) {
				string ProjektPath = Path.Combine(FPD.FilePath, FPD.FileName);
				cmbProject.Items.Add(ProjektPath);
				cmbProject.SelectedItem = ProjektPath;
			}
		}
		
		/// <summary>
		/// Reads picture names from PicName1 as 32-byte records, with the name in bytes 2 to 31,
		/// trimmed; record i names picture i + 1. A 96-byte file gives three entries. Returns null
		/// when the file is missing.
		/// </summary>
		private string[] loadPictureNames(string prjPath)
		{
			if (File.Exists(prjPath + "\\PicName1")) {
				BinaryReader brField = new BinaryReader(new FileStream(prjPath + "\\PicName1", FileMode.Open, FileAccess.Read));
				byte[] picName1 = new byte[(int)(brField.BaseStream.Length - 1) + 1];
				brField.Read(picName1, 0, (int)brField.BaseStream.Length);
				string[] tmpES = new string[(int)Math.Round(brField.BaseStream.Length / 32.0 - 1) + 1];
				for (int i = 0; i <= (int)Math.Round(brField.BaseStream.Length / 32.0 - 1); i++) {
					if (picName1.Length >= (i) * 32 + 2 + 30) {
						tmpES[i] = Strings.Trim(Encoding.Default.GetString(picName1, i * 32 + 2, 30));
					}
				}
				brField.Close();
				return tmpES;
			}
			return null;
		}
		
		/// <summary>
		/// Returns the raw UTF-16 lines of PictureNames.txt split at '\r', or null when the file is
		/// missing or unreadable. Callers parse "n:name" themselves. The stream is closed in
		/// finally either way.
		/// </summary>
		private string[] loadPictureNamesUnicode(string prjPath)
		{
			string[] tmpStringArray = null;
			byte[] tmpBytes = null;
			FileStream tmpFrd = null;
			string tmpPath = null;
			try {
				//Pfad zur NameFile
				tmpPath = Path.Combine(prjPath, "PictureNames.txt");
				//ist NameFile überhaupt vorhanden?
				if (File.Exists(tmpPath)) {
					//NameFile in ByteArray[] laden
					tmpFrd = new FileStream(tmpPath, FileMode.Open, FileAccess.Read);
					tmpBytes = new byte[(int)(tmpFrd.Length - 1) + 1];
					tmpFrd.Read(tmpBytes, 0, tmpBytes.Length);
					//ByteArray in String-Array umwandeln
					tmpStringArray = Encoding.Unicode.GetString(tmpBytes).Split(new char[] {'\r'});
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			} finally {
				tmpPath = null;
				tmpBytes = null;
				if (tmpFrd != null) {
					tmpFrd.Close();
					tmpFrd.Dispose();
					tmpFrd = null;
				}
			}
			return tmpStringArray;
		}
		
		private string[] loadContainerNames(string prjPath)
		{
			List<string> tmpList = new List<string>();
			try {
				string containertxtPath = "";
				//Pfad zu Containernamen.txt im Ausgangsprojekt
				containertxtPath = prjPath + "\\Containernamen.txt";
				if (File.Exists(containertxtPath)) {
					BinaryReader brField = new BinaryReader(new FileStream(containertxtPath, FileMode.Open, FileAccess.Read));
					byte[] tmpContNames = new byte[(int)(brField.BaseStream.Length - 1) + 1];
					brField.Read(tmpContNames, 0, tmpContNames.Length);
					brField.Close();
					string[] tmpStringArray = Encoding.Unicode.GetString(tmpContNames).Split(new char[] {'\r'});
					foreach (string tmpString in tmpStringArray) {
						string[] tmpStringArrayNested = tmpString.Split(new char[] {':'}, 2);
						// Entries are stored at the index of their container number. Numbers
						// missing from the file stay empty.
						if (tmpStringArrayNested.Length == 2 && int.TryParse(tmpStringArrayNested[0], out int result) && result >= 0) {
							while (tmpList.Count <= result) {
								tmpList.Add(null);
							}
							tmpList[result] = tmpStringArrayNested[1];
						}
					}
				} else if (File.Exists(prjPath + "/CntrName1")) {
					//Container-Namen-File vorhanden?
					BinaryReader brField = new BinaryReader(new FileStream(prjPath + "/CntrName1", FileMode.Open, FileAccess.Read));
					byte[] tmpContNames = new byte[(int)(brField.BaseStream.Length - 1) + 1];
					brField.Read(tmpContNames, 0, (int)brField.BaseStream.Length);
					brField.Close();
					// Integer division drops a trailing partial record, so 95 bytes give three
					// names.
					for (int cnt = 0; cnt <= tmpContNames.Length / 30 - 1; cnt++) {
						tmpList.Add(Encoding.Default.GetString(tmpContNames, cnt * 30, 30).TrimEnd(new char[] {' ', (char)0}));
					}
				}
				return tmpList.ToArray();
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				ProjectData.ClearProjectError();
			}
			return null;
		}
		
		private void frmCopy_SizeChanged(object sender, EventArgs e)
		{
			// During start-up every size change snaps the height back to 310.
			if (m_startUp) {
				Height = 310;
			}
		}
		
		private void rdbNew_CheckedChanged(object sender, EventArgs e)
		{
			// Checking rdbNew clears and hides the target preview; unchecking it leaves the
			// preview as it is.
			if (((RadioButton)sender).Checked) {
				picTarPreview.Image = null;
				picTarPreview.Visible = false;
			}
		}
		
		/// <summary>
		/// Builds a preview bitmap. It loads the background image and the field records from
		/// fieldPath. Container fields are drawn with their CntrV bitmap from the picture's folder
		/// at the field location; other fields draw themselves through DrawToBitmap after being
		/// parented to a temporary PictureBox. It returns a new Bitmap copy, or null when the
		/// picture is missing but the field file exists, when another call is running, or after an
		/// error.
		/// </summary>
		private Image DrawFieldsToPicture(string picPath, string fieldPath)
		{
			fieldPath = GlobalFile.VorhandeneDatei(fieldPath);
			if ( !File.Exists(picPath) && File.Exists(fieldPath) ) {
				return null;
			}
			//is already loaded / processing
			if (pk) {
				return null;
			}
			pk = true;
			try {
				PictureBox backgroundImage = new PictureBox();
				Cursor = Cursors.WaitCursor;
				List<Feld> fields = new List<Feld>();
				// Read and load errors are ignored here. With no image loaded, the next step
				// throws into the outer catch, which shows the error and returns null.
				try {
					// Read Fields
					FileStream fs = new FileStream(fieldPath, FileMode.Open, FileAccess.Read);
					byte[] feldB = new byte[(int)(fs.Length - 1) + 1];
					fs.Read(feldB, 0, feldB.Length);
					fs.Close();
					//Create Datatypes
					fields = GlobalFile.setFieldProperties(feldB, null, null, 0);
					// Load Picture
					fs = new FileStream(picPath, FileMode.Open, FileAccess.Read);
					backgroundImage.Image = Image.FromStream(fs);
					fs.Close();
				} catch ( Exception pe ) {
					ProjectData.SetProjectError(pe);
					ProjectData.ClearProjectError();
				}
				//indexed bitmaps are converted to 24 bit before drawing
				Bitmap returnImage = (Bitmap)backgroundImage.Image;
				// Graphics.FromImage cannot draw on indexed pixel formats, so 1-, 4- and 8-bit
				// indexed images are first redrawn onto a 24-bit copy.
				if (returnImage.PixelFormat == System.Drawing.Imaging.PixelFormat.Format4bppIndexed || returnImage.PixelFormat == System.Drawing.Imaging.PixelFormat.Format8bppIndexed || returnImage.PixelFormat == System.Drawing.Imaging.PixelFormat.Format1bppIndexed) {
					Bitmap newbitmap = new Bitmap(returnImage.Width, returnImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
					Graphics g2 = Graphics.FromImage(newbitmap);
					// Matching resolutions keeps DrawImage from scaling the image by DPI.
					returnImage.SetResolution(newbitmap.HorizontalResolution, newbitmap.VerticalResolution);
					g2.DrawImage(returnImage, 0, 0);
					g2.Dispose();
					returnImage = newbitmap;
					backgroundImage.Image = (Image)returnImage;
				}
				//attach fields
				foreach (Feld item in fields) {
					//containers are drawn with their preview picture
					if (item is Container) {
						Container contItem = (Container)item;
						string tmpPath = "CntrV" + Strings.Format(contItem.Nummer, "000") + ".bmp";
						tmpPath = Path.Combine(Path.GetDirectoryName(picPath), tmpPath);
						if (File.Exists(tmpPath)) {
							Graphics g1 = Graphics.FromImage(backgroundImage.Image);
							FileStream fd = new FileStream(tmpPath, FileMode.Open, FileAccess.Read);
							Image tmpImg = Image.FromStream(fd);
							fd.Close();
							g1.DrawImage(tmpImg, item.Location);
							g1.Dispose();
							tmpImg.Dispose();
						}
					} else {
						item.Parent = backgroundImage;
						item.DrawToBitmap(returnImage, Rectangle.FromLTRB(item.Left, item.Top, item.Right, item.Bottom));
					}
				}
				Cursor = Cursors.Default;
				if (fields != null) {
					// The temporary fields are disposed and pk is cleared before the copy is
					// returned.
					for (int i = fields.Count - 1; i >= 0; i--) {
						Feld tmpF = fields[i];
						tmpF.Dispose();
						tmpF = null;
					}
					fields.Clear();
				}
				fields = null;
				pk = false;
				return new Bitmap(backgroundImage.Image);
			} catch (Exception e1) {
				ProjectData.SetProjectError(e1);
				Exception ex = e1;
				pk = false;
				Interaction.MsgBox(ex.ToString());
				ProjectData.ClearProjectError();
			}
			pk = false;
			return null;
		}
		
		/// <summary>
		/// Selects the first source entry whose text starts with the label and the four-digit
		/// m_preSelection, ignoring case, so 12 matches "&lt;label&gt; 0012 - name". The selection
		/// raises lstSrcContainer_SelectedIndexChanged. Errors are ignored.
		/// </summary>
		private void getPreSelection()
		{
			string tmpString = null;
			try {
				if (lstSrcContainer.Items != null && lstSrcContainer.Items.Count > 0) {
					for (int i = 0; i <= lstSrcContainer.Items.Count - 1; i++) {
						if (lstSrcContainer.Items[i] != null) {
							switch (m_Mode) {
								case "Bild":
									tmpString = GlobalFile.Language.GetString("*Picture_Generell") + " " + Strings.Format(m_preSelection, "0000");
									break;
								case "Container":
									tmpString = GlobalFile.Language.GetString("*Container_Generell") + " " + Strings.Format(m_preSelection, "0000");
									break;
							}
							if (lstSrcContainer.Items[i].ToString().StartsWith(tmpString, StringComparison.InvariantCultureIgnoreCase)) {
								lstSrcContainer.SelectedIndex = i;
								break;
							}
						}
					}
				}
			} catch (Exception e1) {
				ProjectData.SetProjectError(e1);
				ProjectData.ClearProjectError();
			}
		}
		
		private void btnCopy_MouseEnter(object sender, EventArgs e)
		{
			// The copy button shows its hover image while the mouse is over it and its normal
			// image again on leaving.
			btnCopy.Image = Properties.Resources.button_rechts1;
		}
		
		private void btnCopy_MouseLeave(object sender, EventArgs e)
		{
			btnCopy.Image = Properties.Resources.button_rechts;
		}
		
		public frmCopy(string type)
		{
			// Handlers are attached before InitializeComponent runs. m_startUp keeps the height at
			// 310 until Load finishes.
			SizeChanged += frmCopy_SizeChanged;
			FormClosing += frmCopy_FormClosing;
			KeyUp += frmCopy_KeyUp;
			Load += frmCopy_Load;
			m_preSelection = -1;
			m_startUp = true;
			this.InitializeComponent();
			m_Mode = type;
		}

		/// <summary>
		/// Same as the other constructor, then stores the entry number that Load should preselect.
		/// </summary>
		public frmCopy(string type, int preSelection)
		{
			SizeChanged += frmCopy_SizeChanged;
			FormClosing += frmCopy_FormClosing;
			KeyUp += frmCopy_KeyUp;
			Load += frmCopy_Load;
			m_preSelection = -1;
			m_startUp = true;
			this.InitializeComponent();
			m_Mode = type;
			m_preSelection = preSelection;
		}

		private void grpTarget_Enter(object sender, EventArgs e)
		{

		}
	}
}
