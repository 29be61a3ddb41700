using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My;

namespace ValvoTra
{
	public partial class frmMain : Form
    {
        #region Event Handlers
        private void newField_DBReport_Click(object sender, EventArgs e)
        {
            // Neues Feld in aktiven Picture einfügen
            if (currentPicture != null)
                this.currentPicture.addNewField(new Feld_DBReport());
        }

		private void newField_FormFarbSchalter_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_FormFarbSchalter());
		}

		private void newField_SymbolAnimation_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_SymbolAnimation());
		}

		private void newField_Tabelle_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_Tabelle());
		}

		private void newField_LinienAnimation_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_LinienAnimation());
		}

		private void newField_ProFormat_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_ProFormat());
		}

		private void newField_BildFormat_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_BildFormat());
		}

		private void newField_TastenTransfer_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_Tastentransfer());
		}

		private void newField_ProtokollBlock_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_Protokollblock());
		}

		private void newField_Bezeichnung_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_Bezeichnung());
		}

		private void newField_Media_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_Media());
		}

		private void newField_MeldeStatistik_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Feld_MeldeStatistik());
		}

		private void newField_DBReportPRO_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new DBReportPro());
		}

		private void newField_Skala_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Skala());
		}

		private void newField_DBDataProvider_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new DBDataProvider());
		}

		private void newField_Systemfeld_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new Systemfeld());
		}

		private void newField_ReportFeld_Click(object sender, EventArgs e)
		{
			// Neues Feld in aktiven Picture einfügen
			if (currentPicture != null)
				currentPicture.addNewField(new LogView());
		}

		private void FieldBurnInFullToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Eingebettete Felder übernehmen
			if (currentPicture != null)
				currentPicture.BurnInFields(true);
		}

		private void FieldBurnInBorderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Rahmen von eingebetteten Feldern entfernen
			if (currentPicture != null)
				currentPicture.BurnInFields(false);
		}

		private void PictureListToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Bildliste anzeigen

			if (GlobalFile.frmPictureListe0 != null)
			{
				if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Picture)
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
				if (!GlobalFile.frmPictureListe0.Visible)
					GlobalFile.frmPictureListe0.Show();
				AppearancePictureBarToolStripMenuItem.Checked = true;
			}
		}

		private void PictureMirrorVerticalToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Bild an X-Achse spiegeln

			if (currentPicture != null)
			{
				string sFolder = Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
				if (!Directory.Exists(sFolder))
					Directory.CreateDirectory(sFolder);

				// Dateipfad bilden
				string fp = Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "BILD_");
				if (currentPicture.Nr < 1000)
					// Normales Bild mit 3-stelliger Nummer im Dateinamen
					fp = fp + Strings.Format(currentPicture.Nr, "000");
				else
					fp = fp + (currentPicture.Nr).ToString();

				// Evtl. Raster ausschalten, sonst ist das Raster auch umgedreht.
				bool bRasterOn = GlobalFile.RasterVisible;
				if (GlobalFile.RasterVisible)
					// Raster im Bild ausschalten
					currentPicture.setRaster(false);

				// Dateien löschen, falls eine entsprechende Sicherung vorhanden ist
				File.Delete(fp + ".bmp");
				File.Delete(fp + ".png");

				// Bild drehen
				currentPicture.MyPicture.Image.RotateFlip(RotateFlipType.Rotate180FlipX);

				// Als BMP und PNG speichern
				currentPicture.MyPicture.Image.Save(fp + ".bmp", System.Drawing.Imaging.ImageFormat.Bmp);
				currentPicture.MyPicture.Image.Save(fp + ".png", System.Drawing.Imaging.ImageFormat.Png);
				currentPicture.Tag = fp + ".png";

				if (bRasterOn)
					// Raster im Bild einschalten
					currentPicture.setRaster(true);

				// Nachbearbeitung
				currentPicture.MyPicture.Refresh();

				// Positionen der Felder an der X-Achse spiegeln
				foreach (Feld atField in currentPicture.MyPicture.Controls)
					atField.Top = currentPicture.MyPicture.Image.Height - atField.Top - atField.Height;
			}
		}

		private void PictureMirrorHorizontalToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Bild an Y-Achse spiegeln
			string fp;
			if (currentPicture != null)
			{
				string sFolder = Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
				if (!Directory.Exists(sFolder))
					Directory.CreateDirectory(sFolder);

				// Dateipfad bilden
				fp = Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "BILD_");
				if (currentPicture.Nr < 1000)
					// Normales Bild mit 3-stelliger Nummer im Dateinamen
					fp = fp + Strings.Format(currentPicture.Nr, "000");
				else
					fp = fp + (currentPicture.Nr).ToString();

				// Evtl. Raster ausschalten, sonst ist das Raster auch umgedreht.
				bool bRasterOn = GlobalFile.RasterVisible;
				if (GlobalFile.RasterVisible)
					// Raster im Bild ausschalten
					currentPicture.setRaster(false);

				// Dateien löschen, falls eine entsprechende Sicherung vorhanden ist
				File.Delete(fp + ".bmp");
				File.Delete(fp + ".png");

				// Bild drehen
				currentPicture.MyPicture.Image.RotateFlip(RotateFlipType.RotateNoneFlipX);

				// Als BMP und PNG speichern
				currentPicture.MyPicture.Image.Save(fp + ".bmp", System.Drawing.Imaging.ImageFormat.Bmp);
				currentPicture.MyPicture.Image.Save(fp + ".png", System.Drawing.Imaging.ImageFormat.Png);
				currentPicture.Tag = fp + ".png";

				if (bRasterOn)
					// Raster im Bild einschalten
					currentPicture.setRaster(true);

				// Nachbearbeitung
				currentPicture.MyPicture.Refresh();

				// Positionen der Felder an der Y-Achse spiegeln
				foreach (Feld atField in currentPicture.MyPicture.Controls)
					atField.Left = currentPicture.MyPicture.Image.Width - atField.Left - atField.Width;
			}
		}

		private void MirrorHorizontally_Container()
		{
			if (currentPicture != null)
			{
				// Positionen der Felder an der Y-Achse spiegeln
				foreach (Feld atField in currentPicture.MyPicture.Controls)
					atField.Left = currentPicture.MyPicture.Image.Width - atField.Left - atField.Width;

				string nr = Strings.Format(-currentPicture.Nr, "000");

				// Hintergrundbild des Views
				string fp = ContainerDatei("Cntr_" + nr + ".bmp");
				FlipPicture(fp, RotateFlipType.RotateNoneFlipX);

				// Hintergrundbild des Views mit Navigationselementen
				fp = ContainerDatei("CntrV" + nr + ".bmp");
				FlipPicture(fp, RotateFlipType.RotateNoneFlipX);
				currentPicture.CreatePicture(fp);
			}
		}

		private void PictureGenerellToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			// Anzeigen der Untermenüpunkte und Einstellungen für Bildliste
			SetPictureMenuItems();
		}

		private Image getNrAsImage(int nr)
		{
            string sTxt = Strings.Format(nr,"000");
            Bitmap tmpImg = new Bitmap(16, 16);
            Graphics g = Graphics.FromImage(tmpImg);
            g.DrawString(sTxt, new Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);
            // Um das Bild auf dem Menü darzustellen, muss es offenbar gespeichert o. blockiert werden
            tmpImg.Save(GlobalFile.glbProject.Path + "\\tempBitmap.png", System.Drawing.Imaging.ImageFormat.Png);
            FileStream fs = new FileStream(GlobalFile.glbProject.Path + "\\tempBitmap.png", FileMode.Open, FileAccess.Read);
            tmpImg = (Bitmap)Image.FromStream(fs);
            fs.Close();
            return tmpImg;
		}

		private void FieldGenerellToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Objekt in Benutzung?
			if (frmLanneTecPaint.HasInstance() != null && !frmLanneTecPaint.HasInstance().IsDisposed)
			{
				// Ja, Datei schließen
				frmLanneTecPaint.HasInstance().Close();
				SetFieldMenuItems();
			}
		}

		private void FieldGenerellToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			// Anzeigen der Untermenüpunkte und Einstellungen
			SetFieldMenuItems();
		}

		private void SetFieldMenuItems()
		{
			FieldSaveasContainerToolStripMenuItem.DropDownItems.Clear();

			// Makroverzeichnis ermitteln
			string makroPath = Path.Combine(GlobalFile.AppPath, "VisMakro");

			// Alle Dateien im Verzeichnis suchen
			string[] dateien = null;
			if (Directory.Exists(makroPath))
				dateien = Directory.GetFiles(makroPath, "*.bmp");

			// Makroitems aktivieren, wenn mindestens ein Makro vorhanden ist.
			FieldMacroDeleteToolStripMenuItem.Enabled = (dateien != null && dateien.Length > 0);
			FieldMacroLoadToolStripMenuItem.Enabled = false;

			// Ist die Bildliste eingeblendet?
			if (currentPicture != null)
			{
				FieldMacroLoadToolStripMenuItem.Enabled = (dateien != null && dateien.Length > 0);

				// Container in die Liste laden
				int i = 0;
				FieldSaveasContainerToolStripMenuItem.DropDownItems.Add(GlobalFile.Language.GetString("*Container_New"));
				FieldSaveasContainerToolStripMenuItem.DropDownItems[FieldSaveasContainerToolStripMenuItem.DropDownItems.Count - 1].Click += currentPicture.createContainer_Click;
				while (File.Exists(GlobalFile.glbProject.Path + "\\CntrV" + Strings.Format(i, "000") + ".bmp"))
				{
					FieldSaveasContainerToolStripMenuItem.DropDownItems.Add(GlobalFile.Language.GetString("*Container_Generell") + " " + Strings.Format(i, "000"));
					FieldSaveasContainerToolStripMenuItem.DropDownItems[FieldSaveasContainerToolStripMenuItem.DropDownItems.Count - 1].Click += currentPicture.createContainer_Click;

					i += 1;
					if (i >= 999)
						break;
				}
				if (FieldSaveasContainerToolStripMenuItem.DropDownItems.Count > 1)
					FieldSaveasContainerToolStripMenuItem.DropDownItems.Insert(1, new System.Windows.Forms.ToolStripSeparator());

				if (!currentPicture.getSelection)
				{
					// Es ist kein Feld ausgewählt
					FieldCopytoClipToolStripMenuItem.Enabled = false;
					FieldCutToolStripMenuItem.Enabled = false;
					FieldCopyDirectToolStripMenuItem.Enabled = false;
					FieldDeleteToolStripMenuItem.Enabled = false;
					FieldBurnInToolStripMenuItem.Enabled = false;
					FieldPropertiesToolStripMenuItem.Enabled = false;
					FieldSaveasContainerToolStripMenuItem.Enabled = false;
					FieldMacroSaveToolStripMenuItem.Enabled = false;
					FrmFieldMoveDuplicateToolStripMenuItem.Enabled = false;
				}
				else
				{
					FieldCopytoClipToolStripMenuItem.Enabled = true;
					FieldCutToolStripMenuItem.Enabled = true;
					FieldCopyDirectToolStripMenuItem.Enabled = true;
					FieldDeleteToolStripMenuItem.Enabled = true;
					FieldBurnInToolStripMenuItem.Enabled = true;
					FieldPropertiesToolStripMenuItem.Enabled = true;
					FieldSaveasContainerToolStripMenuItem.Enabled = true;
					FieldMacroSaveToolStripMenuItem.Enabled = true;
					FrmFieldMoveDuplicateToolStripMenuItem.Enabled = true;
				}

				if (!currentPicture.RubberbandValid)
					FieldMacroSaveToolStripMenuItem.Enabled = false;

				if (GlobalFile.FieldClipBoard == null || GlobalFile.FieldClipBoard.Count < 1)
				{
					// Es ist kein Feld im Clipboard
					FieldPastefromClipboardToolStripMenuItem.Enabled = false;
				}
				else
				{
					FieldPastefromClipboardToolStripMenuItem.Enabled = true;
				}
				FieldNewToolStripMenuItem.Enabled = true;
			}
			else
			{
				// Es ist gar kein Bild geöffnet
				FieldSaveasContainerToolStripMenuItem.Enabled = false;
				FieldNewToolStripMenuItem.Enabled = false;
				FieldCopytoClipToolStripMenuItem.Enabled = false;
				FieldCutToolStripMenuItem.Enabled = false;
				FieldDeleteToolStripMenuItem.Enabled = false;
				FieldBurnInToolStripMenuItem.Enabled = false;
				FieldPropertiesToolStripMenuItem.Enabled = false;
				FieldSaveasContainerToolStripMenuItem.Enabled = false;
				FieldMacroSaveToolStripMenuItem.Enabled = false;
				FieldPastefromClipboardToolStripMenuItem.Enabled = false;
			}

			if (frmLanneTecPaint.HasInstance() != null && !frmLanneTecPaint.HasInstance().IsDisposed)
			{
				// Zeichenfenster ist geöffnet
				FieldPropertiesToolStripMenuItem.Enabled = false;
				FieldNewToolStripMenuItem.Enabled = false;
				FieldCopyDirectToolStripMenuItem.Enabled = false;
				FieldCopytoClipToolStripMenuItem.Enabled = false;
				FieldCutToolStripMenuItem.Enabled = false;
				FieldPastefromClipboardToolStripMenuItem.Enabled = false;
				FieldDeleteToolStripMenuItem.Enabled = false;
				FieldBurnInToolStripMenuItem.Enabled = false;
				FieldMacroLoadToolStripMenuItem.Enabled = false;
				FieldMacroSaveToolStripMenuItem.Enabled = false;
			}

            makroPath = null;
            dateien = null;
		}

		private void FieldSearchToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Feld suchen
			frmSearchField frmSearchField0 = new frmSearchField();
			frmSearchField0.ShowDialog();
			frmSearchField0.Dispose();
			frmSearchField0 = null;
		}

		private void ProjectSaveAsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				frmProjektDialog ProjektDialog = new frmProjektDialog(DialogMode.SaveProjectAs);
				if (ProjektDialog.ShowDialog() == DialogResult.OK)
				{
					Form frmVDFGruppenAuswahlForm = null;
					foreach (Form activeForm in My.MyProject.Application.OpenForms)
					{
						if (activeForm is frmVDFGruppe)
							frmVDFGruppenAuswahlForm = activeForm;
					}
					if (frmVDFGruppenAuswahlForm != null)
						((frmVDFGruppe)frmVDFGruppenAuswahlForm).SaveVDF();

					// Alle eventuell laufenden Skript-Editoren schließen.
					this.Close_All_Script_Windows();

					// Alle eventuell laufenden FB-Editoren schließen.
					this.Close_FB_Windows();


					// Ist der "neue" Projektname auch ein "alter" Projektname?
					if (!(ProjektDialog.FullName.ToLower() == GlobalFile.glbProject.Filename.ToLower()))
					{
                        bool bOK = false;
						if (File.Exists(ProjektDialog.FullName))
						{
							if (Interaction.MsgBox(GlobalFile.Language.GetString("*OverwriteExistingProject"), MsgBoxStyle.YesNo | MsgBoxStyle.Question, GlobalFile.Language.GetString("*SaveProjectAsTitle")) == MsgBoxResult.Yes)
							{
								bOK = true;
							}
						}
						else
						{
							bOK = true;
						}

						if (bOK)
						{
							// Neue Projektdatei, also neue Projektdateien anlegen,
							//   danach neu einlesen.
							//   evtl. die Kommunikationsparameter löschen, um Fehler in den
							//   Kommunikationseinstellungen zu vermeiden.
							//   Änderungen in SaveAS müssen im BildHaupfmenü-Objekt nachvollzogen werden

							// Projektpfad bestimmen
							String neuesPfadSymbole = Path.Combine(ProjektDialog.FilePath, Path.GetFileNameWithoutExtension(ProjektDialog.FullName));

							// Ggf. Projektverzeichnis löschen
							if (Directory.Exists(neuesPfadSymbole))
							{
								// Verzeichnis löschen und neu anlegen
								Directory.Delete(neuesPfadSymbole, true);
								Directory.CreateDirectory(neuesPfadSymbole);
							}

							// Lösche ggf. temporäres Bildverzeichnis mit Zoom-Symbolen
							string delTemp = GlobalFile.glbProject.Path;
							GlobalFile.copyDir(GlobalFile.glbProject.Path, neuesPfadSymbole);

                            // Whitelist-Datei vom neuen Pfad lesen
                            frmWhitelistEditor whitelistEditor = new frmWhitelistEditor();
							whitelistEditor.SetPath(Path.Combine(GlobalFile.glbProject.Path , "Dotnet\\"));
                            whitelistEditor.Show();
                            whitelistEditor.Visible = false;

							// Neue Projektdatei aus alter generieren
							File.Copy(GlobalFile.glbProject.Filename, ProjektDialog.FullName, true);

							// Projektnamen
							GlobalFile.glbProject.Filename = ProjektDialog.FullName;
							GlobalFile.glbProject.Path = neuesPfadSymbole;
							GlobalFile.glbProject.Projectname = Path.GetFileNameWithoutExtension(ProjektDialog.FullName);

                            // Whitelist-Datei speichern
                            whitelistEditor.SetPath(Path.Combine(GlobalFile.glbProject.Path , "Dotnet\\"));
                            whitelistEditor.SaveClients();
                            whitelistEditor.Close();
                            whitelistEditor = null;

							GlobalFile.SymbolPath = neuesPfadSymbole + "\\DotNet\\VisSymbo\\";

							// Save Projectfile
							GlobalFile.SaveProject(ref GlobalFile.glbProject);

							// Titelzeile ändern
							GlobalFile.frmMain0.Text = "CALLARO Editor - " + GlobalFile.glbProject.Projectname;

							// Temporäres Bildverzeichnis mit Balkengrafiken löschen
							if (Directory.Exists(Path.Combine(delTemp, "tmpImg")))
							{
								try
								{
									Directory.Delete(Path.Combine(delTemp, "tmpImg"), true);
								}
								catch (Exception ex)
								{
									GlobalFile.WriteToErrorLog(ex.ToString());
									// KeineberschreibungRechte
								}
							}
							delTemp = null;


							// Bildpfade aller offenen Bilder auf das neue Projektverzeichnis setzen
							string fpClose = String.Empty;
							foreach (Form curFrm in GlobalFile.frmMain0.dockPanel.Contents)
							{
								if (curFrm is FrmBild)
								{
									fpClose = Path.Combine(GlobalFile.glbProject.Path , "Bild_");
									int nr = ((FrmBild)curFrm).Nr;
									if (nr < 1000)
										fpClose = fpClose + Strings.Format(nr, "000");
									else
										fpClose = fpClose + (nr).ToString();
									if (File.Exists(fpClose + ".png"))
										((FrmBild)curFrm).Tag = fpClose + ".png";
									else if (File.Exists(fpClose + ".bmp"))
										((FrmBild)curFrm).Tag = fpClose + ".bmp";
								}
							}
							fpClose = null;

							// Projekt in die Liste der letzten Projekte eintragen
							if (GlobalFile.recentProjects.Contains(GlobalFile.glbProject.Filename))
							{
								GlobalFile.recentProjects.MoveToTop(GlobalFile.glbProject.Filename);
							}
							else
							{
								GlobalFile.recentProjects.add(new RecentProject(GlobalFile.glbProject.Filename, GlobalFile.glbProject.Path, GlobalFile.glbProject.Projectname));
							}
							ToolStripMenuItem ProjectGenerellToolStripMenuItem1 = this.ProjectGenerellToolStripMenuItem;
							GlobalFile.recentProjects.UpdateListInMenu(ref ProjectGenerellToolStripMenuItem1);
							this.ProjectGenerellToolStripMenuItem = ProjectGenerellToolStripMenuItem1;

							// Aktuelles Menü für jeden Menueintrag Eventhandler anhängen
							foreach (ToolStripItem aktProjectMenuItem in ProjectGenerellToolStripMenuItem.DropDownItems)
							{
								if (aktProjectMenuItem is ToolStripMenuItem)
								{
									ToolStripMenuItem currentItem = (ToolStripMenuItem)aktProjectMenuItem;

									// First remove all existing event handlers, so that no handler could be added twice
									if (char.IsNumber(currentItem.Text[0]))
									{
                                        currentItem.Click -= loadRecentProject;
                                        currentItem.Click += loadRecentProject;
									}
								}
							}
						}
					}
					else
					{
						// Gleicher Projektname, Projekt nur speichern
						GlobalFile.SaveProject(ref GlobalFile.glbProject);
					}
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorSavingProject"), MsgBoxStyle.Exclamation, null);
			}
		}

		private void changePictureName(object sender, EventArgs e)
		{
			// PictureName ändern, nachträgliche Änderung wird auch an bereits offenen
			//   Bilder weitergegeben
			if (GlobalFile.frmPictureListe0 != null)
			{
				// Laufende Nr. des Bildes holen.

				int bildNr = (int)Conversion.Val(RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(sender, null, "Name", new object[0], null, null, null)).ToString().Substring(3, RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(sender, null, "Name", new object[0], null, null, null)).ToString().Length - 3));
				GlobalFile.glbProject.BildNamen[checked(bildNr - 1)] = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(sender, null, "Text", new object[0], null, null, null)).ToString();

				if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Picture)
				{
					// Bildliste neu füllen
					if (GlobalFile.frmPictureListe0 != null)
					{
						GlobalFile.frmPictureListe0.AddProjekt2List();
						if (GlobalFile.frmPictureListe0.Visible)
							GlobalFile.frmPictureListe0.Activate();
					}

					// ProjectTreeview aktualisieren
					if (GlobalFile.frm_ProjectTreeview0 != null)
					{
						GlobalFile.frm_ProjectTreeview0.VonAussenFüllen("");
						GlobalFile.frm_ProjectTreeview0.Activate();
					}
				}

				// evtl. Bild im Speicher suchen und umbenennen
				FrmBild tempFrm = getLoadedPicture(bildNr);
				if (tempFrm != null)
					tempFrm.TabText = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(sender, null, "Text", new object[0], null, null, null)).ToString() + "[" + Strings.Format(bildNr, "000") + "]";

				((ToolStripTextBox)sender).Focus();
			}
		}

		private void changeContainerName(object sender, EventArgs e)
		{
			// ContainerName ändern, wird auch in bereits offene Container aktualisiert
			int indexNr = (int)Conversion.Val(RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(sender, null, "Name", new object[0], null, null, null)).ToString().Substring(18, 3));

			FrmBild tempFrm = getLoadedPicture(checked(indexNr * -1));

			GlobalFile.glbProject.ContainerNames[indexNr] = ((ToolStripTextBox)sender).Text;
			if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.Visible && GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container)
				GlobalFile.frmPictureListe0.AddContainers2List();

			if (GlobalFile.frm_ProjectTreeview0 != null)
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();

			// Tabtext aktualisieren
			if (tempFrm != null)
				tempFrm.TabText = Strings.Format(indexNr, "000") + " " + ((ToolStripTextBox)sender).Text;
		}

		private void editContainer(object sender, EventArgs e)
		{
			try
			{
				int inr;
				if (sender.ToString().StartsWith("["))
					inr = (int)Conversion.Val(sender.ToString().Substring(sender.ToString().Length - 4, 3));
				else
					inr = (int)Conversion.Val(sender.ToString().Substring(0, 3));
				Container container = new Container(inr, false);
				container.Edit();
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
		}

		private void PictureDeleteToolStripMenuItem_Click(object sender, EventArgs e)
		{
			frmDeletePictures frmDeletePics = null;
			try
			{
				frmDeletePics = new frmDeletePictures();
				frmDeletePics.ShowDialog();

				// ProjectTreeview aktualisieren
				if (GlobalFile.frm_ProjectTreeview0 != null)
					GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (frmDeletePics != null && !frmDeletePics.IsDisposed)
				{
					frmDeletePics.Dispose();
					frmDeletePics = null;
				}
			}
		}

        #endregion
    }
}
