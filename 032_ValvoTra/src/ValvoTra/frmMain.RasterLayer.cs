/*
 * Handles part of the main window's menus: grid spacing, layer menu labels, appearance check
 * marks, picture and container commands, project deletion and context-help topic ids. Choosing a
 * grid spacing writes the value and visibility to shared GlobalFile state, saves them to
 * VSettings.xml through SaveGridSettings, and then redraws every open FrmBild window in the dock
 * panel. Opening the Appearance menu reads the same GlobalFile values back into the check marks,
 * so the globals are the single store both paths share. Deleting a project removes its file and
 * folder, and when it is the open project it also closes every picture window and clears the
 * lists. The MouseMove handlers only record which help topic belongs to the item under the
 * pointer.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using System.IO;
using System.Collections.Generic;
using WeifenLuo.WinFormsUI.Docking;
using System.Text;
using System.Runtime;
using System.IO.Compression;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Makes the five spacing items behave like radio buttons: clicking an item that is already
		/// checked does nothing, so these items can never turn the grid off. Choosing a spacing
		/// also forces the grid visible.
		/// </summary>
		private void RasterAbstand5ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (!((ToolStripMenuItem)sender).Checked)
			{
				((ToolStripMenuItem)sender).Checked = true;
				AppearanceRasterVisibleToolStripMenuItem.Checked = true;
				RasterAbstand10ToolStripMenuItem.Checked = false;
				RasterAbstand15ToolStripMenuItem.Checked = false;
				RasterAbstand20ToolStripMenuItem.Checked = false;
				RasterAbstand25ToolStripMenuItem.Checked = false;
				// The globals are set before SaveGridSettings and before the windows are redrawn,
				// because both of those read GlobalFile rather than taking arguments.
				GlobalFile.RasterAbstand = 5;
				GlobalFile.RasterVisible = true;
				SaveGridSettings();
				// Walks the dock panel of the shared main-form instance and redraws only FrmBild
				// windows. Passing true here matches the other spacing handlers, which pass
				// RasterVisible after setting it to true.
				foreach(Form frm in GlobalFile.frmMain0.dockPanel.Contents)
				{
					if (frm is FrmBild)
					{
						((FrmBild)frm).setRaster(true);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern for spacing 10: check this item, uncheck the other four, store 10, force
		/// visibility, save, redraw.
		/// </summary>
		private void RasterAbstand10ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (!((ToolStripMenuItem)sender).Checked)
			{
				((ToolStripMenuItem)sender).Checked = true;
				AppearanceRasterVisibleToolStripMenuItem.Checked = true;
				RasterAbstand5ToolStripMenuItem.Checked = false;
				RasterAbstand15ToolStripMenuItem.Checked = false;
				RasterAbstand20ToolStripMenuItem.Checked = false;
				RasterAbstand25ToolStripMenuItem.Checked = false;
				GlobalFile.RasterAbstand = 10;
				GlobalFile.RasterVisible = true;
				SaveGridSettings();
				
				// Each open FrmBild window picks up the new spacing through setRaster, which reads
				// the updated globals.
				foreach(Form frm in GlobalFile.frmMain0.dockPanel.Contents)
				{
					if (frm is FrmBild)
					{
						((FrmBild)frm).setRaster(GlobalFile.RasterVisible);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern for spacing 15; the four other spacing items are unchecked so exactly one
		/// stays checked.
		/// </summary>
		private void RasterAbstand15ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (!((ToolStripMenuItem)sender).Checked)
			{
				((ToolStripMenuItem)sender).Checked = true;
				AppearanceRasterVisibleToolStripMenuItem.Checked = true;
				RasterAbstand5ToolStripMenuItem.Checked = false;
				RasterAbstand10ToolStripMenuItem.Checked = false;
				RasterAbstand20ToolStripMenuItem.Checked = false;
				RasterAbstand25ToolStripMenuItem.Checked = false;
				GlobalFile.RasterAbstand = 15;
				GlobalFile.RasterVisible = true;
				SaveGridSettings();
				foreach(Form frm in GlobalFile.frmMain0.dockPanel.Contents)
				{
					if (frm is FrmBild)
					{
						((FrmBild)frm).setRaster(GlobalFile.RasterVisible);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern for spacing 20.
		/// </summary>
		private void RasterAbstand20ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (!((ToolStripMenuItem)sender).Checked)
			{
				((ToolStripMenuItem)sender).Checked = true;
				AppearanceRasterVisibleToolStripMenuItem.Checked = true;
				RasterAbstand5ToolStripMenuItem.Checked = false;
				RasterAbstand10ToolStripMenuItem.Checked = false;
				RasterAbstand15ToolStripMenuItem.Checked = false;
				RasterAbstand25ToolStripMenuItem.Checked = false;
				GlobalFile.RasterAbstand = 20;
				GlobalFile.RasterVisible = true;
				SaveGridSettings();
				
				foreach(Form frm in GlobalFile.frmMain0.dockPanel.Contents)
				{
					if (frm is FrmBild)
					{
						((FrmBild)frm).setRaster(GlobalFile.RasterVisible);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern for spacing 25, the largest spacing the menu offers.
		/// </summary>
		private void RasterAbstand25ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (!((ToolStripMenuItem)sender).Checked)
			{
				((ToolStripMenuItem)sender).Checked = true;
				AppearanceRasterVisibleToolStripMenuItem.Checked = true;
				RasterAbstand5ToolStripMenuItem.Checked = false;
				RasterAbstand10ToolStripMenuItem.Checked = false;
				RasterAbstand15ToolStripMenuItem.Checked = false;
				RasterAbstand20ToolStripMenuItem.Checked = false;
				GlobalFile.RasterAbstand = 25;
				GlobalFile.RasterVisible = true;
				SaveGridSettings();
				foreach(Form frm in GlobalFile.frmMain0.dockPanel.Contents)
				{
					if (frm is FrmBild)
					{
						((FrmBild)frm).setRaster(GlobalFile.RasterVisible);
					}
				}
			}
		}

		/// <summary>
		/// Toggles the layer properties window. If an instance exists it is closed; otherwise one
		/// is created, docked with Show, and loadLayers runs after Show.
		/// </summary>
		private void LayereigenschaftenToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if(frmLayerProperties.hasInstance)
				frmLayerProperties.getInstance().Close();
			else
			{
				frmLayerProperties layerProperties = frmLayerProperties.getInstance();
				layerProperties.Show(dockPanel);
				layerProperties.loadLayers();
			}
		}

		/// <summary>
		/// Labels are refreshed each time the drop-down opens, so layer names and visibility
		/// changed elsewhere show up without extra calls.
		/// </summary>
		private void LayerGenerellToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
            SetLayerMenuItems();
        }

        /// <summary>
        /// Writes the labels of drop-down items 0 to 15 from GlobalFile.Layers, so both the menu
        /// and the array need at least 16 entries. Layer 0 is labelled but left out of the
        /// visibility counts, so the counts cover indices 1 to 15 only.
        /// </summary>
        public void SetLayerMenuItems()
        {
            int visible = 0;
            int notVisible = 0;
            int i = 0;
            do
            {
                LayerGenerellToolStripMenuItem.DropDownItems[i].Text = GlobalFile.Layers[i].ToString();
                // Skipping index 0 keeps the base layer out of the decision about the "all on" and
                // "all off" items.
                if (i > 0)
                {
                    if (GlobalFile.Layers[i].isVisible)
                        visible++;
                    else
                        notVisible++;
                }
                ++i;
            }
            while (i <= 15);
            // The counts are compared with Layers.Length - 1, so these branches match when Layers
            // has 16 entries. For example, 15 visible layers give visible = 15 = 16 - 1, so "all
            // on" is disabled and "all off" stays enabled. A mix of visible and hidden layers
            // enables both items.
            if (visible == GlobalFile.Layers.Length - 1)
            {
                LayerAllToolStripMenuItem.Enabled = false;
                LayerAllOffToolStripMenuItem.Enabled = true;
            }
            else if (notVisible == GlobalFile.Layers.Length - 1)
            {
                LayerAllToolStripMenuItem.Enabled = true;
                LayerAllOffToolStripMenuItem.Enabled = false;
            }
            else
            {
                LayerAllToolStripMenuItem.Enabled = true;
                LayerAllOffToolStripMenuItem.Enabled = true;
            }
        }
        /// <summary>
        /// Holds the picture window the menu commands act on. It may be null, which is why every
        /// handler that uses it checks for null first. The setter only assigns when the value
        /// differs and triggers nothing else.
        /// </summary>
        public FrmBild currentPicture
		{
			get { return _currentPic; }
			set
			{
				if (_currentPic != value)
				{
					_currentPic = value;
				}
			}
		}

		/// <summary>
		/// Syncs the Appearance check marks with GlobalFile each time the pointer enters the menu,
		/// so changes made elsewhere appear before the menu is seen.
		/// </summary>
		private void AppearanceGenerellToolStripMenuItem_MouseEnter(object sender, EventArgs e)
		{
			AppearanceRasterVisibleToolStripMenuItem.Checked = GlobalFile.RasterVisible;
			AppearanceRasterInactiveToolStripMenuItem.Checked = GlobalFile.SnapToGrid;
			Appearance_IntelliVDF.Checked = GlobalFile.IntelliVDFActive;

			// Shifting by 5 maps spacings 5, 10, 15, 20 and 25 to cases 0, 5, 10, 15 and 20. For
			// example, RasterAbstand 15 becomes 10 and checks the 15 item. Values between those
			// steps, or outside 5 to 25, match no marking case and leave the check marks as they
			// were.
			switch (GlobalFile.RasterAbstand - 5)
			{
				case 0:
					RasterAbstand5ToolStripMenuItem.Checked = true;
					RasterAbstand10ToolStripMenuItem.Checked = false;
					RasterAbstand15ToolStripMenuItem.Checked = false;
					RasterAbstand20ToolStripMenuItem.Checked = false;
					RasterAbstand25ToolStripMenuItem.Checked = false;					
					break;
				case 1:
				case 2:
				case 3:
				case 4:
				{
					break;
				}
				case 5:
				{
					RasterAbstand5ToolStripMenuItem.Checked = false;
					RasterAbstand10ToolStripMenuItem.Checked = true;
					RasterAbstand15ToolStripMenuItem.Checked = false;
					RasterAbstand20ToolStripMenuItem.Checked = false;
					RasterAbstand25ToolStripMenuItem.Checked = false;
					break;
				}
				case 6:
				case 7:
				case 8:
				case 9:
				{
					break;
				}
				case 10:
				{
					RasterAbstand5ToolStripMenuItem.Checked = false;
					RasterAbstand10ToolStripMenuItem.Checked = false;
					RasterAbstand15ToolStripMenuItem.Checked = true;
					RasterAbstand20ToolStripMenuItem.Checked = false;
					RasterAbstand25ToolStripMenuItem.Checked = false;
					break;
				}
				case 11:
				case 12:
				case 13:
				case 14:
				{
					break;
				}
				case 15:
				{
					RasterAbstand5ToolStripMenuItem.Checked = false;
					RasterAbstand10ToolStripMenuItem.Checked = false;
					RasterAbstand15ToolStripMenuItem.Checked = false;
					RasterAbstand20ToolStripMenuItem.Checked = true;
					RasterAbstand25ToolStripMenuItem.Checked = false;
					break;
				}
				case 16:
				case 17:
				case 18:
				case 19:
				{
					break;
				}
				case 20:
				{
					RasterAbstand5ToolStripMenuItem.Checked = false;
					RasterAbstand10ToolStripMenuItem.Checked = false;
					RasterAbstand15ToolStripMenuItem.Checked = false;
					RasterAbstand20ToolStripMenuItem.Checked = false;
					RasterAbstand25ToolStripMenuItem.Checked = true;
					break;
				}
			}
			// HasInstance returns null when no frmLanneTecPaint window exists. When one exists,
			// the raster submenu and each of its menu items are disabled; entries that are not
			// ToolStripMenuItem, such as separators, are skipped.
			object instance = frmLanneTecPaint.HasInstance();
			
			Appearance_Raster.Enabled = instance == null;
			foreach(object item in Appearance_Raster.DropDownItems)
			{
				if (item is ToolStripMenuItem)
				{
					(item as ToolStripMenuItem).Enabled = instance == null;
				}
			}
		}

		/// <summary>
		/// The dialog is shown modally and disposed by hand afterwards, because ShowDialog does not
		/// dispose the form when it closes.
		/// </summary>
		private void ProjectSendFilesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			frmSendToDevice frmSendToDevice = new frmSendToDevice();
			frmSendToDevice.ShowDialog();
			frmSendToDevice.Dispose();
		}

		/// <summary>
		/// Acts only when the current picture has Nr greater than zero; the container background
		/// handler below covers Nr zero or less. Both call the same editPictureWithStandardApp
		/// method.
		/// </summary>
		private void PictureEditStdAppToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (currentPicture != null)
			{
				if (currentPicture.Nr > 0)
				{
					currentPicture.editPictureWithStandardApp();
				}
			}
		}

		/// <summary>
		/// Reads, changes and writes VSettings.xml in the system path, touching only the
		/// RasterAktiv, RasterAbstand and SnapToGrid elements under EditorSettings. Any other
		/// content in a loaded file is kept. When the file does not exist, the document is built
		/// from a new root.
		/// </summary>
		private void SaveGridSettings()
		{
			string settingsFile = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
			XmlDocument doc = new XmlDocument();			
			// With XmlResolver set to null, Load does not fetch external resources that the file
			// refers to.
			doc.XmlResolver = null;
			XmlNode xmlNode1=null;
			XmlNode xmlNode2=null;
			try
			{
				if (File.Exists(settingsFile))
				{
					doc.Load(settingsFile);
					XmlNode xmlNode3 = doc["ValvoTra_Settings"];
					// If the file exists but has no ValvoTra_Settings root, xmlNode1 stays null.
					// The next access then throws, and the general catch reports it, so nothing is
					// saved.
					if (xmlNode3 != null)
					{
						xmlNode1 = xmlNode3["EditorSettings"];
						if (xmlNode1 == null)
							xmlNode1 = xmlNode3.AppendChild(doc.CreateElement("EditorSettings"));
					}
				}
				else
				{
					XmlNode parentNode = doc.AppendChild(doc.CreateElement("ValvoTra_Settings"));
					xmlNode1 = parentNode.AppendChild(doc.CreateElement("EditorSettings"));
				}
				
				// Each of the three elements is created when it is missing, so an older file gains
				// new keys on its first save.
				xmlNode2 = xmlNode1["RasterAktiv"];
				if (xmlNode2 == null)
					xmlNode2 = xmlNode1.AppendChild(doc.CreateElement("RasterAktiv"));
				// Booleans are stored in the Visual Basic style: -1 for true and 0 for false. A
				// visible grid writes "-1" and a hidden grid writes "0".
				xmlNode2.InnerText = Conversions.ToString(GlobalFile.RasterVisible ? -1 : 0);
				xmlNode2 = xmlNode1["RasterAbstand"];
				if (xmlNode2 == null)
					xmlNode2 = xmlNode1.AppendChild(doc.CreateElement("RasterAbstand"));
				xmlNode2.InnerText = GlobalFile.RasterAbstand.ToString();
				xmlNode2 = xmlNode1["SnapToGrid"];
				if (xmlNode2 == null)
					xmlNode2 = xmlNode1.AppendChild(doc.CreateElement("SnapToGrid"));
				xmlNode2.InnerText = Conversions.ToString(GlobalFile.SnapToGrid ? -1 : 0);
				// Save writes the whole changed document back and replaces the previous file
				// contents.
				doc.Save(settingsFile);
			}
			catch (UnauthorizedAccessException ex)
			{
				// A permission failure is logged and gets its own localized message. Any other
				// exception falls through to the general catch below, which uses a separate
				// message. The SetProjectError and ClearProjectError pair updates the Visual Basic
				// error state around each handler.
				ProjectData.SetProjectError(ex);
				UnauthorizedAccessException exception = ex;
				GlobalFile.WriteToErrorLog(exception.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation, null);
				ProjectData.ClearProjectError();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception exception = ex;
				GlobalFile.WriteToErrorLog(exception.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation, null);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Edits the background of a container, the case where Nr is zero or less, in the standard
		/// application.
		/// </summary>
		private void ContainerEditBackGroundPictureStdAppToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (currentPicture != null)
			{
				if (currentPicture.Nr <= 0)
				{
					currentPicture.editPictureWithStandardApp();
				}
			}
		}

		/// <summary>
		/// Switches the picture list to picture mode only when it is not already in that mode.
		/// Nothing happens if the list window does not exist.
		/// </summary>
		private void PictureGenerellToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (GlobalFile.frmPictureListe0 != null)
			{
				if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Picture)
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
				}
			}
		}

		/// <summary>
		/// Besides switching to container mode, this selects the container-list entry in the
		/// project tree. The entry is found by its localized name, so it must match the tree's
		/// label text.
		/// </summary>
		private void ContainerGenerellToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (GlobalFile.frmPictureListe0 != null)
			{
				if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Container)
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Container);
					if (GlobalFile.frm_ProjectTreeview0 != null)
					{
						GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry(GlobalFile.Language.GetString("*ContainerList"));
					}
				}
			}
		}

		/// <summary>
		/// Delegates to the current picture and does nothing when no picture is active.
		/// </summary>
		private void FieldCopyDirectToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (currentPicture != null)
			{
				currentPicture.DirectCopyFields();
			}
		}

		private void FieldMacroSaveToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (currentPicture != null)
			{
				currentPicture.CreateMakro();
			}
		}

		/// <summary>
		/// Any click on the main menu hides the current picture's rubber-band selection, so it does
		/// not stay on screen while a command runs.
		/// </summary>
		private void MainMenu_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			if (currentPicture != null)
			{
				currentPicture.HideRubberband();
			}
		}

		/// <summary>
		/// Flow: pick a project in delete mode, confirm by name, then delete. The open project and
		/// any other project take different paths. Both paths remove the project file, its folder
		/// and any recent-list entry, then reattach the click handlers of the recent-project items.
		/// </summary>
		private void ProjectDeleteToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				frmProjektDialog frmProjektDialog = new frmProjektDialog(DialogMode.DeleteProject);
				frmProjektDialog.dialogMode = DialogMode.DeleteProject;
                DialogResult dr;
                if (frmProjektDialog.ShowDialog() == DialogResult.OK)
				{                    
                    // The confirmation text puts the chosen project's file name, without its
                    // extension, in place of the XXX placeholder.
                    frmDeleteDialog frmDeleteDialog = new frmDeleteDialog(GlobalFile.Language.GetString("*ReallyDeleteProject").Replace("XXX", Path.GetFileNameWithoutExtension(frmProjektDialog.FullName)), DeleteMode.Project, "");
					dr = frmDeleteDialog.ShowDialog();
					frmDeleteDialog.Dispose();
					frmDeleteDialog = null;
					if (dr == DialogResult.Yes)
					{
						string projectFile = GlobalFile.VorhandeneDatei(frmProjektDialog.FullName);
						// The chosen file is compared with the open project without regard to
						// case. The file's own name is the key for the recent-projects list and
						// names the files to delete.
						if (Operators.CompareString(projectFile.ToLower(), GlobalFile.glbProject.Filename.ToLower(), false) == 0)
						{
							// The change flag is cleared before the open project's files are
							// deleted and its windows closed.
							GlobalFile.SetChangeFlag(false);
							if (File.Exists(GlobalFile.glbProject.Filename))
								File.Delete(GlobalFile.glbProject.Filename);
							if (Directory.Exists(GlobalFile.glbProject.Path))
								Directory.Delete(GlobalFile.glbProject.Path, true);
							// Picture windows are first copied into a separate list, because
							// closing them while enumerating dockPanel.Contents would change the
							// collection being walked.
							List<FrmBild> picList = new List<FrmBild>();
							foreach(Form frm in GlobalFile.frmMain0.dockPanel.Contents)
							{
								if (frm is FrmBild)
								{
									picList.Add((FrmBild)frm);
								}
							}
							foreach(FrmBild fb in picList)
							{
								// HideOnClose is set to false so that Close really closes the
								// docked window instead of hiding it.
								fb.HideOnClose = false;
								fb.Close();
							}
							// With the project gone, the picture and field grids, the menu states
							// and the field properties are emptied so nothing refers to deleted
							// data.
							GlobalFile.frmPictureListe0.dgvPictures.Rows.Clear();
							GlobalFile.frmFeldExplorer0.dgvFields.Rows.Clear();							
							disableMenuItems();
							picList = null;
							GlobalFile.glbProject.fieldProperties.Clear();
							if (GlobalFile.recentProjects.Contains(projectFile))
							{
								GlobalFile.recentProjects.remove(GlobalFile.recentProjects.getProject(projectFile));
								// The menu property is passed by ref through a local and assigned
								// back, because C# cannot pass a property as a ref argument.
								ToolStripMenuItem menuItem = ProjectGenerellToolStripMenuItem;
								GlobalFile.recentProjects.UpdateListInMenu(ref menuItem);
								ProjectGenerellToolStripMenuItem = menuItem;
							}
						}
						else
						{
							// For a project that is not open, its folder is built from the
							// dialog's folder and the file name without its extension. For
							// example, folder C:\P with file Demo.xyz gives C:\P\Demo.
							string directoryName = Path.Combine(frmProjektDialog.FilePath, Path.GetFileNameWithoutExtension(projectFile));
							if (File.Exists(projectFile))
								File.Delete(projectFile);
							if (Directory.Exists(directoryName))
								Directory.Delete(directoryName, true);
							if (GlobalFile.recentProjects.Contains(projectFile))
							{
								GlobalFile.recentProjects.remove(GlobalFile.recentProjects.getProject(projectFile));
								ToolStripMenuItem menuItem = ProjectGenerellToolStripMenuItem;
								GlobalFile.recentProjects.UpdateListInMenu(ref menuItem);
								ProjectGenerellToolStripMenuItem = menuItem;
							}
						}
						// Items whose text starts with a digit are treated as recent-project
						// entries. Removing the handler before adding it keeps each item with
						// exactly one loadRecentProject subscription, even if UpdateListInMenu
						// reused existing items.
						foreach(object item in ProjectGenerellToolStripMenuItem.DropDownItems)
						{
							if (item is ToolStripMenuItem)
							{
								ToolStripMenuItem menuItem = (ToolStripMenuItem)item;
								if (char.IsNumber(menuItem.Text[0]))
								{
									menuItem.Click -= loadRecentProject;
									menuItem.Click += loadRecentProject;
								}
							}
						}
					}
				}
			}
			catch (IOException ex)
			{
				// An IOException, such as a file still held open during File.Delete or
				// Directory.Delete, gets the "file in use" message. Deletions already done before
				// the failure are not undone.
				ProjectData.SetProjectError(ex);
				IOException ioException = ex;
				Interaction.MsgBox(GlobalFile.Language.GetString("*FileInUseException"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorDeletingProject"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
		}

		private void Communication_VarWizardToolStrip_Click(object sender, EventArgs e)
		{
			GlobalFile.VarWizard();
		}

		/// <summary>
		/// Each timer tick calls GlobalFile.OptimizeMemory; how often it runs depends on the
		/// timer's interval.
		/// </summary>
		private void tmrMemory_Tick(object sender, EventArgs e)
		{
			GlobalFile.OptimizeMemory();
		}

		/// <summary>
		/// m_HelpTopicID holds the help topic of the last menu item under the pointer. Moving over
		/// the dock panel resets it to 0, meaning no item-specific topic.
		/// </summary>
		private void dockPanel_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 0;
		}

		/// <summary>
		/// Project menu topics lie in the 1200 to 1450 range; each handler sets its item's fixed
		/// id.
		/// </summary>
		private void ProjectNewToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1210;
		}

		private void ProjectOpenToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1220;
		}

		private void ProjectSaveToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1230;
		}

		private void ProjectSaveAsToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1240;
		}

		private void ProjectDeleteToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1250;
		}

		private void ProjectImportToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1260;
		}

		private void ProjectexportToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1265;
		}

		private void ProjectPrintToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1270;
		}

		private void Project_PathopenToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1275;
		}

		private void Project_ChangePicSizeToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1280;
		}

		private void ProjectPropertiesMenuToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1300;
		}

		private void ProjectTestToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1400;
		}

		private void ProjectSendFilesToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1420;
		}

		private void ProjectGetFilesToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1425;
		}

		private void ProjectExitToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1450;
		}

		/// <summary>
		/// Picture menu topics lie in the 1500 to 1620 range. The general picture item and the
		/// picture list share 1500.
		/// </summary>
		private void PictureChangeNameToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1565;
		}

		private void PictureChangeSizeToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1570;
		}

		private void PictureCopyToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1550;
		}

		private void PictureDeleteToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1555;
		}

		private void PictureEditStdAppToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1530;
		}

		private void PictureEditToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1520;
		}

		private void PictureFixFieldsToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1560;
		}

		private void PictureGenerellToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1500;
		}

		private void PictureInsertContainerToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1575;
		}

		private void PictureListToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1500;
		}

		private void PictureMirrorHorizontalToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1610;
		}

		private void PictureMirrorVerticalToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1615;
		}

		private void PictureNewToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1510;
		}

		private void PictureRemoveContainerToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1580;
		}

		private void PictureGesturesToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1620;
		}

		/// <summary>
		/// Container menu topics lie in the 1700 to 1810 range. The general, insert, list and
		/// remove items all share 1700.
		/// </summary>
		private void Container_NewToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1710;
		}

		private void ContainerChangeNameToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1760;
		}

		private void ContainerChangeSizeToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1790;
		}

		private void ContainerCopyToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1780;
		}

		private void ContainerDeleteToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1770;
		}

		private void ContainerEditBackGroundPictureStdAppToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1724;
		}

		private void ContainerEditBackGroundPictureToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1720;
		}

		private void ContainerGenerellToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1700;
		}

		private void ContainerInsertInPictureToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1700;
		}

		private void ContainerListToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1700;
		}

		private void ContainerMirrorHorizontalToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1800;
		}

		private void ContainerMirrorVerticalToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1810;
		}

		private void ContainerRemovefromPictureToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1700;
		}

		/// <summary>
		/// Every layer item shares topic 1900, so hovering over any layer shows the same help.
		/// </summary>
		private void Layer0ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer1ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer2ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer3ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer4ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer5ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer6ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer7ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer8ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer9ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		private void Layer10ToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}

		/// <summary>
		/// The "all off" item also uses the shared layer topic 1900.
		/// </summary>
		private void LayerAllOffToolStripMenuItem_MouseMove(object sender, MouseEventArgs e)
		{
			m_HelpTopicID = 1900;
		}
	}
}
