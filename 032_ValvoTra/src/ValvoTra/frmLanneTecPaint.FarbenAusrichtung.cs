/*
 * Keeps the paint tool window's primary and secondary colour swatches in step with the four ARGB
 * number fields, and lets a swatch be recoloured by mouse click or through a colour dialog. When
 * the dock state changes, it sizes the float window or the main dock panel's strip and switches
 * every group box, swatch and tool strip between a horizontal and a vertical layout through
 * SetAlignment. After docking to an edge, it writes the chosen alignment into VSettings.xml.
 * Discarding edits restores the backup image and clears all undo and redo state, including its
 * folder on disk.
 */
#region Using directives
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.LanneTecPaint;
using WeifenLuo.WinFormsUI.Docking;
#endregion

namespace ValvoTra {
    public partial class frmLanneTecPaint : DockContent {

        #region "Main"
        /// <summary>
        /// A left click copies the clicked palette label's colour into the primary swatch, and a
        /// right click copies it into the secondary swatch; other buttons and non-label senders are
        /// ignored.
        /// </summary>
        private void setColor(object sender, MouseEventArgs e) {
		    if (sender is Label) {
			    switch (e.Button) {
				    case MouseButtons.Left:
					    lblPrimaryColor.BackColor = ((Label)sender).BackColor;
					    break;
				    case MouseButtons.Right:
					    lblSecondaryColor.BackColor = ((Label)sender).BackColor;
					    break;
			    }
            }
        }
        private void selectedColorChanged(object sender, EventArgs e) {
		    if (sender is Label) {
			    // The handlers are detached while the four number fields are loaded, because each
			    // assignment would otherwise fire ColorContentChanged and write a half-updated
			    // colour back into the front swatch.
			    RemoveColorContentHandlers();
                nudA.Value = ((Label)sender).BackColor.A;
                nudR.Value = ((Label)sender).BackColor.R;
                nudG.Value = ((Label)sender).BackColor.G;
                nudB.Value = ((Label)sender).BackColor.B;
                ((Label)sender).BringToFront();
                AddColorContentHandlers();
			    // While the rubber tool is active, a change to the secondary swatch rebuilds the
			    // cursor from the current line width and the new secondary colour.
			    if (string.Compare(((Label)sender).Name, "lblSecondaryColor", false) == 0 & _selectedTool == PaintItem.Rubber) {
				    _cursor = GetRubberCursor(Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor);
			    }
			    // With the text tool active and a text box present, the changed swatch's colour is
			    // passed to the matching colour of that box.
			    if (_selectedTool == PaintItem.Text && _vtb != null) {
				    switch (((Label)sender).Name) {
					    case "lblPrimaryColor":
						    _vtb.PrimaryColor = lblPrimaryColor.BackColor;
						    break;
					    case "lblSecondaryColor":
						    _vtb.SecondaryColor = lblSecondaryColor.BackColor;
						    break;
				    }
			    }
            }
        }

        /// <summary>
        /// Writes the four number fields into whichever swatch is in front, meaning it has the
        /// lower child index. For example, A=255, R=10, G=20 and B=30 with the primary swatch in
        /// front give the primary swatch Color.FromArgb(255,10,20,30).
        /// </summary>
        private void ColorContentChanged(object sender, EventArgs e) {
             int nPrimaryIndex = grpColorSelection.Controls.GetChildIndex(lblPrimaryColor);
            int nSecondaryIndex = grpColorSelection.Controls.GetChildIndex(lblSecondaryColor);
            if(nPrimaryIndex < nSecondaryIndex)
                lblPrimaryColor.BackColor = Color.FromArgb(Convert.ToInt32(nudA.Value), Convert.ToInt32(nudR.Value), Convert.ToInt32(nudG.Value), Convert.ToInt32(nudB.Value));
            else 
                lblSecondaryColor.BackColor = Color.FromArgb(Convert.ToInt32(nudA.Value), Convert.ToInt32(nudR.Value), Convert.ToInt32(nudG.Value), Convert.ToInt32(nudB.Value));
        }
        /// <summary>
        /// Each call adds one more subscription, so it has to be paired with
        /// RemoveColorContentHandlers, or ColorContentChanged runs several times per edit.
        /// </summary>
        private void AddColorContentHandlers() {
		    this.nudA.ValueChanged += new EventHandler(this.ColorContentChanged);
		    this.nudR.ValueChanged += new EventHandler(this.ColorContentChanged);
		    this.nudG.ValueChanged += new EventHandler(this.ColorContentChanged);
		    this.nudB.ValueChanged += new EventHandler(this.ColorContentChanged);
	    }

        /// <summary>
        /// A fresh delegate removes the earlier subscription because delegates compare equal by
        /// target and method; removing when nothing is subscribed does nothing.
        /// </summary>
        private void RemoveColorContentHandlers() {
		    this.nudA.ValueChanged -= new EventHandler(this.ColorContentChanged);
		    this.nudR.ValueChanged -= new EventHandler(this.ColorContentChanged);
		    this.nudG.ValueChanged -= new EventHandler(this.ColorContentChanged);
		    this.nudB.ValueChanged -= new EventHandler(this.ColorContentChanged);
	    }

        /// <summary>
        /// Opens the colour dialog seeded with the label's current colour and applies the chosen
        /// colour only on OK; on cancel the label keeps its colour, and the dialog is disposed in
        /// both cases.
        /// </summary>
        private void SetColorViaDialog(object sender, EventArgs e) {
		    if (sender is Label) {
			    Label lblColor = (Label)sender;
			    CustomColorDialog dlg = new CustomColorDialog(lblColor.BackColor, true);
			    if (dlg.ShowDialog() == DialogResult.OK) {
				    lblColor.BackColor = dlg.SelectedColor;
			    }
                dlg.Dispose();
                dlg = null;
                lblColor = null;
		    }
	    }
		

		/// <summary>
		/// Records where the float window was moved to, so the next switch to floating puts it back
		/// at the same place.
		/// </summary>
		private void FloatWindowLocationChanged(object sender, EventArgs e) {
			_floatLocation.X = FloatPane.FloatWindow.Left;
			_floatLocation.Y = FloatPane.FloatWindow.Top;
		}

		private void frmLanneTecPaint_DockStateChanged(object sender, EventArgs e) {
			FloatWindow fwnd;
			switch (DockState) {
				// Floating restores the saved position, makes the border a fixed tool window and
				// reapplies the current alignment. The window is then sized 718 by 147 for
				// horizontal or 151 by 647 for vertical.
				case DockState.Float: {
					fwnd = FloatPane.FloatWindow;
					fwnd.Left = _floatLocation.X;
					fwnd.Top = _floatLocation.Y;
					fwnd.FormBorderStyle = FormBorderStyle.FixedToolWindow;

                    SetAlignment(ControlAlignment);
					switch (_controlAlignment) {
						case ControlAlignment.Horizontal:
							fwnd.Width = 718;
							fwnd.Height = 70 + 77;
							break;
						case ControlAlignment.Vertical:
							fwnd.Width = 151;
							fwnd.Height = 80 + 567;
							break;
					}
					
					// Subscribed each time the window floats, so later moves keep _floatLocation
					// current.
					FloatPane.FloatWindow.LocationChanged += FloatWindowLocationChanged;
					fwnd = null;
					break;
				}
				// Hidden, unknown and auto-hide states leave the layout and the dock portions as
				// they are.
				case DockState.Unknown: {
					break;
				}
				case DockState.Hidden: {
					break;
				}
				case DockState.DockLeftAutoHide: {
					break;
				}
				case DockState.DockRightAutoHide: {
					break;
				}
				case DockState.DockBottomAutoHide: {
					break;
				}
				case DockState.DockTopAutoHide: {
					break;
				}
				// Docking to the top or bottom sets that strip of the main dock panel to 147 and
				// always switches to the horizontal layout, whatever alignment was used before.
				case DockState.DockTop:
				case DockState.DockBottom:
				{
						if (DockState == DockState.DockBottom) {
							GlobalFile.frmMain0.dockPanel.DockBottomPortion = 70 + 77;
						} else if (DockState == DockState.DockTop) {
							GlobalFile.frmMain0.dockPanel.DockTopPortion = 70 + 77;
						}
						SetAlignment(ControlAlignment.Horizontal);					
					break;
				}
				// Docking left or right sets that strip to 151 and switches to the vertical
				// layout.
				case DockState.DockLeft:
				case DockState.DockRight: {
						if (DockState == DockState.DockLeft) {
							GlobalFile.frmMain0.dockPanel.DockLeftPortion = 151;
						} else if (DockState == DockState.DockRight) {
							GlobalFile.frmMain0.dockPanel.DockRightPortion = 151;
						}
                        SetAlignment(ControlAlignment.Vertical);                      
						break;
					}
				default: {
					break;
				}
			}

			// The alignment is persisted only for the four edge-docked states; floating and
			// auto-hide write nothing.
			if (DockState == DockState.DockBottom | DockState == DockState.DockTop | DockState == DockState.DockLeft | DockState == DockState.DockRight) {
				try {
                    string strXmlPath;
                    XmlDocument xmlDoc = new XmlDocument();
                    // With no resolver, loading the settings file does not fetch external DTDs or
                    // entities.
                    xmlDoc.XmlResolver = null;

                    XmlNode objRoot = null;
                    XmlNode xmlLannetecPaintSettings = null;
                    XmlNode xmlControlAligment = null;

                    strXmlPath = Path.Combine(GlobalFile.SysPath, "VSettings.xml");

                    // If VSettings.xml exists but has no ValvoTra_Settings root, the settings node
                    // stays null and the lookup at ControlAlignment throws, which the catch below
                    // absorbs, so nothing is saved.
                    if (File.Exists(strXmlPath))
                    {
                        xmlDoc.Load(strXmlPath);

                        objRoot = xmlDoc["ValvoTra_Settings"];
                        if(objRoot!=null){
                            xmlLannetecPaintSettings = objRoot["LanneTecPaintSettings"];
                            if (xmlLannetecPaintSettings==null)
                            {
                                 xmlLannetecPaintSettings = objRoot.AppendChild(xmlDoc.CreateElement("LanneTecPaintSettings")); 
                            }
                        }
                    }
                    else
                    {
                        // With no file, a new document is built with the ValvoTra_Settings root
                        // and a LanneTecPaintSettings child, and it is created on Save.
                        XmlNode xmlUserDesignFile = xmlDoc.AppendChild(xmlDoc.CreateElement("ValvoTra_Settings"));
                        xmlLannetecPaintSettings = xmlUserDesignFile.AppendChild(xmlDoc.CreateElement("LanneTecPaintSettings"));
                       
                    }

                    xmlControlAligment = xmlLannetecPaintSettings["ControlAlignment"];

                    if (xmlControlAligment ==null)
                    {
                        xmlControlAligment = xmlLannetecPaintSettings.AppendChild(xmlDoc.CreateElement("ControlAlignment"));
                    }
                    // Stores the enum name, either "Horizontal" or "Vertical".
                    xmlControlAligment.InnerText = _controlAlignment.ToString();

                        

                    xmlDoc.Save(strXmlPath); 

				} catch (Exception ex) {
					// Any load, parse or save error is recorded and immediately cleared, so the
					// dock change stays in effect and no error is shown.
					ProjectData.SetProjectError(ex);
					Exception ex2 = ex;
					ProjectData.ClearProjectError();
				}
			}
		}

        /// <summary>
        /// Takes focus for the form as soon as the pointer enters it.
        /// </summary>
        private void frmPaint_MouseEnter(object sender, EventArgs e) {
            this.Focus();
        }

        /// <summary>
        /// Sets the field first, so it is already updated even when the alignment matches neither
        /// case, and then repositions every control for that alignment.
        /// </summary>
        private void SetAlignment(ControlAlignment alignment) {
		    _controlAlignment = alignment;
		    LanneTecToolStrip tlsWork;
		    switch (alignment) {
			    case ControlAlignment.Horizontal:
				    tlsWork = tlsPaintingTools;
				    tlsWork.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow;
				    tlsWork.Dock = DockStyle.Top;
				    tlsWork.Height = 25;
				    tlsWork = null;

				    grpColorSelection.Location = new Point(6, 31);
				    grpPenSize.Location = new Point(277, 31);
				    grpBorderFilling.Location = new Point(367, 31);
				    grpColorGradient.Location = new Point(277, 76);
				    grpFont.Location = new Point(536, 31);
				    grpColorSelection.Size = new Size(265, 84);
				    grpPenSize.Size = new Size(85, 42);
				    grpBorderFilling.Size = new Size(164, 42);
				    grpColorGradient.Size = new Size(255, 39);
				    grpFont.Size = new Size(173, 84);
				    grpColorSelection.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpPenSize.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpBorderFilling.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpColorGradient.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpFont.Anchor = (AnchorStyles.Top | AnchorStyles.Left);

				    lblPrimaryColor.Location = new Point(10, 17);
				    lblSecondaryColor.Location = new Point(19, 27);
				    nudA.Location = new Point(10, 53);
				    nudR.Location = new Point(100, 53);
				    nudG.Location = new Point(155, 53);
				    nudB.Location = new Point(210, 53);
				    // Palette labels lblColor1 to lblColor14 form the first row at y=17, 15 pixels
				    // apart; for example, lblColor3 goes to x = 45 + 2*15 = 75. Names that are not
				    // found are skipped.
				    int nCnt = 1;
				    Control lbl;
				    do {
					    lbl = grpColorSelection.Controls["lblColor" + nCnt.ToString()];
					    if (lbl != null) {
						    lbl.Location = new Point(45 + ((nCnt - 1) * 15), 17);
					    }
					    nCnt++;

				    } while (nCnt <= 14);
				    // Labels 15 to 28 form the second row at y=32, starting again at x=45; for
				    // example, lblColor17 goes to x=75, under lblColor3.
				    nCnt = 15;
				    do {
					    lbl = grpColorSelection.Controls["lblColor" + nCnt.ToString()];
					    if (lbl != null) {
						    lbl.Location = new Point(45 + ((nCnt-15) * 15), 32);
					    }
					    nCnt++;

				    } while (nCnt <= 28);
				    lbl = null;

				    nudLineWidth.Location = new Point(13, 16);
				    // The right anchor keeps the line-width field aligned to the right edge of its
				    // group box if that group is resized.
				    nudLineWidth.Anchor = (AnchorStyles.Top | AnchorStyles.Right);

				    rdbBorder.Location = new Point(10, 12);
				    rdbBorderFilling.Location = new Point(62, 12);
				    rdbFilling.Location = new Point(115, 12);
				    rdbBorder.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    rdbBorderFilling.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    rdbFilling.Anchor = (AnchorStyles.Top | AnchorStyles.Left);

				    rdbGradientNone.Location = new Point(8, 15);
				    rdbGradientHorizontal.Location = new Point(58, 15);
				    rdbGradientVertical.Location = new Point(108, 15);
				    rdbGradientDiagonal1.Location = new Point(158, 15);
				    rdbGradientDiagonal2.Location = new Point(208, 15);

				    cmbTexture.Location = new Point(13, 12);
				    cmbImageTexture.Location = new Point(134, 12);
				    cmbTexture.Width = 113 ;
				    cmbImageTexture.Width = 113;

				    cmbFont.Location = new Point(9, 15);
				    cmbFont.Size = new Size(154, 21);
				    chkBold.Location = new Point(12, 43);
				    chkItalic.Location = new Point(100, 43);
				    chkUnderlined.Location = new Point(12, 61);
				    chkDropShadow.Location = new Point(100, 61);

				    _controlAlignment = ControlAlignment.Horizontal;
				    break;
			    case ControlAlignment.Vertical:
				    tlsWork = tlsPaintingTools;
				    tlsWork.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
				    tlsWork.Dock = DockStyle.Left;
				    tlsWork.Width = 25;
				    tlsWork = null;

				    grpColorSelection.Location = new Point(31, 8);
				    grpPenSize.Location = new Point(31, 291);
				    grpBorderFilling.Location = new Point(31, 337);
				    grpColorGradient.Location = new Point(31, 428);
				    grpFont.Location = new Point(31, 500);
				    grpColorSelection.Size = new Size(102, 277);
				    grpPenSize.Size = new Size(102, 42);
				    grpBorderFilling.Size = new Size(102, 87);
				    grpColorGradient.Size = new Size(102, 70);
				    grpFont.Size = new Size(102, 115);

				    grpColorSelection.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpPenSize.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpBorderFilling.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpColorGradient.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    grpFont.Anchor = (AnchorStyles.Top | AnchorStyles.Left);

				    lblPrimaryColor.Location = new Point(10, 17);
				    lblSecondaryColor.Location = new Point(19, 27);
				    nudA.Location = new Point(45, 57);
				    nudR.Location = new Point(45, 106);
				    nudG.Location = new Point(45, 131);
				    nudB.Location = new Point(45, 157);
				    // In the vertical layout the palette becomes two columns: labels 1 to 14 at
				    // x=24 and labels 15 to 28 at x=10, stepping 15 pixels down from y=57. For
				    // example, lblColor3 lands at (24, 87) and lblColor17 at (10, 87).
				    nCnt = 1;
				    do {
					    lbl = grpColorSelection.Controls["lblColor" + nCnt.ToString()];
					    if (lbl != null) {
						    lbl.Location = new Point(24, 57 + ((nCnt - 1) * 15));
					    }
					    nCnt++;

				    } while (nCnt <= 14);
				    nCnt = 15;
				    do {
					    lbl = grpColorSelection.Controls["lblColor" + nCnt.ToString()];
					    if (lbl != null) {
						    lbl.Location = new Point(10, 57 + ((nCnt-15) * 15));
					    }
					    nCnt++;

				    } while (nCnt <= 28);
				    lbl = null;

				    nudLineWidth.Location = new Point(10, 16);
				    nudLineWidth.Anchor = (AnchorStyles.Top | AnchorStyles.Left);

				    rdbBorder.Location = new Point(14, 12);
				    rdbBorderFilling.Location = new Point(14, 35);
				    rdbFilling.Location = new Point(14, 58);

				    rdbBorder.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    rdbBorderFilling.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				    rdbFilling.Anchor = (AnchorStyles.Top | AnchorStyles.Left);

				    rdbGradientNone.Location = new Point(10, 19);
				    rdbGradientHorizontal.Location = new Point(10, 45);
				    rdbGradientVertical.Location = new Point(10, 71);
				    rdbGradientDiagonal1.Location = new Point(10, 97);
				    rdbGradientDiagonal2.Location = new Point(10, 123);

				    cmbTexture.Location = new Point(10, 16);
				    cmbImageTexture.Location = new Point(10, 40);
				    cmbTexture.Width = 85 ;
				    cmbImageTexture.Width = 85;

				    cmbFont.Location = new Point(9, 15);
				    cmbFont.Size = new Size(85, 21);
				    chkBold.Location = new Point(9, 43);
				    chkItalic.Location = new Point(9, 61);
				    chkUnderlined.Location = new Point(9, 79);
				    chkDropShadow.Location = new Point(9, 97);

				    _controlAlignment = ControlAlignment.Vertical;
				    break;
		    }
	    }

        private void tlbDiscard_Click(object sender, EventArgs e) {
		    // Nothing is changed unless the user confirms the localised discard prompt.
		    if(Interaction.MsgBox(GlobalFile.Language.GetString("*LanneTecPaint_Discard") + "?", MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes) {
			    try {
				    // A new Bitmap copy is drawn on, so the backup stays untouched for later
				    // discards, and the Graphics object is recreated because the old one targeted
				    // the replaced image.
				    _pic.MyPicture.Image = new Bitmap(_BackupImage);
				    _imgGraphics = Graphics.FromImage(_pic.MyPicture.Image);
				    _UndoStack.Clear();
				    _RedoStack.Clear();
				    _undoCount = 0;
                    // Removes the undo and redo image folder under the project path, together with
                    // all its contents.
                    string directory = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo");
                    if (Directory.Exists(directory)) { Directory.Delete(directory, true); }
				    _changeFlag = false;
				    // Puts the global change flag back to its value from before this editor made
				    // changes.
				    GlobalFile.SetChangeFlag(_changeFlagBefore);
				    // Any floating selection control is taken off the scroll panel, and the next
				    // selection is treated as a first move.
				    if (_Selection != null) {
					    _pic.ScrollPanel.Controls.Remove(_Selection);
					    _Selection = null;
					    _FirstSelectionMove = true;
				    }
				    // When a zoomed view exists, it is refreshed from the restored image and given
				    // a new Graphics object for its new image.
				    if(_zoomedImg != null) {
                        _zoomedImg.UpdateImage();
                        _zoomedGraphics = Graphics.FromImage(_zoomedImg.Image);
				    }
			    } catch (Exception ex) {
				    // Failures are written to the error log and not shown, so a partial restore
				    // can remain.
				    GlobalFile.WriteToErrorLog(ex.ToString());
			    }
		    }
        }
        #endregion
    }
}
