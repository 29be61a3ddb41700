/*
 * Partial form code for a bitmap symbol editor. It wires the palette and colour swatches to the
 * ARGB spin boxes, fills the texture and image-texture combo boxes, and draws single pen or rubber
 * points into _symbol through _imgGraphics. It also writes cursor and size information to
 * lblCursor, turns two points into a gapless run of pixels, and repaints the selection on a timer.
 * Screen positions are divided by _zoomfactor before they reach bitmap coordinates. Most drawing
 * paths end by invalidating pnlSymbol and setting _changeFlag.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Linq;
using System.Text;
using JalneLia;
using ValvoTra.LanneTecPaint;

namespace ValvoTra
{
    public partial class frmSymbolEditor : System.Windows.Forms.Form
	{
		#region Color
        /// <summary>
        /// Connects the colour controls. The two swatches send both BackColorChanged and Click to
        /// selectedColorChanged, so the ARGB boxes follow a swatch whether it is picked or
        /// recoloured. Double-click opens the colour dialog. Each of the 28 palette labels gets a
        /// MouseClick handler that copies its colour into a swatch.
        /// </summary>
        private void AddColorHandlers()
		{
			// A palette click or a dialog change sets a swatch's BackColor, and that lands here
			// too. The swatch that last changed therefore becomes the one the spin boxes edit.
			this.lblPrimaryColor.BackColorChanged += this.selectedColorChanged;
            this.lblSecondaryColor.BackColorChanged += this.selectedColorChanged;

            this.lblPrimaryColor.Click += this.selectedColorChanged;
            this.lblSecondaryColor.Click += this.selectedColorChanged;

            this.lblPrimaryColor.DoubleClick += this.SetColorViaDialog;
            this.lblSecondaryColor.DoubleClick += this.SetColorViaDialog;

            this.lblColor1.MouseClick += this.setColor;
            this.lblColor15.MouseClick += this.setColor;
            this.lblColor16.MouseClick += this.setColor;
            this.lblColor2.MouseClick += this.setColor;
            this.lblColor18.MouseClick += this.setColor;
            this.lblColor4.MouseClick += this.setColor;
            this.lblColor17.MouseClick += this.setColor;
            this.lblColor3.MouseClick += this.setColor;

            this.lblColor22.MouseClick += this.setColor;
            this.lblColor8.MouseClick += this.setColor;
            this.lblColor21.MouseClick += this.setColor;
            this.lblColor7.MouseClick += this.setColor;
            this.lblColor20.MouseClick += this.setColor;
            this.lblColor6.MouseClick += this.setColor;
            this.lblColor19.MouseClick += this.setColor;
            this.lblColor5.MouseClick += this.setColor;

            this.lblColor28.MouseClick += this.setColor;
            this.lblColor14.MouseClick += this.setColor;
            this.lblColor27.MouseClick += this.setColor;
            this.lblColor13.MouseClick += this.setColor;
            this.lblColor26.MouseClick += this.setColor;
            this.lblColor12.MouseClick += this.setColor;
            this.lblColor25.MouseClick += this.setColor;
            this.lblColor11.MouseClick += this.setColor;

            this.lblColor24.MouseClick += this.setColor;
            this.lblColor10.MouseClick += this.setColor;
            this.lblColor23.MouseClick += this.setColor;
            this.lblColor9.MouseClick += this.setColor;
		}

        /// <summary>
        /// Loads the sender's ARGB channels into the spin boxes and brings the sender to the front.
        /// ColorContentChanged reads that z-order to decide which swatch to write back to.
        /// </summary>
        private void selectedColorChanged(object sender, System.EventArgs e)
		{
			if (sender is Label) {
				// The content handlers are detached while the four boxes are set. Otherwise each
				// single assignment would fire ColorContentChanged and write a half-updated colour
				// back into a swatch before all four channels are in place.
				this.RemoveColorContentHandlers();
				this.nudA.Value = ((Label)sender).BackColor.A;
                nudR.Value = ((Label)sender).BackColor.R;
                this.nudG.Value = ((Label)sender).BackColor.G;
                this.nudB.Value = ((Label)sender).BackColor.B;
                ((Label)sender).BringToFront();
                this.AddColorContentHandlers();

                // The rubber paints in the secondary colour, so its cursor is rebuilt from the new
                // colour and the current line width.
                if ((((Label)sender).Name ?? "") == "lblSecondaryColor" && this._selectedTool == PaintItem.Rubber) {
					this._cursor = this.GetRubberCursor(Convert.ToInt32(this.nudLineWidth.Value), this.lblSecondaryColor.BackColor);
				}
				// While the text tool is active, the swatch colour is passed straight to the live
				// _vtb object. Other tools read the swatches only when they draw.
				if (this._selectedTool == PaintItem.Text && this._vtb != null) {
					switch (((Label)sender).Name) {
						case "lblPrimaryColor":
							this._vtb.PrimaryColor = lblPrimaryColor.BackColor;
							break;
						case "lblSecondaryColor":
							this._vtb.SecondaryColor = lblSecondaryColor.BackColor;
							break;
					}
				}
			}
		}

        /// <summary>
        /// Writes the spin box values back into whichever swatch is in front. A lower child index
        /// means nearer the front.
        /// </summary>
        private void ColorContentChanged(object sender, System.EventArgs e)
		{
			int itemRank1 = grpColorSelection.Controls.GetChildIndex(lblPrimaryColor);
            int itemRank2 = grpColorSelection.Controls.GetChildIndex(lblSecondaryColor);
            // Example: after the primary swatch was clicked it sits at index 0 and the secondary
            // at 1, so 0 < 1 and the primary colour is updated.
            if (itemRank1 < itemRank2) {
                lblPrimaryColor.BackColor = Color.FromArgb(Convert.ToInt32(nudA.Value), Convert.ToInt32(nudR.Value), Convert.ToInt32(nudG.Value), Convert.ToInt32(nudB.Value));

            } else {
                lblSecondaryColor.BackColor = Color.FromArgb(Convert.ToInt32(nudA.Value), Convert.ToInt32(nudR.Value), Convert.ToInt32(nudG.Value), Convert.ToInt32(nudB.Value));
			}
		}

        /// <summary>
        /// A left click copies the palette colour into the primary swatch and a right click copies
        /// it into the secondary swatch. Other buttons do nothing. The BackColor assignment then
        /// triggers selectedColorChanged through BackColorChanged.
        /// </summary>
        private void setColor(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			MouseButtons button = e.Button;
            if (sender is Label) {
				switch (button) {
					case MouseButtons.Left:
						lblPrimaryColor.BackColor = ((Label)sender).BackColor;
						break;
					case MouseButtons.Right:
						lblSecondaryColor.BackColor = ((Label)sender).BackColor;
						break;
				}
			}
		}

        /// <summary>
        /// Opens CustomColorDialog preset to the label's colour. Only OK applies the choice. The
        /// assignment raises BackColorChanged, which resyncs the spin boxes, and the dialog is
        /// disposed on both paths.
        /// </summary>
        private void SetColorViaDialog(object sender, System.EventArgs e)
		{
			if (sender is Label) {
				Label lbl = (Label)sender;
                CustomColorDialog customColorDialog = new CustomColorDialog(lbl.BackColor, true);

                if (customColorDialog.ShowDialog() == DialogResult.OK) {
                    lbl.BackColor = customColorDialog.SelectedColor;
                }

                customColorDialog.Dispose();
                customColorDialog = null;
                lbl = null;
			}
		}
		#endregion

		#region Tools
		/// <summary>
		/// Builds the texture combo and the image-texture combo. cmbTexture gets 58 generated 16x16
		/// tiles: a solid "none" tile, four gradients and the hatch styles. Items are added in the
		/// same order as the tiles, followed by one extra "from image" entry. cmbImageTexture lists
		/// usable files from the Textures folder under the application path.
		/// </summary>
		private void InitComboBoxes()
		{
			///////////////////////
			////////Texture////////
			///////////////////////
			//set imagelist for texture combo

			this.cmbTexture.ImageList = new System.Windows.Forms.ImageList();
            // Slots 0 to 4 hold the plain and gradient tiles made below. Slots 5 to 57 are filled
            // in the hatch loop, so every slot is set before AddRange runs.
            Image[] texture = new Bitmap[58];
            for (int i = 0; i <= 4; i++) {
                    texture[i] = new Bitmap(16, 16);
                }

			// The gradient tiles run from color2 (white) to color1. The hatch tiles use color1 as
			// foreground and color2 as background.
			Color color1 = Color.FromArgb(255, 0, 114, 188);
			Color color2 = Color.White;
			//none
			Image defImg = texture[0];
			Graphics gBrush = Graphics.FromImage(texture[0]);
			SolidBrush brush = new SolidBrush(color1);
			gBrush.FillRectangle(brush, 0, 0, defImg.Width, defImg.Height);
			gBrush.Dispose();
			gBrush = null;
			brush.Dispose();
			brush = null;
			defImg = null;
            // The item's string value is the texture code: 0 means none, 1 to 4 are gradients, 5
            // to 57 are hatches and 99 means a texture taken from an image.
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientNone"), 0.ToString()));

            //horizontal Gradient
            Image imgHGrad = texture[1];
            // The four gradient blocks differ only in LinearGradientMode. Each one paints its own
            // tile and disposes its Graphics and brush right away.
            Rectangle rectHGrad = new Rectangle(0, 0, imgHGrad.Width, imgHGrad.Height);
            System.Drawing.Drawing2D.LinearGradientBrush hGrad = new System.Drawing.Drawing2D.LinearGradientBrush(rectHGrad, color2, color1, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
            gBrush = Graphics.FromImage(texture[1]);
            gBrush.FillRectangle(hGrad, 0, 0, imgHGrad.Width, imgHGrad.Height);
            gBrush.Dispose();
            hGrad.Dispose();
            gBrush = null;
            hGrad = null;
            imgHGrad = null;
            this.cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientHorizontal"), 1.ToString()));

            //vertical gradient
            Image imgVGrad = texture[2];
            Rectangle rectVGrad = new Rectangle(0, 0, imgVGrad.Width, imgVGrad.Height);
            System.Drawing.Drawing2D.LinearGradientBrush vGrad = new System.Drawing.Drawing2D.LinearGradientBrush(rectVGrad, color2, color1, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
            gBrush = Graphics.FromImage(texture[2]);
            gBrush.FillRectangle(vGrad, 0, 0, imgVGrad.Width, imgVGrad.Height);
            gBrush.Dispose();
            vGrad.Dispose();
            gBrush = null;
            vGrad = null;
            imgVGrad = null;
			this.cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientVertical"), 2.ToString()));

            //diagonale gradient
            Image imgDGrad1 = texture[3];
            Rectangle rectDGrad1 = new Rectangle(0, 0, imgDGrad1.Width, imgDGrad1.Height);
            System.Drawing.Drawing2D.LinearGradientBrush dGrad1 = new System.Drawing.Drawing2D.LinearGradientBrush(rectDGrad1, color2, color1, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
            gBrush = Graphics.FromImage(texture[3]);
            gBrush.FillRectangle(dGrad1, 0, 0, imgDGrad1.Width, imgDGrad1.Height);
            gBrush.Dispose();
            dGrad1.Dispose();
            gBrush = null;
            dGrad1 = null;
            imgDGrad1 = null;
			this.cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientDiagonal1"), 3.ToString()));

            //diagonal gradient reverse
            Image imgDGrad2 = texture[4];
            Rectangle rectDGrad2 = new Rectangle(0, 0, imgDGrad2.Width, imgDGrad2.Height);
            System.Drawing.Drawing2D.LinearGradientBrush dGrad2 = new System.Drawing.Drawing2D.LinearGradientBrush(rectDGrad2, color2, color1, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
            gBrush = Graphics.FromImage(texture[4]);
            gBrush.FillRectangle(dGrad2, 0, 0, imgDGrad2.Width, imgDGrad2.Height);
            gBrush.Dispose();
            dGrad2.Dispose();
            gBrush = null;
            dGrad2 = null;
            imgDGrad2 = null;
			this.cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_GradientDiagonal2"), 4.ToString()));

            //named hatches predifined in vb.net

            for (int i = 5, loopTo = texture.Length - 1; i <= loopTo; i++) {
				{
                    texture[i] = new Bitmap(16, 16);
					// Slot i uses HatchStyle i - 5, so the 53 slots from 5 to 57 cover HatchStyle
					// values 0 to 52. Example: i = 12 draws HatchStyle 7.
					var withBlock = new System.Drawing.Drawing2D.HatchBrush((System.Drawing.Drawing2D.HatchStyle)(i - 5), color1, color2);
					Graphics textureTile = Graphics.FromImage(texture[i]);
					textureTile.FillRectangle(withBlock, 0, 0, texture[i].Width, texture[i].Height);
					textureTile.Dispose();
					textureTile = null;
					// The language key uses two digits, e.g. *LanneTecPaint_Texture_07 for i = 12.
					cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_Texture_" + Strings.Format(i - 5, "00")), Conversions.ToString(i)));
					withBlock.Dispose();
				}
			}

            // The "from image" entry has no tile of its own in the ImageList, which holds only the
            // 58 slots.
            cmbTexture.Items.Add(new ImageComboBoxItem(GlobalFile.Language.GetString("*LanneTecPaint_Texture_FromImage"), 99.ToString()));

			// AddRange keeps the array order, so for the first 58 items a combo position matches
			// the image position.
			this.cmbTexture.ImageList.Images.AddRange(texture);
            //to ensure the drop down height on all devices is the same
            this.cmbTexture.DropDownWidth = 200;
            this.cmbTexture.DropDownHeight = 500;

            
            ///////////////////////////
            ///////Image Texture///////
            ///////////////////////////
            string srcfolder = Path.Combine(GlobalFile.AppPath, "Textures");
            // The extension check lower-cases the file's extension first, so ".PNG" and ".png"
            // both match this list.
            string[] exts = new[] { ".bmp", ".png", ".jpg", ".jpeg", ".gif" };
            FileStream fs = null;
            List<Image> imagetextures = new List<Image>();

            //add imagetextures
            if (Directory.Exists(srcfolder)) {
                // For each accepted file, an item is added with a running number, the path is
                // stored in _ImageTextures, and a preview bitmap is collected for the combo's
                // ImageList.
                string[] textures = Directory.GetFiles(srcfolder);
                if (textures != null && textures.Length > 0) {
                    int nr = 0;
                    foreach (string tex in textures) {
                        if (Array.IndexOf(exts, Path.GetExtension(tex).ToLower()) > -1) {
                            try {
                                cmbImageTexture.Items.Add(new ImageComboBoxItem(Path.GetFileNameWithoutExtension(tex), nr.ToString()));
                                this._ImageTextures.Add(tex);
                                nr += 1;
                                // The file is read through an explicit stream. new Bitmap(img)
                                // copies the pixels so the decoded image and the stream can be
                                // released at once, and the texture file stays unlocked.
                                fs = new FileStream(tex, FileMode.Open, FileAccess.Read);
                                using (Image img = Image.FromStream(fs)) {
                                    imagetextures.Add(new Bitmap(img));
                                }
                                fs.Close();
                                fs.Dispose();
                                fs = null;
                            } catch (Exception ex) {
                                ProjectData.SetProjectError(ex);
                                Exception eLog = ex;
                                GlobalFile.WriteToErrorLog(eLog.ToString());
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                }
            }

            // The preview images become the ImageList in the order their files loaded.
            this.cmbImageTexture.ImageList = new System.Windows.Forms.ImageList();
            cmbImageTexture.ImageList.Images.AddRange(imagetextures.ToArray());
            imagetextures = null;
            if (fs != null) { fs.Dispose(); fs = null; }
            srcfolder = null;
            exts = null;
            this.cmbImageTexture.DropDownWidth = 200;
            this.cmbImageTexture.DropDownHeight = 500;
		}
		#endregion

        /// <summary>
        /// Field order and types follow the Win32 BITMAPINFOHEADER layout. Moving or retyping a
        /// field would change that layout.
        /// </summary>
        private struct BITMAPINFOHEADER
        {
            public int biSize;
            public int biWidth;
            public int biHeight;
            public short biPlanes;
            public short biBitCount;
            public int biCompression;
            public int biSizeImage;
            public int biXPelsPerMeter;
            public int biYPelsPerMeter;
            public int biClrUsed;
            public int biClrImportant;
        }
		#region Draw
        //set pen on single point
        private void SetSinglePointPen(MouseButtons btn, int x, int y)
        {
            Color col;
            // Left draws with the primary colour and right with the secondary colour. Any other
            // button returns before anything is drawn or flagged as changed.
            switch (btn) {
                case MouseButtons.Left:
                    col = lblPrimaryColor.BackColor;
                    break;
                case MouseButtons.Right:
                    col = lblSecondaryColor.BackColor;
                    break;
                default:
                    
                    return;
            }

            // The point is scaled to bitmap space by dividing by _zoomfactor, then shifted by half
            // the width so the dot is centred. Example: x = 40, zoom 4, width 5 gives 40 / 4 - 2 =
            // 8, so the circle covers 8 to 13.
            if (nudLineWidth.Value > (decimal)1) {
                int itemRank1 = (int)(x / _zoomfactor - Conversion.Int((Conversions.ToLong(nudLineWidth.Value) / (float)2)));
                int itemRank2 = (int)(y / _zoomfactor - Conversion.Int((Conversions.ToLong(nudLineWidth.Value) / (float)2)));
                _imgGraphics.FillEllipse(new SolidBrush(col), itemRank1, itemRank2, Convert.ToSingle(nudLineWidth.Value), Convert.ToSingle(nudLineWidth.Value));
            }
            else {
                // With width 1, Int(1 / 2) is 0, so the single pixel at the scaled position is set
                // directly on the bitmap.
                int itemRank1 = (int)(x / _zoomfactor - Conversion.Int((Conversions.ToLong(nudLineWidth.Value) / (float)2)));
                int itemRank2 = (int)(y / _zoomfactor - Conversion.Int((Conversions.ToLong(nudLineWidth.Value) / (float)2)));
                ((Bitmap)_symbol).SetPixel(itemRank1, itemRank2, col);
            }
          

            // Repaints the panel and marks the symbol as modified so later code knows there are
            // unsaved edits.
            pnlSymbol.Invalidate();
            _changeFlag = true;
        }

        //set rubber on single point
        private void SetSinglePointRubber(MouseButtons btn, int x, int y)
		{
   
            // When zoomed, the point goes through NormalizePoint and is then divided by the zoom
            // with rounding. Without zoom the raw mouse point is used as is.
            Point tmpPoint = new Point(x, y);
            if (_zoomfactor > 1) {
                tmpPoint = this.NormalizePoint(tmpPoint);
                tmpPoint.X = (int)Math.Round(tmpPoint.X / (double)this._zoomfactor);
                tmpPoint.Y = (int)Math.Round(tmpPoint.Y / (double)this._zoomfactor);
            } else {
                tmpPoint = new Point(x, y);
			}
            switch (btn) {
                case MouseButtons.Left:
                    // Left button: paints a square in the secondary colour, its top-left corner
                    // shifted back by half the width, or a single pixel when the width is 1.
                    if (nudLineWidth.Value > (decimal)1)
					{
                        int itemRank1 = (int)(tmpPoint.X - Conversion.Int((Conversions.ToLong(nudLineWidth.Value) / (float)2)));
                        int itemRank2 = (int)(tmpPoint.Y - Conversion.Int((Conversions.ToLong(nudLineWidth.Value) / (float)2)));
                        _imgGraphics.FillRectangle(new SolidBrush(lblSecondaryColor.BackColor), itemRank1, itemRank2, Convert.ToSingle(nudLineWidth.Value), Convert.ToSingle(nudLineWidth.Value));
					} else {
                        ((Bitmap)_symbol).SetPixel(tmpPoint.X, tmpPoint.Y, lblSecondaryColor.BackColor);
					}

                    break;
                case MouseButtons.Right:
                    // Right button: inside the square, only pixels that exactly match the primary
                    // colour are changed to the secondary colour. Everything else is left
                    // untouched.
                    if (nudLineWidth.Value > (decimal)1) {
                        for (int i = 1, loopTo = Convert.ToInt32(nudLineWidth.Value); i <= loopTo; i++) {
							    for (int j = 1, loopTo1 = Convert.ToInt32(nudLineWidth.Value); j <= loopTo1; j++) {
							    // Example: width 4 at (10,10) gives 4 / 2 = 2 by integer division,
							    // so i from 1 to 4 visits x = 9 to 12, and likewise for y.
							    int tmpX = (int)(tmpPoint.X - Conversions.ToLong(nudLineWidth.Value) / 2 + i);
							    int tmpY = (int)(tmpPoint.Y - Conversions.ToLong(nudLineWidth.Value) / 2 + j);
							    // Positions outside the bitmap are skipped, so the square can
							    // extend past an edge without GetPixel failing.
							    if (tmpX >= 0 && tmpY >= 0 && tmpX < _symbol.Width && tmpY < _symbol.Height) {
								    var tmpCol = ((Bitmap)_symbol).GetPixel(tmpX, tmpY);
								    if (tmpCol == lblPrimaryColor.BackColor) {
									    ((Bitmap)_symbol).SetPixel(tmpX, tmpY, this.lblSecondaryColor.BackColor);
									}
								}
							}
						}
                    } else if (((Bitmap)_symbol).GetPixel(tmpPoint.X, tmpPoint.Y) == lblPrimaryColor.BackColor) {
                        ((Bitmap)_symbol).SetPixel(tmpPoint.X, tmpPoint.Y, lblSecondaryColor.BackColor);
                    }
                    break;
				default:
					
					return;
			}
			this.pnlSymbol.Invalidate();
			this._changeFlag = true;
		}

		//set cursor status information

		#endregion

		#region Common
		private void SetCursorInfo(Point p1, Point p2, MouseButtons btn)
		{
			//Drawing on Zoomed Image - normalize Points
			Point pTmp1, pTmp2;
			// When zoomed, both points are normalised and then divided by the zoom, so the text
			// shows bitmap pixels rather than screen pixels.
			if (this._zoomfactor > 1) {
				pTmp1 = NormalizePoint(p1);
				pTmp1.X = pTmp1.X / this._zoomfactor;
				pTmp1.Y = pTmp1.Y / this._zoomfactor;

				pTmp2 = NormalizePoint(p2);
				pTmp2.X = pTmp2.X / this._zoomfactor;
				pTmp2.Y = pTmp2.Y / this._zoomfactor;
			} else {
				pTmp1 = p1;
				pTmp2 = p2;
			}

			// With a button held, the text shows start and end points plus a tool-specific value.
			// With no button held, it shows only the current position.
			if (btn == MouseButtons.Left | btn == MouseButtons.Right) {
				Rectangle r;
				switch (_selectedTool) {
                    case PaintItem.Line:
					var deltaPoint = Point.Subtract(pTmp2, new Size(pTmp1));
					// Atan2 gives radians with screen y growing downward. The result is negated
					// and turned into degrees so an upward drag counts as positive. Example: a
					// delta of (10,-10) gives 45. Holding Shift rounds to whole degrees.
					double winkel = -180 * Math.Atan2(deltaPoint.Y, deltaPoint.X) / System.Math.PI;
					if ((Control.ModifierKeys & Keys.Shift) == Keys.Shift) {
						winkel = System.Math.Round(winkel);
					}
					this.lblCursor.Text = pTmp1.X + "/" + pTmp1.Y + " " + Microsoft.VisualBasic.Strings.Chr(187) + " " + pTmp2.X + "/" + pTmp2.Y + " (dx:" + deltaPoint.X + ", dY:" + deltaPoint.Y + " " + GlobalFile.Language.GetString("*Rotation") + ":" + (winkel).ToString("0.00") + Microsoft.VisualBasic.Strings.Chr(176) + ")";
					break;
                    case PaintItem.Rectangle:
                    case PaintItem.Ellipse:
                    case PaintItem.Polygon:
                    case PaintItem.Text:
					// For shapes and text, the size comes from the rectangle that
					// GetRectangleFromPoints makes from the two points.
					r = GetRectangleFromPoints(pTmp1, pTmp2);
					this.lblCursor.Text = pTmp1.X + "/" + pTmp1.Y + " " + Microsoft.VisualBasic.Strings.Chr(187) + " " + pTmp2.X + "/" + pTmp2.Y + " (" + r.Width + "x" + r.Height + ")";
					break;
				default:
					this.lblCursor.Text = pTmp1.X + "/" + pTmp2.Y;
					break;
				}
			} else {
				this.lblCursor.Text = pTmp1.X + "/" + pTmp1.Y;
			}

		}

		//activate last used tool e.g. after selecting a predefined symbol
		private void SelectLastTool()
		{
			// The tool is reselected by clicking its toolbar button, so the button's own handler
			// sets up the tool state exactly as a user click would.
			switch (this._lastSelectedTool) {
				case PaintItem.Pen:
					//Pen Tool
					this.tlbPen.PerformClick();
					break;
				case PaintItem.Line:
					//Line Tool
					this.tlbLine.PerformClick();
					break;
				case PaintItem.Rectangle:
					//Rectangle Tool
					this.tlbRectangle.PerformClick();
					break;
				case PaintItem.Ellipse:
					//Ellipse Tool
					this.tlbEllipse.PerformClick();
					break;
				case PaintItem.Polygon:
					//Polygon Tool
					this.tlbPolygon.PerformClick();
					break;
				case PaintItem.Bucket:
					//Bucket Tool
					this.tlbBucket.PerformClick();
					break;
				case PaintItem.Rubber:
					//Rubber Tool
					this.tlbRubber.PerformClick();
					break;
				// The pipette and the two selection tools are not reactivated here.
				case PaintItem.Pipette:
					//Pipette Tool
					break;

				case PaintItem.RectangleSelect:
				case PaintItem.FreeHandSelect:
					break;
                case PaintItem.Text:
                    //Text Tool
                    this.tlbText.PerformClick();
                    break;
            }
                // The cursor is applied after the switch so that it reflects whatever _cursor the
                // click handler left behind.
                this.pnlSymbol.Cursor = this._cursor;
            
        }
        #endregion

        #region GetPointsInBetween
        /// <summary>
        /// Returns the pixels from p1 to p2 so a fast mouse move still draws a line with no gaps.
        /// </summary>
        private Point[] GetPointsInBetween(Point p1, Point p2)
		{
			// Points that are equal or touch, including diagonally, are returned as the pair
			// itself, so equal points come back twice.
			if (System.Math.Abs(p1.X - p2.X) <= 1 && System.Math.Abs(p1.Y - p2.Y) <= 1) {
				Point[] ptArr = { p1, p2 };
				return ptArr;
			}

			var pts = new List<Point>();

			//vertical Pen
			if (p1.X == p2.X) {
				// Straight vertical and horizontal runs are listed from the smaller to the larger
				// coordinate, whichever way the drag went.
				int itemRank1 = System.Math.Min(p1.Y, p2.Y);
				int itemRank2 = System.Math.Max(p1.Y, p2.Y);
			    var loopTo = itemRank2;
                for (int i = itemRank1; i <= loopTo; i++) {
					pts.Add(new Point(p1.X, i));
				}
				//horizontal Pen
			} else if (p1.Y == p2.Y) {
					int itemRank1 = System.Math.Min(p1.X, p2.X);
                    int itemRank2 = System.Math.Max(p1.X, p2.X);
                var loopTo1 = itemRank2;
                for (int i = itemRank1; i <= loopTo1; i++) {
						pts.Add(new Point(i, p1.Y));
					}
			} else {
					//angled Pen
					int deltaY = Math.Abs(p1.Y - p2.Y);
					// For angled lines, the loop steps one unit along the axis with the larger
					// delta and rounds the other coordinate from the slope. Each step moves at
					// most one pixel, so the line has no gaps.
					int deltaX = Math.Abs(p1.X - p2.X);

					if (deltaX >= deltaY) {
						// ky is at most 1. Example: from (0,0) to (4,2), ky = 0.5 gives y values
						// 0, 0, 1, 2, 2. Math.Round sends 0.5 to 0 and 1.5 to 2, rounding to even.
						double ky = deltaY / (double)deltaX;

						if (p1.X < p2.X) {
							if (p1.Y < p2.Y) {
								int itemRank1 = p1.X;
                                int itemRank2 = p2.X;
                            var loopTo2 = itemRank2;
                    for (int i = itemRank1; i <= loopTo2; i++) {
									pts.Add(new Point(i, (int)Math.Round(p1.Y + ky * (i - p1.X))));
								}
							} else {
								int itemRank1 = p1.X;
                                int itemRank2 = p2.X;
                            var loopTo3 = itemRank2;
                    for (int i = itemRank1; i <= loopTo3; i++) {
									pts.Add(new Point(i, (int)Math.Round(p1.Y - ky * (i - p1.X))));
								}
							}
						} else if (p1.Y < p2.Y) {
							int itemRank1 = p1.X;
                            int itemRank2 = p2.X;
                        var loopTo4 = itemRank2;
                    // When p1 lies to the right, the loop counts down from p1.X and measures y
                    // from p2. The points still run from p1 to p2, and at i = p2.X the point is
                    // exactly p2.
                    for (int i = itemRank1; i >= loopTo4; i += -1) {
								pts.Add(new Point(i, (int)Math.Round(p2.Y - ky * (i - p2.X))));
							}
						} else {
							int itemRank1 = p1.X;
                            int itemRank2 = p2.X;
                        var loopTo5 = itemRank2;
                        for (int i = itemRank1; i >= loopTo5; i += -1) {
								pts.Add(new Point(i, (int)Math.Round(p2.Y + ky * (i - p2.X))));
							}
						}
					} else {
						// This is the steep case, mirrored: it steps along y and derives x with
						// kx, which is at most 1.
						double kx = deltaX / (double)deltaY;
						if (p1.Y < p2.Y) {
							if (p1.X < p2.X) {
								int itemRank1 = p1.Y;
                                int itemRank2 = p2.Y;
                            var loopTo6 = itemRank2;
                                    for (int i = itemRank1; i <= loopTo6; i++) {
									pts.Add(new Point(((int)Math.Round(p1.X + kx * (i - p1.Y))), i));
								}
							} else {
								int itemRank1 = p1.Y;
                                int itemRank2 = p2.Y;
                            var loopTo7 = itemRank2;
                                    for (int i = itemRank1; i <= loopTo7; i++) {
									pts.Add(new Point(((int)Math.Round(p1.X - kx * (i - p1.Y))), i));
								}
							}
						} else if (p1.X < p2.X) {
							int itemRank1 = p1.Y;
                            int itemRank2 = p2.Y;
                        var loopTo8 = itemRank2;
                        for (int i = itemRank1; i >= loopTo8; i += -1) {
								pts.Add(new Point(((int)Math.Round(p2.X - kx * (i - p2.Y))), i));
							}
						} else {
							int itemRank1 = p1.Y;
                            int itemRank2 = p2.Y;
                        var loopTo9 = itemRank2;
                        for (int i = itemRank1; i >= loopTo9; i += -1) {
								pts.Add(new Point(((int)Math.Round(p2.X + kx * (i - p2.Y))), i));
							}
						}
					}
			}

			return pts.ToArray();
		}
		#endregion

        #region Selection

        /// <summary>
        /// On each tick with a selection present, advances _dashoffset and invalidates _Selection
        /// without its children so it repaints. With no selection the tick does nothing.
        /// </summary>
        private void tmrSelection_Tick(object sender, EventArgs e)
        {
            if(_Selection != null) {
                if (++_dashoffset == double.MaxValue) _dashoffset = 0;
                _Selection.Invalidate(false);
            }
        }

        #endregion


    }
}
