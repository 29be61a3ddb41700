/*
 * Fills and outlines rectangles and flood-fills regions on the editor's symbol image, using solid
 * colours, linear gradients, hatch patterns or image textures chosen through cmbTexture and
 * cmbImageTexture. DrawRectangle draws straight into _imgGraphics and maps zoomed panel
 * coordinates back to image pixels. FloodFill goes through GDI interop. The gradient, hatch and
 * image-texture fills share one stack-based region search: it marks the pixels it reaches, then
 * copies colours into just those pixels from a temporary bitmap that is painted in full. Each path
 * that changes the picture sets _changeFlag.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmSymbolEditor : System.Windows.Forms.Form
	{
		/// <summary>
		/// Draws the rectangle spanned by _startPoint and _endPoint onto the image in the given
		/// mode; after drawing it refreshes the zoomed view when zoomed, repaints pnlSymbol and
		/// marks the image as changed.
		/// </summary>
		private void DrawRectangle(int lineWidth, System.Drawing.Color primColor, System.Drawing.Color secColor, ValvoTra.LanneTecPaint.PaintMode mode, ValvoTra.LanneTecPaint.ColorGradient cg)
		{
			System.Drawing.Rectangle tRect = GetRectangleFromPoints(_startPoint, _endPoint);
			// Above zoom 1, NormalizePoint runs first and then each coordinate is integer-divided
			// by _zoomfactor to reach image pixels; at zoom 4 a normalized point (37, 22) becomes
			// (9, 5).
			if (_zoomfactor > 1)
			{
				System.Drawing.Point normalizedStartPoint = NormalizePoint(_startPoint);
				System.Drawing.Point normalizedEndPoint = NormalizePoint(_endPoint);

				normalizedStartPoint.X = normalizedStartPoint.X / _zoomfactor;
				normalizedStartPoint.Y = normalizedStartPoint.Y / _zoomfactor;
				normalizedEndPoint.X = normalizedEndPoint.X / _zoomfactor;
				normalizedEndPoint.Y = normalizedEndPoint.Y / _zoomfactor;

				tRect = GetRectangleFromPoints(normalizedStartPoint, normalizedEndPoint);
			}
			// A rectangle with zero width or height draws nothing and leaves the panel and
			// _changeFlag untouched; the zoom division can cause this, since at zoom 4 a drag from
			// x 37 to 39 gives 9 for both ends.
			if (tRect.Width > 0 && tRect.Height > 0)
			{
				switch (mode)
				{
					case ValvoTra.LanneTecPaint.PaintMode.BorderOnly:
						// BorderOnly ignores cmbTexture and secColor and draws only the primColor
						// outline.
						_imgGraphics.DrawRectangle(new System.Drawing.Pen(primColor, lineWidth), tRect);
						if (_zoomfactor > 1)
							RefreshZoomedImage();
						break;
					case ValvoTra.LanneTecPaint.PaintMode.BorderWithFilling:
						// The cmbTexture index picks the fill: 0 or no selection (-1) gives a
						// solid secColor brush, 1 to 4 give primColor-to-secColor gradients
						// (horizontal, vertical, forward and backward diagonal), the last item
						// gives an image texture, and any other index gives a hatch brush.
						int selIndex = cmbTexture.SelectedIndex;
						if (selIndex <= 0)
						{
							_imgGraphics.FillRectangle(new System.Drawing.SolidBrush(secColor), tRect);
						}
						else if (selIndex == 1)
						{
							// The gradient rectangle is tRect itself, so primColor sits at the
							// left edge and secColor at the right edge of the filled area.
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex == 2)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex == 3)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipXY;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex == 4)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipXY;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex == cmbTexture.Items.Count - 1)
						{
							// The path comes from _ImageTextures at cmbImageTexture's position; an
							// out-of-range selection or a missing file leaves the area unfilled,
							// but the border below is still drawn.
							if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1 && System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
							{
								try
								{
									System.Drawing.Image img = System.Drawing.Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
									System.Drawing.TextureBrush tb = new System.Drawing.TextureBrush(img);
									_imgGraphics.FillRectangle(tb, tRect);
									tb.Dispose();
									tb = null;
									img.Dispose();
									img = null;
								}
								catch (System.Exception exc)
								{
									// SetProjectError and ClearProjectError keep the Visual Basic
									// Err object in step with the caught exception; the failure is
									// only logged, with no message, and the border is still drawn.
									ProjectData.SetProjectError(exc);
									System.Exception ex = exc;
									GlobalFile.WriteToErrorLog(ex.ToString());
									ProjectData.ClearProjectError();
								}
							}
						}
						else
						{
							System.Drawing.Drawing2D.HatchBrush hb;
							try
							{
								// Indices from 5 upward map directly onto HatchStyle values: index
								// 5 gives value 0 (Horizontal), index 7 gives value 2.
								hb = new System.Drawing.Drawing2D.HatchBrush((System.Drawing.Drawing2D.HatchStyle)(selIndex - 5), primColor, secColor);
							}
							catch (System.Exception exc)
							{
								ProjectData.SetProjectError(exc);
								System.Exception ex = exc;
								// When the computed value is not a valid HatchStyle, the brush
								// constructor throws and the Horizontal pattern is used instead.
								hb = new System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Horizontal, primColor, secColor);
								ProjectData.ClearProjectError();
							}
							_imgGraphics.FillRectangle(hb, tRect);
							hb.Dispose();
							hb = null;
						}

						// The outline is drawn after the fill so it stays on top, in primColor at
						// lineWidth.
						_imgGraphics.DrawRectangle(new System.Drawing.Pen(primColor, lineWidth), tRect);
						if (_zoomfactor > 1)
							RefreshZoomedImage();
						break;
					// FullFill uses the same index mapping but draws no outline; it fills solid
					// with primColor and runs gradients from secColor to primColor, the reverse of
					// BorderWithFilling, while hatches keep primColor in the foreground.
					case ValvoTra.LanneTecPaint.PaintMode.FullFill:
						int selIndex2 = cmbTexture.SelectedIndex;
						if (selIndex2 <= 0)
						{
							_imgGraphics.FillRectangle(new System.Drawing.SolidBrush(primColor), tRect);
						}
						else if (selIndex2 == 1)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, secColor, primColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex2 == 2)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, secColor, primColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipX;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex2 == 3)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, secColor, primColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipXY;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex2 == 4)
						{
							System.Drawing.Drawing2D.LinearGradientBrush lgb = new System.Drawing.Drawing2D.LinearGradientBrush(tRect, secColor, primColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
							lgb.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipXY;
							_imgGraphics.FillRectangle(lgb, tRect);
							lgb.Dispose();
							lgb = null;
						}
						else if (selIndex2 == cmbTexture.Items.Count - 1)
						{
							if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1 && System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
							{
								try
								{
									System.Drawing.Image img = System.Drawing.Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
									System.Drawing.TextureBrush tb = new System.Drawing.TextureBrush(img);
									_imgGraphics.FillRectangle(tb, tRect);
									tb.Dispose();
									tb = null;
									img.Dispose();
									img = null;
								}
								catch (System.Exception exc)
								{
									ProjectData.SetProjectError(exc);
									System.Exception ex = exc;
									GlobalFile.WriteToErrorLog(ex.ToString());
									ProjectData.ClearProjectError();
								}
							}
						}
						else
						{
							System.Drawing.Drawing2D.HatchBrush hb;
							try
							{
								hb = new System.Drawing.Drawing2D.HatchBrush((System.Drawing.Drawing2D.HatchStyle)(selIndex2 - 5), primColor, secColor);
							}
							catch (System.Exception exc)
							{
								ProjectData.SetProjectError(exc);
								System.Exception ex = exc;
								hb = new System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Horizontal, primColor, secColor);
								ProjectData.ClearProjectError();
							}
							_imgGraphics.FillRectangle(hb, tRect);
							hb.Dispose();
							hb = null;
						}

						if (_zoomfactor > 1)
							RefreshZoomedImage();
						break;
				}
				// Runs for all three modes, so the panel repaints from the changed image.
				pnlSymbol.Invalidate();
				_changeFlag = true;
			}
		}

		/// <summary>
		/// Flood-fills the area around Pt with col. It copies mbmp into a 24-bit GDI DIB section,
		/// runs ExtFloodFill there, and replaces mbmp with a new bitmap made from the DIB; a null
		/// mbmp is left as it is.
		/// </summary>
		public void FloodFill(ref System.Drawing.Bitmap mbmp, System.Drawing.Color col, System.Drawing.Point Pt)
		{
			BITMAPINFOHEADER bi = default(BITMAPINFOHEADER);
			System.IntPtr Bits = System.IntPtr.Zero;

			try
			{
				if (!(mbmp == null))
				{
					System.IntPtr DC1 = CreateCompatibleDC(System.IntPtr.Zero);
					System.IntPtr DC2 = CreateCompatibleDC(System.IntPtr.Zero);
					// A positive biHeight describes a bottom-up DIB the same size as mbmp, and
					// biSize must hold the structure's size for CreateDIBSection to accept the
					// header.
					bi.biBitCount = 24;
					bi.biHeight = mbmp.Height;
					bi.biSize = System.Runtime.InteropServices.Marshal.SizeOf(bi);
					bi.biWidth = mbmp.Width;
					bi.biPlanes = 1;

					// GetHbitmap produces a separate GDI bitmap, so the fill works on a DIB copy
					// and never writes into mbmp's own pixels.
					System.IntPtr HBM = mbmp.GetHbitmap();
					System.IntPtr OldBM = SelectObject(DC1, HBM);
					System.IntPtr m_mDC = CreateDIBSection(DC2, ref bi, 0, ref Bits, 0, 0);
					System.IntPtr oldBits = SelectObject(DC2, m_mDC);
					// BitBlt copies the GDI bitmap into the DIB section, and GdiFlush makes sure
					// batched GDI drawing has finished before the DIB is filled and read back.
					BitBlt(DC2, 0, 0, mbmp.Width, mbmp.Height, DC1, 0, 0, SRCCOPY);
					GdiFlush();
					// ToOle gives the COLORREF that CreateSolidBrush expects; the brush selected
					// into DC2 is the one ExtFloodFill paints with.
					System.IntPtr NewBrush = CreateSolidBrush(System.Drawing.ColorTranslator.ToOle(col));
					System.IntPtr OldBrush = SelectObject(DC2, NewBrush);
					int tolerence = 1;
					// The last ExtFloodFill argument is the fill type, not a tolerance: value 1 is
					// FLOODFILLSURFACE, so the fill spreads over every connected pixel that has
					// exactly the colour GetPixel reads at Pt.
					ExtFloodFill(DC2, Pt.X, Pt.Y, GetPixel(DC2, Pt.X, Pt.Y), tolerence);
					// mbmp is replaced through the ref parameter, so the caller receives a new
					// Bitmap rather than a changed one.
					mbmp = System.Drawing.Image.FromHbitmap(m_mDC);
					DeleteObject(SelectObject(DC2, OldBrush));
					DeleteObject(SelectObject(DC2, oldBits));
					DeleteObject(SelectObject(DC1, OldBM));
					DeleteObject(OldBrush);
					DeleteObject(Bits);
					DeleteObject(oldBits);
					DeleteObject(OldBM);
					DeleteDC(DC2);
					DeleteDC(DC1);
					_changeFlag = true;
				}
			}
			catch (System.Exception exc)
			{
				// Any failure is logged and reported with the localized out-of-memory text,
				// whatever the real exception was; mbmp keeps its old value if the failure came
				// before the FromHbitmap assignment.
				ProjectData.SetProjectError(exc);
				System.Exception ex = exc;
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*OutOfMemoryException"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
				ProjectData.ClearProjectError();
			}
		}


		/// <summary>
		/// Fills the 4-connected region of pixels whose RGB matches the pixel at fillPt with a
		/// col1-to-col2 linear gradient in direction lgm, stretched over the region's bounding box,
		/// and hands the result back through img. A fillPt outside the image changes nothing but
		/// still sets _changeFlag, and so does a caught exception.
		/// </summary>
		private void GradientFloodFill(ref System.Drawing.Image img, System.Drawing.Point fillPt, System.Drawing.Color col1, System.Drawing.Color col2, System.Drawing.Drawing2D.LinearGradientMode lgm)
		{
			try
			{
				if (fillPt.X >= 0 && fillPt.X < img.Width && fillPt.Y >= 0 && fillPt.Y < img.Height)
				{
					// All work happens on a Bitmap copy, so img stays as it was if anything fails
					// before the final assignment.
					System.Drawing.Bitmap img2 = new System.Drawing.Bitmap(img);
					byte fill_color_r = default(byte), fill_color_g = default(byte), fill_color_b = default(byte), changed_color_r = default(byte), changed_color_g = default(byte), changed_color_b = default(byte);

					fill_color_r = img2.GetPixel(fillPt.X, fillPt.Y).R;
					fill_color_g = img2.GetPixel(fillPt.X, fillPt.Y).G;
					fill_color_b = img2.GetPixel(fillPt.X, fillPt.Y).B;

					// The marker colour must differ from the seed colour, or marked pixels would
					// match again and be pushed without end: pure red is used, or pure green when
					// the seed itself is pure red.
					if (fill_color_r == 255 && fill_color_g == 0 && fill_color_b == 0)
					{
						changed_color_r = 0;
						changed_color_b = 0;
						changed_color_g = 255;
					}
					else
					{
						changed_color_r = 255;
						changed_color_b = 0;
						changed_color_g = 0;
					}
					// The explicit stack holds the pixels still to visit, so region size is
					// limited by memory rather than call depth; 1000 is only the initial capacity.
					System.Collections.Stack stp = new System.Collections.Stack(1000);

					stp.Push(new System.Drawing.Point(fillPt.X, fillPt.Y));
					// The seed pixel is written through img2 before FastBitmap wraps it; its col1
					// value is later overwritten, because the seed is recorded in lStps like every
					// other region pixel.
					img2.SetPixel(fillPt.X, fillPt.Y, col1);
					FastBitmap fimg = new FastBitmap(ref img2);

					int minX = int.MaxValue;
					int maxX = int.MinValue;
					int minY = int.MaxValue;
					int maxY = int.MinValue;
					System.Collections.Generic.List<System.Drawing.Point> lStps = new System.Collections.Generic.List<System.Drawing.Point>();

					while (stp.Count > 0)
					{
						// Each popped pixel belongs to the region: it is recorded for the later
						// repaint and widens the bounding box.
						System.Drawing.Point iP = (System.Drawing.Point)stp.Pop();
						lStps.Add(iP);
						//Check min and max
						if (iP.X < minX)
							minX = iP.X;
						if (iP.Y < minY)
							minY = iP.Y;
						if (iP.X > maxX)
							maxX = iP.X;
						if (iP.Y > maxY)
							maxY = iP.Y;

						//replace pixel
						// W
						if (iP.X > 0)
						{
							// A neighbour is marked as soon as it is pushed, so no pixel is pushed
							// twice. The test compares only R, G and B and ignores alpha, and the
							// bounds checks keep every probe inside img2. The N, E and S checks
							// below follow the same pattern.
							System.Drawing.Color qc = fimg.GetPixel(iP.X - 1, iP.Y);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X - 1, iP.Y));
								fimg.SetPixel(iP.X - 1, iP.Y, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
						//N
						if (iP.Y > 0)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X, iP.Y - 1);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X, iP.Y - 1));
								fimg.SetPixel(iP.X, iP.Y - 1, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
						//E
						if (iP.X < img2.Width - 1)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X + 1, iP.Y);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X + 1, iP.Y));
								fimg.SetPixel(iP.X + 1, iP.Y, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
						//S
						if (iP.Y < img2.Height - 1)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X, iP.Y + 1);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X, iP.Y + 1));
								fimg.SetPixel(iP.X, iP.Y + 1, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}

					}

					// The seed is always popped, so the box is set; a region spanning x 10 to 14
					// gives width 4 and a temp bitmap 6 pixels wide, one more than the 5-pixel
					// span.
					int width = maxX - minX;
					int height = maxY - minY;

					if (width < 0)
						width = 0;
					if (height < 0)
						height = 0;

					System.Drawing.Bitmap tempImg = new System.Drawing.Bitmap(width + 2, height + 2);
					System.Drawing.Graphics tempGraph = System.Drawing.Graphics.FromImage(tempImg);
					// img is drawn first, but the gradient then covers the whole temp bitmap, so
					// the image shows through only where col1 or col2 is translucent.
					tempGraph.DrawImage(img, -minX, -minY);
					System.Drawing.Rectangle mgradrect = new System.Drawing.Rectangle(0, 0, tempImg.Width, tempImg.Height);
					// The gradient rectangle is the temp bitmap, that is the region's bounding
					// box, so col1 and col2 reach the region's own edges wherever the region lies
					// in the image.
					System.Drawing.Drawing2D.LinearGradientBrush mgradbrush = new System.Drawing.Drawing2D.LinearGradientBrush(mgradrect, col1, col2, lgm);
					tempGraph.FillRectangle(mgradbrush, 0, 0, tempImg.Width, tempImg.Height);
					mgradbrush.Dispose();
					mgradbrush = null;
					tempGraph.Dispose();
					tempGraph = null;
					mgradrect = new System.Drawing.Rectangle();

					FastBitmap tempImgF = new FastBitmap(ref tempImg);

					foreach (System.Drawing.Point i in lStps)
					{
						// Only recorded region pixels are overwritten, each taking the temp pixel
						// at its offset from the box corner; pixel (12, 7) with corner (10, 5)
						// reads temp pixel (2, 2).
						fimg.SetPixel(i.X, i.Y, tempImgF.GetPixel(i.X - minX, i.Y - minY));
					}

					tempImgF.Unlock();
					tempImgF = null;
					tempImg.Dispose();
					tempImg = null;

					// Writes made through fimg are finished with Unlock and UpdateImage before
					// img2 is handed back.
					fimg.Unlock();
					fimg.UpdateImage();

					// The caller's img now refers to the filled copy; the earlier image object is
					// not disposed here.
					img = img2;
				}
			}
			catch (System.Exception exc)
			{
				ProjectData.SetProjectError(exc);
				System.Exception ex = exc;
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
			_changeFlag = true;
		}

		/// <summary>
		/// Runs the same region search as GradientFloodFill, but fills the region with a hatch
		/// pattern of col1 on col2; the same rules apply for out-of-range points, exceptions and
		/// _changeFlag.
		/// </summary>
		private void TexturedFloodFill(ref System.Drawing.Image img, System.Drawing.Point fillPt, System.Drawing.Color col1, System.Drawing.Color col2, System.Drawing.Drawing2D.HatchStyle hatch)
		{
			try
			{
				if (fillPt.X >= 0 && fillPt.X < img.Width && fillPt.Y >= 0 && fillPt.Y < img.Height)
				{
					System.Drawing.Bitmap img2 = new System.Drawing.Bitmap(img);
					byte fill_color_r = default(byte), fill_color_g = default(byte), fill_color_b = default(byte), changed_color_r = default(byte), changed_color_g = default(byte), changed_color_b = default(byte);

					fill_color_r = img2.GetPixel(fillPt.X, fillPt.Y).R;
					fill_color_g = img2.GetPixel(fillPt.X, fillPt.Y).G;
					fill_color_b = img2.GetPixel(fillPt.X, fillPt.Y).B;

					if (fill_color_r == 255 && fill_color_g == 0 && fill_color_b == 0)
					{
						changed_color_r = 0;
						changed_color_b = 0;
						changed_color_g = 255;
					}
					else
					{
						changed_color_r = 255;
						changed_color_b = 0;
						changed_color_g = 0;
					}
					System.Collections.Stack stp = new System.Collections.Stack(1000);

					stp.Push(new System.Drawing.Point(fillPt.X, fillPt.Y));
					img2.SetPixel(fillPt.X, fillPt.Y, col1);
					FastBitmap fimg = new FastBitmap(ref img2);

					int minX = int.MaxValue;
					int maxX = int.MinValue;
					int minY = int.MaxValue;
					int maxY = int.MinValue;
					System.Collections.Generic.List<System.Drawing.Point> lStps = new System.Collections.Generic.List<System.Drawing.Point>();

					while (stp.Count > 0)
					{
						System.Drawing.Point iP = (System.Drawing.Point)stp.Pop();
						lStps.Add(iP);
						//Check min and max
						if (iP.X < minX)
							minX = iP.X;
						if (iP.Y < minY)
							minY = iP.Y;
						if (iP.X > maxX)
							maxX = iP.X;
						if (iP.Y > maxY)
							maxY = iP.Y;

						//replace pixel
						// W
						if (iP.X > 0)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X - 1, iP.Y);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X - 1, iP.Y));
								fimg.SetPixel(iP.X - 1, iP.Y, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
						//N
						if (iP.Y > 0)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X, iP.Y - 1);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X, iP.Y - 1));
								fimg.SetPixel(iP.X, iP.Y - 1, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
						//E
						if (iP.X < img2.Width - 1)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X + 1, iP.Y);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X + 1, iP.Y));
								fimg.SetPixel(iP.X + 1, iP.Y, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
						//S
						if (iP.Y < img2.Height - 1)
						{
							System.Drawing.Color qc = fimg.GetPixel(iP.X, iP.Y + 1);
							if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
							{
								stp.Push(new System.Drawing.Point(iP.X, iP.Y + 1));
								fimg.SetPixel(iP.X, iP.Y + 1, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
							}
						}
					}

					// tempImg has img's full size and the hatch starts at its origin, so each
					// region pixel reads the pattern at its own coordinates with no offset, and
					// separate fills line up.
					System.Drawing.Bitmap tempImg = new System.Drawing.Bitmap(img);
					System.Drawing.Graphics tempGraph = System.Drawing.Graphics.FromImage(tempImg);
					System.Drawing.Rectangle mgradrect = new System.Drawing.Rectangle(0, 0, tempImg.Width, tempImg.Height);
					System.Drawing.Drawing2D.HatchBrush hb = new System.Drawing.Drawing2D.HatchBrush(hatch, col1, col2);
					tempGraph.FillRectangle(hb, 0, 0, tempImg.Width, tempImg.Height);
					hb.Dispose();
					hb = null;
					tempGraph.Dispose();
					tempGraph = null;
					mgradrect = new System.Drawing.Rectangle();

					FastBitmap tempImgF = new FastBitmap(ref tempImg);

					foreach (System.Drawing.Point i in lStps)
					{
						fimg.SetPixel(i.X, i.Y, tempImgF.GetPixel(i.X, i.Y));
					}

					tempImgF.Unlock();
					tempImgF = null;
					tempImg.Dispose();
					tempImg = null;

					fimg.Unlock();
					fimg.UpdateImage();

					img = img2;
				}
			}
			catch (System.Exception exc)
			{
				ProjectData.SetProjectError(exc);
				System.Exception ex = exc;
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.ToString(), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
			_changeFlag = true;
		}

		/// <summary>
		/// Runs the same region search again, filling the region with the image file at
		/// textureIndex in _ImageTextures, tiled from the image origin.
		/// </summary>
		private void ImageTexturedFloodFill(ref System.Drawing.Image img, System.Drawing.Point fillPt, System.Drawing.Color col1, System.Drawing.Color col2, int textureIndex)
		{
			try
			{
				if (!(img == null))
				{
					// An invalid index or a missing file returns before _changeFlag is set,
					// whereas a null img or an out-of-range fillPt falls through to the final
					// assignment and still marks the image as changed.
					if (textureIndex < 0 || textureIndex > _ImageTextures.Count - 1 || !System.IO.File.Exists(_ImageTextures[textureIndex])) return;

					if (fillPt.X >= 0 && fillPt.X < img.Width && fillPt.Y >= 0 && fillPt.Y < img.Height)
					{
						System.Drawing.Bitmap img2 = new System.Drawing.Bitmap(img);
						byte fill_color_r = default(byte), fill_color_g = default(byte), fill_color_b = default(byte), changed_color_r = default(byte), changed_color_g = default(byte), changed_color_b = default(byte);

						fill_color_r = img2.GetPixel(fillPt.X, fillPt.Y).R;
						fill_color_g = img2.GetPixel(fillPt.X, fillPt.Y).G;
						fill_color_b = img2.GetPixel(fillPt.X, fillPt.Y).B;

						if (fill_color_r == 255 && fill_color_g == 0 && fill_color_b == 0)
						{
							changed_color_r = 0;
							changed_color_b = 0;
							changed_color_g = 255;
						}
						else
						{
							changed_color_r = 255;
							changed_color_b = 0;
							changed_color_g = 0;
						}
						System.Collections.Stack stp = new System.Collections.Stack(1000);

						stp.Push(new System.Drawing.Point(fillPt.X, fillPt.Y));
						img2.SetPixel(fillPt.X, fillPt.Y, col1);
						FastBitmap fimg = new FastBitmap(ref img2);

						int minX = int.MaxValue;
						int maxX = int.MinValue;
						int minY = int.MaxValue;
						int maxY = int.MinValue;
						System.Collections.Generic.List<System.Drawing.Point> lStps = new System.Collections.Generic.List<System.Drawing.Point>();

						while (stp.Count > 0)
						{
							System.Drawing.Point iP = (System.Drawing.Point)stp.Pop();
							lStps.Add(iP);
							//Check min and max
							if (iP.X < minX)
								minX = iP.X;
							if (iP.Y < minY)
								minY = iP.Y;
							if (iP.X > maxX)
								maxX = iP.X;
							if (iP.Y > maxY)
								maxY = iP.Y;
							//replace pixel
							// W
							if (iP.X > 0)
							{
								System.Drawing.Color qc = fimg.GetPixel(iP.X - 1, iP.Y);
								if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
								{
									stp.Push(new System.Drawing.Point(iP.X - 1, iP.Y));
									fimg.SetPixel(iP.X - 1, iP.Y, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
								}
							}
							//N
							if (iP.Y > 0)
							{
								System.Drawing.Color qc = fimg.GetPixel(iP.X, iP.Y - 1);
								if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
								{
									stp.Push(new System.Drawing.Point(iP.X, iP.Y - 1));
									fimg.SetPixel(iP.X, iP.Y - 1, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
								}
							}
							//E
							if (iP.X < img2.Width - 1)
							{
								System.Drawing.Color qc = fimg.GetPixel(iP.X + 1, iP.Y);
								if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
								{
									stp.Push(new System.Drawing.Point(iP.X + 1, iP.Y));
									fimg.SetPixel(iP.X + 1, iP.Y, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
								}
							}
							//S
							if (iP.Y < img2.Height - 1)
							{
								System.Drawing.Color qc = fimg.GetPixel(iP.X, iP.Y + 1);
								if (qc.B == fill_color_b && qc.G == fill_color_g && qc.R == fill_color_r)
								{
									stp.Push(new System.Drawing.Point(iP.X, iP.Y + 1));
									fimg.SetPixel(iP.X, iP.Y + 1, System.Drawing.Color.FromArgb(changed_color_r, changed_color_g, changed_color_b));
								}
							}
						}


						// A blank bitmap the size of img is tiled with the texture from (0, 0),
						// and region pixels read it at their own coordinates, so the texture lines
						// up across separate fills.
						System.Drawing.Bitmap tempImg = new System.Drawing.Bitmap(img.Width, img.Height);
						System.Drawing.Graphics tempGraph = System.Drawing.Graphics.FromImage(tempImg);
						// The texture file is loaded fresh on each fill and disposed once the
						// brush has painted; a load failure goes to the catch, which logs it,
						// shows the exception text and leaves img unchanged.
						System.Drawing.Image imgText = System.Drawing.Image.FromFile(_ImageTextures[textureIndex], true);
						System.Drawing.TextureBrush tb = new System.Drawing.TextureBrush(imgText);
						tempGraph.FillRectangle(tb, 0, 0, tempImg.Width, tempImg.Height);
						tb.Dispose();
						tb = null;
						tempGraph.Dispose();
						tempGraph = null;
						imgText.Dispose();
						imgText = null;

						FastBitmap tempImgF = new FastBitmap(ref tempImg);

						foreach (System.Drawing.Point i in lStps)
						{
							fimg.SetPixel(i.X, i.Y, tempImgF.GetPixel(i.X, i.Y));
						}

						tempImgF.Unlock();
						tempImgF = null;
						tempImg.Dispose();
						tempImg = null;

						fimg.Unlock();
						fimg.UpdateImage();

						img = img2;
					}
				}
			}
			catch (System.Exception exc)
			{
				ProjectData.SetProjectError(exc);
				System.Exception ex = exc;
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
			_changeFlag = true;
		}
	}
}
