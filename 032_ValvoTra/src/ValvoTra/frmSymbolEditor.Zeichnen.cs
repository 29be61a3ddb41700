/*
 * Toolbar handlers switch the active painting tool and the zoom factor, and drawing helpers render
 * pen strokes, lines and ellipses into _imgGraphics. Before a new tool becomes active, each tool
 * handler first closes any open polygon, stamps any floating selection into the image and ends
 * text mode. It then swaps the stored per-tool settings and enables only the option groups that
 * tool uses. The drawing helpers convert panel positions to image pixels with NormalizePoint and
 * division by _zoomfactor. They set _changeFlag and invalidate pnlSymbol so the panel repaints.
 */
namespace ValvoTra
{
	public partial class frmSymbolEditor : System.Windows.Forms.Form
	{
		/// <summary>
		/// The pending polygon, selection and text are finalised while _selectedTool still names
		/// the old tool, so these checks must stay before the assignment further down. Clicking the
		/// polygon button while it is active closes the current polygon.
		/// </summary>
		private void tlbPolygon_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			// Settings are saved under the old tool and loaded for the new one only on a real
			// switch; clicking the active tool keeps the current values.
			if (_selectedTool != LanneTecPaint.PaintItem.Polygon)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Polygon);
			}
			// Leaving the text tool also switches text mode off after its pending text has been
			// committed by EndTextMode above.
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbPolygon.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Polygon;
			_lastSelectedTool = LanneTecPaint.PaintItem.Polygon;
			_cursor = GetCrossCursor();
			// Polygons use line width, border/fill mode and gradient, but no font settings.
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (!grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = true;
			}
			if (!grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = true;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
		private void tlbText_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			// Text mode is switched on only when arriving from another tool; the font handlers are
			// removed and re-added in every case, so each stays attached once.
			if (_selectedTool != LanneTecPaint.PaintItem.Text)
			{
				SavePaintingToolSettings(_selectedTool);
				SetTextMode(true);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Text);
			}
			RemoveFontHandlers();
			AddFontHandlers();
			tlbText.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Text;
			_lastSelectedTool = LanneTecPaint.PaintItem.Text;
			_cursor = System.Windows.Forms.Cursors.IBeam;
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (!grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = true;
			}
			if (!grpFont.Enabled)
			{
				grpFont.Enabled = true;
			}
		}
		private void tlbImageImport_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.ImageImport)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.ImageImport);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbImageImport.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.ImageImport;
			_lastSelectedTool = LanneTecPaint.PaintItem.ImageImport;
			// Image import uses none of the option groups, so all four are disabled.
			_cursor = GetCrossCursor();
			if (grpPenSize.Enabled)
			{
				grpPenSize.Enabled = false;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
		private void tlbBucket_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Bucket)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Bucket);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbBucket.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Bucket;
			_lastSelectedTool = LanneTecPaint.PaintItem.Bucket;
			// The bucket cursor is loaded from a file under GlobalFile.SysPath; if loading returns
			// a zero handle, _cursor keeps its previous value.
			var cursorFile = System.IO.Path.Combine(GlobalFile.SysPath, "Cursors\\LanneTecPaint_Farbfüller.cur");
			var hCurs = ModApi.LoadCursorFromFile(cursorFile);
			if (hCurs != System.IntPtr.Zero) {
				_cursor = new System.Windows.Forms.Cursor(hCurs);
			}
			if (grpPenSize.Enabled)
			{
				grpPenSize.Enabled = false;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (!grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = true;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
		private void tlbReplaceColor_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.ReplaceColor)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.ReplaceColor);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			// Colour replacement shares the bucket's cursor file and option layout: only the
			// gradient group stays enabled.
			tlbReplaceColor.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.ReplaceColor;
			_lastSelectedTool = LanneTecPaint.PaintItem.ReplaceColor;
			var cursorFile = System.IO.Path.Combine(GlobalFile.SysPath, "Cursors\\LanneTecPaint_Farbfüller.cur");
			var hCurs = ModApi.LoadCursorFromFile(cursorFile);
			if (hCurs != System.IntPtr.Zero) {
				_cursor = new System.Windows.Forms.Cursor(hCurs);
			}
			if (grpPenSize.Enabled)
			{
				grpPenSize.Enabled = false;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (!grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = true;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
		private void tlbPipette_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Pipette)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Pipette);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbPipette.Checked = true;
			// Unlike the other tool handlers, _lastSelectedTool is not updated here, so it still
			// names the tool that was active before the pipette.
			_selectedTool = LanneTecPaint.PaintItem.Pipette;
			var cursorFile = System.IO.Path.Combine(GlobalFile.SysPath, "Cursors\\LanneTecPaint_Pipette.cur");
			var hCurs = ModApi.LoadCursorFromFile(cursorFile);
			if (hCurs != System.IntPtr.Zero) {
				_cursor = new System.Windows.Forms.Cursor(hCurs);
			}
			if (grpPenSize.Enabled)
			{
				grpPenSize.Enabled = false;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
		private void tlbRubber_Click(object sender, System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Rubber)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Rubber);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbRubber.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Rubber;
			_lastSelectedTool = LanneTecPaint.PaintItem.Rubber;
			// The rubber cursor is built from the current line width and the secondary colour, the
			// colour the rubber paints with.
			_cursor = GetRubberCursor(System.Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor);
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
		/// <summary>
		/// Each zoom button checks itself, unchecks the other four and calls SetZoom with its
		/// factor and -1 for both remaining arguments.
		/// </summary>
		private void tlbZoomNone_Click(object sender, System.EventArgs e)
		{
			tlbZoomNone.Checked = true;
			tlbZoom2X.Checked = false;
			tlbZoom4X.Checked = false;
			tlbZoom8X.Checked = false;
			tlbZoom16X.Checked = false;
			SetZoom(1, -1, -1);
		}
		private void tlbZoom2X_Click(object sender, System.EventArgs e)
		{
			tlbZoomNone.Checked = false;
			tlbZoom2X.Checked = true;
			tlbZoom4X.Checked = false;
			tlbZoom8X.Checked = false;
			tlbZoom16X.Checked = false;
			SetZoom(2, -1, -1);
		}
		private void tlbZoom4X_Click(object sender, System.EventArgs e)
		{
			tlbZoomNone.Checked = false;
			tlbZoom2X.Checked = false;
			tlbZoom4X.Checked = true;
			tlbZoom8X.Checked = false;
			tlbZoom16X.Checked = false;
			SetZoom(4, -1, -1);
		}
		private void tlbZoom8X_Click(object sender, System.EventArgs e)
		{
			tlbZoomNone.Checked = false;
			tlbZoom2X.Checked = false;
			tlbZoom4X.Checked = false;
			tlbZoom8X.Checked = true;
			tlbZoom16X.Checked = false;
			SetZoom(8, -1, -1);
		}
		private void tlbZoom16X_Click(object sender, System.EventArgs e)
		{
			tlbZoomNone.Checked = false;
			tlbZoom2X.Checked = false;
			tlbZoom4X.Checked = false;
			tlbZoom8X.Checked = false;
			tlbZoom16X.Checked = true;
			SetZoom(16, -1, -1);
		}
		/// <summary>
		/// Draws only the segment from _lastPoint to _currentPoint, which the mouse-move handler
		/// shifts before each call.
		/// </summary>
		private void DrawFreeHand(int lineWidth, System.Drawing.Color lineColor, LanneTecPaint.LineCapMode lcm)
		{
			var ShowPnt = new byte[_pointList.Count];
			ShowPnt[0] = byte.MinValue;
			for (int i = 1, loopTo = ShowPnt.Length - 1; i <= loopTo; i++)
				ShowPnt[i] = 1;

			System.Drawing.Point[] PnPair = null;
			System.Drawing.SolidBrush b = null;
			_imgGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
			// Wider strokes stamp a square (edged) or circle (rounded) of lineWidth pixels at
			// every point between the two positions. Width 1 draws a plain one-pixel line.
			if (lineWidth > 1)
			{
				switch (lcm)
				{
					case var @case when @case == LanneTecPaint.LineCapMode.Edged:
						{
							PnPair = GetPointsInBetween(_lastPoint, _currentPoint);
							b = new System.Drawing.SolidBrush(lineColor);
							foreach (var pnt in PnPair)
							{
								var NormalizedPoint = pnt;
								NormalizedPoint = NormalizePoint(NormalizedPoint);
								// Rounding, not truncation, maps panel positions to pixels here;
								// at zoom 4 a normalized X of 10 gives Math.Round(2.5) = 2, as
								// .NET rounds halves to even.
								NormalizedPoint.X = (int)System.Math.Round(NormalizedPoint.X / (double)_zoomfactor);
								NormalizedPoint.Y = (int)System.Math.Round(NormalizedPoint.Y / (double)_zoomfactor);
								// The stamp is centred by subtracting half the width using integer
								// division: width 5 gives an offset of 2, so pixels x-2 to x+2 are
								// covered.
								_imgGraphics.FillRectangle(b, NormalizedPoint.X - System.Convert.ToInt32(lineWidth / 2), NormalizedPoint.Y - System.Convert.ToInt32(lineWidth / 2), lineWidth, lineWidth);
							}

							b = null;
							break;
						}

					case var case1 when case1 == LanneTecPaint.LineCapMode.Rounded:
						{
							PnPair = GetPointsInBetween(_lastPoint, _currentPoint);
							b = new System.Drawing.SolidBrush(lineColor);
							foreach (var pnt in PnPair)
							{
								var NormalizedPoint = pnt;
								NormalizedPoint = NormalizePoint(NormalizedPoint);
								NormalizedPoint.X = (int)System.Math.Round(NormalizedPoint.X / (double)_zoomfactor);
								NormalizedPoint.Y = (int)System.Math.Round(NormalizedPoint.Y / (double)_zoomfactor);
								_imgGraphics.FillEllipse(b, NormalizedPoint.X - System.Convert.ToInt32(lineWidth / 2), NormalizedPoint.Y - System.Convert.ToInt32(lineWidth / 2), lineWidth, lineWidth);
							}

							b = null;
							break;
						}
				}
			}
			else
			{
				var p1 = new System.Drawing.Pen(lineColor, 1);
				// For width 1 the fields themselves are replaced by their normalized values, and
				// the line ends use truncating integer division.
				_lastPoint = NormalizePoint(_lastPoint);
				_currentPoint = NormalizePoint(_currentPoint);
				_imgGraphics.DrawLine(p1, _lastPoint.X / _zoomfactor, _lastPoint.Y / _zoomfactor, _currentPoint.X / _zoomfactor, _currentPoint.Y / _zoomfactor);
				p1 = null;
			}

			pnlSymbol.Invalidate();
			System.Array.Clear(ShowPnt, 0, ShowPnt.Length);
			_changeFlag = true;
		}
		/// <summary>
		/// Builds a rectangle with non-negative size from two corners in any order. For p1 =
		/// (10,20) and p2 = (4,30) the difference is (-6,10), so X = 4, Y = 20, width 6 and height
		/// 10.
		/// </summary>
		private System.Drawing.Rectangle GetRectangleFromPoints(System.Drawing.Point p1, System.Drawing.Point p2)
		{
			var R1 = p2 - (System.Drawing.Size)p1;
			int X, Y;
			// If the difference is zero both points share that coordinate, so taking p2's value
			// gives the same result.
			if (R1.X > 0)
			{
				X = p1.X;
			}
			else
			{
				X = p2.X;
			}

			if (R1.Y > 0)
			{
				Y = p1.Y;
			}
			else
			{
				Y = p2.Y;
			}

			int W = System.Math.Abs(R1.X);
			int H = System.Math.Abs(R1.Y);
			return new System.Drawing.Rectangle(X, Y, W, H);
		}
		/// <summary>
		/// Draws an ellipse outline straight onto the desktop device context with a raster
		/// operation chosen by the background colour's brightness. Dark colours use mode 10 with a
		/// white background, light colours mode 7 with a black background.
		/// </summary>
		public void DrawReversibleEllipse(System.Drawing.Rectangle rectangle, System.Drawing.Color backColor, System.Windows.Forms.FrameStyle style)
		{
			int rop2;
			System.Drawing.Color lpBackColor;
			if (backColor.GetBrightness() < 0.5)
			{
				rop2 = 10;
				lpBackColor = System.Drawing.Color.White;
			}
			else
			{
				rop2 = 7;
				lpBackColor = System.Drawing.Color.Black;
			}

			var desktopWindow = ModApi.GetDesktopWindow();
			var HDC = ModApi.IntGetDCEx(new System.Runtime.InteropServices.HandleRef(null, desktopWindow), new System.Runtime.InteropServices.HandleRef(null, System.IntPtr.Zero), 1 | 1024 | 2);
			System.IntPtr constpen;
			unchecked
			{
				// The dashed frame style creates a 1-pixel pen with style 2; every other style
				// gets a 2-pixel pen with style 0.
				switch (style)
				{
					case System.Windows.Forms.FrameStyle.Dashed:
						{
							constpen = ModApi.IntCreatePen(2, 1, System.Drawing.ColorTranslator.ToWin32(backColor));
							break;
						}

					default:
						{
							constpen = ModApi.IntCreatePen(0, 2, System.Drawing.ColorTranslator.ToWin32(backColor));
							break;
						}
				}
			}

			int setRop = ModApi.SetROP2(new System.Runtime.InteropServices.HandleRef(null, HDC), rop2);
			// Stock object 5 is selected as brush so only the outline is drawn; the previous brush
			// and pen are kept for restoring.
			var oBrush = SelectObject(HDC, ModApi.GetStockObject(5));
			var oPen = SelectObject(HDC, constpen);
			ModApi.SetBkColor(new System.Runtime.InteropServices.HandleRef(null, HDC), System.Drawing.ColorTranslator.ToWin32(lpBackColor));
			ModApi.IntEllipse(new System.Runtime.InteropServices.HandleRef(null, HDC), rectangle.X, rectangle.Y, rectangle.Right, rectangle.Bottom);
			// The old raster mode and the original objects are restored before the pen is deleted,
			// because a GDI object should not be deleted while still selected into a DC.
			ModApi.SetROP2(new System.Runtime.InteropServices.HandleRef(null, HDC), setRop);
			SelectObject(HDC, oBrush);
			SelectObject(HDC, oPen);

			if (constpen != System.IntPtr.Zero)
			{
				DeleteObject(constpen);
			}

			// The desktop DC obtained above is released on every path through the method.
			ModApi.ReleaseDC(System.IntPtr.Zero, HDC);
		}
		/// <summary>
		/// Within a brush square of the given width, recolours pixels along the last segment of
		/// _pointList that exactly match oldcolor in all four ARGB channels. Nothing happens with
		/// fewer than two points.
		/// </summary>
		private void ReplaceColor(System.Drawing.Color oldcolor, System.Drawing.Color newColor, int width)
		{
			if (_pointList.Count >= 2)
			{
				System.Drawing.Point pnt1, pnt2;
				// Only when zoomed are the points normalized and scaled, with rounding. At zoom 1
				// the raw panel positions are used as pixel positions.
				if (_zoomfactor > 1)
				{
					pnt1 = NormalizePoint(_pointList[_pointList.Count - 1]);
					pnt2 = NormalizePoint(_pointList[_pointList.Count - 2]);
					pnt1.X = (int)System.Math.Round(pnt1.X / (double)_zoomfactor);
					pnt1.Y = (int)System.Math.Round(pnt1.Y / (double)_zoomfactor);
					pnt2.X = (int)System.Math.Round(pnt2.X / (double)_zoomfactor);
					pnt2.Y = (int)System.Math.Round(pnt2.Y / (double)_zoomfactor);
				}
				else
				{
					pnt1 = _pointList[_pointList.Count - 1];
					pnt2 = _pointList[_pointList.Count - 2];
				}
				System.Drawing.Point[] PnPair = GetPointsInBetween(pnt1, pnt2);
				foreach (var pnt in PnPair)
				{
					for (int i = 1; i <= width; i++)
					{
						for (int j = 1; j <= width; j++)
						{
							// The square starts just after centre minus half the width: width 3
							// gives (int)1.5 = 1, so x runs from pnt.X to pnt.X + 2.
							var x = pnt.X - (int)(width / (double)2) + i;
							var y = pnt.Y - (int)(width / (double)2) + j;
							// Pixels outside the bitmap are skipped, so a brush square near the
							// edge is clipped rather than throwing.
							if (x >= 0 && y >= 0 && x < _symbol.Width && y < _symbol.Height)
							{
								var col = ((System.Drawing.Bitmap)_symbol).GetPixel(x, y);
								if (col.A == oldcolor.A && col.R == oldcolor.R && col.G == oldcolor.G && col.B == oldcolor.B)
								{
									((System.Drawing.Bitmap)_symbol).SetPixel(x, y, newColor);
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Converts both ends to image pixels and draws a straight line. _changeFlag is set only
		/// when a line was actually drawn.
		/// </summary>
		private void DrawLine(int lineWidth, System.Drawing.Color lineColor, System.Drawing.Point p1, System.Drawing.Point p2)
		{
			System.Drawing.Pen p;
			switch (_zoomfactor)
			{
				// At zoom 1 the points are used unchanged, without NormalizePoint. Only factors
				// above 1 are scaled, and any factor below 1 draws nothing.
				case 1:
					p = new System.Drawing.Pen(lineColor, lineWidth);
					_imgGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
					_imgGraphics.DrawLine(p, p1, p2);
					pnlSymbol.Invalidate();
					_changeFlag = true;
					break;

				default:
					{
						if (_zoomfactor > 1)
						{
							p = new System.Drawing.Pen(lineColor, lineWidth);
							_imgGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
							var pnt1 = NormalizePoint(p1);
							var pnt2 = NormalizePoint(p2);
							pnt1.X = (int)System.Math.Round(pnt1.X / (double)_zoomfactor);
							pnt1.Y = (int)System.Math.Round(pnt1.Y / (double)_zoomfactor);
							pnt2.X = (int)System.Math.Round(pnt2.X / (double)_zoomfactor);
							pnt2.Y = (int)System.Math.Round(pnt2.Y / (double)_zoomfactor);
							_imgGraphics.DrawLine(p, pnt1, pnt2);
							pnlSymbol.Invalidate();
							_changeFlag = true;
						}

						break;
					}
			}
		}
		/// <summary>
		/// The parameter cg is not read; fill style comes from cmbTexture's selected index instead.
		/// </summary>
		private void DrawEllipse(int lineWidth, System.Drawing.Color primColor, System.Drawing.Color secColor, LanneTecPaint.PaintMode mode, LanneTecPaint.ColorGradient cg)
		{
			// The rectangle is built from normalized panel corners and then scaled with rounding,
			// e.g. a 30 by 18 drag at zoom 4 gives an 8 by 4 ellipse (7.5 and 4.5 both round to
			// even).
			System.Drawing.Rectangle RectFill = GetRectangleFromPoints(NormalizePoint(_startPoint), NormalizePoint(_endPoint));
			if (_zoomfactor > 1)
			{
				RectFill.X = (int)System.Math.Round(RectFill.X / (double)_zoomfactor);
				RectFill.Y = (int)System.Math.Round(RectFill.Y / (double)_zoomfactor);
				RectFill.Width = (int)System.Math.Round(RectFill.Width / (double)_zoomfactor);
				RectFill.Height = (int)System.Math.Round(RectFill.Height / (double)_zoomfactor);
			}

			// A drag that shrinks to zero width or height returns early, without a repaint and
			// without marking the symbol as changed.
			if (RectFill.Width <= 0 || RectFill.Height <= 0)
			{
				return;
			}

			System.Drawing.Drawing2D.LinearGradientBrush grBrush;
			System.Drawing.TextureBrush brush;
			switch (mode)
			{
				// Border-only draws just the primary-colour outline. When zoomed,
				// RefreshZoomedImage is called after drawing.
				case var case1 when case1 == LanneTecPaint.PaintMode.BorderOnly:
					{
						_imgGraphics.DrawEllipse(new System.Drawing.Pen(primColor, lineWidth), RectFill);
						if (_zoomfactor > 1)
							RefreshZoomedImage();
						break;
					}
				case var case2 when case2 == LanneTecPaint.PaintMode.BorderWithFilling:
					{
						var tmpCmbTextureSelIndex = cmbTexture.SelectedIndex;

						// Fill index 0 or no selection gives a solid secondary fill; indices 1 to
						// 4 give horizontal, vertical, forward and backward diagonal gradients
						// from the primary to the secondary colour.
						if (tmpCmbTextureSelIndex <= 0)
						{
							_imgGraphics.FillEllipse(new System.Drawing.SolidBrush(secColor), RectFill);
						}

						else if (tmpCmbTextureSelIndex == 1)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == 2)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == 3)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == 4)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == cmbTexture.Items.Count - 1)
						{
							// The last list entry fills with an image texture, used only if
							// cmbImageTexture's index lies within _ImageTextures and the file
							// exists; load or drawing errors are written to the error log and the
							// fill is skipped.
							if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1 && System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
							{
								try
								{
									var textImg = System.Drawing.Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
									brush = new System.Drawing.TextureBrush(textImg);
									_imgGraphics.FillEllipse(brush, RectFill);
									brush.Dispose();
									brush = null;
									textImg.Dispose();
									textImg = null;
								}
								catch (System.Exception excep)
								{
									Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(excep);
									var ex = excep;
									GlobalFile.WriteToErrorLog(ex.ToString());
									Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
								}
							}
						}

						else
						{
							System.Drawing.Drawing2D.HatchBrush hBrush;
							try
							{
								// Remaining indices map to hatch styles shifted by five, so index
								// 7 gives hatch style value 2; if the brush cannot be built, a
								// horizontal hatch is used instead.
								var tmpHatchStyle = (System.Drawing.Drawing2D.HatchStyle)(tmpCmbTextureSelIndex - 5);
								hBrush = new System.Drawing.Drawing2D.HatchBrush(tmpHatchStyle, primColor, secColor);
							}
							catch (System.Exception excep)
							{
								Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(excep);
								var ex = excep;
								hBrush = new System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Horizontal, primColor, secColor);
								Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
							}
							_imgGraphics.FillEllipse(hBrush, RectFill);
							hBrush.Dispose();
							hBrush = null;
						}
						// Border-with-filling draws the primary outline after the fill so the
						// border stays on top.
						_imgGraphics.DrawEllipse(new System.Drawing.Pen(primColor, lineWidth), RectFill);
						if (_zoomfactor > 1)
							RefreshZoomedImage();
						break;
					}
				// Full fill repeats the same fill choices as above but draws no outline.
				case var case3 when case3 == LanneTecPaint.PaintMode.FullFill:
					{
						var tmpCmbTextureSelIndex = cmbTexture.SelectedIndex;

						if (tmpCmbTextureSelIndex <= 0)
						{
							_imgGraphics.FillEllipse(new System.Drawing.SolidBrush(secColor), RectFill);
						}

						else if (tmpCmbTextureSelIndex == 1)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == 2)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == 3)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == 4)
						{
							grBrush = new System.Drawing.Drawing2D.LinearGradientBrush(RectFill, primColor, secColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
							_imgGraphics.FillEllipse(grBrush, RectFill);
							grBrush.Dispose();
							grBrush = null;
						}

						else if (tmpCmbTextureSelIndex == cmbTexture.Items.Count - 1)
						{
							if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1 && System.IO.File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
							{
								try
								{
									var textImg = System.Drawing.Image.FromFile(_ImageTextures[cmbImageTexture.SelectedIndex], true);
									brush = new System.Drawing.TextureBrush(textImg);
									_imgGraphics.FillEllipse(brush, RectFill);
									brush.Dispose();
									brush = null;
									textImg.Dispose();
									textImg = null;
								}
								catch (System.Exception excep)
								{
									Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(excep);
									var ex = excep;
									GlobalFile.WriteToErrorLog(ex.ToString());
									Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
								}
							}
						}

						else
						{
							System.Drawing.Drawing2D.HatchBrush hBrush;
							try
							{
								var tmpHatchStyle = (System.Drawing.Drawing2D.HatchStyle)(tmpCmbTextureSelIndex - 5);
								hBrush = new System.Drawing.Drawing2D.HatchBrush(tmpHatchStyle, primColor, secColor);
							}
							catch (System.Exception excep)
							{
								Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(excep);
								var ex = excep;
								hBrush = new System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Horizontal, primColor, secColor);
								Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
							}

							_imgGraphics.FillEllipse(hBrush, RectFill);
							hBrush.Dispose();
							hBrush = null;
						}

						if (_zoomfactor > 1)
							RefreshZoomedImage();

						break;
					}
			}

			// Every completed ellipse, whatever the mode, triggers a panel repaint and marks the
			// symbol as changed.
			pnlSymbol.Invalidate();
			_changeFlag = true;
		}
	}
}
