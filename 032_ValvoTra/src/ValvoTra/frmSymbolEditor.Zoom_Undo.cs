/*
 * Supports a paint-style symbol editor: it builds custom cursors, rescales the symbol panel for a
 * zoom factor, lets an imported picture be dragged and then drawn into the symbol, and keeps a
 * file-backed undo/redo history. The image in _symbol, its drawing surface _imgGraphics and the
 * integer _zoomfactor are shared by nearly every method, so zoom, undo and import code must keep
 * them consistent. Each undo or redo step writes a PNG snapshot named by the ever-growing
 * _undoCount into a PaintUndoRedo folder of the project and keeps only that number on a stack.
 * Helpers snap points and rectangles to the zoom grid, compute polygon bounds and pass text-tool
 * settings to the active text box _vtb.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.IO;
using System.Windows.Forms;
using ValvoTra.My;
using ValvoTra.My.Resources;
using ValvoTra.LanneTecPaint;

namespace ValvoTra
{

	public partial class frmSymbolEditor : Form
	{
		/// <summary>
		/// Builds a 32x32 crosshair cursor: a small circle at the centre, black arms that stop
		/// short of the circle, and white lines beside each arm so the cross stays visible on dark
		/// and light pixels. Any failure falls back to the default arrow cursor.
		/// </summary>
		private Cursor GetCrossCursor()
		{
			try
			{
				var bmp = new Bitmap(32, 32);
				var g = Graphics.FromImage(bmp);
				var r = new Rectangle(14, 14, 4, 4);
				g.DrawEllipse(Pens.Black, r);
				r = new Rectangle();
				g.DrawLine(Pens.Black, 16, 0, 16, 14);
				g.DrawLine(Pens.Black, 16, 18, 16, 32);
				g.DrawLine(Pens.Black, 0, 16, 14, 16);
				g.DrawLine(Pens.Black, 18, 16, 32, 16);
				g.DrawLine(Pens.White, 15, 0, 15, 13);
				g.DrawLine(Pens.White, 17, 19, 17, 32);
				g.DrawLine(Pens.White, 17, 0, 17, 13);
				g.DrawLine(Pens.White, 17, 19, 17, 32);
				g.DrawLine(Pens.White, 15, 19, 15, 32);
				g.DrawLine(Pens.White, 0, 15, 13, 15);
				g.DrawLine(Pens.White, 19, 17, 33, 17);
				g.DrawLine(Pens.White, 0, 17, 13, 17);
				g.DrawLine(Pens.White, 19, 15, 33, 15);
				g.Dispose();
				IntPtr hIcon = bmp.GetHicon();
				var result = new Cursor(hIcon);
				bmp.Dispose();
				bmp = null;
				return result;
			}
			catch (Exception ex)
			{
			}

			return Cursors.Default;
		}

		/// <summary>
		/// Builds a square eraser cursor that shows the eraser footprint at the current zoom.
		/// Example: Size 4 at zoom 8 gives an 80x80 bitmap and a 32-pixel square placed at (24,24)
		/// with a black outline.
		/// </summary>
		private Cursor GetRubberCursor(int Size, Color c)
		{
			try
			{
				Bitmap bmp;
				// Size is clamped to 1..10 so the square, at most 10 * zoom pixels, always fits
				// the 10 * zoom bitmap used when zoomed.
				if (Size <= 0)
				{
					Size = 1;
				}
				else if (Size > 10)
				{
					Size = 10;
				}

				if (_zoomfactor > 1)
				{
					bmp = new Bitmap(10 * _zoomfactor, 10 * _zoomfactor);
				}
				else
				{
					bmp = new Bitmap(32, 32);
				}

				int intSize = 0;
				// A one-pixel eraser at zoom 1 would be a single dot, so it is drawn 3 pixels wide
				// to stay visible.
				if (Size == 1 && _zoomfactor == 1)
				{
					intSize = 3;
				}
				else
				{
					intSize = Size * _zoomfactor;
				}

				Graphics g = Graphics.FromImage(bmp);

				g.FillRectangle(Brushes.Transparent, 0, 0, bmp.Width, bmp.Height);
				var r = new Rectangle(bmp.Width / 2 - intSize / 2, bmp.Height / 2 - intSize / 2, intSize - 1, intSize - 1);
				// The fill colour is forced fully opaque so a translucent secondary colour still
				// shows on the cursor.
				g.FillRectangle(new SolidBrush(Color.FromArgb(255, c)), r);
				g.DrawRectangle(Pens.Black, r);
				r = new Rectangle();

				Cursor result;
				result = new Cursor(bmp.GetHicon());
				g.Dispose();
				g = null;
				bmp.Dispose();
				bmp = null;

				return result;
			}
			catch (Exception e)
			{
			}

			return Cursors.Default;
		}

		/// <summary>
		/// Subscribes the text-tool controls to the font handlers; nudLineWidth doubles as the font
		/// size field. Each call adds another subscription, so calling it twice makes every handler
		/// run twice per change.
		/// </summary>
		private void AddFontHandlers()
		{
			if (nudLineWidth != null)
			{
				nudLineWidth.ValueChanged += FontSizeChanged;
			}

			if (rdbGradientNone != null)
			{
				rdbGradientNone.CheckedChanged += FontGradientChanged;
			}

			if (cmbTexture != null)
			{
				cmbTexture.SelectedIndexChanged += FontGradientChanged;
			}

			if (cmbImageTexture != null)
			{
				cmbImageTexture.SelectedIndexChanged += FontGradientChanged;
			}

			if (chkBold != null)
			{
				chkBold.CheckedChanged += FontStyleChanged;
			}

			if (chkItalic != null)
			{
				chkItalic.CheckedChanged += FontStyleChanged;
			}

			if (chkUnderlined != null)
			{
				chkUnderlined.CheckedChanged += FontStyleChanged;
			}
		}

		/// <summary>
		/// Unsubscribes the font handlers, for example so the controls can be set in code without
		/// the text box reacting to each change.
		/// </summary>
		private void RemoveFontHandlers()
		{
			if (nudLineWidth != null)
			{
				nudLineWidth.ValueChanged -= FontSizeChanged;
			}

			if (cmbTexture != null)
			{
				cmbTexture.SelectedIndexChanged -= FontGradientChanged;
			}

			if (cmbImageTexture != null)
			{
				cmbImageTexture.SelectedIndexChanged -= FontGradientChanged;
			}

			if (chkBold != null)
			{
				chkBold.CheckedChanged -= FontStyleChanged;
			}

			if (chkItalic != null)
			{
				chkItalic.CheckedChanged -= FontStyleChanged;
			}

			if (chkUnderlined != null)
			{
				chkUnderlined.CheckedChanged -= FontStyleChanged;
			}
		}

		/// <summary>
		/// Changes the zoom factor and relayouts the symbol panel; asking for the factor already in
		/// use does nothing.
		/// </summary>
		public void SetZoom(int factor, int x = -1, int y = -1)
		{
			if (factor != _zoomfactor)
			{
				// The current tool is finished first because its in-progress state depends on the
				// old scale: an open polygon is closed, a selection is ended, and the eraser and
				// move tools switch back to the pen.
				switch (_selectedTool)
				{
					case PaintItem.Polygon:
						finishPolygon();
						break;
					case PaintItem.Text:
						break;
					case PaintItem.Image:
					case PaintItem.Picture:
						break;
					case PaintItem.SelectionTool:
					case PaintItem.ImageImport:
						EndSelectionMode(true);
						break;
					case PaintItem.Rubber:
						tlbPen.PerformClick();
						break;
					case PaintItem.Move:
						EndImageImport();
						tlbPen.PerformClick();
						break;
				}

				_zoomfactor = factor;
				// Scrolling is reset before resizing so the panel position computed next is not
				// offset by an old scroll value.
				pnlLayout.VerticalScroll.Value = 0;
				pnlLayout.HorizontalScroll.Value = 0;

				{
					var withBlock = pnlSymbol;
					withBlock.Width = _symbol.Width * _zoomfactor;
					withBlock.Height = _symbol.Height * _zoomfactor;
					// Centres the scaled panel in the layout area. Example: a 64-pixel-wide symbol
					// at zoom 4 is 256 wide; in an 800-wide area Left = 400 - 128 = 272. A panel
					// larger than the area gets a negative value, which is clamped to 0 below so
					// its left and top edges stay reachable by scrolling.
					withBlock.Left = checked((int)Math.Round((double)pnlLayout.ClientSize.Width / 2d - pnlSymbol.Width / 2d));
					withBlock.Top = checked((int)Math.Round((double)pnlLayout.ClientSize.Height / 2d - pnlSymbol.Height / 2d));
					if (withBlock.Left < 0)
					{
						withBlock.Left = 0;
					}

					if (withBlock.Top < 0)
					{
						withBlock.Top = 0;
					}
				}

				// Text and image import are only available at zoom 1. The eraser cursor is rebuilt
				// in both branches because its size depends on the zoom factor.
				if (_zoomfactor > 1)
				{
					tlbText.Enabled = false;
					tlbImageImport.Enabled = false;
					if (_selectedTool == PaintItem.Rubber)
					{
						_cursor = GetRubberCursor(Conversions.ToInteger(nudLineWidth.Value), lblSecondaryColor.BackColor);
					}
				}
				else
				{
					tlbText.Enabled = true;
					tlbImageImport.Enabled = true;
					if (_selectedTool == PaintItem.Rubber)
					{
						_cursor = GetRubberCursor(Conversions.ToInteger(nudLineWidth.Value), lblSecondaryColor.BackColor);
					}
				}

				// Only the factors 1, 2, 4, 8 and 16 have toolbar buttons; any other factor leaves
				// the check marks as they were.
				switch (_zoomfactor)
				{
					case 1:
						tlbZoomNone.Checked = true;
						tlbZoom2X.Checked = false;
						tlbZoom4X.Checked = false;
						tlbZoom8X.Checked = false;
						tlbZoom16X.Checked = false;
						break;
					case 2:
						tlbZoomNone.Checked = false;
						tlbZoom2X.Checked = true;
						tlbZoom4X.Checked = false;
						tlbZoom8X.Checked = false;
						tlbZoom16X.Checked = false;
						break;
					case 4:
						tlbZoomNone.Checked = false;
						tlbZoom2X.Checked = false;
						tlbZoom4X.Checked = true;
						tlbZoom8X.Checked = false;
						tlbZoom16X.Checked = false;
						break;
					case 8:
						tlbZoomNone.Checked = false;
						tlbZoom2X.Checked = false;
						tlbZoom4X.Checked = false;
						tlbZoom8X.Checked = true;
						tlbZoom16X.Checked = false;
						break;
					case 16:
						tlbZoomNone.Checked = false;
						tlbZoom2X.Checked = false;
						tlbZoom4X.Checked = false;
						tlbZoom8X.Checked = false;
						tlbZoom16X.Checked = true;

						break;
				}
			}
		}

		/// <summary>
		/// Starts dragging an imported picture. The negated click position inside the dragged
		/// control is stored so that adding it to a later cursor position gives the control's new
		/// top-left corner with the grab point kept under the cursor.
		/// </summary>
		private void ImageImportMouseDown(object sender, MouseEventArgs e)
		{
			_offset.X = -e.X;
			_offset.Y = -e.Y;
			if (e.Button == MouseButtons.Left)
			{
				// Uses the hand image from the resources as the drag cursor, falling back to the
				// standard four-way cursor when no icon handle is returned.
				var SizeAllCursor = ValvoTra.My.Resources.Resources.Handsqueezed.GetHicon();
				if (SizeAllCursor != IntPtr.Zero)
				{
					pnlSymbol.Cursor = new Cursor(SizeAllCursor);
				}
				else
				{
					pnlSymbol.Cursor = Cursors.SizeAll;
				}

				// While _selectionMouseDown is set the border painter skips drawing, and stopping
				// the timer halts the border animation; the invalidate removes the current border.
				_selectionMouseDown = true;
				tmrSelection.Enabled = false;
				_Selection.Invalidate(false);
			}
		}

		/// <summary>
		/// Moves the dragged control with the cursor while the left button is held, keeping it
		/// inside the symbol's unscaled bounds. The sender is read and written through late
		/// binding, so it must expose Width, Height, Left and Top.
		/// </summary>
		private void MoveImageImport(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				var mousePosNow = new Point(0, 0);
				mousePosNow.X = pnlSymbol.PointToClient(Cursor.Position).X + _offset.X;
				mousePosNow.Y = pnlSymbol.PointToClient(Cursor.Position).Y + _offset.Y;

				// calculate new position
				var newPos = new Point(mousePosNow.X, mousePosNow.Y);
				// Adding the scroll offsets turns panel client coordinates into image coordinates
				// for the bounds test, while Left and Top are still set in client coordinates.
				newPos.X += pnlSymbol.HorizontalScroll.Value;
				newPos.Y += pnlSymbol.VerticalScroll.Value;
				if (newPos.X >= 0 && Operators.ConditionalCompareObjectLessEqual(Operators.AddObject(newPos.X, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), _symbol.Width, false))
				{
					NewLateBinding.LateSet(sender, null, "Left", new object[] { mousePosNow.X }, null, null);
				}
				else if (newPos.X < 0)
				{
					NewLateBinding.LateSet(sender, null, "Left", new object[] { -pnlSymbol.HorizontalScroll.Value }, null, null);
				}
				else if (Operators.ConditionalCompareObjectGreater(Operators.AddObject(newPos.X, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), _symbol.Width, false))
				{
					NewLateBinding.LateSet(sender, null, "Left", new object[] { Operators.SubtractObject(Operators.SubtractObject(_symbol.Width, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), pnlSymbol.HorizontalScroll.Value) }, null, null);
				}

				if (newPos.Y >= 0 && Operators.ConditionalCompareObjectLessEqual(Operators.AddObject(newPos.Y, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), _symbol.Height, false))
				{
					NewLateBinding.LateSet(sender, null, "Top", new object[] { mousePosNow.Y }, null, null);
				}
				else if (newPos.Y < 0)
				{
					NewLateBinding.LateSet(sender, null, "Top", new object[] { -pnlSymbol.VerticalScroll.Value }, null, null);
				}
				else if (Operators.ConditionalCompareObjectGreater(Operators.AddObject(newPos.Y, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), _symbol.Height, false))
				{
					NewLateBinding.LateSet(sender, null, "Top", new object[] { Operators.SubtractObject(Operators.SubtractObject(_symbol.Height, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), pnlSymbol.VerticalScroll.Value) }, null, null);
				}

				mousePosNow = default;
				newPos = default;
			}
		}

		/// <summary>
		/// Draws a two-colour dashed border around an imported PictureBox: a solid black line
		/// overlaid with 2-on-2 white dashes. Shifting _dashoffset between repaints makes the
		/// dashes appear to move. The rectangle is inset by one pixel so the 2-pixel pens stay
		/// inside the control.
		/// </summary>
		private void PaintImageImportWithBorder(object sender, PaintEventArgs e)
		{
			if (!(sender is PictureBox) || _selectionMouseDown)
				return;
			var borderPen = new Pen(Color.Black, 2f);
			borderPen.DashStyle = DashStyle.Solid;
			borderPen.LineJoin = LineJoin.Bevel;
			var dashPen = new Pen(Color.White, 2f);
			dashPen.DashStyle = DashStyle.Dash;
			dashPen.LineJoin = LineJoin.Bevel;
			dashPen.DashPattern = new float[] { 2, 2 };
			dashPen.DashOffset = (float)_dashoffset;
			e.Graphics.DrawRectangle(borderPen, 1, 1, checked(((PictureBox)sender).Width - 2), checked(((PictureBox)sender).Height - 2));
			e.Graphics.DrawRectangle(dashPen, 1, 1, checked(((PictureBox)sender).Width - 2), checked(((PictureBox)sender).Height - 2));
		}

		/// <summary>
		/// Commits the imported picture into the symbol and ends import mode.
		/// </summary>
		private void EndImageImport()
		{
			try
			{
				if (_Selection is not null)
				{
					// The snapshot is taken before drawing, so undo returns to the image without
					// the import.
					PushToUndoStack(pnlSymbol.GetImage);
					// The selection's client position plus the scroll offsets gives its position
					// in the image.
					_imgGraphics.DrawImage(_Selection.Image, checked(_Selection.Location.X + pnlSymbol.HorizontalScroll.Value), checked(_Selection.Location.Y + pnlSymbol.VerticalScroll.Value), _Selection.Width, _Selection.Height);
				}

				_changeFlag = true;
				tmrSelection.Enabled = false;
				pnlSymbol.Controls.Remove(_Selection);
				_Selection = null;
				_FirstSelectionMove = true;
				// The stream is closed only after the picture has been drawn into the symbol.
				if (_imgStream is not null)
				{
					_imgStream.Close();
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		/// <summary>
		/// Records the current symbol as an undo snapshot. The img argument is not read; the file
		/// always comes from _symbol, or from a copy of the panel's image if saving _symbol throws.
		/// </summary>
		private void PushToUndoStack(Image img)
		{
			try
			{
				string tempPath = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo");
				if (!Directory.Exists(tempPath))
				{
					Directory.CreateDirectory(tempPath);
				}

				// Files are named undo_ plus _undoCount without an extension; since the counter
				// only grows, each snapshot gets its own file.
				string imgPath = Path.Combine(tempPath, "undo_" + _undoCount);
				try
				{
					_symbol.Save(imgPath, ImageFormat.Png);
				}
				catch (Exception ex)
				{
					Bitmap bmp = new Bitmap(pnlSymbol.GetImage);
					bmp.Save(imgPath, ImageFormat.Png);
					bmp.Dispose();
					bmp = null;
				}

				_UndoStack.Push(_undoCount);
				tlbUndo.Enabled = true;
				// Any new action clears the redo history, as redo only applies right after an
				// undo.
				if (_RedoStack.Count > 0)
				{
					_RedoStack.Clear();
					_tlbRedo.Enabled = false;
				}

				tempPath = null;
				imgPath = null;
				_undoCount = checked(_undoCount + 1);
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		/// <summary>
		/// Restores the latest undo snapshot. With PushToRedoStack the current image is first
		/// recorded for redo; with false it is still written to disk but no redo step is offered.
		/// Example: undo stack [0,1], _undoCount 2: the current image is saved as undo_2, 2 goes on
		/// the redo stack, the counter becomes 3, and undo_1 is loaded.
		/// </summary>
		private void PopFromUndoStack(bool PushToRedoStack = true)
		{
			try
			{
				if (_UndoStack.Count > 0)
				{
					// Pending selections and text are ended without being committed, so they do
					// not end up in the image saved below.
					if (_Selection is not null)
					{
						EndSelectionMode(false);
					}

					if (_vtb is not null)
					{
						EndTextMode(false);
					}

					var saveToPath = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo\\undo_" + _undoCount);
					_symbol.Save(saveToPath, ImageFormat.Png);
					if (PushToRedoStack)
					{
						_RedoStack.Push(_undoCount);
						tlbRedo.Enabled = true;
					}

					_undoCount = checked(_undoCount + 1);
					var curPic = Conversions.ToInteger(_UndoStack.Pop());
					var imgPath = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo\\undo_" + curPic);
					if (_UndoStack.Count == 0)
					{
						tlbUndo.Enabled = false;
					}

					if (File.Exists(imgPath))
					{
						// The old image and its Graphics are released before loading. The file is
						// copied into a MemoryStream and closed, so the snapshot file is not
						// locked; the MemoryStream is kept because GDI+ needs the source stream to
						// stay open for the life of an image made with Image.FromStream.
						_symbol.Dispose();
						_imgGraphics.Dispose();
						var fs = new FileStream(imgPath, FileMode.Open, FileAccess.Read);
						var ms = new MemoryStream();
						fs.CopyTo(ms);
						ms.Position = 0;
						_symbol = Image.FromStream(ms);
						fs.Close();
						fs.Dispose();
						fs = null;
						pnlSymbol.SetImage(_symbol);
						// The panel is resized only when the restored image differs in size from
						// the panel at the current zoom.
						if (checked(_symbol.Width * _zoomfactor) != pnlSymbol.Width)
						{
							pnlSymbol.Width = checked(_symbol.Width * _zoomfactor);
						}

						if (checked(_symbol.Height * _zoomfactor) != pnlSymbol.Height)
						{
							pnlSymbol.Height = checked(_symbol.Height * _zoomfactor);
						}

						lblSize.Text = Conversions.ToString(_symbol.Width) + "x" + Conversions.ToString(_symbol.Height);
						// A new Graphics is needed because the previous one was tied to the
						// disposed image.
						_imgGraphics = Graphics.FromImage(_symbol);
						if (_zoomfactor > 1)
						{
							RefreshZoomedImage();
						}
					}

					imgPath = null;
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		/// <summary>
		/// Reapplies the most recently undone state. The current image becomes a new undo snapshot
		/// first, so undo and redo can alternate through the same history. Loading follows the same
		/// copy-to-memory steps as PopFromUndoStack.
		/// </summary>
		private void PopFromRedoStack()
		{
			try
			{
				if (_RedoStack.Count > 0)
				{
					var saveToPath = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo\\undo_" + _undoCount);
					_symbol.Save(saveToPath, ImageFormat.Png);
					_UndoStack.Push(_undoCount);
					_undoCount = checked(_undoCount + 1);
					tlbUndo.Enabled = true;
					var curPic = Conversions.ToInteger(_RedoStack.Pop());
					var imgPath = Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo\\undo_" + curPic);
					if (_RedoStack.Count == 0)
					{
						tlbRedo.Enabled = false;
					}

					if (File.Exists(imgPath))
					{
						_symbol.Dispose();
						_imgGraphics.Dispose();
						var fs = new FileStream(imgPath, FileMode.Open, FileAccess.Read);
						var ms = new MemoryStream();
						fs.CopyTo(ms);
						ms.Position = 0;
						_symbol = Image.FromStream(ms);
						fs.Close();
						fs.Dispose();
						fs = null;
						pnlSymbol.SetImage(_symbol);
						pnlSymbol.Width = checked(_symbol.Width * _zoomfactor);
						pnlSymbol.Height = checked(_symbol.Height * _zoomfactor);
						lblSize.Text = Conversions.ToString(_symbol.Width) + "x" + Conversions.ToString(_symbol.Height);
						// Unlike the undo path, the drawing surface is created on the panel's
						// image rather than on _symbol.
						_imgGraphics = Graphics.FromImage(pnlSymbol.GetImage);
						if (_zoomfactor > 1)
						{
							RefreshZoomedImage();
						}
					}
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		/// <summary>
		/// Shrinks each of position and size to a multiple of _zoomfactor, which must not be zero.
		/// Example at zoom 4: (5, 9, 10, 7) becomes (4, 8, 8, 4). For negative values the C#
		/// remainder keeps the sign, so -5 becomes -4, rounding toward zero.
		/// </summary>
		private Rectangle FitRectangleToZoomfactor(Rectangle rect)
		{
			int diffX = rect.Left % _zoomfactor;
			int diffY = rect.Top % _zoomfactor;
			int diffW = rect.Width % _zoomfactor;
			int diffH = rect.Height % _zoomfactor;
			if (checked(diffX + diffY + diffW + diffH) > 0)
			{
				return checked(new Rectangle(rect.X - diffX, rect.Y - diffY, rect.Width - diffW, rect.Height - diffH));
			}

			return rect;
		}

		/// <summary>
		/// Snaps a point to the nearest multiple of _zoomfactor; a remainder above half rounds up,
		/// a tie rounds down. Example at zoom 4: X = 7 gives 8, X = 6 gives 4, X = 5 gives 4. At
		/// zoom 1 every point is returned unchanged.
		/// </summary>
		private Point NormalizePoint(Point pt)
		{
			int diffX = pt.X % _zoomfactor;
			int diffY = pt.Y % _zoomfactor;
			if (diffX == 0 & diffY == 0)
			{
				return pt;
			}

			int x;
			if (diffX != 0)
			{
				if (diffX > _zoomfactor / 2)
				{
					x = checked(pt.X + (_zoomfactor - diffX));
				}
				else
				{
					x = pt.X - diffX;
				}
			}
			else
			{
				x = pt.X;
			}

			int y;
			if (diffY != 0)
			{
				if (diffY > _zoomfactor / 2)
				{
					y = checked(pt.Y + (_zoomfactor - diffY));
				}
				else
				{
					y = checked(pt.Y - diffY);
				}
			}
			else
			{
				y = pt.Y;
			}

			return new Point(x, y);
		}

		/// <summary>
		/// Rolls the image back to the latest undo snapshot without offering a redo step; with an
		/// empty undo stack nothing changes.
		/// </summary>
		private void PreparePolygonImage()
		{
			if (_UndoStack.Count > 0)
			{
				PopFromUndoStack(false);
			}
		}

		/// <summary>
		/// Passes the texture choice to the active text box. The last texture entry means an image
		/// texture: BrushStyle becomes -1, and a texture file is set only when the selected index
		/// is within _ImageTextures and that file exists.
		/// </summary>
		private void FontGradientChanged(object sender, EventArgs e)
		{
			if (_vtb is not null)
			{
				if (cmbTexture.SelectedIndex == cmbTexture.Items.Count - 1)
				{
					_vtb.BrushStyle = -1;
					if (cmbImageTexture.SelectedIndex >= 0 && cmbImageTexture.SelectedIndex <= _ImageTextures.Count - 1 && File.Exists(_ImageTextures[cmbImageTexture.SelectedIndex]))
					{
						_vtb.SetImageTexture(_ImageTextures[cmbImageTexture.SelectedIndex]);
					}
				}
				else
				{
					_vtb.BrushStyle = cmbTexture.SelectedIndex;
				}
			}
		}

		/// <summary>
		/// Rebuilds the text box font at the size shown in nudLineWidth, keeping family, style and
		/// unit.
		/// </summary>
		private void FontSizeChanged(object sender, EventArgs e)
		{
			if (_vtb is not null)
			{
				_vtb.Font = new Font(_vtb.Font.FontFamily, Convert.ToSingle(nudLineWidth.Value), _vtb.Font.Style, _vtb.Font.Unit);
			}
		}

		/// <summary>
		/// Combines the three check boxes into one style flag set; with none checked the style is
		/// Regular.
		/// </summary>
		private void FontStyleChanged(object sender, EventArgs e)
		{
			FontStyle fStyle = default;
			if (_vtb is not null)
			{
				if (chkBold.Checked || chkItalic.Checked || chkUnderlined.Checked)
				{
					if (chkBold.Checked)
					{
						fStyle |= FontStyle.Bold;
					}

					if (chkItalic.Checked)
					{
						fStyle |= FontStyle.Italic;
					}

					if (chkUnderlined.Checked)
					{
						fStyle |= FontStyle.Underline;
					}

					_vtb.FontStyle = fStyle;
				}
				else
				{
					_vtb.FontStyle = FontStyle.Regular;
				}
			}
		}

		private void RefreshZoomedImage()
		{
		}

		/// <summary>
		/// Returns the bounding box of the points. Rectangle.FromLTRB makes the width right minus
		/// left, so the right and bottom points lie on the exclusive edge: (2,3) and (10,7) give X
		/// 2, Y 3, width 8, height 4.
		/// </summary>
		private Rectangle GetRectangleFromPolygon(List<Point> pts)
		{
			int lowX = int.MaxValue;
			int lowY = int.MaxValue;
			int highX = int.MinValue;
			int highY = int.MinValue;
			foreach (var pt in pts)
			{
				if (pt.X < lowX)
					lowX = pt.X;
				if (pt.Y < lowY)
					lowY = pt.Y;
				if (pt.X > highX)
					highX = pt.X;
				if (pt.Y > highY)
					highY = pt.Y;
			}

			return Rectangle.FromLTRB(lowX, lowY, highX, highY);
		}

		/// <summary>
		/// Array version of the same bounding-box computation.
		/// </summary>
		private Rectangle GetRectangleFromPolygon(Point[] pts)
		{
			int lowX = int.MaxValue;
			int lowY = int.MaxValue;
			int highX = int.MinValue;
			int highY = int.MinValue;
			var tmpArray = pts;
			int i = 0;
			for (;  i < tmpArray.Length; i = checked(i + 1))
			{
				var pt = tmpArray[i];
				if (pt.X < lowX)
					lowX = pt.X;
				if (pt.Y < lowY)
					lowY = pt.Y;
				if (pt.X > highX)
					highX = pt.X;
				if (pt.Y > highY)
					highY = pt.Y;
			}

			return Rectangle.FromLTRB(lowX, lowY, highX, highY);
		}

		/// <summary>
		/// Unchecks every tool button except those whose names start with tlbZoom, so the zoom
		/// check mark survives a tool change.
		/// </summary>
		private void SetToolboxItemUnchecked()
		{
			foreach (ToolStripItem thisItem in tlsPaintingTools.Items)
			{
				if (thisItem is ToolStripButton && !thisItem.Name.StartsWith("tlbZoom"))
				{
					if (((ToolStripButton)thisItem).Checked)
						((ToolStripButton)thisItem).Checked = false;
				}
			}
		}

		/// <summary>
		/// Redraws _symbol into a new 32-bit ARGB bitmap of the same size so later drawing has an
		/// alpha channel. On any error _symbol stays as it was.
		/// </summary>
		private void CheckPictureFormat()
		{
			var image = (Bitmap)_symbol;
			try
			{
				var bmp = new Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb);
				var gr = Graphics.FromImage(bmp);
				// Matching the resolutions makes DrawImage at a point copy pixels one to one;
				// otherwise GDI+ scales by the DPI ratio.
				image.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution);
				gr.DrawImage(image, 0, 0);
				gr.Dispose();
				image = bmp;
				_symbol = image;
			}
			catch (Exception e)
			{
			}
		}

		/// <summary>
		/// Hooks the four ARGB spinners to ColorContentChanged. Each call adds another
		/// subscription, so calls should be paired with RemoveColorContentHandlers.
		/// </summary>
		private void AddColorContentHandlers()
		{
			nudA.ValueChanged += ColorContentChanged;
			nudR.ValueChanged += ColorContentChanged;
			nudG.ValueChanged += ColorContentChanged;
			nudB.ValueChanged += ColorContentChanged;
		}

		/// <summary>
		/// Unhooks the spinners, for example so all four can be set in code without
		/// ColorContentChanged running after each one.
		/// </summary>
		private void RemoveColorContentHandlers()
		{
			nudA.ValueChanged -= ColorContentChanged;
			nudR.ValueChanged -= ColorContentChanged;
			nudG.ValueChanged -= ColorContentChanged;
			nudB.ValueChanged -= ColorContentChanged;
		}
	}
}
