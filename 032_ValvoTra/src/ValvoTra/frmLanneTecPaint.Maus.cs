using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;
using PaintItem = ValvoTra.LanneTecPaint.PaintItem;

namespace ValvoTra
{
	// Maus-Handler des Malwerkzeugs, Polygon- und Auswahlabschluss, Laden der Einstellungen.
	public partial class frmLanneTecPaint : DockContent
	{
		private System.Windows.Forms.ToolStripMenuItem _CopyToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem _CutToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem _DeleteToolStripMenuItem1;
		private System.Windows.Forms.PictureBox picBild = new System.Windows.Forms.PictureBox();
		private System.Windows.Forms.Panel pnlTools = new System.Windows.Forms.Panel();

		/// <summary>
		/// The three picture-box handlers only forward to the Draw_* methods, so all tool logic
		/// lives in one place.
		/// </summary>
		private void picBild_MouseDown(object sender, MouseEventArgs e) { Draw_MouseDown(sender, e); }
		private void picBild_MouseMove(object sender, MouseEventArgs e) { Draw_MouseMove(sender, e); }
		private void picBild_MouseUp(object sender, MouseEventArgs e) { Draw_MouseUp(sender, e); }

		/// <summary>
		/// Clicking a gradient option while the polygon tool is active finishes the pending polygon
		/// with the points collected so far.
		/// </summary>
		private void rdbGradientStyle_Click(object sender, EventArgs e)
		{
			if (_selectedTool == PaintItem.Polygon) {
				finishPolygon();
			}
		}

		/// <summary>
		/// The first checked option wins, with Filling tested before BorderFilling; if neither is
		/// checked the mode falls back to BorderOnly.
		/// </summary>
		private LanneTecPaint.PaintMode GetPaintMode()
		{
			if (rdbFilling.Checked) return LanneTecPaint.PaintMode.FullFill;
			if (rdbBorderFilling.Checked) return LanneTecPaint.PaintMode.BorderWithFilling;
			return LanneTecPaint.PaintMode.BorderOnly;
		}

		/// <summary>
		/// The first checked direction wins; with no direction checked, None is returned.
		/// </summary>
		private LanneTecPaint.ColorGradient GetColorGradient()
		{
			if (rdbGradientHorizontal.Checked) return LanneTecPaint.ColorGradient.Horizontal;
			if (rdbGradientVertical.Checked) return LanneTecPaint.ColorGradient.Vertical;
			if (rdbGradientDiagonal1.Checked) return LanneTecPaint.ColorGradient.DiagonalForward;
			if (rdbGradientDiagonal2.Checked) return LanneTecPaint.ColorGradient.DiagonalBackward;
			return LanneTecPaint.ColorGradient.None;
		}

		/// <summary>
		/// Stores the press position in all four tracking points, picks the colour by mouse button
		/// (right uses secondary, otherwise primary) and converts the position to bitmap
		/// coordinates for the pixel tools.
		/// </summary>
		private void Draw_MouseDown(object sender, MouseEventArgs e)
		{
			if (_pic == null) return;
			_MouseDown = true;
			_startPoint = e.Location;
			_endPoint = e.Location;
			_lastPoint = e.Location;
			_currentPoint = e.Location;
			Color c = (e.Button == MouseButtons.Right) ? lblSecondaryColor.BackColor : lblPrimaryColor.BackColor;
			Point p = NormalizePoint(e.Location);
			// Integer division by the zoom factor maps display to bitmap pixels, e.g. normalised
			// (11,7) at zoom 2 becomes (5,3).
			p = new Point(p.X / _zoomfactor, p.Y / _zoomfactor);
			switch (_selectedTool) {
				case PaintItem.Pen:
					PushToUndoStack(_pic.MyPicture.Image);
					_pointList = new List<Point> { e.Location };
					SetSinglePointPen(e.Button, e.X, e.Y);
					break;
				case PaintItem.Rubber:
					PushToUndoStack(_pic.MyPicture.Image);
					_pointList = new List<Point> { e.Location };
					SetSinglePointRubber(e.Button, e.X, e.Y);
					break;
				// These shapes save the undo state here but are drawn only on mouse up, from
				// _startPoint to the release point.
				case PaintItem.Line:
				case PaintItem.Rectangle:
				case PaintItem.Ellipse:
					PushToUndoStack(_pic.MyPicture.Image);
					break;
				case PaintItem.Polygon:
					// Die Ecken werden als Linien gezeichnet; finishPolygon stellt das Bild davor
					// wieder her und zeichnet das fertige Polygon.
					if (_pointList == null || _pointList.Count == 0) {
						PushToUndoStack(_pic.MyPicture.Image);
						_pointList = new List<Point> { e.Location };
					} else {
						DrawLine(Convert.ToInt32(nudLineWidth.Value), lblPrimaryColor.BackColor, _pointList[_pointList.Count - 1], e.Location);
						_pointList.Add(e.Location);
					}
					break;
				case PaintItem.Bucket: {
					PushToUndoStack(_pic.MyPicture.Image);
					Bitmap bmp = (Bitmap)_pic.MyPicture.Image;
					// FloodFill takes the bitmap by ref and may hand back a different object, so
					// the image is reassigned and _imgGraphics recreated; otherwise later drawing
					// could target the old bitmap.
					FloodFill(ref bmp, c, p);
					_pic.MyPicture.Image = bmp;
					_imgGraphics = Graphics.FromImage(_pic.MyPicture.Image);
					SetChanged();
					break;
				}
				case PaintItem.ReplaceColor:
					PushToUndoStack(_pic.MyPicture.Image);
					ExchangeColor(_pic.MyPicture.Image, p, c);
					SetChanged();
					break;
				case PaintItem.Pipette:
					// The bounds check keeps GetPixel from throwing when the click lies outside
					// the bitmap, e.g. in the empty area of a scrolled or zoomed view.
					if (p.X >= 0 && p.Y >= 0 && p.X < _pic.MyPicture.Image.Width && p.Y < _pic.MyPicture.Image.Height) {
						Color picked = ((Bitmap)_pic.MyPicture.Image).GetPixel(p.X, p.Y);
						if (e.Button == MouseButtons.Right) lblSecondaryColor.BackColor = picked; else lblPrimaryColor.BackColor = picked;
					}
					break;
				case PaintItem.RectangleSelect:
				case PaintItem.FreeHandSelect:
					// An existing selection is first drawn back into the image, so starting a new
					// selection commits the old one.
					if (_Selection != null) EndSelectionMode(true);
					_pointList = new List<Point> { e.Location };
					break;
			}
		}

		private void Draw_MouseMove(object sender, MouseEventArgs e)
		{
			if (_pic == null) return;
			// Cursor info is updated on every move, even with no button pressed; drawing below
			// only happens between MouseDown and MouseUp.
			SetCursorInfo(_startPoint, e.Location, e.Button);
			if (!_MouseDown) return;
			// Shifting current to last gives the drawing calls the segment just travelled.
			_lastPoint = _currentPoint;
			_currentPoint = e.Location;
			_endPoint = e.Location;
			switch (_selectedTool) {
				case PaintItem.Pen:
					_pointList.Add(e.Location);
					DrawFreeHand(Convert.ToInt32(nudLineWidth.Value), (e.Button == MouseButtons.Right) ? lblSecondaryColor.BackColor : lblPrimaryColor.BackColor, LanneTecPaint.LineCapMode.Rounded);
					break;
				case PaintItem.Rubber:
					_pointList.Add(e.Location);
					// The rubber always paints with the secondary colour and edged caps, whichever
					// button is held.
					DrawFreeHand(Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor, LanneTecPaint.LineCapMode.Edged);
					break;
				case PaintItem.FreeHandSelect:
					// Freehand selection only collects points here; the selection is built on
					// mouse up.
					_pointList.Add(e.Location);
					break;
			}
		}

		private void Draw_MouseUp(object sender, MouseEventArgs e)
		{
			// Ignores a release with no matching press on the picture, so no shape is drawn twice.
			if (_pic == null || !_MouseDown) return;
			_MouseDown = false;
			_endPoint = e.Location;
			int width = Convert.ToInt32(nudLineWidth.Value);
			switch (_selectedTool) {
				case PaintItem.Line:
					DrawLine(width, (e.Button == MouseButtons.Right) ? lblSecondaryColor.BackColor : lblPrimaryColor.BackColor, _startPoint, _endPoint);
					break;
				case PaintItem.Rectangle:
					// Rectangle and ellipse always take the primary colour for the border and the
					// secondary for the filling, independent of the mouse button.
					DrawRectangle(width, lblPrimaryColor.BackColor, lblSecondaryColor.BackColor, GetPaintMode(), GetColorGradient());
					SetChanged();
					break;
				case PaintItem.Ellipse:
					DrawEllipse(width, lblPrimaryColor.BackColor, lblSecondaryColor.BackColor, GetPaintMode(), GetColorGradient());
					SetChanged();
					break;
				case PaintItem.RectangleSelect:
					CreateSelection(GetRectangleFromPoints(_startPoint, _endPoint), null);
					break;
				case PaintItem.FreeHandSelect:
					// More than two points are needed for the outline to enclose an area.
					if (_pointList.Count > 2) CreateSelection(GetRectangleFromPolygon(_pointList), _pointList.ToArray());
					break;
			}
		}

		private void SetChanged()
		{
			_pic.MyPicture.Invalidate(false);
			// The zoomed view is rebuilt only when zoom is above 1; at zoom 1 the invalidate alone
			// shows the change.
			if (_zoomfactor > 1) RefreshZoomedImage();
			_changeFlag = true;
			GlobalFile.SetChangeFlag(true);
		}

		// Hebt den Bereich (Bildpunkte der Anzeige) als verschiebbare Auswahl aus dem Bild.
		private void CreateSelection(Rectangle rect, Point[] umriss)
		{
			Rectangle src = new Rectangle(NormalizePoint(rect.Location), rect.Size);
			// Clips the area to the bitmap; e.g. a 20x20 area at (90,70) on a 100x80 image shrinks
			// to 10x10, and an area fully outside ends up empty and creates no selection.
			src.Intersect(new Rectangle(0, 0, _pic.MyPicture.Image.Width, _pic.MyPicture.Image.Height));
			if (src.Width < 1 || src.Height < 1) return;
			_Selection = new PictureBox();
			_Selection.Image = ((Bitmap)_pic.MyPicture.Image).Clone(src, _pic.MyPicture.Image.PixelFormat);
			_Selection.BorderStyle = BorderStyle.None;
			// The control sits in the scroll panel's client area, so the current scroll offsets
			// are subtracted from the image position.
			_Selection.SetBounds(src.X - _pic.ScrollPanel.HorizontalScroll.Value, src.Y - _pic.ScrollPanel.VerticalScroll.Value, src.Width, src.Height);
			if (umriss != null) {
				GraphicsPath gp = new GraphicsPath();
				// Outline points are shifted relative to the clipped area's origin, so the region
				// matches the cloned image and clips the control to the freehand shape.
				gp.AddPolygon(Array.ConvertAll(umriss, pt => new Point(NormalizePoint(pt).X - src.X, NormalizePoint(pt).Y - src.Y)));
				_Selection.Region = new Region(gp);
			}
			// The starting position is kept so EndSelectionMode can skip redrawing a selection
			// that was never moved.
			_SelectionX = _Selection.Left;
			_SelectionY = _Selection.Top;
			_Selection.MouseEnter += SelectionMouseEnter;
			_Selection.MouseMove += MoveSelection;
			_Selection.MouseDown += SelectionMouseDown;
			_Selection.MouseUp += SelectionMouseUp;
			_Selection.Paint += PaintSelectionWithBorder;
			_FirstSelectionMove = true;
			_pic.ScrollPanel.Controls.Add(_Selection);
			_Selection.BringToFront();
			// tmrSelection runs while the selection exists; SelectionMouseDown and
			// EndSelectionMode stop it.
			tmrSelection.Enabled = true;
		}

		private void SelectionMouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left) {
				// The offset between the selection's corner and the screen cursor lets a later
				// move keep the point where the selection was grabbed.
				_offset = new Point(_Selection.Left - Cursor.Position.X, _Selection.Top - Cursor.Position.Y);
				_selectionMouseDown = true;
				tmrSelection.Enabled = false;
				// The tool is switched to MoveSelection only for the UpdateSelection call and then
				// restored, so the user's chosen tool stays active.
				PaintItem tool = _selectedTool;
				_selectedTool = PaintItem.MoveSelection;
				UpdateSelection();
				_selectedTool = tool;
			}
		}

		private void PaintSelectionWithBorder(object sender, PaintEventArgs e)
		{
			Control c = (Control)sender;
			using (Pen p = new Pen(Color.Black)) {
				p.DashStyle = DashStyle.Dash;
				// The dash offset is taken modulo 8, so it cycles through a fixed range as
				// _dashoffset grows.
				p.DashOffset = (float)(_dashoffset % 8);
				// A solid white frame under the black dashes keeps the border visible on dark and
				// light pixels; width and height minus one keep it inside the control.
				e.Graphics.DrawRectangle(Pens.White, 0, 0, c.Width - 1, c.Height - 1);
				e.Graphics.DrawRectangle(p, 0, 0, c.Width - 1, c.Height - 1);
			}
		}

		public void CopySelectionToClipBoard()
		{
			if (_Selection != null && _Selection.Image != null) {
				Clipboard.SetImage(_Selection.Image);
			}
		}

		public void DeleteSelection()
		{
			if (_Selection != null) {
				PaintItem tool = _selectedTool;
				_selectedTool = PaintItem.MoveSelection;
				UpdateSelection();
				_selectedTool = tool;
				EndSelectionMode(false);
				SetChanged();
			}
		}

		/// <summary>
		/// Mit DrawSelection true wird die Auswahl an ihrer Stelle ins Bild gezeichnet, sonst nur entfernt.
		/// </summary>
		public void EndSelectionMode(bool DrawSelection = false)
		{
			if (_Selection == null) return;
			tmrSelection.Enabled = false;
			// Draws only when asked, when there is an image, and when the selection is not still
			// at its starting place with _FirstSelectionMove set.
			if (DrawSelection && _Selection.Image != null && !(_FirstSelectionMove && _Selection.Left == _SelectionX && _Selection.Top == _SelectionY)) {
				// Adding the scroll offsets turns the control's panel position back into bitmap
				// coordinates, the reverse of CreateSelection.
				Point ziel = new Point(_Selection.Left + _pic.ScrollPanel.HorizontalScroll.Value, _Selection.Top + _pic.ScrollPanel.VerticalScroll.Value);
				if (_Selection.Region != null) {
					// Translating to the target lets the region, defined relative to the
					// selection's origin, clip the image at 0,0; clip and transform are reset
					// afterwards so later drawing on _imgGraphics is not shifted or clipped.
					_imgGraphics.TranslateTransform(ziel.X, ziel.Y);
					_imgGraphics.SetClip(_Selection.Region, CombineMode.Replace);
					_imgGraphics.DrawImage(_Selection.Image, 0, 0, _Selection.Image.Width, _Selection.Image.Height);
					_imgGraphics.ResetClip();
					_imgGraphics.ResetTransform();
				} else {
					_imgGraphics.DrawImage(_Selection.Image, ziel.X, ziel.Y, _Selection.Image.Width, _Selection.Image.Height);
				}
				SetChanged();
			}
			// The control is removed and disposed in every case, whether or not it was drawn into
			// the image.
			_pic.ScrollPanel.Controls.Remove(_Selection);
			_Selection.Dispose();
			_Selection = null;
			_pic.Cursor = _cursor;
			_pic.MyPicture.Invalidate(false);
		}

		public void finishPolygon()
		{
			// Needs at least three vertices; the list is cleared in any case, so the next click
			// starts a new polygon.
			if (_pointList != null && _pointList.Count > 2 && _pic != null) {
				// Die Hilfslinien verschwinden mit dem Bild vor dem Polygon.
				PreparePolygonImage();
				PushToUndoStack(_pic.MyPicture.Image);
				// Vertices are mapped to bitmap pixels the same way as the click point in
				// Draw_MouseDown.
				Point[] pts = Array.ConvertAll(_pointList.ToArray(), pt => { Point n = NormalizePoint(pt); return new Point(n.X / _zoomfactor, n.Y / _zoomfactor); });
				LanneTecPaint.PaintMode mode = GetPaintMode();
				// The fill is drawn before the outline so the border stays on top; FullFill only
				// fills, BorderOnly only outlines, and BorderWithFilling does both.
				if (mode != LanneTecPaint.PaintMode.BorderOnly) {
					_imgGraphics.FillPolygon(new SolidBrush(lblSecondaryColor.BackColor), pts);
				}
				if (mode != LanneTecPaint.PaintMode.FullFill) {
					_imgGraphics.DrawPolygon(new Pen(lblPrimaryColor.BackColor, Convert.ToInt32(nudLineWidth.Value)), pts);
				}
				SetChanged();
			}
			if (_pointList != null) _pointList.Clear();
		}

		public void QuitPolygon()
		{
			// With more than one point, preview edges were drawn; the image is restored without
			// adding a polygon.
			if (_pointList != null && _pointList.Count > 1) {
				PreparePolygonImage();
				_pic.MyPicture.Invalidate(false);
			}
			if (_pointList != null) _pointList.Clear();
		}

		/// <summary>
		/// Liest, was SaveSettings in VSettings.xml schreibt.
		/// </summary>
		public void LoadSettings()
		{
			string file = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
			try {
				if (!File.Exists(file)) return;
				XmlDocument xDoc = new XmlDocument();
				xDoc.Load(file);
				XmlNode xV = xDoc["ValvoTra_Settings"]?["LanneTecPaintSettings"];
				if (xV == null) return;
				// Colours are stored as ARGB integers.
				if (xV["PrimaryColor"] != null) lblPrimaryColor.BackColor = Color.FromArgb(Conversions.ToInteger(xV["PrimaryColor"].InnerText));
				if (xV["SecondaryColor"] != null) lblSecondaryColor.BackColor = Color.FromArgb(Conversions.ToInteger(xV["SecondaryColor"].InnerText));
				// Enum values are parsed by name.
				if (xV["ControlAlignment"] != null) _controlAlignment = (LanneTecPaint.ControlAlignment)Enum.Parse(typeof(LanneTecPaint.ControlAlignment), xV["ControlAlignment"].InnerText);
				if (xV["FloatLocation"] != null) {
					// The location is stored as "x;y", e.g. "120;45" gives (120,45).
					string[] xy = xV["FloatLocation"].InnerText.Split(';');
					_floatLocation = new Point(Conversions.ToInteger(xy[0]), Conversions.ToInteger(xy[1]));
				}
				if (xV["LastDockState"] != null) _lastDockState = (DockState)Enum.Parse(typeof(DockState), xV["LastDockState"].InnerText);
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}
	}
}
