/*
 * Switches the paint window between its drawing, filling, picking, text, import and selection
 * tools, builds the cursors those tools use, and wires up the colour palette labels. Each tool
 * button handler runs the same sequence: uncheck every non-zoom button, commit any open polygon,
 * selection or text, and swap per-tool settings from the outgoing tool to the incoming one. It
 * then records the new tool in _selectedTool, and usually in _lastSelectedTool, sets _cursor, and
 * enables only the option groups that tool uses. SelectLastTool replays the remembered tool
 * through PerformClick, so the same handler logic runs again, and then pushes _cursor onto the
 * picture box and, when zoomed, the zoomed view. Cursors are either drawn at runtime from small
 * bitmaps or loaded from .cur files under GlobalFile.SysPath.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using static System.Drawing.Color;
using PaintItem = ValvoTra.LanneTecPaint.PaintItem;

namespace ValvoTra
{
	public partial class frmLanneTecPaint : DockContent
	{
		#region Events

		/// <summary>
		/// Rectangle tool: keeps pen size, border/filling and gradient options available and hides
		/// the font options.
		/// </summary>
		private void tlbRectangle_Click(object sender, EventArgs e)
		{
			//reset all tools first
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				// The non-short-circuiting & evaluates both operands for every item; buttons whose
				// name starts with tlbZoom are left alone, so the zoom state survives a tool
				// change.
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			// Saving runs while _selectedTool still holds the outgoing tool, so its settings are
			// stored under the right key before the field is overwritten below; reselecting the
			// same tool skips both save and load.
			if (_selectedTool != PaintItem.Rectangle) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.Rectangle);
			}

			// Still tests the outgoing tool, so leaving Text switches text mode off after
			// EndTextMode has committed any typed text.
			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbRectangle.Checked = true;
			_selectedTool = PaintItem.Rectangle;
			// _lastSelectedTool is what SelectLastTool replays later, so only tools that should be
			// restorable update it.
			_lastSelectedTool = PaintItem.Rectangle;
			// A fresh cross cursor is built on every selection.
			_cursor = GetCrossCursor();

			if (grpPenSize.Enabled == false)
				grpPenSize.Enabled = true;
			if (grpBorderFilling.Enabled == false)
				grpBorderFilling.Enabled = true;
			if (grpColorGradient.Enabled == false)
				grpColorGradient.Enabled = true;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Ellipse tool: same sequence and option groups as the rectangle tool.
		/// </summary>
		private void tlbEllipse_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.Ellipse) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.Ellipse);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbEllipse.Checked = true;
			_selectedTool = PaintItem.Ellipse;
			_lastSelectedTool = PaintItem.Ellipse;
			_cursor = GetCrossCursor();

			if (grpPenSize.Enabled == false)
				grpPenSize.Enabled = true;
			if (grpBorderFilling.Enabled == false)
				grpBorderFilling.Enabled = true;
			if (grpColorGradient.Enabled == false)
				grpColorGradient.Enabled = true;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Polygon tool: clicking it while a polygon is already active still calls finishPolygon
		/// first, so the open polygon is committed and a new one can start.
		/// </summary>
		private void tlbPolygon_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.Polygon) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.Polygon);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbPolygon.Checked = true;
			_selectedTool = PaintItem.Polygon;
			_lastSelectedTool = PaintItem.Polygon;
			_cursor = GetCrossCursor();

			if (grpPenSize.Enabled == false)
				grpPenSize.Enabled = true;
			if (grpBorderFilling.Enabled == false)
				grpBorderFilling.Enabled = true;
			if (grpColorGradient.Enabled == false)
				grpColorGradient.Enabled = true;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Bucket tool: fills use colours and gradient only, so pen size and border/filling are
		/// disabled.
		/// </summary>
		private void tlbBucket_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.Bucket) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.Bucket);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbBucket.Checked = true;
			_selectedTool = PaintItem.Bucket;
			_lastSelectedTool = PaintItem.Bucket;
			var ptr = ModApi.LoadCursorFromFile(Path.Combine(GlobalFile.SysPath, @"Cursors\LanneTecPaint_Farbfüller.cur"));
			// A zero handle means the cursor file could not be loaded; _cursor then keeps whatever
			// cursor the previous tool set.
			if (ptr != IntPtr.Zero) {
				_cursor = new Cursor(ptr);
			}

			if (grpPenSize.Enabled)
				grpPenSize.Enabled = false;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled == false)
				grpColorGradient.Enabled = true;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Replace-colour tool: uses the same cursor file and the same option groups as the bucket.
		/// </summary>
		private void tlbReplaceColor_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.ReplaceColor) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.ReplaceColor);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbReplaceColor.Checked = true;
			_selectedTool = PaintItem.ReplaceColor;
			_lastSelectedTool = PaintItem.ReplaceColor;
			var ptr = ModApi.LoadCursorFromFile(Path.Combine(GlobalFile.SysPath, @"Cursors\LanneTecPaint_Farbfüller.cur"));
			if (ptr != IntPtr.Zero) {
				_cursor = new Cursor(ptr);
			}

			if (grpPenSize.Enabled)
				grpPenSize.Enabled = false;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled == false)
				grpColorGradient.Enabled = true;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Pipette tool: every option group is disabled because picking a colour needs no drawing
		/// settings.
		/// </summary>
		private void tlbPipette_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.Pipette) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.Pipette);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbPipette.Checked = true;
			// _lastSelectedTool is deliberately not updated, so SelectLastTool can return to the
			// drawing tool that was active before the colour was picked.
			_selectedTool = PaintItem.Pipette;
			var ptr = ModApi.LoadCursorFromFile(Path.Combine(GlobalFile.SysPath, @"Cursors\LanneTecPaint_Pipette.cur"));
			if (ptr != IntPtr.Zero) {
				_cursor = new Cursor(ptr);
			}

			if (grpPenSize.Enabled)
				grpPenSize.Enabled = false;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled)
				grpColorGradient.Enabled = false;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Rubber tool: only the pen size group stays enabled, since the nudLineWidth value sets
		/// the eraser size.
		/// </summary>
		private void tlbRubber_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.Rubber) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.Rubber);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbRubber.Checked = true;
			_selectedTool = PaintItem.Rubber;
			_lastSelectedTool = PaintItem.Rubber;
			// The cursor is sized from the line width and filled with the secondary colour,
			// matching how large the rubber will be on screen.
			_cursor = GetRubberCursor(Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor);

			if (grpPenSize.Enabled == false)
				grpPenSize.Enabled = true;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled)
				grpColorGradient.Enabled = false;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Text tool: enables pen size, gradient and font options and shows an I-beam cursor.
		/// </summary>
		private void tlbText_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			// Text mode is switched on before the Text settings are loaded, unlike the other
			// tools, which only switch it off when leaving Text.
			if (_selectedTool != PaintItem.Text) {
				SavePaintingToolSettings(_selectedTool);
				SetTextMode(true);
				LoadPaintingToolSettings(PaintItem.Text);
			}

			// The font handlers are detached and reattached on every click, including when Text is
			// already the active tool.
			RemoveFontHandlers();
			AddFontHandlers();

			tlbText.Checked = true;
			_selectedTool = PaintItem.Text;
			_lastSelectedTool = PaintItem.Text;
			_cursor = Cursors.IBeam;

			if (grpPenSize.Enabled == false)
				grpPenSize.Enabled = true;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled == false)
				grpColorGradient.Enabled = true;
			if (grpFont.Enabled == false)
				grpFont.Enabled = true;
		}

		/// <summary>
		/// Image import tool: no drawing options apply, so all groups are disabled.
		/// </summary>
		private void tlbImageImport_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.ImageImport) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.ImageImport);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbImageImport.Checked = true;
			_selectedTool = PaintItem.ImageImport;
			_lastSelectedTool = PaintItem.ImageImport;
			_cursor = GetCrossCursor();

			if (grpPenSize.Enabled)
				grpPenSize.Enabled = false;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled)
				grpColorGradient.Enabled = false;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Undo passes true to PopFromUndoStack and marks the image as changed.
		/// </summary>
		private void tlbUndo_Click(object sender, EventArgs e)
		{
			PopFromUndoStack(true);
			_changeFlag = true;
		}

		/// <summary>
		/// Redo marks the image as changed after popping the redo stack.
		/// </summary>
		private void tlbRedo_Click(object sender, EventArgs e)
		{
			PopFromRedoStack();
			_changeFlag = true;
		}
		#endregion

		#region Methods

		/// <summary>
		/// Rectangle selection: like the pipette, it leaves _lastSelectedTool unchanged so a
		/// drawing tool can be restored afterwards.
		/// </summary>
		private void tlbRectangleSelect_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.RectangleSelect) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.RectangleSelect);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbRectangleSelect.Checked = true;
			_selectedTool = PaintItem.RectangleSelect;
			_cursor = GetCrossCursor();

			if (grpPenSize.Enabled)
				grpPenSize.Enabled = false;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled)
				grpColorGradient.Enabled = false;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Freehand selection: same handling as rectangle selection, including leaving
		/// _lastSelectedTool unchanged.
		/// </summary>
		private void tlbFreeHandSelect_Click(object sender, EventArgs e)
		{
			foreach (ToolStripItem item in tlsPaintingTools.Items) {
				if (item is ToolStripButton & item.Name.StartsWith("tlbZoom") == false) {
					if (((ToolStripButton)item).Checked)
						((ToolStripButton)item).Checked = false;
				}
			}

			//commit polygon if not closed
			if (_selectedTool == PaintItem.Polygon)
				finishPolygon();
			//commit selection if not already
			if (_Selection != null)
				EndSelectionMode(true);
			//commit text if not already
			if (_selectedTool == PaintItem.Text)
				EndTextMode(true);

			if (_selectedTool != PaintItem.FreeHandSelect) {
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(PaintItem.FreeHandSelect);
			}

			if (_selectedTool == PaintItem.Text)
				SetTextMode(false);

			tlbFreeHandSelect.Checked = true;
			_selectedTool = PaintItem.FreeHandSelect;
			_cursor = GetCrossCursor();

			if (grpPenSize.Enabled)
				grpPenSize.Enabled = false;
			if (grpBorderFilling.Enabled)
				grpBorderFilling.Enabled = false;
			if (grpColorGradient.Enabled)
				grpColorGradient.Enabled = false;
			if (grpFont.Enabled)
				grpFont.Enabled = false;
		}

		/// <summary>
		/// Restores the remembered tool by simulating its button click, so the full switch logic
		/// (commits, settings swap, option groups, cursor) runs again.
		/// </summary>
		private void SelectLastTool()
		{
			switch (_lastSelectedTool) {
				case PaintItem.Pen:
					tlbPen.PerformClick();
					break;
				case PaintItem.Line:
					tlbLine.PerformClick();
					break;
				case PaintItem.Rectangle:
					tlbRectangle.PerformClick();
					break;
				case PaintItem.Ellipse:
					tlbEllipse.PerformClick();
					break;
				case PaintItem.Polygon:
					tlbPolygon.PerformClick();
					break;
				case PaintItem.Bucket:
					tlbBucket.PerformClick();
					break;
				case PaintItem.Rubber:
					tlbRubber.PerformClick();
					break;
				case PaintItem.Pipette:
				// These tools never write _lastSelectedTool in the handlers above, so there is
				// nothing to restore for them.
				case PaintItem.RectangleSelect:
				case PaintItem.FreeHandSelect:
					//Pipette and selections can't be set as last tool
					break;
				case PaintItem.Text:
					tlbText.PerformClick();
					break;
			}

			// _cursor now holds the restored tool's cursor; when zoomed in, the zoomed view also
			// needs it because it sits over the picture box.
			_pic.Cursor = _cursor;
			if (_zoomfactor > 1 && _zoomedImg != null)
				_zoomedImg.Cursor = _cursor;
		}

		/// <summary>
		/// Returns the cursor for the rubber mode with different sizes.
		/// </summary>
		/// <param name="Size">size in relation to actual one-to-one picturebox size (scale 1 = 100%)</param>
		/// <param name="c">filling color for cursor</param>
		private Cursor GetRubberCursor(int Size, Color c)
		{
			// Clamps the size to 1..10; for example, 0 or a negative value becomes 1 and 15
			// becomes 10.
			if (Size <= 0) {
				Size = 1;
			} else if (Size > 10) {
				Size = 10;
			}

			Bitmap CursorBmp;

			// When zoomed the bitmap grows with the zoom factor, e.g. factor 3 gives 30x30;
			// unzoomed it is the standard 32x32.
			if (_zoomfactor > 1) {
				CursorBmp = new Bitmap(10 * _zoomfactor, 10 * _zoomfactor);
			} else {
				CursorBmp = new Bitmap(32, 32);
			}

			int iRealWidth;

			// At size 1 and no zoom a 1-pixel square would be too small to see, so 3 is used;
			// otherwise width = size × zoom, e.g. size 4 at zoom 3 gives 12.
			if (Size == 1 & _zoomfactor == 1) {
				iRealWidth = 3;
			} else {
				iRealWidth = Size * _zoomfactor;
			}

			Graphics cG = Graphics.FromImage(CursorBmp);

			cG.FillRectangle(Brushes.Transparent, 0, 0, CursorBmp.Width, CursorBmp.Height);

			// Centres the square; the width and height are one less because DrawRectangle outlines
			// width+1 pixels. Example: bitmap 30, width 12 gives x = 15 - 6 = 9, and the outline
			// covers pixels 9..20, exactly 12.
			Rectangle crect = new Rectangle(CursorBmp.Width / 2 - iRealWidth / 2, CursorBmp.Height / 2 - iRealWidth / 2, iRealWidth - 1, iRealWidth - 1);
			// Alpha is forced to 255 so the fill stays visible even when the secondary colour is
			// partly transparent.
			cG.FillRectangle(new SolidBrush(FromArgb(255, c)), crect);
			cG.DrawRectangle(Pens.Black, crect);

			// GetHicon turns the bitmap into an icon handle, which the Cursor is created from; the
			// bitmap and Graphics can then be released.
			IntPtr CursorHandle = CursorBmp.GetHicon();
			Cursor CursorRubber = new Cursor(CursorHandle);

			cG.Dispose();
			cG = null;
			CursorBmp.Dispose();
			CursorBmp = null;
			CursorHandle = default(IntPtr);

			return CursorRubber;
		}

		/// <summary>
		/// Draws a 32x32 crosshair with a small circle at the centre (16,16), used by the shape,
		/// polygon, import and selection tools.
		/// </summary>
		private Cursor GetCrossCursor()
		{
			Bitmap CursorBmp = new Bitmap(32, 32);
			Graphics cG = Graphics.FromImage(CursorBmp);

			// A 4x4 circle at 14..18 sits in the gap left between the arm ends below, so the exact
			// centre pixel stays uncovered.
			Rectangle c = new Rectangle(14, 14, 4, 4);
			cG.DrawEllipse(Pens.Black, c);

			cG.DrawLine(Pens.Black, 16, 0, 16, 14);
			cG.DrawLine(Pens.Black, 16, 18, 16, 32);
			cG.DrawLine(Pens.Black, 0, 16, 14, 16);
			cG.DrawLine(Pens.Black, 18, 16, 32, 16);

			// White lines run beside the black arms so the crosshair stays visible on dark as well
			// as light backgrounds.
			cG.DrawLine(Pens.White, 15, 0, 15, 13);
			cG.DrawLine(Pens.White, 17, 19, 17, 32);

			cG.DrawLine(Pens.White, 17, 0, 17, 13);
			cG.DrawLine(Pens.White, 17, 19, 17, 32);

			cG.DrawLine(Pens.White, 15, 19, 15, 32);
			cG.DrawLine(Pens.White, 0, 15, 13, 15);

			cG.DrawLine(Pens.White, 19, 17, 33, 17);
			cG.DrawLine(Pens.White, 0, 17, 13, 17);

			cG.DrawLine(Pens.White, 19, 15, 33, 15);

			cG.Dispose();

			// The Graphics is disposed before GetHicon so all drawing is finished when the icon
			// handle is created.
			IntPtr CursorHandle = CursorBmp.GetHicon();
			Cursor CursorCross = new Cursor(CursorHandle);
			CursorBmp.Dispose();
			CursorBmp = null;

			return CursorCross;
		}

		/// <summary>
		/// Routes primary/secondary colour changes and clicks to selectedColorChanged,
		/// double-clicks to the colour dialog, and all 28 palette labels to setColor; calling it
		/// again would attach each handler a second time.
		/// </summary>
		private void AddColorHandlers()
		{
			lblPrimaryColor.BackColorChanged += selectedColorChanged;
			lblSecondaryColor.BackColorChanged += selectedColorChanged;
			lblPrimaryColor.Click += selectedColorChanged;
			lblSecondaryColor.Click += selectedColorChanged;
			lblPrimaryColor.DoubleClick += SetColorViaDialog;
			lblSecondaryColor.DoubleClick += SetColorViaDialog;
			lblColor1.MouseClick += setColor;
			lblColor15.MouseClick += setColor;
			lblColor16.MouseClick += setColor;
			lblColor2.MouseClick += setColor;
			lblColor18.MouseClick += setColor;
			lblColor4.MouseClick += setColor;
			lblColor17.MouseClick += setColor;
			lblColor3.MouseClick += setColor;
			lblColor22.MouseClick += setColor;
			lblColor8.MouseClick += setColor;
			lblColor21.MouseClick += setColor;
			lblColor7.MouseClick += setColor;
			lblColor20.MouseClick += setColor;
			lblColor6.MouseClick += setColor;
			lblColor19.MouseClick += setColor;
			lblColor5.MouseClick += setColor;
			lblColor28.MouseClick += setColor;
			lblColor14.MouseClick += setColor;
			lblColor27.MouseClick += setColor;
			lblColor13.MouseClick += setColor;
			lblColor26.MouseClick += setColor;
			lblColor12.MouseClick += setColor;
			lblColor25.MouseClick += setColor;
			lblColor11.MouseClick += setColor;
			lblColor24.MouseClick += setColor;
			lblColor10.MouseClick += setColor;
			lblColor23.MouseClick += setColor;
			lblColor9.MouseClick += setColor;
		}
		#endregion
	}
}
