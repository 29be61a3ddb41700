using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ValvoTra
{
	// Polygon- und Auswahlabschluss des Symbol-Editors (wie im Malwerkzeug).
	public partial class frmSymbolEditor
	{
		private void SelectionMouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left) {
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
				_imgGraphics.DrawImage(_Selection.Image, _Selection.Left + pnlSymbol.HorizontalScroll.Value, _Selection.Top + pnlSymbol.VerticalScroll.Value, _Selection.Image.Width, _Selection.Image.Height);
				_changeFlag = true;
			}
			pnlSymbol.Controls.Remove(_Selection);
			_Selection.Dispose();
			_Selection = null;
			pnlSymbol.Cursor = _cursor;
			pnlSymbol.Invalidate();
		}

		public void finishPolygon()
		{
			if (_pointList != null && _pointList.Count > 2) {
				PreparePolygonImage();
				PushToUndoStack(_symbol);
				Point[] pts = Array.ConvertAll(_pointList.ToArray(), pt => { Point n = NormalizePoint(pt); return new Point(n.X / _zoomfactor, n.Y / _zoomfactor); });
				if (!rdbBorder.Checked) _imgGraphics.FillPolygon(new SolidBrush(lblSecondaryColor.BackColor), pts);
				if (!rdbFilling.Checked) _imgGraphics.DrawPolygon(new Pen(lblPrimaryColor.BackColor, Convert.ToInt32(nudLineWidth.Value)), pts);
				_changeFlag = true;
				pnlSymbol.Invalidate();
			}
			if (_pointList != null) _pointList.Clear();
		}
	}
}
