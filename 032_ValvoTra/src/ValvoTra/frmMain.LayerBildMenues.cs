/*
 * Runs the main window's layer, picture, container and new-field menus. setLayer turns a layer
 * name into an index: one of sixteen layers, or the localized all-on or all-off entry. It then
 * changes visibility in GlobalFile.Layers and, in every docked FrmBild, drops the selection of
 * fields that become hidden. It also trims the property grid, forwards the change to each zoomed
 * image and refreshes the layer menu. SetPictureMenuItems and SetContainerMenuItems rebuild
 * submenus from project state, then enable or disable items, with later checks overriding earlier
 * ones. Most click handlers forward to the current picture and do nothing when none is open.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ValvoTra;
using WeifenLuo;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Applies a visibility change named by a menu caption. Any caption that matches no layer
		/// and neither special entry leaves everything unchanged.
		/// </summary>
		public void setLayer(string layer, bool visible)
		{
			// int.MinValue marks "no match" and sends control to the early return in the final
			// else branch.
			int layerIndex = int.MinValue;
			// The layer names are compared case-sensitively, from index 0 upward, and the first
			// match wins, so a duplicate name always resolves to its lowest index. Only as many
			// entries as needed are read; a match at index 3 touches Layers[0] to Layers[3].
			if (Operators.CompareString(layer, GlobalFile.Layers[0].ToString(), false) == 0)
			{
				layerIndex = 0;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[1].ToString(), false) == 0)
			{
				layerIndex = 1;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[2].ToString(), false) == 0)
			{
				layerIndex = 2;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[3].ToString(), false) == 0)
			{
				layerIndex = 3;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[4].ToString(), false) == 0)
			{
				layerIndex = 4;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[5].ToString(), false) == 0)
			{
				layerIndex = 5;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[6].ToString(), false) == 0)
			{
				layerIndex = 6;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[7].ToString(), false) == 0)
			{
				layerIndex = 7;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[8].ToString(), false) == 0)
			{
				layerIndex = 8;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[9].ToString(), false) == 0)
			{
				layerIndex = 9;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[10].ToString(), false) == 0)
			{
				layerIndex = 10;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[11].ToString(), false) == 0)
			{
				layerIndex = 11;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[12].ToString(), false) == 0)
			{
				layerIndex = 12;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[13].ToString(), false) == 0)
			{
				layerIndex = 13;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[14].ToString(), false) == 0)
			{
				layerIndex = 14;
			}
			else if (Operators.CompareString(layer, GlobalFile.Layers[15].ToString(), false) == 0)
			{
				layerIndex = 15;
			}
			else if (Operators.CompareString(layer, GlobalFile.Language.GetString("*Layer_All"), false) == 0)
			{
				// -1 and -2 are internal codes for the two special menu entries; they are never
				// real layer indexes.
				layerIndex = -1;
			}
			else if (Operators.CompareString(layer, GlobalFile.Language.GetString("*Layer_AllOff"), false) == 0)
			{
				layerIndex = -2;
			}
			if (layerIndex == -1)
			{
				int lastLayer = GlobalFile.Layers.Length - 1;
				// The loop starts at 1, so layer 0 keeps its state when all layers are switched
				// on.
				for (int i = 1; i <= lastLayer; i++)
				{
					if (!GlobalFile.Layers[i].isVisible)
					{
						GlobalFile.Layers[i].isVisible = true;
					}
				}
			}
			else if (layerIndex == -2)
			{
				int lastLayer = GlobalFile.Layers.Length - 1;
				// As with all-on, layer 0 is skipped, so all-off leaves it as it was.
				for (int j = 1; j <= lastLayer; j++)
				{
					if (GlobalFile.Layers[j].isVisible)
					{
						GlobalFile.Layers[j].isVisible = false;
					}
				}
				// With all layers off, no field in any picture should stay marked. So the marker,
				// the current field and the whole selection are cleared in each docked picture.
				foreach (WeifenLuo.WinFormsUI.Docking.IDockContent content in this.dockPanel.Contents)
				{
					Form form = (Form)content;
					if (form is FrmBild)
					{
						FrmBild frmBild = (FrmBild)form;
						frmBild.Marker_Visible(false);
						frmBild.currentField = null;
						// The isMarkiert flag is reset on every selected field before the list is
						// cleared, so no field keeps a marked look after leaving the selection.
						if (frmBild.selectedFields.Count > 0)
						{
							foreach (Feld feld in frmBild.selectedFields)
							{
								feld.isMarkiert = false;
							}
							frmBild.selectedFields.Clear();
						}
						frmBild = null;
					}
					if (GlobalFile.frmProperties0 != null)
					{
						frmProperties frmProperties = GlobalFile.frmProperties0;
						Feld feld = null;
						// SetProperties receives a null field through the ref parameter, which
						// empties the property grid.
						frmProperties.SetProperties(ref feld);
					}
				}
			}
			else if (layerIndex >= 0 && layerIndex <= 15)
			{
				// The chosen layer gets the visibility the caller passed, so this branch can both
				// show and hide.
				GlobalFile.Layers[layerIndex].isVisible = visible;
				// Only hiding a layer other than 0 clears selections; showing a layer, or hiding
				// layer 0, keeps them.
				if (layerIndex > 0 && !visible)
				{
					foreach (WeifenLuo.WinFormsUI.Docking.IDockContent content2 in this.dockPanel.Contents)
					{
						Form form2 = (Form)content2;
						if (form2 is FrmBild)
						{
							FrmBild frmBild2 = (FrmBild)form2;
							// The current field is let go only when it lies on the layer being
							// hidden; fields on other layers stay current.
							if (frmBild2.currentField != null && frmBild2.currentField.Layer == layerIndex)
							{
								frmBild2.Marker_Visible(false);
								frmBild2.currentField = null;
							}
							if (frmBild2.selectedFields.Count > 0)
							{
								// Matching fields are first collected in a second list and removed
								// afterwards, because removing from selectedFields while
								// enumerating it would throw.
								List<Feld> list = new List<Feld>();
								foreach (Feld feld2 in frmBild2.selectedFields)
								{
									if (feld2.Layer == layerIndex)
									{
										feld2.isMarkiert = false;
										list.Add(feld2);
									}
								}
								foreach (Feld item in list)
								{
									frmBild2.selectedFields.Remove(item);
								}
								list = null;
							}
							frmBild2 = null;
						}
						if (GlobalFile.frmProperties0 != null)
						{
							// The grid's selection is rebuilt to keep only fields not on the
							// hidden layer. Wrappers whose Unwrap is null are dropped. For
							// example, a selection of fields on layers 2, 5 and 5, with layer 5
							// hidden, leaves only the layer-2 field.
							List<Feld> list2 = new List<Feld>();
							foreach (ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper cPropertyDescriptorWrapper in GlobalFile.frmProperties0.PropertyGrid.SelectedObjects)
							{
								if (cPropertyDescriptorWrapper.Unwrap != null && ((Feld)cPropertyDescriptorWrapper.Unwrap).Layer != layerIndex)
								{
									list2.Add((Feld)cPropertyDescriptorWrapper.Unwrap);
								}
							}
							GlobalFile.frmProperties0.SetMultiProperties(list2);
							list2 = null;
						}
					}
				}
			}
			else
			{
				return;
			}
			// The zoomed image, found under the key ZOOMEDIMAGE in a picture's scroll panel, gets
			// the same index and flag. That includes the -1 and -2 codes, so it must understand
			// them too.
			foreach (WeifenLuo.WinFormsUI.Docking.IDockContent dockContent in this.dockPanel.Contents)
			{
				Form form3 = (Form)dockContent;
				if (form3 is FrmBild)
				{
					Control control = ((FrmBild)form3).ScrollPanel.Controls["ZOOMEDIMAGE"];
					if (control != null && control is ZoomedImage)
					{
						((ZoomedImage)control).SetLayer(layerIndex, visible);
					}
				}
			}
			foreach (WeifenLuo.WinFormsUI.Docking.IDockContent dockContent2 in GlobalFile.frmMain0.dockPanel.Contents)
			{
				Form form4 = (Form)dockContent2;
				// This check applies only when the current field's layer equals layerIndex and visible is
				// false. For -1 and -2 it never matches a real layer.
				if (form4 is FrmBild && ((FrmBild)form4).currentField != null && ((FrmBild)form4).currentField.Layer == layerIndex && !visible)
				{
					((FrmBild)form4).Marker_Visible(false);
					// Clearing SelectedObject empties the property grid, so the hidden current
					// field can no longer be edited there.
					GlobalFile.frmProperties0.PropertyGrid.SelectedObject = null;
				}
			}
			// Called last so that the menu reflects the visibility already written to
			// GlobalFile.Layers.
			this.SetLayerMenuItems();
		}
		private void PictureNewToolStripMenuItem_Click(object sender, EventArgs e)
		{
			this.createNewPicture();
		}

		/// <summary>
		/// Shows the picture wizard as a dialog. Only on OK is the new picture, numbered by the
		/// wizard, loaded from the project file and the project tree refreshed if open. The wizard
		/// is disposed on either result.
		/// </summary>
		public void createNewPicture()
		{
			frmPictureWizard frmPictureWizard = new frmPictureWizard();
			if (frmPictureWizard.ShowDialog() == DialogResult.OK)
			{
				GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, frmPictureWizard.getCreatedPictureNr);
				if (GlobalFile.frm_ProjectTreeview0 != null)
				{
					GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
				}
			}
			frmPictureWizard.Dispose();
		}
		private void PictureEditToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The picture is edited only when one is open; with none, the menu item does nothing.
			if (this.currentPicture != null)
			{
				this.currentPicture.editPicture();
			}
		}
		private void SymbolManager_Aufruf_ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The symbol manager is shown as a dialog and disposed as soon as it closes.
			frmSymbolManager frmSymbolManager = new frmSymbolManager(false, 0, 0);
			frmSymbolManager.ShowDialog();
			frmSymbolManager.Dispose();
			frmSymbolManager = null;
		}
		private void HelpSysInfoToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// ShowDialog blocks until the window closes, so Dispose runs only after the user is
			// done with it.
			frmSysInfo frmSysInfo = new frmSysInfo();
			frmSysInfo.ShowDialog();
			frmSysInfo.Dispose();
		}
		private void TextAlarmToolStripMenuItem_Click(object sender, EventArgs e)
		{
			frmMeldetexte frmMeldetexte = new frmMeldetexte();
			frmMeldetexte.ShowDialog();
		}
		private void Feld_kopieren_Click(object sender, EventArgs e)
		{
			// Copy, cut and paste all go through the current picture and are ignored when no
			// picture is open.
			if (this.currentPicture != null)
			{
				this.currentPicture.copyFields();
			}
		}
		private void Feld_Cut_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.cutFields();
			}
		}
		private void Feld_Paste_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.pasteFields(0);
			}
		}
		/// <summary>
		/// Checks the properties view menu item and, if the shared properties window was disposed,
		/// creates a new one before docking it on the right.
		/// </summary>
		private void Feld_Editieren_Click(object sender, EventArgs e)
		{
			this.AppearanceFieldPropertiesToolStripMenuItem.Checked = true;
			if (GlobalFile.frmProperties0.IsDisposed)
			{
				GlobalFile.frmProperties0 = new frmProperties();
			}
			GlobalFile.frmProperties0.Show(this.dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockRight);
			if (this.currentPicture != null)
			{
				frmProperties frmProperties = GlobalFile.frmProperties0;
				FrmBild frmBild = this.currentPicture;
				// SetProperties takes the field by ref and may replace it, so the result is
				// written back to the same picture's currentField afterwards.
				Feld feld = this.currentPicture.currentField;
				frmProperties.SetProperties(ref feld);
				frmBild.currentField = feld;
			}
		}
		private void Bild_Editieren_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.editPicture();
			}
		}
		private void ContainerGenerellToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			this.SetContainerMenuItems();
		}
		/// <summary>
		/// Rebuilds the delete, rename and remove-container submenus of the picture menu, then sets
		/// the Enabled state of the picture items.
		/// </summary>
		private void SetPictureMenuItems()
		{
			this.PictureDeleteToolStripMenuItem.DropDownItems.Clear();
			// Unter Mono bleibt das Eingabefenster eines entfernten ToolStripTextBox (mit dem Fokus des Umbenennens) und zeichnet ohne Besitzer: die alten Felder werden freigegeben.
			foreach (ToolStripItem alt in new System.Collections.ArrayList(this.PictureChangeNameToolStripMenuItem.DropDownItems)) alt.Dispose();
			this.PictureChangeNameToolStripMenuItem.DropDownItems.Clear();
			this.PictureRemoveContainerToolStripMenuItem.DropDownItems.Clear();
			// A first pass over all 9999 picture slots (0 to 9998) finds the longest name among
			// slots that have a background picture. This length sets the width of every rename
			// box.
			int maxNameLength = 0;
			int nameIndex = 0;
			checked
			{
				do
				{
					// CompareString treats null as an empty string, so this test means the project
					// name is non-empty, not just non-null.
					if (Operators.CompareString(GlobalFile.glbProject.Projectname, null, false) != 0 && GlobalFile.glbProject.BildBackgroundPicture[nameIndex] != null && maxNameLength < GlobalFile.glbProject.BildNamen[nameIndex].Length)
					{
						maxNameLength = GlobalFile.glbProject.BildNamen[nameIndex].Length;
					}
					nameIndex++;
				}
				while (nameIndex <= 9998);
				int pictureIndex = 0;
				do
				{
					if (Operators.CompareString(GlobalFile.glbProject.Projectname, null, false) != 0 && GlobalFile.glbProject.BildBackgroundPicture[pictureIndex] != null)
					{
						// Picture numbers shown to the user start at 1, so slot 0 is formatted as
						// 0001.
						string text = Strings.Format(pictureIndex + 1, "0000");
						if (GlobalFile.glbProject.BildNamen[pictureIndex].Length > 0)
						{
							text = text + " " + GlobalFile.glbProject.BildNamen[pictureIndex];
						}
						ToolStripTextBox toolStripTextBox = new ToolStripTextBox();
						// Each rename box is named after its 1-based picture number, so slot 0
						// gives txt1 and slot 41 gives txt42.
						toolStripTextBox.Name = "txt" + (pictureIndex + 1).ToString();
						toolStripTextBox.Text = GlobalFile.glbProject.BildNamen[pictureIndex];
						// Width is eight pixels per character of the longest name; a longest name
						// of 12 characters gives 96 pixels.
						toolStripTextBox.Size = new Size(maxNameLength * 8, 22);
						this.PictureChangeNameToolStripMenuItem.DropDownItems.Add(toolStripTextBox);
					}
					pictureIndex++;
				}
				while (pictureIndex <= 9998);
				// The handler is attached only after all boxes exist. Every item here can be cast
				// to ToolStripTextBox because the submenu was cleared above and only text boxes
				// were added.
				foreach (object item in this.PictureChangeNameToolStripMenuItem.DropDownItems)
				{
					ToolStripTextBox toolStripTextBox2 = (ToolStripTextBox)item;
					toolStripTextBox2.TextChanged += new EventHandler(this.changePictureName);
				}
				FrmBild currentPicture = this.currentPicture;
				if (currentPicture != null)
				{
					// Container files are named CntrV plus a three-digit index, so index 7 is
					// looked for as CntrV007.bmp in the project folder or its tmpImg folder. The
					// first file found enables the insert item and stops the search; this loop
					// never disables it.
					int lastContainer = GlobalFile.glbProject.ContainerNames.Length - 1;
					int containerIndex = 0;
					for (;;)
					{
						if (containerIndex > lastContainer)
						{
							break;
						}
						if (File.Exists(GlobalFile.glbProject.Path + "/CntrV" + Strings.Format(containerIndex, "000").ToString() + ".bmp") || File.Exists(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Strings.Format(containerIndex, "000").ToString() + ".bmp"))
						{
							this.PictureInsertContainerToolStripMenuItem.Enabled = true;
							break;
						}
						containerIndex++;
					}
					// Only pictures with a number above 0 have their placed containers listed for
					// removal.
					if (currentPicture.Nr > 0)
					{
						foreach (Feld feld in currentPicture.MyPicture.Controls)
						{
							// A field counts as a container when its ToString equals the localized
							// container caption; only such fields are cast to Container.
							if (Operators.CompareString(feld.ToString(), GlobalFile.Language.GetString("*Container_Generell"), false) == 0)
							{
								Container container = (Container)feld;
								if (Operators.CompareString(container.ContainerName, string.Empty, false) != 0)
								{
									// A named container appears as number and name, for example
									// 004 - Tank. An unnamed one appears as the bracketed caption
									// with its number.
									this.PictureRemoveContainerToolStripMenuItem.DropDownItems.Add(Strings.Format(container.Nummer, "000") + " - " + container.ContainerName);
								}
								else
								{
									ToolStripItemCollection dropDownItems = this.PictureRemoveContainerToolStripMenuItem.DropDownItems;
									string[] labelParts = new string[]
									{
										"[",
										GlobalFile.Language.GetString("*Container_Generell"),
										" ",
										Strings.Format(container.Nummer, "000").ToString(),
										"]"
									};
									dropDownItems.Add(string.Concat(labelParts));
								}
								// The click handler goes on the item just added, which is always
								// the last in the submenu.
								this.PictureRemoveContainerToolStripMenuItem.DropDownItems[this.PictureRemoveContainerToolStripMenuItem.DropDownItems.Count - 1].Click += new EventHandler(currentPicture.removeContainer);
							}
						}
					}
					if (this.PictureRemoveContainerToolStripMenuItem.DropDownItems.Count < 1)
					{
						this.PictureRemoveContainerToolStripMenuItem.Enabled = false;
					}
					else
					{
						this.PictureRemoveContainerToolStripMenuItem.Enabled = true;
					}
				}
				if (GlobalFile.Layers[0] != null && !GlobalFile.Layers[0].isVisible)
				{
					this.PictureEditToolStripMenuItem.Enabled = false;
					this.PictureEditStdAppToolStripMenuItem.Enabled = false;
				}
				else if (this.currentPicture != null)
				{
					this.PictureEditToolStripMenuItem.Enabled = true;
					this.PictureEditStdAppToolStripMenuItem.Enabled = true;
				}
				else
				{
					this.PictureEditToolStripMenuItem.Enabled = false;
					this.PictureEditStdAppToolStripMenuItem.Enabled = false;
				}
				// Editing, fixing, resizing and mirroring need an open picture with a number above
				// 0 that is not hidden. The Edit items set here replace any state set by the
				// layer-0 check above.
				if (this.currentPicture != null && this.currentPicture.Nr > 0 && this.currentPicture.DockState != WeifenLuo.WinFormsUI.Docking.DockState.Hidden)
				{
					// While the paint window has an instance, picture editing stays off. Editing
					// in the standard application also needs the picture to have no zoomed image.
					if (frmLanneTecPaint.HasInstance() == null)
					{
						if (this.currentPicture.ScrollPanel.Controls["ZOOMEDIMAGE"] == null)
						{
							this.PictureEditStdAppToolStripMenuItem.Enabled = true;
						}
						else
						{
							this.PictureEditStdAppToolStripMenuItem.Enabled = false;
						}
						this.PictureEditToolStripMenuItem.Enabled = true;
					}
					else
					{
						this.PictureEditToolStripMenuItem.Enabled = false;
					}
					this.PictureFixFieldsToolStripMenuItem.Enabled = true;
					this.PictureChangeSizeToolStripMenuItem.Enabled = true;
					this.PictureMirrorHorizontalToolStripMenuItem.Enabled = true;
					this.PictureMirrorVerticalToolStripMenuItem.Enabled = true;
				}
				else
				{
					this.PictureEditToolStripMenuItem.Enabled = false;
					this.PictureEditStdAppToolStripMenuItem.Enabled = false;
					this.PictureFixFieldsToolStripMenuItem.Enabled = false;
					this.PictureChangeSizeToolStripMenuItem.Enabled = false;
					this.PictureMirrorHorizontalToolStripMenuItem.Enabled = false;
					this.PictureMirrorVerticalToolStripMenuItem.Enabled = false;
				}
				this.PictureCopyToolStripMenuItem.Enabled = true;
				// These final checks run last, so an open paint window or a zoomed image turns
				// items off even where earlier steps turned them on.
				if (frmLanneTecPaint.HasInstance() != null && !frmLanneTecPaint.HasInstance().IsDisposed)
				{
					this.PictureInsertContainerToolStripMenuItem.Enabled = false;
					this.PictureRemoveContainerToolStripMenuItem.Enabled = false;
					this.PictureChangeSizeToolStripMenuItem.Enabled = false;
				}
				if (this.currentPicture != null && this.currentPicture.ScrollPanel.Controls["ZOOMEDIMAGE"] != null)
				{
					this.PictureInsertContainerToolStripMenuItem.Enabled = false;
					this.PictureRemoveContainerToolStripMenuItem.Enabled = false;
					this.PictureMirrorVerticalToolStripMenuItem.Enabled = false;
					this.PictureMirrorHorizontalToolStripMenuItem.Enabled = false;
					this.PictureChangeSizeToolStripMenuItem.Enabled = false;
				}
			}
		}
		/// <summary>
		/// Rebuilds the container submenus for the current picture each time the container menu
		/// opens. With no picture open, it only disables the background and mirror items and leaves
		/// the submenus as they are.
		/// </summary>
		private void SetContainerMenuItems()
		{
			FrmBild currentPicture = this.currentPicture;
			if (currentPicture != null)
			{
				this.ContainerInsertInPictureToolStripMenuItem.DropDownItems.Clear();
				this.ContainerRemovefromPictureToolStripMenuItem.DropDownItems.Clear();
				this.ContainerDeleteToolStripMenuItem.DropDownItems.Clear();
				foreach (ToolStripItem alt in new System.Collections.ArrayList(this.ContainerChangeNameToolStripMenuItem.DropDownItems)) alt.Dispose();
				this.ContainerChangeNameToolStripMenuItem.DropDownItems.Clear();
				int maxNameLength = 0;
				checked
				{
					// The width pass also counts containers that exist only as CntrV###.png. The
					// listing loop below looks only for the two .bmp locations, so a png-only
					// container can widen the boxes without getting an entry.
					int lastMeasured = GlobalFile.glbProject.ContainerNames.Length - 1;
					int measureIndex = 0;
					for (;;)
					{
						if (measureIndex > lastMeasured)
						{
							break;
						}
						if (File.Exists(GlobalFile.glbProject.Path + "/CntrV" + Strings.Format(measureIndex, "000").ToString() + ".bmp") || File.Exists(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Strings.Format(measureIndex, "000").ToString() + ".bmp") || File.Exists(GlobalFile.glbProject.Path + "/CntrV" + Strings.Format(measureIndex, "000").ToString() + ".png"))
						{
							// An empty name is skipped by the first test and a null name by the
							// second, so only real names add to the width.
							if (Operators.CompareString(GlobalFile.glbProject.ContainerNames[measureIndex], "", false) != 0 && GlobalFile.glbProject.ContainerNames[measureIndex] != null && maxNameLength < GlobalFile.glbProject.ContainerNames[measureIndex].Length)
							{
								maxNameLength = GlobalFile.glbProject.ContainerNames[measureIndex].Length;
							}
						}
						measureIndex++;
					}
					int lastContainer = GlobalFile.glbProject.ContainerNames.Length - 1;
					int containerIndex = 0;
					while (containerIndex <= lastContainer)
					{
						if (System.IO.File.Exists(GlobalFile.glbProject.Path + "/CntrV" + Strings.Format(containerIndex, "000").ToString() + ".bmp") || System.IO.File.Exists(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Strings.Format(containerIndex, "000").ToString() + ".bmp"))
						{
							string containerLabel;
							// An unnamed container is labeled with the bracketed caption and its
							// index, for example index 3 as the caption followed by 003 in
							// brackets.
							if (Operators.CompareString(GlobalFile.glbProject.ContainerNames[containerIndex], "", false) != 0)
							{
								containerLabel = GlobalFile.glbProject.ContainerNames[containerIndex];
							}
							else
							{
								string[] labelParts = new string[]
								{
									"[",
									GlobalFile.Language.GetString("*Container_Generell"),
									" ",
									Strings.Format(containerIndex, "000"),
									"]"
								};
								containerLabel = string.Concat(labelParts);
							}
							// Insert entries are offered only on pictures with a number above 0,
							// but rename boxes are built for every picture.
							if (currentPicture.Nr > 0)
							{
								this.ContainerInsertInPictureToolStripMenuItem.DropDownItems.Add(containerLabel);
								this.ContainerInsertInPictureToolStripMenuItem.DropDownItems[this.ContainerInsertInPictureToolStripMenuItem.DropDownItems.Count - 1].Click += new EventHandler(currentPicture.loadContainer);
							}
							// A failure while building one rename box is written to the error log,
							// and the loop goes on with the next container.
							try
							{
								ToolStripTextBox toolStripTextBox = new ToolStripTextBox();
								// The box name carries the three-digit container index, so index 7
								// gives txtRenameContainer007.
								toolStripTextBox.Name = "txtRenameContainer" + Strings.Format(containerIndex, "000").ToString();
								toolStripTextBox.Text = containerLabel;
								toolStripTextBox.Size = new Size(maxNameLength * 8, 22);
								this.ContainerChangeNameToolStripMenuItem.DropDownItems.Add(toolStripTextBox);
								this.ContainerChangeNameToolStripMenuItem.DropDownItems[this.ContainerChangeNameToolStripMenuItem.DropDownItems.Count - 1].TextChanged += new EventHandler(this.changeContainerName);
							}
							catch (Exception ex)
							{
								ProjectData.SetProjectError(ex);
								Exception ex2 = ex;
								GlobalFile.WriteToErrorLog(ex2.ToString());
								ProjectData.ClearProjectError();
							}
						}
						containerIndex++;
					}
					if (currentPicture.Nr > 0)
					{
						foreach (Feld feld in currentPicture.MyPicture.Controls)
						{
							if (Operators.CompareString(feld.ToString(), GlobalFile.Language.GetString("*Container_Generell"), false) == 0)
							{
								Container container = (Container)feld;
								if (Operators.CompareString(container.ContainerName, string.Empty, false) != 0)
								{
									this.ContainerRemovefromPictureToolStripMenuItem.DropDownItems.Add(Strings.Format(container.Nummer, "000") + " - " + container.ContainerName);
								}
								else
								{
									ToolStripItemCollection dropDownItems = this.ContainerRemovefromPictureToolStripMenuItem.DropDownItems;
									string[] labelParts = new string[]
									{
										"[",
										GlobalFile.Language.GetString("*Container_Generell"),
										" ",
										Strings.Format(container.Nummer, "000").ToString(),
										"]"
									};
									dropDownItems.Add(string.Concat(labelParts));
								}
								this.ContainerRemovefromPictureToolStripMenuItem.DropDownItems[this.ContainerRemovefromPictureToolStripMenuItem.DropDownItems.Count - 1].Click += new EventHandler(currentPicture.removeContainer);
							}
						}
					}
					// The number of rename boxes equals the number of containers found on disk.
					// With none, all four container submenus are disabled.
					if (this.ContainerChangeNameToolStripMenuItem.DropDownItems.Count < 1)
					{
						this.ContainerInsertInPictureToolStripMenuItem.Enabled = false;
						this.ContainerRemovefromPictureToolStripMenuItem.Enabled = false;
						this.ContainerChangeNameToolStripMenuItem.Enabled = false;
						this.ContainerDeleteToolStripMenuItem.Enabled = false;
					}
					else
					{
						this.ContainerInsertInPictureToolStripMenuItem.Enabled = true;
						this.ContainerRemovefromPictureToolStripMenuItem.Enabled = true;
						this.ContainerChangeNameToolStripMenuItem.Enabled = true;
						this.ContainerDeleteToolStripMenuItem.Enabled = true;
					}
					// Remove is then judged on its own entries, overriding the result above when
					// the picture holds no containers.
					if (this.ContainerRemovefromPictureToolStripMenuItem.DropDownItems.Count < 1)
					{
						this.ContainerRemovefromPictureToolStripMenuItem.Enabled = false;
					}
					else
					{
						this.ContainerRemovefromPictureToolStripMenuItem.Enabled = true;
					}
					if (currentPicture.Visible)
					{
						// Background editing, mirroring and resizing are allowed when the picture
						// has no positive number or a container is the current field. Background
						// editing also needs no paint window instance.
						if (currentPicture.Nr <= 0 || this.currentPicture.currentField is Container)
						{
							if (frmLanneTecPaint.HasInstance() == null)
							{
								this.ContainerEditBackGroundPictureToolStripMenuItem.Enabled = true;
								this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Enabled = true;
							}
							else
							{
								this.ContainerEditBackGroundPictureToolStripMenuItem.Enabled = false;
								this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Enabled = false;
							}
							this.ContainerMirrorHorizontalToolStripMenuItem.Enabled = true;
							this.ContainerMirrorVerticalToolStripMenuItem.Enabled = true;
							this.ContainerChangeSizeToolStripMenuItem.Enabled = true;
						}
						else
						{
							this.ContainerEditBackGroundPictureToolStripMenuItem.Enabled = false;
							this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Enabled = false;
							this.ContainerMirrorHorizontalToolStripMenuItem.Enabled = false;
							this.ContainerMirrorVerticalToolStripMenuItem.Enabled = false;
							this.ContainerChangeSizeToolStripMenuItem.Enabled = false;
						}
					}
				}
			}
			else
			{
				this.ContainerEditBackGroundPictureToolStripMenuItem.Enabled = false;
				this.ContainerEditBackGroundPictureStdAppToolStripMenuItem.Enabled = false;
				this.ContainerMirrorHorizontalToolStripMenuItem.Enabled = false;
				this.ContainerMirrorVerticalToolStripMenuItem.Enabled = false;
			}
		}
		private void PictureFixFieldsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// changeFixedStatus toggles the state, and the check mark is then read back from
			// fieldsFixed, so it always shows the picture's actual state.
			if (this.currentPicture != null)
			{
				this.currentPicture.changeFixedStatus();
				this.PictureFixFieldsToolStripMenuItem.Checked = this.currentPicture.fieldsFixed;
			}
		}
		/// <summary>
		/// Each new-field handler builds a fresh instance of its field type and gives it to the
		/// current picture's addNewField. With no picture open, nothing is created.
		/// </summary>
		private void newField_Dezimal_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Dezimal());
			}
		}
		private void newField_Schalter_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Schalter());
			}
		}
		private void newField_Taster_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Taster());
			}
		}
		private void newField_BitSchalter_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_BitSchalter());
			}
		}
		private void newField_MeldeText_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_MeldeText());
			}
		}
		private void newField_AnalogBalken_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_AnalogBalken());
			}
		}
		private void newField_Zeit_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Zeit());
			}
		}
		private void newField_Datum_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Datum());
			}
		}
		private void newField_ASCII_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_ASCII());
			}
		}
		private void newField_KreisZeiger_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_KreisZeiger());
			}
		}
		private void newField_Menü_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Menü());
			}
		}
		private void newField_MenüSchalter_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_MenüSchalter());
			}
		}
		private void newField_ApplikationEnde_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_ApplikationEnde());
			}
		}
		private void newField_Aufruf_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_Aufruf());
			}
		}
		private void newField_RezeptLaden_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_RezeptLaden());
			}
		}
		private void newField_RezeptSpeichern_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_RezeptSpeichern());
			}
		}
		private void newField_RezeptLöschen_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				this.currentPicture.addNewField(new Feld_RezeptLöschen());
			}
		}
		private void newField_TextReport_Click(object sender, EventArgs e)
		{
			if (this.currentPicture != null)
			{
				// A new object is built on every click, so repeated clicks add separate fields
				// rather than reusing one.
				this.currentPicture.addNewField(new Feld_TextReport());
			}
		}
	}
}
