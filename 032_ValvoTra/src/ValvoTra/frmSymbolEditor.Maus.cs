/*
 * Mouse input on the symbol panel becomes edits to the symbol bitmap, and this part also closes
 * polygons and floating selections. Each mouse-down records the press position in _startPoint,
 * _endPoint, _lastPoint and _currentPoint, picks a colour by button and acts on the selected tool.
 * Most tools push an undo snapshot first. Mouse-move extends pen and rubber strokes. Mouse-up
 * commits lines, rectangles and ellipses. finishPolygon turns the points collected in _pointList
 * into a filled and/or outlined polygon. EndSelectionMode either stamps a floating selection
 * control onto the image or discards it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using PaintItem = ValvoTra.LanneTecPaint.PaintItem;

namespace ValvoTra
{
	// Maus-Handler der Zeichenfläche, Polygon- und Auswahlabschluss des Symbol-Editors (wie im Malwerkzeug).
	public partial class frmSymbolEditor
	{
		/// <summary>
		/// Maps the three border/fill radio buttons to a paint mode, checking the fill-only button
		/// first; if neither fill button is checked the result is border only.
		/// </summary>
		private LanneTecPaint.PaintMode GetPaintMode()
		{
			if (rdbFilling.Checked) return LanneTecPaint.PaintMode.FullFill;
			if (rdbBorderFilling.Checked) return LanneTecPaint.PaintMode.BorderWithFilling;
			return LanneTecPaint.PaintMode.BorderOnly;
		}

		private void pnlSymbol_MouseDown(object sender, MouseEventArgs e)
		{
			if (_symbol == null) return;
			_MouseDown = true;
			_startPoint = e.Location;
			_endPoint = e.Location;
			_lastPoint = e.Location;
			_currentPoint = e.Location;
			// The right button paints with the secondary colour and the left button (or any other)
			// with the primary one.
			Color c = (e.Button == MouseButtons.Right) ? lblSecondaryColor.BackColor : lblPrimaryColor.BackColor;
			// p is the pixel under the cursor in image coordinates: NormalizePoint adjusts the
			// panel position, then integer division undoes the zoom, e.g. 37 at zoom 4 gives pixel
			// 9.
			Point p = NormalizePoint(e.Location);
			p = new Point(p.X / _zoomfactor, p.Y / _zoomfactor);
			switch (_selectedTool) {
				case PaintItem.Pen:
					PushToUndoStack(_symbol);
					// A new stroke starts with the press point, so the mouse-move handler can join
					// each later point to the previous one.
					_pointList = new List<Point> { e.Location };
					SetSinglePointPen(e.Button, e.X, e.Y);
					break;
				case PaintItem.Rubber:
					PushToUndoStack(_symbol);
					_pointList = new List<Point> { e.Location };
					SetSinglePointRubber(e.Button, e.X, e.Y);
					break;
				case PaintItem.Line:
				case PaintItem.Rectangle:
				case PaintItem.Ellipse:
					PushToUndoStack(_symbol);
					break;
				case PaintItem.Polygon:
					// The first click of a polygon snapshots the image for undo; each later click
					// draws a preview segment from the previous vertex, always in the primary
					// colour.
					if (_pointList.Count == 0) {
						PushToUndoStack(_symbol);
						_pointList.Add(e.Location);
					} else {
						DrawLine(Convert.ToInt32(nudLineWidth.Value), lblPrimaryColor.BackColor, _pointList[_pointList.Count - 1], e.Location);
						_pointList.Add(e.Location);
					}
					break;
				case PaintItem.Bucket: {
					PushToUndoStack(_symbol);
					// Flood fill and colour replacement act at once on the pixel under the cursor
					// and need no mouse-up step.
					Bitmap bmp = (Bitmap)_symbol;
					FloodFill(ref bmp, c, p);
					_changeFlag = true;
					break;
				}
				case PaintItem.ReplaceColor:
					PushToUndoStack(_symbol);
					ExchangeColor(_symbol, p, c);
					_changeFlag = true;
					break;
				case PaintItem.Pipette:
					// The pipette only reads a pixel inside the bitmap, so a click outside the
					// symbol leaves both colours unchanged.
					if (p.X >= 0 && p.Y >= 0 && p.X < _symbol.Width && p.Y < _symbol.Height) {
						Color picked = ((Bitmap)_symbol).GetPixel(p.X, p.Y);
						if (e.Button == MouseButtons.Right) lblSecondaryColor.BackColor = picked; else lblPrimaryColor.BackColor = picked;
					}
					break;
			}
			pnlSymbol.Invalidate();
		}

		private void pnlSymbol_MouseMove(object sender, MouseEventArgs e)
		{
			// Cursor information is updated even without a pressed button; only drawing is limited
			// to drags.
			SetCursorInfo(_startPoint, e.Location, e.Button);
			if (!_MouseDown) return;
			_lastPoint = _currentPoint;
			_currentPoint = e.Location;
			_endPoint = e.Location;
			// _lastPoint and _currentPoint were shifted just above, so DrawFreeHand paints only
			// the newest segment. The rubber always paints the secondary colour with square caps.
			if (_selectedTool == PaintItem.Pen || _selectedTool == PaintItem.Rubber) {
				_pointList.Add(e.Location);
				if (_selectedTool == PaintItem.Pen)
					DrawFreeHand(Convert.ToInt32(nudLineWidth.Value), (e.Button == MouseButtons.Right) ? lblSecondaryColor.BackColor : lblPrimaryColor.BackColor, LanneTecPaint.LineCapMode.Rounded);
				else
					DrawFreeHand(Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor, LanneTecPaint.LineCapMode.Edged);
			}
		}

		private void pnlSymbol_MouseUp(object sender, MouseEventArgs e)
		{
			// A release without a matching press on this panel is ignored.
			if (!_MouseDown) return;
			_MouseDown = false;
			_endPoint = e.Location;
			int width = Convert.ToInt32(nudLineWidth.Value);
			switch (_selectedTool) {
				case PaintItem.Line:
					// Shapes are drawn only on release, from the press point to the release point;
					// the undo snapshot was already taken on mouse-down.
					DrawLine(width, (e.Button == MouseButtons.Right) ? lblSecondaryColor.BackColor : lblPrimaryColor.BackColor, _startPoint, _endPoint);
					break;
				case PaintItem.Rectangle:
					DrawRectangle(width, lblPrimaryColor.BackColor, lblSecondaryColor.BackColor, GetPaintMode(), LanneTecPaint.ColorGradient.None);
					_changeFlag = true;
					break;
				case PaintItem.Ellipse:
					DrawEllipse(width, lblPrimaryColor.BackColor, lblSecondaryColor.BackColor, GetPaintMode(), LanneTecPaint.ColorGradient.None);
					_changeFlag = true;
					break;
			}
			pnlSymbol.Invalidate();
		}

		private void SelectionMouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left) {
				// Stores the distance from the selection's top-left corner to the screen cursor
				// position so later moves can keep the grab point under the cursor.
				_offset = new Point(_Selection.Left - Cursor.Position.X, _Selection.Top - Cursor.Position.Y);
				_selectionMouseDown = true;
				tmrSelection.Enabled = false;
				UpdateSelection();
			}
		}

		private void PaintSelectionWithBorder(object sender, PaintEventArgs e)
		{
			Control c = (Control)sender;
			using (Pen p = new Pen(Color.Black)) {
				p.DashStyle = DashStyle.Dash;
				p.DashOffset = (float)(_dashoffset % 8);
				// A solid white frame is drawn first and a black dashed frame over it, so the
				// border shows on any background; shifting _dashoffset modulo 8 moves the dashes.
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
				UpdateSelection();
				// Passing false removes the selection without drawing it back into the symbol.
				EndSelectionMode(false);
				_changeFlag = true;
			}
		}

		/// <summary>
		/// Mit DrawSelection true wird die Auswahl an ihrer Stelle ins Symbol gezeichnet, sonst nur entfernt.
		/// </summary>
		public void EndSelectionMode(bool DrawSelection = false)
		{
			if (_Selection == null) return;
			tmrSelection.Enabled = false;
			if (DrawSelection && _Selection.Image != null) {
				// The selection's Left and Top are relative to the visible panel area, so the
				// scroll positions are added to place it in the image.
				_imgGraphics.DrawImage(_Selection.Image, _Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value, _Selection.Image.Width, _Selection.Image.Height);
				_changeFlag = true;
			}
			pnlSymbol.Controls.Remove(_Selection);
			// The control is removed from the panel before being disposed, and the field is
			// cleared so later calls return at the top guard.
			_Selection.Dispose();
			_Selection = null;
			pnlSymbol.Cursor = _cursor;
			pnlSymbol.Invalidate();
		}

		public void finishPolygon()
		{
			// A polygon needs at least three vertices; with fewer, nothing is drawn but the points
			// are still discarded below.
			if (_pointList != null && _pointList.Count > 2) {
				PreparePolygonImage();
				PushToUndoStack(_symbol);
				// Vertices are stored in panel coordinates and are converted here the same way as
				// on mouse-down.
				Point[] pts = Array.ConvertAll(_pointList.ToArray(), pt => { Point n = NormalizePoint(pt); return new Point(n.X / _zoomfactor, n.Y / _zoomfactor); });
				// Fill uses the secondary colour unless border-only is chosen; the outline uses
				// the primary colour unless fill-only is chosen.
				if (!rdbBorder.Checked) _imgGraphics.FillPolygon(new SolidBrush(lblSecondaryColor.BackColor), pts);
				if (!rdbFilling.Checked) _imgGraphics.DrawPolygon(new Pen(lblPrimaryColor.BackColor, Convert.ToInt32(nudLineWidth.Value)), pts);
				_changeFlag = true;
				pnlSymbol.Invalidate();
			}
			// The list is emptied in every case, so the next polygon click starts a new shape and
			// pushes a fresh undo snapshot.
			if (_pointList != null) _pointList.Clear();
		}
	}
}
