/*
 * Manages the project lifecycle for the main window: switching to a project picked in a dialog,
 * closing the current one with an optional save prompt, restoring the pictures remembered for a
 * recent project, and shutting the application down. openProject changes the global project path
 * and then calls closeCurrentProject. It reads _closeCancelled to decide whether to put the old
 * path back or to go on into openProjectFile. Before closing or exiting, UpdateOpenPictureList
 * writes the visible picture windows into recentProjects[0], and openProjectFile reads that entry
 * back to reopen them. The key handler toggles editing modes, cycles docked windows, and ends zoom
 * and paint tool states.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Resources;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using ValvoTra.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.LanneTecPaint;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Reset to false at the start of every closeCurrentProject call and set to true only when
		/// the user cancels the save prompt; openProject reads it right after that call.
		/// </summary>
		private bool _closeCancelled;

		/// <summary>
		/// Shows the open dialog. On OK it clears undo history, switches the global path, closes
		/// the current project, and then either restores the old path or loads the chosen .Prj
		/// file.
		/// </summary>
		private void openProject()
		{
			string text = string.Empty;

			frmProjektDialog frmProjektDialog_ = new frmProjektDialog(DialogMode.OpenProject);
			if (frmProjektDialog_.ShowDialog() == DialogResult.OK)
			{
				ClearUndoStack();
				// Kept so that a cancelled close can put the global path back as it was.
				var previousProjectPath = GlobalFile.openProjectPath;
				GlobalFile.openProjectPath = frmProjektDialog_.FilePath;
				GlobalFile.updatePaths();
				// Tree refreshes are suppressed while the project is switched; the flag is cleared
				// below on every non-throwing path, including a cancelled dialog, and the tree is
				// then refreshed once.
				GlobalFile.IgnoreTreeviewFresh = true;
				closeCurrentProject(false);
				if (_closeCancelled)
				{
					GlobalFile.openProjectPath = previousProjectPath;
					GlobalFile.updatePaths();
				}
				else
				{
					// For example, FilePath "Projects" and FileName "Demo" give
					// "Projects\Demo.Prj".
					text = System.IO.Path.Combine(frmProjektDialog_.FilePath, frmProjektDialog_.FileName + ".Prj");
					openProjectFile(text);
				}
			}
			frmProjektDialog_ = null;

			GlobalFile.IgnoreTreeviewFresh = false;
			if (GlobalFile.frm_ProjectTreeview0 != null)
			{
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
		}
		public void Close_All_Script_Windows()
		{
			// Runs backwards because Close removes the form from OpenForms, so forward indexing
			// would skip the form after each closed one.
			for (int i = ValvoTra.My.MyProject.Application.OpenForms.Count - 1; i >= 0; i += -1)
			{
				if (ValvoTra.My.MyProject.Application.OpenForms[i] is SCRIPT_FRM)
				{
					ValvoTra.My.MyProject.Application.OpenForms[i].Close();
				}
			}
		}

		public void Close_FB_Windows()
		{
			for (int i = ValvoTra.My.MyProject.Application.OpenForms.Count - 1; i >= 0; i += -1)
			{
				if (ValvoTra.My.MyProject.Application.OpenForms[i] is frm_FB_EDITOR)
				{
					ValvoTra.My.MyProject.Application.OpenForms[i].Close();
				}
			}
		}


		/// <summary>
		/// Closes helper windows, asks whether to save when there are changes, then disposes the
		/// project's fields and undo data. A cancel at the prompt returns early and leaves the
		/// project loaded.
		/// </summary>
		public void closeCurrentProject(bool ForceClose = false)
		{
			_closeCancelled = false;
			try
			{
				Form form = null;
				// Only the last matching form is remembered; it is closed after the loop so the
				// OpenForms collection is not changed during the foreach.
				foreach (Form openForm in ValvoTra.My.MyProject.Application.OpenForms)
				{
					if (openForm is frmVDFGruppe)
					{
						form = openForm;
					}
				}
				if (form != null)
				{
					form.Close();
					form.Dispose();
				}
				Close_All_Script_Windows();
				Close_FB_Windows();

				GlobalFile.frmFeldExplorer0.dgvFields.Rows.Clear();
				// Prompts only when there are unsaved changes and the project has a non-empty
				// path.
				if (GlobalFile.ChangeFlag() && GlobalFile.glbProject.Path != null && Operators.CompareString(GlobalFile.glbProject.Path, string.Empty, TextCompare: false) != 0)
				{
					if (ForceClose)
					{
						// ForceClose saves without asking; openProject always passes false.
						GlobalFile.SaveProject(ref GlobalFile.glbProject);
					}
					else
					{
						frmSaveDialog frmSaveDialog_ = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
						frmSaveDialog_.ShowDialog();
						DialogResult dialogResult = frmSaveDialog_.DialogResult;
						frmSaveDialog_.Dispose();
						frmSaveDialog_ = null;
						if (dialogResult == DialogResult.Yes)
						{
							GlobalFile.SaveProject(ref GlobalFile.glbProject);
						}
						else if (dialogResult == DialogResult.No)
						{
							// "No" discards the tmpImg folder under the project path. A failure
							// here is shown and logged, but the close goes on.
							try
							{
								string text = System.IO.Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
								if (Directory.Exists(text))
								{
									Directory.Delete(text, recursive: true);
								}
								text = null;
							}
							catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);
								Exception ex2 = ex;
								Interaction.MsgBox(ex2.ToString());
								GlobalFile.WriteToErrorLog(ex2.ToString());
								ProjectData.ClearProjectError();
							}
						}
						else if (dialogResult == DialogResult.Cancel)
						{
							// Returns before pictures, fields and undo data are touched, so the
							// project stays usable; openProject sees the flag and restores its
							// path. Dialog results other than Yes, No and Cancel fall through and
							// close without saving.
							_closeCancelled = true;
							return;
						}
					}
				}
				// Stores the currently visible pictures in the recent entry before the project's
				// data is released.
				UpdateOpenPictureList();
				if (GlobalFile.glbProject.fieldProperties != null)
				{
					int lastField = GlobalFile.glbProject.fieldProperties.Count - 1;
					// Each field is disposed from the back, then the list is emptied.
					for (int fieldIndex = lastField; fieldIndex >= 0; fieldIndex += -1)
					{
						Feld pFeld = GlobalFile.glbProject.fieldProperties[fieldIndex];
						pFeld.Dispose();
					}
					GlobalFile.glbProject.fieldProperties.Clear();
				}
				_undoRedoStack.Clear();
				// No project is open any more: the menus as at the start, until LoadProject opens the next one.
				disableMenuItems();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(ex2.Message, MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Loads a project file into glbProject, reopens its pictures, and refreshes the tree, the
		/// picture list and the recent-projects menu. Errors are logged and shown rather than
		/// thrown.
		/// </summary>
		public void openProjectFile(string prjPath)
		{
			try
			{
				// The path may be replaced by VorhandeneDatei; a null or missing file only shows
				// the NoProjectFile message.
				prjPath = GlobalFile.VorhandeneDatei(prjPath);
				if (prjPath != null && File.Exists(prjPath))
				{
					closeOpenPictures();
					GlobalFile.ClearSymbolFromCache();
					GlobalFile.glbProject.Projectname = System.IO.Path.GetFileNameWithoutExtension(prjPath);
					// The data folder sits next to the file and is named after it:
					// "Projects\Demo.Prj" gives Projectname "Demo" and Path "Projects\Demo".
					GlobalFile.glbProject.Path = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(prjPath), GlobalFile.glbProject.Projectname);
					GlobalFile.glbProject.Filename = prjPath;
					if (GlobalFile.LoadProject(ref GlobalFile.glbProject))
					{
						if (GlobalFile.frm_ProjectTreeview0 != null)
						{
							// The tree stays hidden while it is refilled and is shown again
							// further down.
							GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = false;
						}
						GlobalFile.ClearSymbolFromCache();
						if (GlobalFile.frmPictureListe0 != null)
						{
							GlobalFile.frmPictureListe0.AddProjekt2List();
							if (GlobalFile.frmPictureListe0.Visible)
							{
								GlobalFile.frmPictureListe0.Activate();
							}
						}
						if (GlobalFile.frm_ProjectTreeview0 != null)
						{
							GlobalFile.frm_ProjectTreeview0.VonAussenFüllen("");
							GlobalFile.frm_ProjectTreeview0.Activate();
						}
						// A known project is moved to the top, so index 0 then refers to it. Its
						// remembered pictures are reopened behind a progress dialog, and the
						// remembered active picture is then activated by Nr.
						if (GlobalFile.recentProjects.Contains(prjPath))
						{
							GlobalFile.recentProjects.MoveToTop(prjPath);
							// The progress dialog is sized to the picture count and advanced after
							// each picture; the call with false ends the loading state.
							frmLoading frmLoading_ = LockAndLoadPictures(true, GlobalFile.recentProjects[0].openPictures.Count);
							int lastPicture = GlobalFile.recentProjects[0].openPictures.Count - 1;
							for (int i = 0; i <= lastPicture; i++)
							{
								Load_Existing_Picture(GlobalFile.glbProject.Filename, GlobalFile.recentProjects[0].openPictures[i]);
								frmLoading_.SetValue(i);
							}
							LockAndLoadPictures(false);
							using (IEnumerator<IDockContent> enumerator = GlobalFile.frmMain0.dockPanel.Documents.GetEnumerator())
							{
								while (enumerator.MoveNext())
								{
									DockContent dockContent = (DockContent)enumerator.Current;
									if (dockContent is FrmBild && ((FrmBild)dockContent).Nr == GlobalFile.recentProjects[0].ActivePicture)
									{
										dockContent.Activate();
										break;
									}
								}
							}
						}
						else
						{
							// A project not yet in the list is added to it, and only its start
							// picture is opened.
							GlobalFile.recentProjects.add(new RecentProject(GlobalFile.glbProject.Filename, GlobalFile.glbProject.Path, GlobalFile.glbProject.Projectname));
							Load_Existing_Picture(GlobalFile.glbProject.Filename, GlobalFile.glbProject.Startbild);
						}
						RecentProjectList recentProjects = GlobalFile.recentProjects;
						ToolStripMenuItem projectGenerellToolStripMenuItem = ProjectGenerellToolStripMenuItem;
						// UpdateListInMenu takes the item by ref, so it goes through a local and
						// is written back to the property.
						recentProjects.UpdateListInMenu(ref projectGenerellToolStripMenuItem);
						ProjectGenerellToolStripMenuItem = projectGenerellToolStripMenuItem;
						if (GlobalFile.frm_ProjectTreeview0 != null)
						{
							GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = true;
						}
						IEnumerator enumerator2 = default(IEnumerator);
						try
						{
							enumerator2 = ProjectGenerellToolStripMenuItem.DropDownItems.GetEnumerator();
							while (enumerator2.MoveNext())
							{
								ToolStripItem toolStripItem = (ToolStripItem)enumerator2.Current;
								if (toolStripItem is ToolStripMenuItem)
								{
									ToolStripMenuItem toolStripMenuItem = (ToolStripMenuItem)toolStripItem;
									// Items whose text starts with a digit are taken as
									// recent-project entries. Removing the handler before adding
									// it keeps exactly one subscription when the menu is rebuilt.
									if (char.IsNumber(toolStripMenuItem.Text[0]))
									{
										toolStripMenuItem.Click -= loadRecentProject;
										toolStripMenuItem.Click += loadRecentProject;
									}
								}
							}
						}
						finally
						{
							if (enumerator2 is IDisposable)
							{
								(enumerator2 as IDisposable).Dispose();
							}
						}
						// Cleared so that a freshly loaded project does not trigger the save
						// prompt.
						GlobalFile.SetChangeFlag(flag: false);
					}
					else
					{
						disableMenuItems();
						Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorLoadingProjectFile"), MsgBoxStyle.Exclamation);
					}
				}
				else
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*NoProjectFile"), MsgBoxStyle.Exclamation);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(ex2.Message, MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Collects the picture windows first and closes them afterwards, because closing changes
		/// dockPanel.Contents. It then disposes and removes every loaded container from the back.
		/// </summary>
		public void closeOpenPictures()
		{
			try
			{
				List<FrmBild> list = new List<FrmBild>();
				using (IEnumerator<IDockContent> enumerator = dockPanel.Contents.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						Form form = (Form)enumerator.Current;
						if (form is FrmBild)
						{
							list.Add((FrmBild)form);
						}
					}
				}

				for (int i = list.Count - 1; i >= 0; i += -1)
				{
					FrmBild frmBild = list[i];
					// With HideOnClose false, Close really closes the window rather than hiding
					// it.
					frmBild.HideOnClose = false;
					GlobalFile.ShowInfo("unload picture " + frmBild.Nr);
					frmBild.Close();
					frmBild.Dispose();
					frmBild = null;
				}
				list = null;

				if(GlobalFile.glbProject.loadedContainers != null)
				{
					for(var i = GlobalFile.glbProject.loadedContainers.Count-1; i>=0; i--)
					{
						var cont = GlobalFile.glbProject.loadedContainers[i];
						cont.Clear_and_Dispose();
						GlobalFile.glbProject.loadedContainers.RemoveAt(i);
					}
				}

				GlobalFile.ShowInfo("");
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				Interaction.MsgBox("ERROR CLOSING PROJECT" + "\r\n" + ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Same as closeOpenPictures, except the loop stops at index 1. The first FrmBild in
		/// Contents order stays open, while all containers are still disposed.
		/// </summary>
		public void closeOpenPictures_except_one()
		{
			try
			{
				List<FrmBild> list = new List<FrmBild>();
				using (IEnumerator<IDockContent> enumerator = dockPanel.Contents.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						Form form = (Form)enumerator.Current;
						if (form is FrmBild)
						{
							list.Add((FrmBild)form);
						}
					}
				}
				for (int i = list.Count - 1; i >= 1; i += -1)
				{
					FrmBild frmBild = list[i];
					frmBild.HideOnClose = false;
					GlobalFile.ShowInfo("unload picture " + frmBild.Nr);
					frmBild.Close();
					frmBild.Dispose();
					frmBild = null;
				}
				list = null;

				if (GlobalFile.glbProject.loadedContainers != null)
				{
					for (var i = GlobalFile.glbProject.loadedContainers.Count - 1; i >= 0; i--)
					{
						var cont = GlobalFile.glbProject.loadedContainers[i];
						cont.Clear_and_Dispose();
						GlobalFile.glbProject.loadedContainers.RemoveAt(i);
					}
				}

				GlobalFile.ShowInfo("");
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				Interaction.MsgBox("ERROR CLOSING PROJECT" + "\r\n" + ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Optionally starts a fresh instance, then exits and kills the own process. The second
		/// kill runs in case the first block threw before reaching it, and all exceptions are
		/// swallowed.
		/// </summary>
		private void frmMain_FormClosed(object sender, FormClosedEventArgs e)
		{
			try
			{
				if (GlobalFile.GlobalRestartFlag)
				{
					Process.Start(Application.ExecutablePath);
				}
				Application.Exit();
				var process = Process.GetCurrentProcess();
				process.Kill();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			try
			{
				var process2 = Process.GetCurrentProcess();
				process2.Kill();
			}
			catch (Exception ex2)
			{
				ProjectData.SetProjectError(ex2);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Offers to save changes, then persists the recent list, tool and grid settings, the dock
		/// layout and the window state. Cancel at the prompt aborts closing before anything is
		/// saved.
		/// </summary>
		private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
		{
			try
			{
				if (GlobalFile.ChangeFlag())
				{
					frmSaveDialog frmSaveDialog_ = new frmSaveDialog(GlobalFile.glbProject.Path, 0);
					frmSaveDialog_.ShowDialog();
					// The cast works because DialogResult and MsgBoxResult share the values for
					// Yes, No and Cancel.
					MsgBoxResult msgBoxResult = (MsgBoxResult)frmSaveDialog_.DialogResult;
					frmSaveDialog_.Dispose();
					frmSaveDialog_ = null;
					if (msgBoxResult == MsgBoxResult.Yes)
					{
						// Before saving, picture editing mode is restored and the paint window is
						// closed.
						if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Picture)
						{
							GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
						}
						if (frmLanneTecPaint.HasInstance() != null)
						{
							frmLanneTecPaint.HasInstance().Close();
						}
						GlobalFile.SaveProject(ref GlobalFile.glbProject);
					}
					else if (msgBoxResult == MsgBoxResult.Cancel)
					{
						e.Cancel = true;
						return;
					}
				}
				if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Picture)
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
				}

				// The open-picture list is refreshed before the recent list is written to XML.
				UpdateOpenPictureList();

				GlobalFile.recentProjects.SaveAsXML();

				if (frmLanneTecPaint.HasInstance() != null)
				{
					frmLanneTecPaint.HasInstance().Close();
				}
				if (frmLayerProperties.hasInstance)
				{
					frmLayerProperties.getInstance().saveCellSettings();
				}
				if (!string.IsNullOrEmpty(GlobalFile.glbProject.Path))
				{
					// tmpImg is deleted whatever the save choice was.
					string text = System.IO.Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
					if (Directory.Exists(text))
					{
						Directory.Delete(text, recursive: true);
					}
					text = null;
				}

				if (GlobalFile.frmToolbox0 != null)
				{
					GlobalFile.frmToolbox0.Toolbox1.Save(System.IO.Path.Combine(GlobalFile.SysPath, "ToolboxSettings"));
				}

				//save last layout
				dockPanel.SaveAsXml(System.IO.Path.Combine(GlobalFile.SysPath, "dockWindows.xml"));

				// Any exception in this block is swallowed, so the form still closes.
				GlobalFile.frmFeldExplorer0.saveCellSettings();
				GlobalFile.frmPictureListe0.saveCellSettings();
				GlobalFile.SaveFormState(this);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				ProjectData.ClearProjectError();
			}
		}

		private void UpdateOpenPictureList()
		{
			// Without a recent project (a project given on the command line) there is no list to update.
			if (GlobalFile.recentProjects.Count == 0)
			{
				return;
			}
			// The picture list of the top recent entry is rebuilt from scratch from the non-hidden
			// picture windows, in Contents order.
			GlobalFile.recentProjects[0].ClearPictures();
			List<FrmBild> list = new List<FrmBild>();
			IDockContent dockContent = null;
			int lastContent = dockPanel.Contents.Count - 1;
			int i = 0;
			while (true)
			{
				if (i > lastContent)
				{
					break;
				}
				dockContent = dockPanel.Contents[i];
				if (dockContent is FrmBild && !((FrmBild)dockContent).IsHidden)
				{
					list.Add((FrmBild)dockContent);
				}
				i++;
			}
			dockContent = null;
			int lastPicture = list.Count - 1;
			int j = 0;
			while (true)
			{
				if (j > lastPicture)
				{
					break;
				}
				GlobalFile.recentProjects[0].addPicture(list[j].Nr);
				j++;
			}
			// The active picture is updated only when the active document is a picture with Nr
			// above 0; otherwise the stored value is kept.
			if (GlobalFile.frmMain0.dockPanel.ActiveDocument != null && GlobalFile.frmMain0.dockPanel.ActiveDocument is FrmBild && ((FrmBild)GlobalFile.frmMain0.dockPanel.ActiveDocument).Nr > 0)
			{
				GlobalFile.recentProjects[0].ActivePicture = ((FrmBild)GlobalFile.frmMain0.dockPanel.ActiveDocument).Nr;
			}
			list = null;
		}

		private void frmMain_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			// 100 is the default topic. A pending m_HelpTopicID is used once and then reset to 0.
			int topicId = 100;
			if (m_HelpTopicID != 0)
			{
				topicId = m_HelpTopicID;
				m_HelpTopicID = 0;
			}
			GlobalFile.CallHelp(this, topicId);
		}

		private void frmMain_KeyDown(object sender, KeyEventArgs e)
		{
			// Shortcuts are ignored while no project path is set.
			if (GlobalFile.glbProject.Path == null)
			{
				return;
			}
			if ((Control.ModifierKeys & Keys.Alt) == Keys.Alt)
			{
				Keys keyCode = e.KeyCode;
				// Alt+M switches between Picture and Container mode; other modes are left as they
				// are.
				if (keyCode == Keys.M)
				{
					e.Handled = true;
					if (GlobalFile.frmPictureListe0 != null)
					{
						switch (GlobalFile.frmPictureListe0.CurrentMode)
						{
							case EditingMode.Picture:
								GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Container);
								break;
							case EditingMode.Container:
								GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
								break;
							default:
								break;
						}
					}
				}
			}
			else if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
			{
				if (e.KeyCode == Keys.W)
				{
					e.Handled = true;
					// Ctrl+W cycles through the list built when Ctrl was pressed. The index wraps:
					// with 3 entries, index 2 becomes 3 and then 0.
					if (m_DockWindowList != null && m_DockWindowList.Count > 1)
					{
						m_DockWindowIndex++;
						if (m_DockWindowIndex < 0 || m_DockWindowIndex > m_DockWindowList.Count - 1)
						{
							m_DockWindowIndex = 0;
						}
						if (m_DockWindowList[m_DockWindowIndex] is FrmBild)
						{
							((FrmBild)m_DockWindowList[m_DockWindowIndex]).Activate();
						}
						else
						{
							m_DockWindowList[m_DockWindowIndex].DockHandler.Form.Focus();
							m_DockWindowList[m_DockWindowIndex].DockHandler.Activate();
						}
					}
				}
				else if (e.KeyCode == Keys.ControlKey)
				{
					// Pressing Ctrl alone rebuilds the cycle list from visible tool windows that
					// are neither documents nor pictures, plus the current picture. Contains keeps
					// duplicates out, and the current picture is added only when Contents is not
					// empty.
					m_DockWindowList = new List<IDockContent>();
					int lastContent = dockPanel.Contents.Count - 1;
					int i = 0;

					while (i <= lastContent)
					{
						if (dockPanel.Contents[i].DockHandler.DockState != DockState.Hidden && dockPanel.Contents[i].DockHandler.DockState != DockState.Unknown && dockPanel.Contents[i].DockHandler.DockState != DockState.Document && !(dockPanel.Contents[i] is FrmBild) && !m_DockWindowList.Contains(dockPanel.Contents[i]))
						{
							m_DockWindowList.Add(dockPanel.Contents[i]);
						}
						if (_currentPic != null && !m_DockWindowList.Contains(_currentPic))
						{
							m_DockWindowList.Add(_currentPic);
						}
						i++;
					}

				}
			}
			else if (e.KeyCode == Keys.Escape)
			{
				// Escape leaves zoom selection and resets zoom to 1. Without the paint window the
				// picture's zoom is reset; with it, a polygon is quit and a selection is ended
				// first.
				if (_currentPic != null)
				{
					if (_currentPic.ZoomSelectionMode)
					{
						_currentPic.ZoomSelectionMode = false;
						_currentPic.ZoomFactor = 1f;
						_currentPic.ResetCurrentCursor();
					}
					if (frmLanneTecPaint.HasInstance() == null)
					{
						_currentPic.SetZoom(1, -1, -1);
						return;
					}
					if (frmLanneTecPaint.HasInstance()
						.CurrentTool == ValvoTra.LanneTecPaint.PaintItem.Polygon)
					{
						frmLanneTecPaint.HasInstance()
							.QuitPolygon();
					}
					if (frmLanneTecPaint.HasInstance().Selection != null)
					{
						frmLanneTecPaint.HasInstance().EndSelectionMode();
					}
					frmLanneTecPaint.HasInstance().SetZoom(1, -1, -1);
				}
			}
			else if (e.KeyCode == Keys.Return)
			{
				// Return finishes a polygon and ends the selection with true, where Escape calls
				// EndSelectionMode without an argument.
				if (frmLanneTecPaint.HasInstance() != null)
				{
					if (frmLanneTecPaint.HasInstance()
						.CurrentTool == ValvoTra.LanneTecPaint.PaintItem.Polygon)
					{
						frmLanneTecPaint.HasInstance()
							.finishPolygon();
					}
					if (frmLanneTecPaint.HasInstance().Selection != null)
					{
						frmLanneTecPaint.HasInstance().EndSelectionMode(true);
					}
				}
			}
		}
	}
}
