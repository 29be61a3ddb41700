/*
 * Places an image file on the paint canvas as a floating selection that can be dragged, then
 * stamps it into the canvas bitmap. It also provides the freehand stroke helpers. SetImageImport
 * loads the file into a PictureBox added to _pic's scroll panel. The mouse handlers move that box,
 * clamped to the canvas image, and the paint handler draws a dashed border while the box is not
 * being dragged. EndImageImport pushes an undo snapshot, draws the box's image at its scrolled
 * position, removes the box and closes the stream kept open since loading. GetPointsInBetween
 * fills the gaps between successive mouse points, so ReplaceColor and DrawFreeHand leave no holes
 * in a stroke.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using ValvoTra.My;
using ValvoTra.My.Resources;
using WeifenLuo.WinFormsUI.Docking;
namespace ValvoTra
{
	public partial class frmLanneTecPaint : DockContent
	{
		public void SetImageImport(string imgPath)
		{
			// A null or missing path is ignored without any message.
			if (imgPath != null && File.Exists(imgPath))
			{
				// The import tool button is clicked first, so its handler runs before the new
				// selection exists.
				tlbImageImport.PerformClick();
				Image image = null;
				try
				{
					// The stream is kept in a field and not closed here, because an Image created
					// by Image.FromStream needs its stream open for the image's lifetime.
					// EndImageImport closes it.
					_imgStream = new FileStream(imgPath, FileMode.Open, FileAccess.Read);
					image = Image.FromStream(_imgStream);
				}
				catch (Exception ex)
				{
					// A failed load is only logged; image stays null and no selection is created.
					ProjectData.SetProjectError(ex);
					GlobalFile.WriteToErrorLog(ex.ToString());
					ProjectData.ClearProjectError();
				}
				if (image != null)
				{
					_FirstSelectionMove = false;
					_Selection = new PictureBox();
					// The box starts at the panel's top-left at the image's native size, so it is
					// never scaled when later drawn into the canvas.
					_Selection.Left = 0;
					_Selection.Top = 0;
					_Selection.Width = image.Width;
					_Selection.Height = image.Height;
					_Selection.SizeMode = PictureBoxSizeMode.StretchImage;
					_Selection.Image = image;
					_Selection.BorderStyle = BorderStyle.None;
					_pic.ScrollPanel.Controls.Add(_Selection);
					_Selection.BringToFront();
					_SelectionSourcePicture = _pic.Nr;
					_Selection.MouseEnter += SelectionMouseEnter;
					_Selection.MouseMove += MoveImageImport;
					_Selection.MouseDown += ImageImportMouseDown;
					_Selection.MouseUp += SelectionMouseUp;
					_Selection.Paint += PaintImageImportWithBorder;
					// The timer runs only while the selection is idle. Mouse down and
					// EndImageImport switch it off.
					tmrSelection.Enabled = true;
					_pic.Activate();
				}
			}
		}

		private void ImageImportMouseDown(object sender, MouseEventArgs e)
		{
			// The offset is minus the canvas's screen origin minus the grab point inside the box.
			// MoveImageImport adds it to the screen mouse position to get the new Left/Top.
			// Example: canvas at screen x 100, grabbed at e.X 20, mouse at 250 gives Left 250 -
			// 100 - 20 = 130.
			_offset.X = checked(0 - _pic.PointToScreen(new Point(0, 0)).X - e.X);
			_offset.Y = checked(0 - _pic.PointToScreen(new Point(0, 0)).Y - e.Y);
			_pic.Activate();
			if (e.Button == MouseButtons.Left)
			{
				// If the hand resource yields no icon handle, the standard SizeAll cursor is used
				// instead.
				IntPtr hicon = Resources.Handsqueezed.GetHicon();
				if (hicon != IntPtr.Zero)
				{
					_pic.Cursor = new Cursor(hicon);
				}
				else
				{
					_pic.Cursor = Cursors.SizeAll;
				}
				// The flag makes PaintImageImportWithBorder skip the border, and the Invalidate
				// repaints the box without it during the drag.
				_selectionMouseDown = true;
				tmrSelection.Enabled = false;
				_Selection.Invalidate(false);
			}
		}

		private void MoveImageImport(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				Point point = new Point(0, 0);
				point.X = checked(Control.MousePosition.X + _offset.X);
				point.Y = checked(Control.MousePosition.Y + _offset.Y);
				Point point2 = new Point(point.X, point.Y);
				// Adding the scroll offsets turns the panel-relative position into canvas-image
				// coordinates for the bounds checks, while Left/Top themselves stay
				// panel-relative.
				point2.X = checked(point2.X + _pic.ScrollPanel.HorizontalScroll.Value);
				point2.Y = checked(point2.Y + _pic.ScrollPanel.VerticalScroll.Value);
				// When the whole width fits inside the image, the box follows the mouse. Width is
				// read from sender by late binding.
				if (point2.X >= 0 && Operators.ConditionalCompareObjectLessEqual(Operators.AddObject(point2.X, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), _pic.MyPicture.Image.Width, false))
				{
					object[] leftArgs = new object[1];
					leftArgs[0] = point.X;
					NewLateBinding.LateSet(sender, null, "Left", leftArgs, null, null);
				}
				else if (point2.X < 0)
				{
					// Past the left edge, the box snaps to image x 0, which is panel x minus the
					// horizontal scroll.
					object[] leftArgs = new object[1];
					leftArgs[0] = checked(-_pic.ScrollPanel.HorizontalScroll.Value);
					NewLateBinding.LateSet(sender, null, "Left", leftArgs, null, null);
				}
				else if (Operators.ConditionalCompareObjectGreater(Operators.AddObject(point2.X, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), _pic.MyPicture.Image.Width, false))
				{
					// Past the right edge, the right side is pinned to the image width. Example:
					// image 800, box 200, scroll 100 gives Left 800 - 200 - 100 = 500, which is
					// image x 600.
					object[] leftArgs = new object[1];
					leftArgs[0] = Operators.SubtractObject(Operators.SubtractObject(_pic.MyPicture.Image.Width, NewLateBinding.LateGet(sender, null, "Width", new object[0], null, null, null)), _pic.ScrollPanel.HorizontalScroll.Value);
					NewLateBinding.LateSet(sender, null, "Left", leftArgs, null, null);
				}
				// The vertical clamp mirrors the horizontal one, using Height, Top and the
				// vertical scroll.
				if (point2.Y >= 0 && Operators.ConditionalCompareObjectLessEqual(Operators.AddObject(point2.Y, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), _pic.MyPicture.Image.Height, false))
				{
					object[] topArgs = new object[1];
					topArgs[0] = point.Y;
					NewLateBinding.LateSet(sender, null, "Top", topArgs, null, null);
				}
				else if (point2.Y < 0)
				{
					object[] topArgs = new object[1];
					topArgs[0] = checked(-_pic.ScrollPanel.VerticalScroll.Value);
					NewLateBinding.LateSet(sender, null, "Top", topArgs, null, null);
				}
				else if (Operators.ConditionalCompareObjectGreater(Operators.AddObject(point2.Y, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), _pic.MyPicture.Image.Height, false))
				{
					object[] topArgs = new object[1];
					topArgs[0] = Operators.SubtractObject(Operators.SubtractObject(_pic.MyPicture.Image.Height, NewLateBinding.LateGet(sender, null, "Height", new object[0], null, null, null)), _pic.ScrollPanel.VerticalScroll.Value);
					NewLateBinding.LateSet(sender, null, "Top", topArgs, null, null);
				}
				point = default(Point);
				point2 = default(Point);
			}
		}

		private void PaintImageImportWithBorder(object sender, PaintEventArgs e)
		{
			if (sender is PictureBox && !_selectionMouseDown)
			{
				// A solid black 2px rectangle is overlaid with white 2-on/2-off dashes, giving an
				// alternating border. _dashoffset shifts the dashes between repaints. The
				// rectangle is inset by 1 with size minus 2 so the 2px stroke stays inside the
				// control.
				Pen pen = new Pen(Color.Black, 2f);
				pen.DashStyle = DashStyle.Solid;
				pen.LineJoin = LineJoin.Bevel;
				Pen pen2 = new Pen(Color.White, 2f);
				pen2.DashStyle = DashStyle.Dash;
				pen2.LineJoin = LineJoin.Bevel;
				pen2.DashPattern = new float[]
				{
					2f,
					2f
				};
				pen2.DashOffset = (float)this._dashoffset;
				e.Graphics.DrawRectangle(pen, 1, 1, checked(((Control)sender).Width - 2), checked(((Control)sender).Height - 2));
				e.Graphics.DrawRectangle(pen2, 1, 1, checked(((Control)sender).Width - 2), checked(((Control)sender).Height - 2));
			}
		}

		private void EndImageImport()
		{
			try
			{
				if (_Selection != null)
				{
					// The snapshot is taken before drawing so the import can be undone as one
					// step.
					PushToUndoStack(_pic.MyPicture.Image);
					// Scroll offsets convert the box's panel position back to image coordinates;
					// the box's own size is used as the drawn size.
					_imgGraphics.DrawImage(_Selection.Image, checked(_Selection.Location.X + _pic.ScrollPanel.HorizontalScroll.Value), checked(_Selection.Location.Y + _pic.ScrollPanel.VerticalScroll.Value), _Selection.Width, _Selection.Height);
				}
				// The change flag and the cleanup below run even when no selection existed.
				_changeFlag = true;
				GlobalFile.SetChangeFlag(true);
				tmrSelection.Enabled = false;
				_pic.ScrollPanel.Controls.Remove(_Selection);
				_Selection = null;
				_FirstSelectionMove = true;
				if (_imgStream != null)
				{
					_imgStream.Close();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				GlobalFile.WriteToErrorLog(ex.ToString());
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Returns integer points along the segment p1-p2, one per unit step on the longer axis,
		/// with the other coordinate rounded. Points that are equal or adjacent come back as just
		/// p1 and p2.
		/// </summary>
		private Point[] GetPointsInBetween(Point p1, Point p2)
		{
			checked
			{
				if (Math.Abs(p1.X - p2.X) <= 1 && Math.Abs(p1.Y - p2.Y) <= 1)
				{
					return new Point[]
					{
						p1,
						p2
					};
				}
				List<Point> list = new List<Point>();
				// Vertical and horizontal lines are listed in ascending order, so the result may
				// start at p2 rather than p1.
				if (p1.X == p2.X)
				{
					int minY = Math.Min(p1.Y, p2.Y);
					int maxY = Math.Max(p1.Y, p2.Y);
					for (int y = minY; y <= maxY; y++)
					{
						list.Add(new Point(p1.X, y));
					}
				}
				else if (p1.Y == p2.Y)
				{
					int minX = Math.Min(p1.X, p2.X);
					int maxX = Math.Max(p1.X, p2.X);
					for (int x = minX; x <= maxX; x++)
					{
						list.Add(new Point(x, p1.Y));
					}
				}
				else
				{
					int dy = Math.Abs(p1.Y - p2.Y);
					int dx = Math.Abs(p1.X - p2.X);
					// When x changes at least as much as y, x is stepped and y is derived from the
					// slope. Example: (0,0) to (4,2) has slope 0.5 and gives
					// (0,0),(1,0),(2,1),(3,2),(4,2). Math.Round sends .5 to the even neighbour.
					if (dx >= dy)
					{
						double slope = (double)dy / (double)dx;
						if (p1.X < p2.X)
						{
							if (p1.Y < p2.Y)
							{
								for (int x = p1.X; x <= p2.X; x++)
								{
									list.Add(new Point(x, (int)Math.Round((double)p1.Y + slope * (double)(x - p1.X))));
								}
							}
							else
							{
								for (int x = p1.X; x <= p2.X; x++)
								{
									list.Add(new Point(x, (int)Math.Round((double)p1.Y - slope * (double)(x - p1.X))));
								}
							}
						}
						else if (p1.Y < p2.Y)
						{
							// When p1 lies right of p2, the loop runs from p1.X down, but y is
							// computed from p2. At x = p2.X it gives p2.Y, and at x = p1.X it
							// gives p1.Y.
							for (int x = p1.X; x >= p2.X; x--)
							{
								list.Add(new Point(x, (int)Math.Round((double)p2.Y - slope * (double)(x - p2.X))));
							}
						}
						else
						{
							for (int x = p1.X; x >= p2.X; x--)
							{
								list.Add(new Point(x, (int)Math.Round((double)p2.Y + slope * (double)(x - p2.X))));
							}
						}
					}
					else
					{
						// Steep lines swap roles: y is stepped and x is derived from dx/dy, with
						// the same four direction cases.
						double slope = (double)dx / (double)dy;
						if (p1.Y < p2.Y)
						{
							if (p1.X < p2.X)
							{
								for (int y = p1.Y; y <= p2.Y; y++)
								{
									list.Add(new Point((int)Math.Round((double)p1.X + slope * (double)(y - p1.Y)), y));
								}
							}
							else
							{
								for (int y = p1.Y; y <= p2.Y; y++)
								{
									list.Add(new Point((int)Math.Round((double)p1.X - slope * (double)(y - p1.Y)), y));
								}
							}
						}
						else if (p1.X < p2.X)
						{
							for (int y = p1.Y; y >= p2.Y; y--)
							{
								list.Add(new Point((int)Math.Round((double)p2.X - slope * (double)(y - p2.Y)), y));
							}
						}
						else
						{
							for (int y = p1.Y; y >= p2.Y; y--)
							{
								list.Add(new Point((int)Math.Round((double)p2.X + slope * (double)(y - p2.Y)), y));
							}
						}
					}
				}
				return list.ToArray();
			}
		}

		private void ReplaceColor(Color oldcolor, Color newColor, int width)
		{
			// Only the last two recorded points are used, so each call covers the newest stroke
			// segment.
			if (_pointList.Count >= 2)
			{
				checked
				{
					Point[] pointsInBetween = GetPointsInBetween(_pointList[_pointList.Count - 1], _pointList[_pointList.Count - 2]);
					for (int i = 0; i < pointsInBetween.Length; i++)
					{
						Point point = pointsInBetween[i];
						// When zoomed, matching is done on _zoomedImg with a square scaled by the
						// zoom. Each changed pixel is mapped back to the canvas by integer
						// division. Example: width 3, zoom 2 checks a 6x6 square from point.X - 2
						// to point.X + 3.
						if (_zoomfactor > 1)
						{
							int squareWidth = width * _zoomfactor;
							for (int j = 1; j <= squareWidth; j++)
							{
								int squareHeight = width * _zoomfactor;
								for (int k = 1; k <= squareHeight; k++)
								{
									int x = point.X - width * _zoomfactor / 2 + j;
									int y = point.Y - width * _zoomfactor / 2 + k;
									if (x >= 0 && y >= 0 && x < _zoomedImg.Image.Width && y < _zoomedImg.Image.Height)
									{
										// Only pixels exactly equal to oldcolor are replaced;
										// others in the square are left untouched.
										if (((Bitmap)_zoomedImg.Image).GetPixel(x, y) == oldcolor)
										{
											((Bitmap)_zoomedImg.Image).SetPixel(x, y, newColor);
											x /= _zoomfactor;
											y /= _zoomfactor;
											if (x >= 0 && y >= 0 && x < _pic.MyPicture.Image.Width && y < _pic.MyPicture.Image.Height)
											{
												((Bitmap)_pic.MyPicture.Image).SetPixel(x, y, newColor);
												_pic.MyPicture.Invalidate(new Rectangle(x, y, 1, 1), false);
											}
										}
									}
								}
							}
							_zoomedImg.Invalidate(false);
						}
						else
						{
							int squareWidth = width;
							for (int j = 1; j <= squareWidth; j++)
							{
								int squareHeight = width;
								for (int k = 1; k <= squareHeight; k++)
								{
									// The unzoomed square spans offsets 1..width from point -
									// width/2. Example: width 3 covers point.X .. point.X + 2.
									int x = point.X - unchecked(width / 2) + j;
									int y = point.Y - unchecked(width / 2) + k;
									if (x >= 0 && y >= 0 && x < _pic.MyPicture.Image.Width && y < _pic.MyPicture.Image.Height)
									{
										if (((Bitmap)_pic.MyPicture.Image).GetPixel(x, y) == oldcolor)
										{
											((Bitmap)_pic.MyPicture.Image).SetPixel(x, y, newColor);
											_pic.MyPicture.Invalidate(new Rectangle(x, y, 1, 1), false);
										}
									}
								}
							}
						}
					}
				}
			}
		}

		private void DrawFreeHand(int lineWidth, Color lineColor, LanneTecPaint.LineCapMode lcm)
		{
			checked
			{
				byte[] array = new byte[_pointList.Count - 1 + 1];
				array[0] = 0;
				int upperBound = Information.UBound(array, 1);
				for (int i = 1; i <= upperBound; i++)
				{
					array[i] = 1;
				}
				// Antialiasing is off so stroke pixels get the exact colour, which ReplaceColor's
				// exact match relies on.
				_imgGraphics.SmoothingMode = SmoothingMode.None;
				// Wider lines are stamped as one square or circle per interpolated point. Any cap
				// mode other than Edged or Rounded draws nothing.
				if (lineWidth > 1)
				{
					Point[] pointsInBetween = GetPointsInBetween(_lastPoint, _currentPoint);
					SolidBrush solidBrush = new SolidBrush(lineColor);
					switch (lcm)
					{
					case LanneTecPaint.LineCapMode.Edged:
					{
						for (int j = 0; j < pointsInBetween.Length; j++)
						{
							Point point = pointsInBetween[j];
							if (_zoomedGraphics != null)
							{
								// The zoomed copy gets the shape at zoomed size in zoomed
								// coordinates. The canvas then gets the normalized point divided
								// by the zoom and rounded. Example: width 5 spans x - 2 .. x + 2.
								_zoomedGraphics.FillRectangle(solidBrush, point.X - Convert.ToInt32(lineWidth * _zoomfactor / 2), point.Y - Convert.ToInt32(lineWidth * _zoomfactor / 2), lineWidth * _zoomfactor, lineWidth * _zoomfactor);
							}
							point = NormalizePoint(point);
							point.X = (int)Math.Round(unchecked((double)point.X / (double)_zoomfactor));
							point.Y = (int)Math.Round(unchecked((double)point.Y / (double)_zoomfactor));
							_imgGraphics.FillRectangle(solidBrush, point.X - Convert.ToInt32(lineWidth / 2), point.Y - Convert.ToInt32(lineWidth / 2), lineWidth, lineWidth);
						}
						break;
					}
					case LanneTecPaint.LineCapMode.Rounded:
					{
						for (int j = 0; j < pointsInBetween.Length; j++)
						{
							Point point2 = pointsInBetween[j];
							if (_zoomedGraphics != null)
							{
								_zoomedGraphics.FillEllipse(solidBrush, point2.X - Convert.ToInt32(lineWidth * _zoomfactor / 2), point2.Y - Convert.ToInt32(lineWidth * _zoomfactor / 2), lineWidth * _zoomfactor, lineWidth * _zoomfactor);
							}
							point2 = NormalizePoint(point2);
							point2.X = (int)Math.Round(unchecked((double)point2.X / (double)_zoomfactor));
							point2.Y = (int)Math.Round(unchecked((double)point2.Y / (double)_zoomfactor));
							_imgGraphics.FillEllipse(solidBrush, point2.X - Convert.ToInt32(lineWidth / 2), point2.Y - Convert.ToInt32(lineWidth / 2), lineWidth, lineWidth);
						}
						break;
					}
					}
					solidBrush = null;
				}
				else
				{
					Pen pen;
					if (_zoomedGraphics != null)
					{
						// One-pixel lines use DrawLine, with the pen scaled to the zoom on the
						// zoomed copy.
						pen = new Pen(lineColor, unchecked((float)_zoomfactor));
						_zoomedGraphics.DrawLine(pen, _lastPoint, _currentPoint);
					}
					pen = new Pen(lineColor, 1f);
					// _lastPoint and _currentPoint are overwritten with their normalized values,
					// so callers see the changed fields. Here the division by the zoom truncates
					// instead of rounding.
					_lastPoint = NormalizePoint(_lastPoint);
					_currentPoint = NormalizePoint(_currentPoint);
					_imgGraphics.DrawLine(pen, _lastPoint.X / _zoomfactor, _lastPoint.Y / _zoomfactor, _currentPoint.X / _zoomfactor, _currentPoint.Y / _zoomfactor);
					pen = null;
				}
				if (_zoomedImg != null)
				{
					_zoomedImg.Invalidate(false);
				}
				// The whole canvas is invalidated, and the change flag is set for every stroke
				// segment.
				_pic.MyPicture.Invalidate(false);
				Array.Clear(array, 0, array.Length);
				_changeFlag = true;
				GlobalFile.SetChangeFlag(true);
			}
		}

		/// <summary>
		/// Restores the most recent undo snapshot through PopFromUndoStack(false) if one exists;
		/// with an empty stack nothing happens.
		/// </summary>
		private void PreparePolygonImage()
		{
			if (_UndoStack.Count > 0)
			{
				PopFromUndoStack(false);
			}
		}
	}
}
