/*
 * Handles the paint form's text tool, zoom, and undo/redo, and restores each tool's saved settings
 * from VSettings.xml into controls that all tools share. The text box _vtb reads those same
 * controls through handlers that AddFontHandlers attaches and RemoveFontHandlers detaches.
 * SetTextMode switches nudLineWidth between a line width of 1–10 and a font size of 8–288. SetZoom
 * closes any tool in progress, lets _pic zoom, and then wires the mouse handlers and a Graphics
 * onto the zoomed image control. Undo and redo keep PNG snapshots named undo_N in a PaintUndoRedo
 * folder of the project; two stacks hold the numbers N, and _undoCount supplies the next unused
 * number.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
using System.Xml;
using System.Drawing.Imaging;
using System.IO;
using WeifenLuo.WinFormsUI.Docking;
using System.Drawing.Text;
using ValvoTra.LanneTecPaint;


namespace ValvoTra
{
	public partial class frmLanneTecPaint : DockContent
	{

        /// <summary>
        /// Restores the saved settings of one tool from VSettings.xml into the shared controls.
        /// Nothing is written back to disk here. Without the file, an empty in-memory tree is
        /// built, so no entry is found and every control keeps its current value. If the file has
        /// no ValvoTra_Settings root, settingsNode stays null, the lookup below throws, and the
        /// catch logs it.
        /// </summary>
        private void LoadPaintingToolSettings(PaintItem tool)
		{
			try {
				string path = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
				XmlDocument xmlDoc = new XmlDocument();
				XmlNode settingsNode = null;

				if (File.Exists(path)) {
					xmlDoc.Load(path);
					XmlNode rootNode = xmlDoc["ValvoTra_Settings"];
					if (rootNode != null) {
						settingsNode = rootNode["LanneTecPaintSettings"];
						if (settingsNode == null) {
							// A missing LanneTecPaintSettings element is only added to the
							// in-memory tree, so the lookup below finds no tool entry and returns
							// null.
							settingsNode = rootNode.AppendChild(xmlDoc.CreateElement("LanneTecPaintSettings"));
						}
					}
				} else {
					XmlNode rootNode = xmlDoc.AppendChild(xmlDoc.CreateElement("ValvoTra_Settings"));
					settingsNode = rootNode.AppendChild(xmlDoc.CreateElement("LanneTecPaintSettings"));
				}

				// Each tool's settings sit in a child element named after the enum value, e.g.
				// "Pen" or "Rectangle".
				XmlNode node = settingsNode[tool.ToString()];

				if (node != null) {
					switch (tool) {
						case PaintItem.Pen:
						case PaintItem.Line:
						case PaintItem.Rubber: {
							XmlNode n = node["LineWidth"];
							if (n != null) {
								byte val;
								// byte.TryParse skips empty or non-numeric text and anything
								// outside 0–255. A parsed value outside the control's
								// Minimum–Maximum makes the Value setter throw, which ends the
								// whole load in the catch below.
								if (byte.TryParse(n.InnerText, out val)) {
									nudLineWidth.Value = val;
								}
							}
							break;
						}
						case PaintItem.Rectangle:
						case PaintItem.Ellipse:
						case PaintItem.Polygon: {
							XmlNode n = node["LineWidth"];
							if (n != null) {
								byte val;
								if (byte.TryParse(n.InnerText, out val)) {
									nudLineWidth.Value = val;
								}
							}
							n = node["PaintMode"];
							if (n != null) {
								string Item = n.InnerText;
								// CompareString with false is an exact, case-sensitive comparison
								// with the enum name. Text matching none of the three names leaves
								// the radio buttons as they are.
								if (Operators.CompareString(Item, PaintMode.BorderOnly.ToString(), false) == 0) {
									rdbBorder.Checked = true;
								} else if (Operators.CompareString(Item, PaintMode.BorderWithFilling.ToString(), false) == 0) {
									rdbBorderFilling.Checked = true;
								} else if (Operators.CompareString(Item, PaintMode.FullFill.ToString(), false) == 0) {
									rdbFilling.Checked = true;
								}
							}
							n = node["Gradient"];
							if (n != null) {
								string Item = n.InnerText;
								if (Operators.CompareString(Item, ColorGradient.None.ToString(), false) == 0) {
									rdbGradientNone.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.Horizontal.ToString(), false) == 0) {
									rdbGradientHorizontal.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.Vertical.ToString(), false) == 0) {
									rdbGradientVertical.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.DiagonalForward.ToString(), false) == 0) {
									rdbGradientDiagonal1.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.DiagonalBackward.ToString(), false) == 0) {
									rdbGradientDiagonal2.Checked = true;
								}
							}
							n = node["FillEffect"];
							int idx;
							// Texture indices are stored as plain integers. Values that fail to
							// parse or are negative are ignored, and the previous selection stays.
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbTexture.SelectedIndex = idx;
							}
							n = node["ImageTexture"];
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbImageTexture.SelectedIndex = idx;
							}
							break;
						}
						case PaintItem.Text: {
							XmlNode n = node["LineWidth"];
							int val;
							if (n != null && int.TryParse(n.InnerText, out val)) {
								// The text tool stores a font size here, so the value is checked
								// against the current Minimum–Maximum first. A size outside that
								// range is skipped instead of making the Value setter throw.
								if ((val >= nudLineWidth.Minimum) && (val <= nudLineWidth.Maximum)) {
									nudLineWidth.Value = val;
								}
							}
							n = node["Gradient"];
							if (n != null) {
								string Item = n.InnerText;
								if (Operators.CompareString(Item, ColorGradient.None.ToString(), false) == 0) {
									rdbGradientNone.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.Horizontal.ToString(), false) == 0) {
									rdbGradientHorizontal.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.Vertical.ToString(), false) == 0) {
									rdbGradientVertical.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.DiagonalForward.ToString(), false) == 0) {
									rdbGradientDiagonal1.Checked = true;
								} else if (Operators.CompareString(Item, ColorGradient.DiagonalBackward.ToString(), false) == 0) {
									rdbGradientDiagonal2.Checked = true;
								}
							}
							n = node["Font"];
							if (n != null) {
								// IndexOf returns -1 for a font name not in the list, and setting
								// SelectedIndex to -1 clears the selection instead of keeping the
								// old font.
								cmbFont.SelectedIndex = cmbFont.Items.IndexOf(n.InnerText);
							}
							n = node["Bold"];
							byte b;
							if (n != null && byte.TryParse(n.InnerText, out b)) {
								// Style flags are stored as bytes: 0 unchecks, and any other value
								// from 1 to 255 checks.
								chkBold.Checked = (b != 0);
							}
							n = node["Italic"];
							if (n != null && byte.TryParse(n.InnerText, out b)) {
								chkItalic.Checked = (b != 0);
							}
							n = node["Underlined"];
							if (n != null && byte.TryParse(n.InnerText, out b)) {
								chkUnderlined.Checked = (b != 0);
							}
							n = node["DropShadow"];
							if (n != null && byte.TryParse(n.InnerText, out b)) {
								chkDropShadow.Checked = (b != 0);
							}
							n = node["FillEffect"];
							int idx;
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbTexture.SelectedIndex = idx;
							}
							n = node["ImageTexture"];
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbImageTexture.SelectedIndex = idx;
							}
							break;
						}
						case PaintItem.Bucket: {
							XmlNode n = node["FillEffect"];
							int idx;
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbTexture.SelectedIndex = idx;
							}
							n = node["ImageTexture"];
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbImageTexture.SelectedIndex = idx;
							}
							break;
						}
						case PaintItem.ReplaceColor: {
							XmlNode n = node["FillEffect"];
							int idx;
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbTexture.SelectedIndex = idx;
							}
							n = node["ImageTexture"];
							if (n != null && int.TryParse(n.InnerText, out idx) && idx >= 0 && idx <= cmbTexture.Items.Count) {
								cmbImageTexture.SelectedIndex = idx;
							}
							break;
						}
						case PaintItem.ImageImport: {
							// Image import settings are nested one level deeper, in an ImageImport
							// element inside the tool's node. They are written to form fields
							// rather than to controls.
							XmlNode n = node["ImageImport"];
							if (n != null) {
								XmlNode n2 = n["ImportPath"];
								if (n2 != null) {
									_imgImportPath = n2.InnerText;
								}
								n2 = n["AdjustSelection"];
								byte b;
								if (n2 != null && byte.TryParse(n2.InnerText, out b)) {
									_imgImportAdjustSelection = (b != 0);
								}
								n2 = n["KeepAspectRatio"];
								if (n2 != null && byte.TryParse(n2.InnerText, out b)) {
									_imgImportKeepAspectRatio = (b != 0);
								}
								n2 = n["WidthHeight"];
								if (n2 != null && byte.TryParse(n2.InnerText, out b)) {
									_imgimportWidthHeight = (b != 0);
								}
							}
							break;
						}
					}
				}
			} catch (Exception ex) {
				// Errors are only written to the error log, so a broken settings file leaves the
				// controls partly updated and never reaches the user.
				ProjectData.SetProjectError(ex);
				Exception excep = ex;
				GlobalFile.WriteToErrorLog(excep.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void cmbFont_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Runs only when a font is selected. The SelectedIndex of -1 that an unknown saved
			// font name produces is ignored here.
			if (cmbFont.SelectedIndex > -1) {
				FontFamily f = new FontFamily(cmbFont.SelectedItem.ToString());
				chkBold.Enabled = f.IsStyleAvailable(FontStyle.Bold);
				// A style the family cannot render is disabled and also unchecked, so
				// FontStyleChanged never asks the text box for an unavailable style.
				if (!chkBold.Enabled) {
					chkBold.Checked = false;
				}
				chkItalic.Enabled = f.IsStyleAvailable(FontStyle.Italic);
				if (!chkItalic.Enabled) {
					chkItalic.Checked = false;
				}
				chkUnderlined.Enabled = f.IsStyleAvailable(FontStyle.Underline);
				if (!chkUnderlined.Enabled) {
					chkUnderlined.Checked = false;
				}
				if (_vtb != null) {
					//For Exceptions if sth really weird with fonts
					try {
						// The new font takes its size from nudLineWidth, which holds the font size
						// while text mode is active. It keeps the box's current style and unit.
						_vtb.Font = new Font(f, Convert.ToSingle(nudLineWidth.Value), _vtb.Font.Style, _vtb.Font.Unit);
					} catch (Exception ex) {
						ProjectData.SetProjectError(ex);

						// If the font cannot be built with the current style, GlobalFile supplies
						// a font of the same family in a style it supports.
						_vtb.Font = GlobalFile.GetFontWithSupportedFontStyle(cmbFont.SelectedItem.ToString());

						ProjectData.ClearProjectError();
					}
				}
			}
		}

		private void FontGradientChanged(object sender, EventArgs e)
		{
			if (_vtb != null) {
				//Überprüfen welche Füllung gewählt wurde
				if (cmbTexture.SelectedIndex == cmbTexture.Items.Count - 1) {
					// The last texture entry stands for an image texture. BrushStyle -1 marks that
					// case, and the image path comes from _ImageTextures at the index chosen in
					// cmbImageTexture. The image is set only when that index is in range and the
					// file exists.
					_vtb.BrushStyle = -1;
					if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1) {
						if (File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex])) {
							_vtb.SetImageTexture(_ImageTextures[cmbImageTexture.SelectedIndex]);
						}
					}
				} else {
					// Any other entry passes its combo index straight through as the brush style.
					_vtb.BrushStyle = cmbTexture.SelectedIndex;
				}
			}
		}

		private void FontSizeChanged(object sender, EventArgs e)
		{
			if (_vtb != null) {
				_vtb.Font = new Font(_vtb.Font.FontFamily, Convert.ToSingle(nudLineWidth.Value), _vtb.Font.Style, _vtb.Font.Unit);
			}
		}

		private void FontStyleChanged(object sender, EventArgs e)
		{
			FontStyle fs = FontStyle.Regular;
			if (_vtb != null) {
				// Each checked box adds its flag, e.g. Bold plus Underline gives Bold | Underline.
				// With none checked the style is Regular.
				if (chkBold.Checked | chkItalic.Checked | chkUnderlined.Checked) {
					if (chkBold.Checked) {
						fs |= FontStyle.Bold;
					}
					if (chkItalic.Checked) {
						fs |= FontStyle.Italic;
					}
					if (chkUnderlined.Checked) {
						fs |= FontStyle.Underline;
					}
					_vtb.FontStyle = fs;
				} else {
					_vtb.FontStyle = FontStyle.Regular;
				}
			}
		}

		private void AddFontHandlers()
		{
			// These controls are shared with the drawing tools. Attaching the handlers lets a
			// change in them reach the text box _vtb, and each handler does nothing while _vtb is
			// null.
			nudLineWidth.ValueChanged += FontSizeChanged;
			rdbGradientNone.CheckedChanged += FontGradientChanged;
			cmbTexture.SelectedIndexChanged += FontGradientChanged;
            cmbImageTexture.SelectedIndexChanged += FontGradientChanged;
            chkBold.CheckedChanged += FontStyleChanged;
			chkItalic.CheckedChanged += FontStyleChanged;
			chkUnderlined.CheckedChanged += FontStyleChanged;
		}

		private void RemoveFontHandlers()
		{
			nudLineWidth.ValueChanged -= FontSizeChanged;
			cmbTexture.SelectedIndexChanged -= FontGradientChanged;
            cmbImageTexture.SelectedIndexChanged -= FontGradientChanged;
            chkBold.CheckedChanged -= FontStyleChanged;
			chkItalic.CheckedChanged -= FontStyleChanged;
			chkUnderlined.CheckedChanged -= FontStyleChanged;
		}

		private void SetTextMode(bool active)
		{
			bool textMode = true;
			if (!active) {
				// Outside text mode nudLineWidth is a pen width of 1 to 10 and the group box shows
				// the line-width caption.
				nudLineWidth.Minimum = 1;
				nudLineWidth.Maximum = 10;
				grpPenSize.Text = GlobalFile.Language.GetString("*frmPaint_grpLineWidth");
			} else if (active == textMode) {
				// In text mode the same control is a font size of 8 to 288, and the caption is
				// swapped from the language resources.
				nudLineWidth.Minimum = 8;
				nudLineWidth.Maximum = 288;
				grpPenSize.Text = GlobalFile.Language.GetString("*frmPaint_FontSize");
			}
		}

		private void chkDropShadow_CheckedChanged(object sender, EventArgs e)
		{
			if (_vtb != null) {
				// The drop shadow goes straight to the text box; it is not part of FontStyle.
				_vtb.DropShadow = chkDropShadow.Checked;
			}
		}

		private void frmLanneTecPaint_KeyUp(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.F1) {
				// F1 opens the help with this form and a fixed topic number.
				GlobalFile.CallHelp(this, 1520);
			}
		}

		private void tlbZoomNone_Click(object sender, EventArgs e)
		{
			tlbZoomNone.Checked = true;
			tlbZoom2X.Checked = false;
			tlbZoom4X.Checked = false;

			// Leaving zoom also cancels any pending zoom-area selection on _pic before zooming
			// back to factor 1.
			_pic.ResetCurrentCursor();
			_pic.ZoomSelectionMode = false;
			SetZoom(1);
		}

		private void tlbZoom2X_Click(object sender, EventArgs e)
		{
			tlbZoomNone.Checked = false;
			tlbZoom2X.Checked = true;
			tlbZoom4X.Checked = false;

			// When not yet zoomed, _pic enters a zoom selection mode with the wanted factor and no
			// zoom happens yet. When already zoomed, the view switches straight to the new factor.
			if (_zoomfactor <= 1) {
				_pic.SetZoomSelectionMode(2);
			} else {
				SetZoom(2);
			}
		}

		private void tlbZoom4X_Click(object sender, EventArgs e)
		{
			tlbZoomNone.Checked = false;
			tlbZoom2X.Checked = false;
			tlbZoom4X.Checked = true;

			if (_zoomfactor <= 1) {
				_pic.SetZoomSelectionMode(4);
			} else {
				SetZoom(4);
			}
		}

		public void SetZoom(int factor, int x = -1, int y = -1)
		{
			// Asking for the current factor, or having no picture, does nothing at all.
			if ((_pic != null) && (factor != _zoomfactor)) {
				//For start: finish tools
				switch (_selectedTool) {
					case PaintItem.Polygon: {
						finishPolygon();
						break;
					}
					case PaintItem.Pen: {
						break;
					}
					case PaintItem.Line: {
						break;
					}
					case PaintItem.Rubber: {
						break;
					}
					case PaintItem.RectangleSelect:
					case PaintItem.FreeHandSelect: {
						EndSelectionMode(true);
						break;
					}
					case PaintItem.Text: {
						tlbPen.PerformClick();
						break;
					}
					case PaintItem.ImageImport: {
						EndImageImport();
						tlbPen.PerformClick();
						break;
					}
				}
				_pic.SetZoom(factor, x, y);
				// The zoomed view is the control named ZOOMEDIMAGE inside _pic's scroll panel.
				// When it is missing, _zoomedGraphics is set to null so later drawing does not use
				// a stale Graphics.
				_zoomedImg = (ZoomedImage)_pic.ScrollPanel.Controls["ZOOMEDIMAGE"];
				if (_zoomedImg != null) {
					_zoomedGraphics = System.Drawing.Graphics.FromImage(_zoomedImg.Image);
					// Removing each handler before adding it keeps one subscription per event,
					// even when the same control comes back after another zoom change.
					_zoomedImg.MouseDown -= Draw_MouseDown;
					_zoomedImg.MouseUp -= Draw_MouseUp;
					_zoomedImg.MouseMove -= Draw_MouseMove;
					_zoomedImg.MouseMove += Draw_MouseMove;
					_zoomedImg.MouseUp += Draw_MouseUp;
					_zoomedImg.MouseDown += Draw_MouseDown;
				} else {
					_zoomedGraphics = null;
				}
				_zoomfactor = factor;
				if (_zoomfactor > 1) {
					// Text and image import are unavailable while zoomed and are enabled again at
					// factor 1. The rubber cursor is rebuilt in both cases from the line width and
					// the secondary colour.
					tlbText.Enabled = false;
					tlbImageImport.Enabled = false;
					if (_selectedTool == PaintItem.Rubber) {
						this._cursor = GetRubberCursor(Convert.ToInt32(this.nudLineWidth.Value), this.lblSecondaryColor.BackColor);
					}
				} else {
					tlbText.Enabled = true;
					tlbImageImport.Enabled = true;
					if (_selectedTool == PaintItem.Rubber) {
						this._cursor = GetRubberCursor(Convert.ToInt32(this.nudLineWidth.Value), this.lblSecondaryColor.BackColor);
					}
				}
				// The toolbar checks follow the factor actually set. This also covers calls that
				// arrive with x and y from outside the zoom buttons. Factors other than 1, 2 and 4
				// leave the checks unchanged.
				switch (_zoomfactor) {
					case 1: {
						tlbZoomNone.Checked = true;
						tlbZoom2X.Checked = false;
						tlbZoom4X.Checked = false;
						break;
					}
					case 2: {
						tlbZoomNone.Checked = false;
						tlbZoom2X.Checked = true;
						tlbZoom4X.Checked = false;
						break;
					}
					case 4: {
						tlbZoomNone.Checked = false;
						tlbZoom2X.Checked = false;
						tlbZoom4X.Checked = true;
						break;
					}
				}
			}
		}

		private void rdbBorderStyle_Click(object sender, EventArgs e)
		{
			//Attention: This occurs strangely when switching the tools with _vtb to toggle buttons
			//In this case the function can lead to a NullReferenceException.
			//This will be corrected by the respective tool deactivating doing beforehand
			if (_selectedTool == PaintItem.Polygon) {
				// Changing the border style while a polygon is being drawn completes that polygon
				// first.
				finishPolygon();
			}
		}

		private void SelectionMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			switch (_selectedTool) {
				case PaintItem.RectangleSelect: {
					// Flip and rotate entries are offered only for a rectangular selection. Other
					// tools leave the menu items as they were.
					HorizontalToolStripMenuItem.Enabled = true;
					VertikalToolStripMenuItem.Enabled = true;
					RotateToolStripMenuItem.Enabled = true;
					break;
				}
				case PaintItem.FreeHandSelect: {
					HorizontalToolStripMenuItem.Enabled = false;
					VertikalToolStripMenuItem.Enabled = false;
					RotateToolStripMenuItem.Enabled = false;
					break;
				}
			}
		}

		private void PushToUndoStack(Image img)
		{
			try {
				//Check and if not present create a directory to hold the undo and redo files:
				string undoDir = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo");
				if (!Directory.Exists(undoDir)) {
					Directory.CreateDirectory(undoDir);
				}
				// The file name takes the current _undoCount, e.g. undo_0, undo_1. The counter
				// only grows, so no snapshot file is overwritten within one session of counts.
				string undoName = Path.Combine(undoDir, "undo_" + _undoCount.ToString());
				try {
					_pic.MyPicture.Image.Save(undoName, ImageFormat.Png);
				} catch (Exception ex) {
					ProjectData.SetProjectError(ex);
					//Object creating an image has lock on file, clone image
					Bitmap b = new Bitmap(_pic.MyPicture.Image);
					b.Save(undoName, ImageFormat.Png);
					b.Dispose();
					b = null;
					ProjectData.ClearProjectError();
				}
				_UndoStack.Push(_undoCount);
				tlbUndo.Enabled = true;
				// Any new snapshot empties the redo stack, so redo only follows a direct chain of
				// undos.
				if (_RedoStack.Count > 0) {
					_RedoStack.Clear();
					_tlbRedo.Enabled = false;
				}
				undoDir = null;
				undoName = null;
				_undoCount += 1;
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception excep = ex;
				GlobalFile.WriteToErrorLog(excep.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void PopFromUndoStack(bool PushToRedoStack = true)
		{
			try {
				if (_UndoStack.Count > 0) {
					if (_Selection != null) {
						EndSelectionMode(false);
					}
					if (_vtb != null) {
						EndTextMode(false);
					}

					// The current image is saved under a fresh number before it is replaced, so a
					// later redo can return to it. Example: with undo stack [0,1] and _undoCount
					// 2, undo saves undo_2, puts 2 on the redo stack, sets the count to 3, pops 1
					// and loads undo_1.
					string redoFile = Path.Combine(GlobalFile.glbProject.Path, @"PaintUndoRedo\undo_" + _undoCount.ToString());
					this._pic.MyPicture.Image.Save(redoFile, ImageFormat.Png);

					//Push to redo only for switching undo to redo not for colour changes
					if (PushToRedoStack) {
						_RedoStack.Push(_undoCount);
						tlbRedo.Enabled = true;
					}

					// The counter grows even when nothing is pushed to redo, so the saved file's
					// number is never handed out again.
					_undoCount += 1;
					int undoItem = Conversions.ToInteger(_UndoStack.Pop());
					string undoFile = Path.Combine(GlobalFile.glbProject.Path, @"PaintUndoRedo\undo_" + undoItem.ToString());
					if (_UndoStack.Count == 0) {
						tlbUndo.Enabled = false;
					}

					if (File.Exists(undoFile)) {
						// The file is read fully into memory and closed, so the shown image holds
						// no lock on the snapshot file and that file can be overwritten later.
						Image tmpImage = Image.FromStream(new MemoryStream(File.ReadAllBytes(undoFile)));

						// The old image and its Graphics are disposed before the new image is
						// assigned. A new Graphics is then built because the old one drew on the
						// disposed image.
						this._pic.MyPicture.Image.Dispose();
						this._imgGraphics.Dispose();

						this._pic.MyPicture.Image = tmpImage;
						this._imgGraphics = System.Drawing.Graphics.FromImage(_pic.MyPicture.Image);
						if (_zoomfactor > 1) {
							// A zoomed view shows a copy of the image, so it is rebuilt from the
							// restored picture.
							RefreshZoomedImage();
						}
					}
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception excep = ex;
				GlobalFile.WriteToErrorLog(excep.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void PopFromRedoStack()
		{
			try {
				if (_RedoStack.Count > 0) {
					//On Enter here, an item was popped from undo stack and a screen was shown
					//For consistency, we save this screen to a file
					string redoFile = Path.Combine(GlobalFile.glbProject.Path, @"PaintUndoRedo\undo_" + _undoCount.ToString());
					this._pic.MyPicture.Image.Save(redoFile, ImageFormat.Png);
					if ((_zoomfactor > 1) && (_zoomedImg != null) && (_zoomedImg.Image != null)) {
						redoFile = Path.Combine(GlobalFile.glbProject.Path, @"PaintUndoRedo\undo_zoom" + _zoomfactor.ToString() + "x_" + _undoCount.ToString());
						this._zoomedImg.Image.Save(redoFile, ImageFormat.Png);
					}
					// Continuing the undo example: with _undoCount 3, redo saves undo_3, pushes 3
					// onto the undo stack, sets the count to 4, pops 2 and loads undo_2.
					_UndoStack.Push(_undoCount);
					_undoCount += 1;
					tlbUndo.Enabled = true;

					int redoItem = Conversions.ToInteger(_RedoStack.Pop());
					string redoName = Path.Combine(GlobalFile.glbProject.Path, @"PaintUndoRedo\undo_" + redoItem.ToString());
					//Disable redo if no other items on stack
					if (_RedoStack.Count == 0) {
						tlbRedo.Enabled = false;
					}
					if (File.Exists(redoName)) {
						Image tmpImage = Image.FromStream(new MemoryStream(File.ReadAllBytes(redoName)));

						// Same swap order as in undo: dispose the old image and Graphics, then
						// assign and rebuild.
						this._pic.MyPicture.Image.Dispose();
						this._imgGraphics.Dispose();

						this._pic.MyPicture.Image = tmpImage;
						this._imgGraphics = System.Drawing.Graphics.FromImage(_pic.MyPicture.Image);
						if (_zoomfactor > 1) {
							RefreshZoomedImage();
						}
					}
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception excep = ex;
				GlobalFile.WriteToErrorLog(excep.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void ClearRedoStack()
		{
			// Clears redo without touching the undo stack, and disables the button only when
			// something was removed.
			if (_RedoStack.Count > 0) {
				_RedoStack.Clear();
				tlbRedo.Enabled = false;
			}
		}

		private void ImageMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// At factor 1 pasting needs a plain clipboard image. While zoomed it needs the custom
			// "_vZoomedImages_" clipboard format instead.
			if ((_zoomfactor == 1) && Clipboard.ContainsImage()) {
				PasteToolStripMenuItem1.Enabled = true;
			} else if ((_zoomfactor > 1) && Clipboard.ContainsData("_vZoomedImages_")) {
				PasteToolStripMenuItem1.Enabled = true;
			} else {
				PasteToolStripMenuItem1.Enabled = false;
			}
		}

		private void RefreshZoomedImage()
		{
			if ((_zoomedGraphics != null) && (_zoomedImg != null)) {
				// The zoomed image and its Graphics are disposed before UpdateImage creates the
				// new image. Afterwards a Graphics is taken on that new image so drawing targets
				// it.
				_zoomedImg.Image.Dispose();
				_zoomedGraphics.Dispose();
				_zoomedImg.UpdateImage();
				_zoomedGraphics = System.Drawing.Graphics.FromImage(_zoomedImg.Image);
			}
		}
	}
}
