/*
 * Menu handlers of the main window live here. They delete a picture together with its files,
 * protocol bits and fields, and they delete a project either as the open project or by name. They
 * also open the count, about, copy, font, test and permission dialogs, the container wizard and
 * the support mail, switch tooltips, renumber fields, flip a bitmap file and resize containers.
 * They share the global project state in GlobalFile.glbProject. After a change they refresh the
 * picture list and project tree views, if those exist, so that the views match what is left on
 * disk and in memory.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using ValvoTra.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Deletes one picture. The number comes from the first four characters of the sender text,
		/// so "0012 …" gives picture 12. If the text does not parse, nothing happens. A text
		/// shorter than four characters throws, and the catch block reports it. Pictures in the
		/// active protocol get a plain yes/no box. Other pictures get the delete dialog, with the
		/// sender text put into its message.
		/// </summary>
		public void deletePicture(object sender, EventArgs e)
		{
			DialogResult result = DialogResult.No;

			try
			{
				string filenameNumber;
				int pic = 0;
				
				if (int.TryParse(sender.ToString().Substring(0, 4), out pic) == false)
				{
					return;
				}

				// File names use at least three digits. Picture 7 becomes "007", while 1234 stays
				// "1234".
				if (pic < 1000)
				{
					filenameNumber = Strings.Format(pic, "000");
				}
				else
				{
					filenameNumber = pic.ToString();
				}
				
				bool ret = false;
				// The ret flag is kept, because it decides the confirmation style here and, after
				// a Yes, whether protocol bits must be cleared.
				ret = GlobalFile.IsActiveProtokollPicture(pic);
				if (ret)
				{
					if (Interaction.MsgBox(GlobalFile.Language.GetString("*ProtokollBildLöschen"), MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
					{
						result = DialogResult.Yes;
					}
					else
					{
						result = DialogResult.No;
					}
				}
				else
				{
					// The placeholder XXX in the localized text is replaced by the full sender
					// text.
					frmDeleteDialog dialog = new frmDeleteDialog(GlobalFile.Language.GetString("*reallyDeletePicture").Replace("XXX", sender.ToString()), DeleteMode.Picture, "");
					result = dialog.ShowDialog();
					dialog.Dispose();
					dialog = null;
				}
				
				if (result == DialogResult.Yes)
				{
					// Protok1 holds up to 16 zero-based picture numbers, one per slot (0 to 15).
					// When slot i holds pic-1, bit i is cleared in each of the seven words
					// Protok5[0..6]. Only the first matching slot is handled. For example, picture
					// 12 stored as 11 in slot 3 clears bit 3 in all seven words.
					if (ret)
					{
						int i = 0;
						do
						{
							if (checked(GlobalFile.glbProject.Protok1[i] + 1) == pic)
							{
								int j = 0;
								
								do
								{
									GlobalFile.glbProject.Protok5[j] = GlobalFile.ClearBit16(ref GlobalFile.glbProject.Protok5[j], checked((byte) i));

									j = checked(j + 1);
								} while (j <= 6);
								break;
							}
							
							i = checked(i + 1);
						} while (i <= 15);
					}
					
					// Every file that belongs to the picture number is removed from the project
					// folder and from its tmpImg and DotNet subfolders. Each file is checked for
					// existence first, so missing files are skipped.
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldA" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldA" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldB" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldB" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldE" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldE" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldG" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "FeldG" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "Bild_" + filenameNumber + ".bmp")))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "Bild_" + filenameNumber + ".bmp"));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "Bild_" + filenameNumber + ".png")))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, "Bild_" + filenameNumber + ".png"));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + filenameNumber + ".bmp")))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + filenameNumber + ".bmp"));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + filenameNumber + ".png")))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"tmpImg/BILD_" + filenameNumber + ".png"));
					}
					
					
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldB" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldB" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldE" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldE" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldG" + filenameNumber)))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FeldG" + filenameNumber));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\Bild_" + filenameNumber + ".png")))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\Bild_" + filenameNumber + ".png"));
					}
					
					if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FLOODFILL_" + filenameNumber + ".bin")))
					{
						System.IO.File.Delete(System.IO.Path.Combine(GlobalFile.glbProject.Path, @"DotNet\FLOODFILL_" + filenameNumber + ".bin"));
					}

					// The picture arrays are zero-based, so picture 1 lives at index 0.
					GlobalFile.glbProject.BildBackgroundPicture[pic - 1] = null;
					GlobalFile.glbProject.BildNamen[pic - 1] = null;
					
					

					// The picture list is rebuilt only while it is visible. The tree view is
					// refreshed whenever it exists.
					if (GlobalFile.frmPictureListe0 != null)
					{
						if (GlobalFile.frmPictureListe0.Visible == true)
						{
							GlobalFile.frmPictureListe0.AddProjekt2List();
						}
					}
					if (GlobalFile.frm_ProjectTreeview0 != null)
					{
						GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
					}
					
					// The number is parsed again from the same four characters and closes that
					// picture's open window, if one is loaded.
					FrmBild pict = GlobalFile.frmMain0.getLoadedPicture((int) Math.Round(Conversion.Val(sender.ToString().Substring(0, 4))));
					if (pict != null)
					{
						pict.Close();
					}

					// Matching fields are gathered first and removed afterwards, so the collection
					// is not changed while it is being enumerated.
					List<Feld> fieldsToBeDeleted = new List<Feld>();
					foreach (Feld f in GlobalFile.glbProject.fieldProperties)
					{
						if (f.BildNr == pic)
						{
							fieldsToBeDeleted.Add(f);
						}
					}
					foreach (Feld f in fieldsToBeDeleted)
					{
						GlobalFile.glbProject.fieldProperties.Remove(f);
					}
					fieldsToBeDeleted = null;


				}
			}
			catch (Exception ex)
			{
				// Any failure is written to the error log and also shown in full to the user.
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}
		
		private void FieldCountToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			My.MyProject.Forms.frmCountFields.ShowDialog();
		}
		
		private void HelpAboutToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			frmAbout frm = new frmAbout();
			frm.ShowDialog();
			frm.Dispose();
		}
		
		private void CommunicationVDFToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			// The VDF window is fetched through getInstance instead of being constructed, then
			// shown without blocking and brought to the front.
			frmVDFGruppe vdfGruppe = frmVDFGruppe.getInstance();
			vdfGruppe.ShowInTaskbar = true;
			vdfGruppe.Show();
			vdfGruppe.BringToFront();
		}
		
		private void ContainerCopyToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			// The string argument selects what frmCopy copies. After the modal dialog closes, the
			// tree view is refreshed to show new containers.
			frmCopy frm = new frmCopy("Container");
			frm.ShowDialog();
			frm.Dispose();
			if (GlobalFile.frm_ProjectTreeview0 != null)
			{
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
		}
		
		private void PictureCopyToolStripMenuItem_Click(Object sender, EventArgs e)
		{
			// Same flow as the container copy, with "Bild" selecting pictures.
			frmCopy frm = new frmCopy("Bild");
			frm.ShowDialog();
			frm.Dispose();
			if (GlobalFile.frm_ProjectTreeview0 != null)
			{
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
		}
		
		private void OptionPrintFontsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			frmFonts frm = new frmFonts(0);
			frm.ShowDialog();
			frm.Dispose();
		}
		
		private void ProjectTestToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			frmTest frm = new frmTest();
			frm.ShowDialog();
			frm.Dispose();
		}
		
		private void TextAuthToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			My.MyProject.Forms.frmBerechtigungen.ShowDialog();
		}
		
		/// <summary>
		/// Only the address held in StartInfo.FileName is used; it is passed to
		/// GlobalFile.OpenWithDefaultApp. Errors are cleared silently, and the Process object is
		/// always disposed in finally.
		/// </summary>
		private void HelpEmailToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			Process proc = null;
			
			try
			{
				proc = new Process();
				proc.StartInfo.FileName = "mailto:support@editor-vendor.example";
				proc.StartInfo.UseShellExecute = true;
				proc.StartInfo.RedirectStandardOutput = false;
				GlobalFile.OpenWithDefaultApp(proc.StartInfo.FileName);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (proc != null)
				{
					proc.Dispose();
					proc = null;
				}
			}
		}
		
		#region ToolTips
		
		private void Appearance_ToolTipsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			// Passes the menu item's current Checked state on to the editor settings.
			My.MyProject.Forms.frmEditorSettings.setToolTips(GlobalFile.frmMain0.Appearance_ToolTipsToolStripMenuItem.Checked);
		}

		#endregion
		
		
		#region Picture Properties
		
		/// <summary>
		/// Runs only when a picture window is active and the user confirms. The fields are then
		/// renumbered row by row.
		/// </summary>
		private void FieldNumberingHorizontalToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			FrmBild pict = currentPicture;
			if (pict != null)
			{
				if (Interaction.MsgBox(GlobalFile.Language.GetString("*NumberingHorizontal"), MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
				{
					pict.NumberFields(FieldSortMode.Horizontal);
				}
			}
		}
		
		/// <summary>
		/// Same as the horizontal case, but the renumbering goes in vertical order.
		/// </summary>
		private void FieldNumberingVertikalToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			FrmBild pict = currentPicture;
			if (pict != null)
			{
				if (Interaction.MsgBox(GlobalFile.Language.GetString("*NumberingVertikal"), MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
				{
					pict.NumberFields(FieldSortMode.Vertical);

				}
			}
		}

		
		
		#endregion
		
		
		/// <summary>
		/// Deletes a project after a yes/no box that shows the sender text. A sender that starts
		/// with the localized current-project label means the open project. Everything else is
		/// taken as a project name under DefaultProjectDirectory, and its .Prj file and folder are
		/// removed.
		/// </summary>
		private void deleteProject(System.Object sender, System.EventArgs e)
		{
			if (Interaction.MsgBox(sender.ToString(), MsgBoxStyle.YesNo, GlobalFile.Language.GetString("*ReallyDeleteProject") + "?") == MsgBoxResult.Yes)
			{
				try
				{
					string tmpString;
					ToolStripMenuItem menuItem;
					
					if (sender.ToString().StartsWith(GlobalFile.Language.GetString("*CurrentProject")))
					{
						// The name is taken from two characters past the first hyphen. For
						// example, "Current project - Demo" gives "Demo".
						tmpString = sender.ToString().Substring(sender.ToString().IndexOf("-") + 2);
						
						// The change flag is reset before the files go, so the project no longer
						// counts as modified.
						GlobalFile.SetChangeFlag(false);
						
						if (System.IO.File.Exists(GlobalFile.glbProject.Filename))
						{
							System.IO.File.Delete(GlobalFile.glbProject.Filename);
						}
						
						if (System.IO.Directory.Exists(GlobalFile.glbProject.Path))
						{
							System.IO.Directory.Delete(GlobalFile.glbProject.Path, true);
						}
						
						// Picture windows are collected first and closed afterwards, because
						// closing them changes dockPanel.Contents.
						List<FrmBild> picturesToClose = new List<FrmBild>();
						
						foreach (IDockContent content in GlobalFile.frmMain0.dockPanel.Contents)
						{
							Form frm = (Form) content;
							
							if (frm is FrmBild)
							{
								picturesToClose.Add((FrmBild) frm);
							}
						}
						
						foreach (FrmBild pic in picturesToClose)
						{
							pic.Close();
						}
						
						if (GlobalFile.frmPictureListe0 != null)
						{
							GlobalFile.frmPictureListe0.dgvPictures.Rows.Clear();
						}
						GlobalFile.frmFeldExplorer0.dgvFields.Rows.Clear();
						
						// Once the open project is gone, project-dependent menu items are disabled
						// and the in-memory fields are cleared.
						disableMenuItems();
						
						picturesToClose = null;

						GlobalFile.glbProject.fieldProperties.Clear();
						
						if (GlobalFile.recentProjects.Contains(GlobalFile.DefaultProjectDirectory + tmpString + ".Prj") == true)
						{
							GlobalFile.recentProjects.remove(GlobalFile.recentProjects.getProject(GlobalFile.DefaultProjectDirectory + tmpString + ".Prj"));
							// UpdateListInMenu takes the menu by ref, so the result is written
							// back to ProjectGenerellToolStripMenuItem.
							menuItem = ProjectGenerellToolStripMenuItem;
							GlobalFile.recentProjects.UpdateListInMenu(ref menuItem);
							ProjectGenerellToolStripMenuItem = menuItem;
							
							foreach (ToolStripItem item in ProjectGenerellToolStripMenuItem.DropDownItems)
							{
								if (item is ToolStripMenuItem)
								{
									ToolStripMenuItem itm = (ToolStripMenuItem) item;
									
									// Entries whose text starts with a digit are recent-project
									// items. Removing the handler before adding it keeps
									// loadRecentProject attached exactly once.
									if (char.IsNumber(itm.Text[0]) == true)
									{
										ProjectGenerellToolStripMenuItem.DropDownItems[ProjectGenerellToolStripMenuItem.DropDownItems.Count - 2].Click -= this.loadRecentProject;
										ProjectGenerellToolStripMenuItem.DropDownItems[ProjectGenerellToolStripMenuItem.DropDownItems.Count - 2].Click += this.loadRecentProject;
									}
								}
							}
						}
					}
					else
					{
						if (System.IO.File.Exists((GlobalFile.DefaultProjectDirectory) + sender.ToString() + ".Prj"))
						{
							System.IO.File.Delete((GlobalFile.DefaultProjectDirectory) + sender.ToString() + ".Prj");
						}
						
						if (System.IO.Directory.Exists((GlobalFile.DefaultProjectDirectory) + sender.ToString()))
						{
							System.IO.Directory.Delete((GlobalFile.DefaultProjectDirectory) + sender.ToString(), true);
						}
						
						if (GlobalFile.recentProjects.Contains(GlobalFile.DefaultProjectDirectory + sender.ToString() + ".Prj") == true)
						{
							GlobalFile.recentProjects.remove(GlobalFile.recentProjects.getProject(GlobalFile.DefaultProjectDirectory + sender.ToString() + ".Prj"));
							menuItem = ProjectGenerellToolStripMenuItem;
							GlobalFile.recentProjects.UpdateListInMenu(ref menuItem);
							ProjectGenerellToolStripMenuItem = menuItem;
							
							foreach (ToolStripItem item in ProjectGenerellToolStripMenuItem.DropDownItems)
							{
								if (item is ToolStripMenuItem)
								{
									ToolStripMenuItem itm = (ToolStripMenuItem) item;
									
									if (char.IsNumber(itm.Text[0]) == true)
									{
										itm.Click -= this.loadRecentProject;
										itm.Click += this.loadRecentProject;
									}
								}
							}
						}
					}
					
					// This final pass runs for both branches and rewires every numbered
					// recent-project entry again after the menu was rebuilt.
					foreach (ToolStripItem item in ProjectGenerellToolStripMenuItem.DropDownItems)
					{
						if (item is ToolStripMenuItem)
						{
							ToolStripMenuItem itm = (ToolStripMenuItem) item;
							
							if (char.IsNumber(itm.Text[0]) == true)
							{
								itm.Click -= this.loadRecentProject;
								itm.Click += this.loadRecentProject;
							}
						}
					}
				}
				catch (Exception ex)
				{
					// Only a localized generic error is shown here; the exception text is neither
					// displayed nor logged.
					ProjectData.SetProjectError(ex);
					Exception ex2 = ex;
					
					Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorDeletingProject"), MsgBoxStyle.Exclamation, null);
					ProjectData.ClearProjectError();
				}
			}
		}
		
		private void Container_NewToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			// After the wizard closes, the tree view is refreshed so a new container shows up.
			frmPictureWizard frm = new frmPictureWizard((byte) 1);
			frm.ShowDialog();
			frm.Dispose();
			if (GlobalFile.frm_ProjectTreeview0 != null)
			{
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
		}
		
		private void PictureChangeSizeToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
		{
			ResizePicture(false);
		}
		
		/// <summary>
		/// Rotates or flips an image file in place. The stream is closed before saving, so the same
		/// path can be overwritten. The result is always written as BMP, whatever the source format
		/// was. Errors are shown in a message box.
		/// </summary>
		public void FlipPicture(string Filename, RotateFlipType Flipmode)
		{
			try
			{
				FileStream fs = File.OpenRead(Filename);
				Bitmap img = (Bitmap) Image.FromStream(fs);
				fs.Close();
				fs.Dispose();
				
				img.RotateFlip(Flipmode);
				
				img.Save(Filename, System.Drawing.Imaging.ImageFormat.Bmp);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}
		
		/// <summary>
		/// Resizes a container. A window number of zero or less is a container window, and its
		/// container number is the negated window number (-3 gives container 3). A positive number
		/// is an ordinary picture, and then only a selected Container field is resized.
		/// </summary>
		public void ResizeContainer()
		{
			if (currentPicture != null)
			{
				if (currentPicture.Nr <= 0)
				{
					// Fläche des Bilds ändern
					
					int nr = checked(currentPicture.Nr * -1);
					int picWidth = 0;
					int picHeight = 0;
					
					foreach (ContainerData cont in GlobalFile.glbProject.loadedContainers)
					{
						if (cont.ContainerNr == nr)
						{
							picWidth = cont.ContainerSize.Width;
							picHeight = cont.ContainerSize.Height;
							break;
						}
					}
					
					// If no loaded container matched, or its size is 0×0, the dialog starts with
					// the primary screen size.
					if (picHeight == 0 && picWidth == 0)
					{
						picHeight = Screen.PrimaryScreen.Bounds.Height;
						picWidth = Screen.PrimaryScreen.Bounds.Width;
					}
					
					Size size = new Size(picWidth, picHeight);
					
					frmPictureSize sizeDlg = new frmPictureSize(size, false);
					if (sizeDlg.ShowDialog() == DialogResult.OK)
					{
						// A fresh Container object for that number receives the chosen size and
						// the dialog's convert and stretch options. The window is then
						// repaint-refreshed.
						Container con = new Container(checked(currentPicture.Nr * -1), true);
						con.ChangeSize(sizeDlg.getSize, sizeDlg.ConvertFields, sizeDlg.StretchImage);
						currentPicture.Refresh();
					}
				}
				else
				{
					if (currentPicture.currentField is Container)
					{
						// The dialog for a container field always starts from the primary screen
						// size, not from the field's current size.
						Size size = new Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height);
						
						frmPictureSize sizeDlg = new frmPictureSize(size, false);
						if (sizeDlg.ShowDialog() == DialogResult.OK)
						{
							Container con = (Container) currentPicture.currentField;
							con.ChangeSize(sizeDlg.getSize, sizeDlg.ConvertFields, sizeDlg.StretchImage);
							con.Refresh();
							// After the resize, the field is set again through SetFeld under its
							// own number.
							currentPicture.SetFeld(con.FeldNummer, true);
						}
					}
				}
			}
		}
	}
}
