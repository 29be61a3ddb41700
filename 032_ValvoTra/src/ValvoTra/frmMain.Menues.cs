/*
 * Adapts the main window's menus and toolbar to the project state and edition, and handles the
 * menu commands. setCALROZOMode turns edition-dependent entries on or off. disableMenuItems and
 * makeMenuItemsVisible switch between the no-project state and the open-project state.
 * SetShortcutDisplayStrings builds localized shortcut labels through getLocalizedShortcut. The
 * click handlers mostly open modal dialogs and dispose them afterwards. createNewProject closes
 * the current project and runs the project wizard; if the wizard is cancelled, it restores the
 * previous project from a snapshot.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.Linq;
using ValvoTra.My;
using ValvoTra.My.Resources;
using Microsoft.VisualBasic;
using System.Drawing.Printing;
using System.Collections.Generic;
using WeifenLuo.WinFormsUI.Docking;
using System.Threading;
using System.Runtime.Remoting.Messaging;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		#region "Subroutinen"

		private bool deleteSymbol(string imgPath)
		{
			// Only an existing file is deleted, so a null or missing path does nothing. An I/O or
			// permission error is written to the error log and also shown to the user.
			try
			{
				if (imgPath != null && File.Exists(imgPath) == true)
				{
					File.Delete(imgPath);
				}
			
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
			return false;
		}

		/// <summary>
		/// Macht sämtlichen Menüs, sofern verfügbar, sichtbar bzw benutzbar.
		/// </summary>
		/// <remarks></remarks>
		public void setCALROZOMode()
		{

			// Each edition assigns the same eight Enabled flags, so the last edition switched to
			// fully decides the menu state. An edition not listed below leaves the menus
			// unchanged, but open pictures are still refreshed.
			try
			{
				switch (GlobalFile.glbProject.CALROZOVersion)
				{
					case CALROZO_Version.CALROZO_DotNetCompactPlus:
						OptionHTMLToolStripMenuItem.Enabled = true;
						OptionReceptToolStripMenuItem.Enabled = true;
						OptionProtocollToolStripMenuItem.Enabled = true;
                        HTML_Bearbeiten.Enabled = true;
                        Rezeptur_Bearbeiten.Enabled = true;
                        Protokollierung_bearbeiten.Enabled = true;
                        CommunicationDBConnections.Enabled = true;
						FB_Editor_ToolStripButton.Enabled = true;
						setFieldTypes(CALROZO_Version.CALROZO_DotNetCompactPlus);

						break;
					// Both editions share one branch and pass DotNetPro to setFieldTypes.
					case CALROZO_Version.CALROZO_DotNetPro:
					case CALROZO_Version.CALROZO_NG_DN2:
                        OptionHTMLToolStripMenuItem.Enabled = true;
                        OptionReceptToolStripMenuItem.Enabled = true;
                        OptionProtocollToolStripMenuItem.Enabled = true;
                        HTML_Bearbeiten.Enabled = true;
                        Rezeptur_Bearbeiten.Enabled = true;
                        Protokollierung_bearbeiten.Enabled = true;
                        CommunicationDBConnections.Enabled = true;
                        FB_Editor_ToolStripButton.Enabled = true;
						setFieldTypes(CALROZO_Version.CALROZO_DotNetPro);
						break;
					// The Light edition is the only case that disables the HTML options, DB
					// connections and the FB editor button. Recipe and logging options stay
					// enabled here as in every other edition.
					case CALROZO_Version.CALROZO_DotNet_Light:
                        OptionHTMLToolStripMenuItem.Enabled = false;
                        OptionReceptToolStripMenuItem.Enabled = true;
                        OptionProtocollToolStripMenuItem.Enabled = true;
                        HTML_Bearbeiten.Enabled = false;
                        Rezeptur_Bearbeiten.Enabled = true;
                        Protokollierung_bearbeiten.Enabled = true;
                        CommunicationDBConnections.Enabled = false;
                        FB_Editor_ToolStripButton.Enabled = false;
						setFieldTypes(CALROZO_Version.CALROZO_DotNet_Light);
						break;
					case CALROZO_Version.CALROZO_Embedded: // CALROZO embedded 2.0 hat nun wieder FBs
                        OptionHTMLToolStripMenuItem.Enabled = true;
                        OptionReceptToolStripMenuItem.Enabled = true;
                        OptionProtocollToolStripMenuItem.Enabled = true;
                        HTML_Bearbeiten.Enabled = true;
                        Rezeptur_Bearbeiten.Enabled = true;
                        Protokollierung_bearbeiten.Enabled = true;
                        CommunicationDBConnections.Enabled = true;
                        FB_Editor_ToolStripButton.Enabled = true;
                        // This edition hands DotNetPro, not its own value, to setFieldTypes.
                        setFieldTypes(CALROZO_Version.CALROZO_DotNetPro);
						break;
				}

				// immer gleich
				foreach (Form Fml in GlobalFile.frmMain0.dockPanel.Contents)
				{
					// Only FrmBild documents are repainted, so the change of edition shows at once
					// in open pictures. Other docked windows are skipped.
					if (Fml is FrmBild)
					{
						var Frm = (FrmBild) Fml;
						Frm.Refresh();
					}
				}
			}
			catch (Exception ex)
			{
			}
		}
		/// <summary>
		/// Setzt die angezeigten Tastaturkürzel der Menüeinträge
		/// </summary>
		/// <remarks></remarks>
		public void SetShortcutDisplayStrings()
		{
		    try
		    {
		        KeysConverter kc = new KeysConverter();
		        // Only two levels below the top menu get labels: each dropdown item and that
		        // item's own submenu. Deeper entries keep their default shortcut text. If a
		        // top-level item is not a ToolStripMenuItem, the cast in this foreach throws, and
		        // the error is logged by the catch below.
		        foreach (ToolStripMenuItem tsm in MainMenu.Items)
		        {
		            foreach (var item in tsm.DropDownItems)
		            {
		                if (item is ToolStripMenuItem)
		                {
		                    // Items without a shortcut keep an empty display string, so no "+None"
		                    // text appears.
		                    if (((ToolStripMenuItem)item).ShortcutKeys != Keys.None)
		                    {
		                        ((ToolStripMenuItem)item).ShortcutKeyDisplayString = getLocalizedShortcut(((ToolStripMenuItem)item).ShortcutKeys);
		                    }
		                    foreach (var submenu in ((ToolStripMenuItem)item).DropDownItems)
		                    {
		                        if (submenu is ToolStripMenuItem && ((ToolStripMenuItem)submenu).ShortcutKeys != Keys.None)
		                        {
		                            ((ToolStripMenuItem)submenu).ShortcutKeyDisplayString = getLocalizedShortcut(((ToolStripMenuItem)submenu).ShortcutKeys);
		                        }
		                    }

		                }
		            }
		        }
		    }
		    catch (Exception ex)
		    {
		        GlobalFile.WriteToErrorLog(ex.ToString());
		    }
		}
		/// <summary>
		/// Erstellt einen String für den angezeigten Tastaturkürzel im Menu
		/// </summary>
		private string getLocalizedShortcut(Keys keys)
		{
			// Stays null only if an exception is thrown before the empty string is assigned. After
			// that, a failure returns whatever text has been built so far.
			string retval = null;

			try
			{
								KeysConverter kc = new KeysConverter();

				retval = String.Empty;

				List<string> dispStrings = new List<string>();

				
				// Each modifier found is removed from this copy with XOR, so that the
				// KeysConverter below converts only the plain key. Example: Control|Shift|F5
				// leaves F5, which gives the localized Ctrl text, "+", the localized Shift text,
				// "+", "F5".
				Keys remaining = keys;

				// Modifiers are always listed in the order Ctrl, Shift, Alt, whatever order the
				// flags were combined in.
				if ((keys & Keys.Control) == Keys.Control)
				{
					dispStrings.Add(GlobalFile.Language.GetString("*Strg"));
					remaining = remaining ^ Keys.Control;
				}

				if ((keys & Keys.Shift) == Keys.Shift)
				{
					dispStrings.Add(GlobalFile.Language.GetString("*Umschalt"));
					remaining = remaining ^ Keys.Shift;
				}

				if ((keys & Keys.Alt) == Keys.Alt)
				{
					dispStrings.Add(GlobalFile.Language.GetString("*Alt"));
					remaining = remaining ^ Keys.Alt;
				}

				// This entry is always added, so the list has at least one element and the check
				// below always passes.
				dispStrings.Add(kc.ConvertToString(remaining));

				if (dispStrings != null && dispStrings.Count > 0)
				{
					int l_loopVariable = 0;
					for (l_loopVariable = 0; l_loopVariable <= (dispStrings.Count - 1); l_loopVariable++)
					{
						retval = retval + dispStrings[l_loopVariable];

						// A "+" goes between entries only, never after the last one.
						if (l_loopVariable < (dispStrings.Count - 1))
						{
							retval = retval + "+";
						}
					}
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			return retval;
		}

		/// <summary>
		/// calrozoMode is currently unused; every field type is enabled for every edition.
		/// </summary>
		private void setFieldTypes(CALROZO_Version calrozoMode)
		{
			// Every field type menu entry is enabled, so all editions show the same field types.
			FieldtypeprotokollblockToolStripMenuItem.Enabled = true;
			FieldtypesystemfeldToolStripMenuItem.Enabled = true;
			FieldtypelinienschreiberToolStripMenuItem.Enabled = true;
			FieldtypeskalaToolStripMenuItem.Enabled = true;
			FieldtypeDBProviderToolStripMenuItem.Enabled = true;
			FieldtypelogviewToolStripMenuItem.Enabled = true;
		}



		public long GetFreeDiskSpace(string DriveLetter)
		{
			try
			{
                // DriveInfo accepts a letter such as "C" or a root such as "C:\". TotalFreeSpace
                // counts all free bytes on the volume and ignores per-user quotas.
                var drive = new DriveInfo(DriveLetter);
			    return drive.TotalFreeSpace;
			}
			catch (Exception ex)
			{
				// -1 means the drive could not be queried, for example a bad letter or a drive
				// that is not ready. A caller must check for it before comparing sizes.
				return -1L;
			}
		}
		/// <summary>
		/// Macht sämtliche Menüeinträge visible.
		/// </summary>
		/// <remarks></remarks>
		public void makeMenuItemsVisible()
        {
            // This sets Enabled, not Visible. Only top-level menus and their direct dropdown items
            // are changed; deeper submenus keep their current state.
            foreach (ToolStripMenuItem menu in MainMenu.Items)
            {
                menu.Enabled = true;
                foreach (var item in menu.DropDownItems)
                {
                    if (item is ToolStripDropDownItem)
                    {
                        var item1 = (ToolStripDropDownItem)item;
                        item1.Enabled = true;
                    }
                }
            }

            foreach (ToolStripItem item in ToolStrip1.Items)
            {
                // Separators are skipped because they have no usable enabled state.
                if (!(item is ToolStripSeparator))
                {
                    item.Enabled = true;
                }
            }
            FB_Editor_ToolStripButton.Enabled = true;
            // This runs after the blanket enabling, so any undo/redo state it sets is not
            // overwritten by the loops above.
            CheckUndoRedoStackSize();
        }
		/// <summary>
		/// Setzt sämtliche Menüeinträge bis auf 'Projekt_Neuanlegen', 'Projekt_Öffnen', 'Projekt_Beenden' und 'Option_Editor_Einstellung' auf disabled.
		/// </summary>
		/// <remarks></remarks>
		public void disableMenuItems()
		{
            // Everything is disabled first and then selected entries are turned back on. Reversing
            // this order would leave every entry disabled.
            foreach (ToolStripMenuItem menu in MainMenu.Items)
            {
                menu.Enabled = false;
                foreach (var item in menu.DropDownItems)
                {
                    if (item is ToolStripDropDownItem)
                    {
                        var item1 = (ToolStripDropDownItem) item;
                        item1.Enabled = false;
                    }
                }
            }

            foreach (ToolStripItem item in ToolStrip1.Items)
            {
                if (!(item is ToolStripSeparator))
                {
                    item.Enabled = false;
                }
            }
          
                

			//Project
			Projekt_Öffnen.Enabled = true;
			// These project, option and help entries stay usable without an open project, so the
			// user can create, open, import or delete a project, change settings, or get help.
			Projekt_Neuanlegen.Enabled = true;
			ProjectGenerellToolStripMenuItem.Enabled = true;
			ProjectNewToolStripMenuItem.Enabled = true;
			ProjectDeleteToolStripMenuItem.Enabled = true;
			ProjectOpenToolStripMenuItem.Enabled = true;
			ProjectImportToolStripMenuItem.Enabled = true;
			ProjectExitToolStripMenuItem.Enabled = true;
			//Option
			OptionGenerellToolStripMenuItem.Enabled = true;
			OptionEditorSettingsToolStripMenuItem.Enabled = true;
			//Help
            HelpGenerellToolStripMenuItem.Enabled = true;
			HelpSysInfoToolStripMenuItem.Enabled = true;
			HelpWebsiteToolStripMenuItem.Enabled = true;
			HelpEmailToolStripMenuItem.Enabled = true;
			HelpAboutToolStripMenuItem.Enabled = true;
			HelpContentToolStripMenuItem.Enabled = true;
			UpdateToolStripMenuItem.Enabled = true;
			HelpOnlineSupportToolStripMenuItem.Enabled = true;
		}

		private void VDF_Bearbeiten_Click(System.Object sender, System.EventArgs e)
		{
			// getInstance returns the shared window, so repeated clicks bring back one window
			// instead of opening several.
			var frmVDFGruppe1 = frmVDFGruppe.getInstance();

			frmVDFGruppe1.ShowInTaskbar = true;
			// A minimized window is restored first, because Show and BringToFront alone would
			// leave it minimized.
			if (frmVDFGruppe1.WindowState == FormWindowState.Minimized)
			{
				frmVDFGruppe1.WindowState = FormWindowState.Normal;
			}

			frmVDFGruppe1.Show();
			frmVDFGruppe1.BringToFront();
		}

		private void Projekt_Neuanlegen_Click(System.Object sender, System.EventArgs e)
		{
			createNewProject();
		}

		private void createNewProject()
		{
			// The save prompt appears only when there are unsaved changes and the project has a
			// non-empty path. A new, never-saved project goes straight on.
			if (GlobalFile.ChangeFlag() == true && GlobalFile.glbProject.Path != null && String.Compare(GlobalFile.glbProject.Path, "") != 0)
			{
				var frmSaveDialog1 = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
				frmSaveDialog1.ShowDialog();
				// The cast works because DialogResult and MsgBoxResult use the same numbers for
				// Yes, No and Cancel. No continues without saving; Cancel stops before anything is
				// closed.
				MsgBoxResult saveResult = (MsgBoxResult) frmSaveDialog1.DialogResult;
				frmSaveDialog1.Dispose();
				frmSaveDialog1 = null;
				if (saveResult == MsgBoxResult.Yes)
				{
					GlobalFile.SaveProject(ref GlobalFile.glbProject);
				}
				else if (saveResult == MsgBoxResult.Cancel)
				{
					return;
				}
			}
			try
			{
				Form frmVarGroup = null;
				// If several variable group windows are open, only the last one found is closed.
				foreach (Form cF in MyProject.Application.OpenForms)
				{
					if (cF is frmVDFGruppe)
					{
						frmVarGroup = cF;
					}
				}
				if (frmVarGroup != null)
				{
					frmVarGroup.Close();
					frmVarGroup.Dispose();
				}
			}
			catch (Exception ex)
			{
				
			}
			// This runs before the snapshot below, so whatever it records into the recent-project
			// entry is part of the copy.
			UpdateOpenPictureList();
			// The current project's entry and its list of open pictures are copied before the
			// project is closed. If the wizard is cancelled, this copy is used to restore the
			// previous state.
			// Without a recent project (first start, or a project given on the command line) there
			// is nothing to restore.
			RecentProject rP0 = GlobalFile.recentProjects[0] ?? new RecentProject(string.Empty, string.Empty, string.Empty);
			RecentProject rP = new RecentProject(rP0.fileName, rP0.Path, rP0.Name);
			for(int i=0;i<=rP0.openPictures.Count-1;i++)
	        {
		        rP.openPictures.Add(rP0.openPictures[i]);
	        }

			// The active picture number is read from the original entry before closing, because
			// closing the pictures can change it.
			int activePic=rP0.ActivePicture;
			closeOpenPictures();
			closeCurrentProject(true);
			//Bildreihenfolge leeren, bevor Infos überschrieben werden
			GlobalFile.frmPictureListe0.ClearProjekt2List();
			ClearUndoStack();

			var myFrmProjectDialog = new frmProjectWizard(); // neuer Modaler Dialog für Eingabe der Parameter
			DialogResult result = myFrmProjectDialog.ShowDialog();
			myFrmProjectDialog.Dispose();
			// Any result other than Cancel counts as confirmation. The new project is saved first,
			// so openProjectFile can then read it from disk.
			if (result != DialogResult.Cancel)
			{
				//kommt und Sichern
				GlobalFile.SaveProject(ref GlobalFile.glbProject);
				// and open it as Open does: recent list, start picture, menus
				openProjectFile(GlobalFile.glbProject.Filename);
			}
			else
			{
				// Name, path and file name come back from the snapshot, so LoadProject reopens the
				// previous project.
				GlobalFile.glbProject.Projectname = rP.Name;
				GlobalFile.glbProject.Path = rP.Path;
				GlobalFile.glbProject.Filename = rP.fileName;
				if (GlobalFile.LoadProject(ref GlobalFile.glbProject))
				{
					GlobalFile.frmPictureListe0.Activate();
					LockAndLoadPictures(true, GlobalFile.recentProjects[0].openPictures.Count);
					LockAndLoadPictures(false, 0);
					//Projekt laden
					//jetzt müssen die Pictures aufgemacht werden.
					for (int i = 0; i <= rP.openPictures.Count - 1; i++)
					{
						GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, rP.openPictures[i]);
						GlobalFile.recentProjects[0].openPictures.Add(rP.openPictures[i]);
					}

					foreach (DockContent dC in GlobalFile.frmMain0.dockPanel.Documents)
					{
						// Only the document whose number matches the saved active picture is
						// activated; the search stops at the first match.
						if (dC is FrmBild && ((FrmBild) dC).Nr == activePic)
						{
							dC.Activate();
							GlobalFile.recentProjects[0].ActivePicture = activePic;
							break;
						}
					}
					RecentProjectList rec = GlobalFile.recentProjects;
					// A property cannot be passed by ref in C#, so the menu item is copied to a
					// local, passed, and then assigned back.
					var projectGenerellToolstrip = ProjectGenerellToolStripMenuItem;
					rec.UpdateListInMenu(ref projectGenerellToolstrip);
					ProjectGenerellToolStripMenuItem = projectGenerellToolstrip;
					//recentprojectticks setzen
					foreach (ToolStripItem item in ProjectGenerellToolStripMenuItem.DropDownItems)
					{
						if (item is ToolStripMenuItem)
						{
							var menu = (ToolStripMenuItem) item;
							// Entries whose text starts with a digit are treated as the numbered
							// recent-project items. The handler is removed before it is added, so
							// repeated runs never attach loadRecentProject twice.
							if (char.IsNumber(menu.Text[0]))
							{
								menu.Click -= loadRecentProject;
								menu.Click += loadRecentProject;
							}
						}
					}


				}
			    // The picture list and the project tree are refilled even when LoadProject
			    // returned false.
			    if (GlobalFile.frmPictureListe0 != null)
			    {
                    GlobalFile.frmPictureListe0.AddProjekt2List();
			    }
			    if (GlobalFile.frm_ProjectTreeview0!=null)
			        GlobalFile.frm_ProjectTreeview0.VonAussenFüllen("");
			}
			// This is set on both paths, after the wizard is confirmed and after it is cancelled.
			GlobalFile.glbProject.MenueInActive = 1;
		}

		private void HTML_Bearbeiten_Click(System.Object sender, System.EventArgs e)
		{
			var frmOption = new frmOption_HTML(); // no need for singleton
			// ShowDialog does not dispose the form when it closes, so each dialog is disposed
			// explicitly afterwards.
			frmOption.ShowDialog();
			frmOption.Dispose();
		}

		private void Rezeptur_Bearbeiten_Click(System.Object sender, System.EventArgs e)
		{
			var frmOption = new frmOption_Recipe(); // no need for singleton
			frmOption.ShowDialog();
			frmOption.Dispose();
		}

		private void Protokollierung_bearbeiten_Click(System.Object sender, System.EventArgs e)
		{
			var frmOption = new frmOption_Protokoll(); // no need for singleton
			frmOption.ShowDialog();
			frmOption.Dispose();
		}


		private void Meldesystem_Bearbeiten_Click(System.Object sender, System.EventArgs e)
		{
			var frmOptionMel = new frmOption_MeldeSystem(); // no need for singleton
			frmOptionMel.ShowDialog();
			frmOptionMel.Dispose();
		}
		private void GGlobalname()

		// Erweiterung globale Namen
		{
			
			// Both flags are cleared before the call, so the name table is generated from a reset
			// state. StartSkript runs this method on a separate thread.
			GlobalFile.h_GlobalNames_Update=false;
			GlobalFile.GenerateGlobalNameHastable_BinNochDran=false;
			Form dummy=null;
			GlobalFile.GenerateGlobalNameHastable(ref dummy);
		}
		public void StartSkript(string Skriptname="")
		{
			// Only the Light and NG_DN2 editions count the project's .sci files. The message is
			// informational only; the editor opens in every case.
			switch (GlobalFile.glbProject.CALROZOVersion)
			{
				case CALROZO_Version.CALROZO_DotNet_Light:
				case CALROZO_Version.CALROZO_NG_DN2:

					string[] sciFiles =Directory.GetFiles(GlobalFile.glbProject.Path,"*.sci");
                    if (sciFiles.Length >= 1)
					{
						switch (GlobalFile.glbProject.CALROZOVersion)
						{
							case CALROZO_Version.CALROZO_DotNet_Light:
								Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_SE_DN_Light"),
                                    MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
								break;
							case CALROZO_Version.CALROZO_NG_DN2:
                                // NG_DN2 warns only from five script files on: four files show
                                // nothing, five or more show the limitation message.
                                if (sciFiles.Length >= 5)
                                {
                                    Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_SE_EC_Net"),
                                        MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
                                }
								break;
						}
					}
                    break;
				default:
					break;
			}
			try
			{
				// The global name table is built on a background thread while the editor opens.
				// The thread is not waited for.
				Thread name = new Thread(GGlobalname);
				name.Start();

                SCRIPT_FRM frmScriptEditor;

                // With a name, the editor instance is requested for that script; an empty name
                // requests the default instance.
                if (Skriptname.Length > 0)
                {
                    frmScriptEditor = SCRIPT_FRM.getInstance(Skriptname);
                }
                else
                {
                    frmScriptEditor = SCRIPT_FRM.getInstance();

                }

				frmScriptEditor.ShowInTaskbar = true;
				if (frmScriptEditor.WindowState == FormWindowState.Minimized)
				{
					frmScriptEditor.WindowState = FormWindowState.Normal;
				}
				frmScriptEditor.Show();
				frmScriptEditor.BringToFront();
			}
			catch (FileNotFoundException ex2)
			{
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*NoSuchFile"), MsgBoxStyle.OkOnly);
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}
		//Script Editor aufrufen
		private void ScriptEditor_Aufrufen_Click(System.Object sender, System.EventArgs e)
		{
			StartSkript("");
		}

		private void HelpWebsiteToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			// Failures to start the default application are only logged; the user gets no message.
			try
			{
				GlobalFile.OpenWithDefaultApp("http://www.vendor.example");
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		private void HelpForumToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
				GlobalFile.OpenWithDefaultApp("http://www.vendor.example/forum/");
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		private void OptionHTMLToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			var frmOption = new frmOption_HTML();
			frmOption.ShowDialog();
			frmOption.Dispose();
		}

		private void Projekt_Test_Click(System.Object sender, System.EventArgs e)
		{
			var frm = new frmTest();
			frm.ShowDialog();
			frm.Dispose();
		}


		private void ProjectExitToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			// Closing the main form ends the application through the form's normal closing path.
			this.Close();
		}


		private void ProjectPrintToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			MyProject.Forms.frmPrint.ShowDialog();
		}
		private void CommunicationChannelToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
            frmKanäle frm = new frmKanäle();
			frm.ShowDialog();
			frm.Dispose();
		}

		private void CommunicationDBConnections_Click(System.Object sender, System.EventArgs e)
		{
            frmDBConnections frm = null;
			// The finally block disposes the dialog even when it throws while opening or being
			// shown.
			try
			{
				frm = new frmDBConnections();
				frm.ShowDialog();
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
			finally
			{
				if(frm != null && !frm.IsDisposed)
                {
					frm.Dispose();
					frm = null;
				}
			}
		

		}

		private void ProjectNewToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			createNewProject();
		}

		private void ProjectOpenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			// Container mode is switched back to picture mode before a project is opened.
			if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container)
			{
				GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
			}
			openProject();
		}

		private void OptionReceptToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			var frmOption = new frmOption_Recipe(); // no need for singleton
			frmOption.ShowDialog();
			frmOption.Dispose();
		}

		private void OptionProtocollToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			var frmOption = new frmOption_Protokoll(); // no need for singleton
			frmOption.ShowDialog();
			frmOption.Dispose();
		}
		private void OptionDBReportToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
		    var frmOption = new frmOption_DBHeaders(); // no need for singleton
		    frmOption.ShowDialog();
		    frmOption.Dispose();
		}
		private void OptionMeldesystemToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			frmOption_MeldeSystem frmOptionMel = new frmOption_MeldeSystem(); // no need for singleton
			frmOptionMel.ShowDialog();
			frmOptionMel.Dispose();

		}
		private void OptionMeldestatistikToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
		    var frmOptionmelst = new frmOption_MeldeStatistik(); // no need for singleton
		    frmOptionmelst.ShowDialog();
		    frmOptionmelst.Dispose();
		}
		private void OptionEditorSettingsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			MyProject.Forms.frmEditorSettings.ShowDialog();
		}

		private void Projekt_Speichern_Click(System.Object sender, System.EventArgs e)
		{
			Form frmVarGroup=null;
			// An open variable group window is saved first, so its edits are included in the
			// project save that follows.
			foreach (Form cF in ValvoTra.My.MyProject.Application.OpenForms)
			{
                if (cF is frmVDFGruppe)
				{
					frmVarGroup = cF;
				}
			}
			if (frmVarGroup != null){
				((frmVDFGruppe) frmVarGroup).SaveVDF();
			}
			Cursor = Cursors.WaitCursor;
			// The project is written twice: by SaveProject, and then by SaveProjectDotNet with
			// false as its second argument. The wait cursor covers both calls.
			GlobalFile.SaveProject(ref GlobalFile.glbProject);
			GlobalFile.SaveProjectDotNet(GlobalFile.glbProject, false);
			Cursor = Cursors.Default;
		}

		private void ProjectSaveToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			//damit das click event auch in anderen Controls funktioniert(OP47)
			Application.DoEvents();
			Form frmVarGroup=null;
			foreach (Form cF in ValvoTra.My.MyProject.Application.OpenForms)
			{
                if (cF is frmVDFGruppe)
				{
					frmVarGroup = cF;
				}
			}
			if (frmVarGroup != null){
				((frmVDFGruppe) frmVarGroup).SaveVDF();
			}
			Cursor = Cursors.WaitCursor;
			GlobalFile.SaveProject(ref GlobalFile.glbProject);
			GlobalFile.SaveProjectDotNet(GlobalFile.glbProject, false);
			Cursor = Cursors.Default;
		}
		

		private void ProjectPropertiesMenuToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			var frmProjEigenschaften = new frmProjektEigenschaften();
			frmProjEigenschaften.ShowDialog();
			frmProjEigenschaften.Dispose();
		}

		#endregion

		private void ProjectImportToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			ImportProject();
		}

		private void ProjectExportToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
		    ExportProject();
		}

		private void Bild_Liste_Click(System.Object sender, System.EventArgs e)
		{
			if (GlobalFile.frmPictureListe0 != null)
			{
				// Each click toggles between picture and container mode. Any mode other than
				// Picture switches to Picture.
				if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Picture)
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
				}
				else
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Container);
				}
				// A hidden list is shown so the mode change is visible. An already visible list is
				// left where it is.
				if (GlobalFile.frmPictureListe0.Visible == false)
                {
					GlobalFile.frmPictureListe0.Show();
                }
			}
		}

		private void CommunicationPVQueryToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			MyProject.Forms.frmPVQuerVerweis.Show();
		}

		private void TextFieldToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The text dialog is opened modally with both constructor arguments set to 0.
			var frmCatchText = new frmFeldTexte(0, 0);
			frmCatchText.ShowDialog();
		}
	}
}
