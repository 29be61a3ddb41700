/*
 * A RichTextBox that floats over a picture and looks transparent: it repaints the image under
 * itself as background, then draws its text itself with a chosen brush and an optional blurred
 * shadow. It works over either a FrmBild or a DoubleBufferedPanel. Whichever one the constructor
 * receives sets every coordinate conversion, which adds that host's scroll offsets. A 50 ms timer
 * animates a drawn caret bar and a fading move handle in the bottom-right 18-pixel corner, and
 * dragging that handle moves the box within the image bounds. DrawTextToImage repeats the OnPaint
 * text rendering into an offscreen bitmap and blends it onto the host image at the box position.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra.LanneTecPaint {
	#region LanneTecTextBox (v1.0) 2017
	/// <summary>
	/// ValvoTra.LanneTecPaint.LanneTecTextBox
	/// A Microsoft Paint Like Transparent Textbox With Font and Gradient Fill Properties and Drop Shadow Effects
	/// </summary>
	public class LanneTecTextBox : RichTextBox {
		/// <summary>
		/// Host picture form; only the FrmBild constructor sets it, and it is checked before _pnl
		/// everywhere.
		/// </summary>
		private FrmBild _pic;
		/// <summary>
		/// Host panel; only the DoubleBufferedPanel constructor sets it.
		/// </summary>
		private DoubleBufferedPanel _pnl;
		private Graphics _graphics;
		/// <summary>
		/// Brush selector used by OnPaint and DrawTextToImage: -1 is texture, 0 is solid, 1 to 4
		/// are horizontal, vertical, forward-diagonal and backward-diagonal gradients, and any
		/// other value is treated as a hatch brush.
		/// </summary>
		private int _brushStyle;
		private Color _primaryColor;
		private Color _secondaryColor;
		private bool _dropShadow;
		/// <summary>
		/// True while the drawn caret bar is shown; Pulse toggles it every 10 ticks and MoveCaret
		/// forces it on.
		/// </summary>
		private bool _PulseFlag;
		/// <summary>
		/// Handle fade level from 0 to 100, scaled to an alpha value when painting.
		/// </summary>
		private int _opacity;
		/// <summary>
		/// Per-tick change of _opacity; Pulse flips its sign at each end of the range.
		/// </summary>
		private int _step;
		private Image _textureImage;
		/// <summary>
		/// Ticks counted since the last caret toggle.
		/// </summary>
		private int _IntrvlCount;
		/// <summary>
		/// True between a mouse-down on the handle and the next mouse-up; while set, the caret and
		/// handle are not painted.
		/// </summary>
		private bool _MoveControl;
		/// <summary>
		/// Last cursor position in host coordinates; every mouse move replaces it, so each drag
		/// delta is measured from the previous event.
		/// </summary>
		private Point _MoveStartPoint;
		private Cursor _HandCursor;
		private Cursor _GrabbedHandCursor;
		#region Declarations
		/// <summary>
		/// Wrapper so that any assignment moves the Pulse handler from the old timer to the new
		/// one; assigning null, as Dispose does, only detaches it.
		/// </summary>
		private System.Windows.Forms.Timer _timer {
			get { return __timer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// Pulse is passed as the handler both to remove and to add, so -= removes the
				// subscription that the earlier += made.
				EventHandler eventValue = new EventHandler(Pulse);
				if (__timer != null) {
					__timer.Tick -= eventValue;
				}

				__timer = value;
				if (__timer != null) {
					__timer.Tick += eventValue;
				}

			}
		}
		private System.Windows.Forms.Timer __timer;
		#endregion

		/// <summary>
		/// Does not invalidate; Pulse invalidates on every timer tick, so the change appears within
		/// about 50 ms.
		/// </summary>
		public bool DropShadow {
			get { return _dropShadow; }
			set {
				if (value != _dropShadow) {
					_dropShadow = value;
				}

			}
		}

		/// <summary>
		/// No validation; values outside -1 to 4 fall through to the hatch branch of the brush
		/// switch.
		/// </summary>
		public int BrushStyle {
			get { return _brushStyle; }
			set { _brushStyle = value; }
		}

		public Color PrimaryColor {
			get { return _primaryColor; }
			set {
				if (value != _primaryColor) {
					_primaryColor = value;
					// Repaints only when there is text, since an empty box draws no glyphs for the
					// colour to affect.
					if (Text != null && !ReferenceEquals(Text, string.Empty)) {
						Invalidate();
					}
				}
			}
		}

		public Color SecondaryColor {
			get { return _secondaryColor; }
			set {
				if (value != _secondaryColor) {
					_secondaryColor = value;
					if (Text != null && !ReferenceEquals(Text, string.Empty)) {
						Invalidate();
					}
				}
			}
		}

		/// <summary>
		/// Builds a new Font with the same family, size and unit. Assigning Font runs
		/// OnFontChanged, which resizes the box.
		/// </summary>
		public FontStyle FontStyle {
			get { return Font.Style; }
			set {
				if (value != Font.Style) {
					Font = new Font(Font.FontFamily, Font.Size, value, Font.Unit);
				}
			}
		}
		#region Constructors
		/// <summary>
		/// Textbox Constructor drawing over a picture form
		/// </summary>
		public LanneTecTextBox(ref FrmBild pic) {
			// Both constructors run the same setup; only the stored host differs.
			_step = 5;
			_MoveControl = false;
			_pic = pic;
			_graphics = this.CreateGraphics();
			// The 18 extra pixels reserve the bottom strip that holds the move handle;
			// OnFontChanged keeps the same margin.
			Height = checked(GetFontHeight() + 18);
			// UserPaint routes drawing through OnPaint and OnPaintBackground, where the text is
			// drawn manually.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			BorderStyle = BorderStyle.None;
			ScrollBars = RichTextBoxScrollBars.None;
			WordWrap = false;
			Multiline = false;
			Cursor = Cursors.IBeam;
			// The timer ticks every 50 ms and drives Pulse for the caret blink and handle fade.
			_timer = new System.Windows.Forms.Timer();
			_timer.Interval = 50;
			_timer.Start();
			_opacity = 50;
			_HandCursor = this.GetHandCursor();
			_GrabbedHandCursor = this.GetGrabbedHandCursor();
		}


		public LanneTecTextBox(ref DoubleBufferedPanel pnl) {
			_step = 5;
			_MoveControl = false;
			_pnl = pnl;
			_graphics = this.CreateGraphics();
			Height = checked(GetFontHeight() + 18);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			BorderStyle = BorderStyle.None;
			ScrollBars = RichTextBoxScrollBars.None;
			WordWrap = false;
			Multiline = false;
			Cursor = Cursors.IBeam;
			_timer = new System.Windows.Forms.Timer();
			_timer.Interval = 50;
			_timer.Start();
			_opacity = 50;
			_HandCursor = this.GetHandCursor();
			_GrabbedHandCursor = this.GetGrabbedHandCursor();
		}
		#endregion
		#region Events (Overrides)


		/// <summary>
		/// Makes the box look transparent by copying the slice of the host image under it. Left and
		/// Top are relative to the visible scroll area, so the scroll offsets turn them into image
		/// coordinates.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs pevent) {
			if (_pic != null) {
				// True when the box overhangs the image's right or bottom edge. For example, an
				// image 800 wide scrolled by 100 with Left 650 and Width 80 gives 730 > 700, so
				// the workspace colour is filled first.
				if (Left + Width > _pic.MyPicture.Width - _pic.ScrollPanel.HorizontalScroll.Value
				    || Top + Height > _pic.MyPicture.Height - _pic.ScrollPanel.VerticalScroll.Value) {
					pevent.Graphics.FillRectangle(new SolidBrush(Color.FromKnownColor(KnownColor.AppWorkspace)), pevent.ClipRectangle);
				}
				pevent.Graphics.DrawImage(_pic.MyPicture.Image, new Rectangle(0, 0, this.Width, this.Height),
					new Rectangle(this.Left + _pic.ScrollPanel.HorizontalScroll.Value, this.Top + _pic.ScrollPanel.VerticalScroll.Value, this.Width, this.Height), GraphicsUnit.Pixel);
			} else if (_pnl != null) {
				if (Left + Width > _pnl.GetImage.Width - _pnl.HorizontalScroll.Value
				    || Top + Height > _pnl.GetImage.Height - _pnl.VerticalScroll.Value) {
					pevent.Graphics.FillRectangle(new SolidBrush(Color.FromKnownColor(KnownColor.AppWorkspace)), pevent.ClipRectangle);
				}
				// Paints the panel back colour over the whole box before the image slice is drawn
				// on top.
				pevent.Graphics.FillRectangle(new SolidBrush(_pnl.BackColor), 0, 0, this.Width, this.Height);  
				pevent.Graphics.DrawImage(_pnl.GetImage, new Rectangle(0, 0, this.Width, this.Height),
					new Rectangle(this.Left + _pnl.HorizontalScroll.Value, this.Top + _pnl.VerticalScroll.Value, this.Width, this.Height), GraphicsUnit.Pixel);

			}
		}

		/// <summary>
		/// Paints the text and the edit decorations. The native caret is hidden and a 2-pixel
		/// gradient bar is drawn in its place at the measured caret position.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e) {
			ModApi.HideCaret(this.Handle.ToInt64());
			//code to check for positive number, incase the bounding variables
			//for the drawstring function are equal to or less than 0...

			if (GetFontWidth() > 0 && GetFontHeight() > 0) {
				if (_dropShadow) {
					// The shadow is drawn at quarter size and shifted 3 pixels, then stretched
					// back with bicubic interpolation, which blurs it and turns the offset into 12
					// pixels. A 200x40 client area uses a 50x10 bitmap.
					using (Matrix matty = new Matrix(0.25f, 0f, 0f, 0.25f, 3f, 3f)) {
						using (Bitmap shadow = new Bitmap(this.ClientSize.Width / 4, this.ClientSize.Height / 4)) {
							using (Graphics gShadow = Graphics.FromImage(shadow)) {
								gShadow.FillRectangle(Brushes.Transparent, 0, 0, shadow.Width, shadow.Height);
								gShadow.TextRenderingHint = TextRenderingHint.AntiAlias;
								gShadow.Transform = matty;
								gShadow.DrawString(this.Text, this.Font, new SolidBrush(Color.FromArgb(128, Color.Black)), 0, 0, StringFormat.GenericTypographic);
								e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
								e.Graphics.DrawImage(shadow, this.ClientRectangle, 0, 0, shadow.Width, shadow.Height, GraphicsUnit.Pixel);
							}
						}
					}
				}
				e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias;
				// Adding 1 maps BrushStyle -1 to case 0. Values of 5 or more, and -2 or less,
				// reach the default hatch branch.
				switch (this._brushStyle + 1) {
					case 0:
						//Textured Brush
						try {
							// Without a loaded texture, the textured style falls back to a solid
							// brush in the primary colour.
							Brush textBrush = null;
							if (_textureImage != null) {
								textBrush = new TextureBrush(_textureImage);
							} else {
								textBrush = new SolidBrush(_primaryColor);
							}
							e.Graphics.DrawString(this.Text, this.Font, textBrush, 0, 0, StringFormat.GenericTypographic);
							textBrush.Dispose();
							textBrush = null;
						} catch (Exception exc) {
							GlobalFile.WriteToErrorLog(exc.ToString());
						}
						break;
					case 1:
						//Solid Brush
						SolidBrush solidBrush = new SolidBrush(_primaryColor);
						e.Graphics.DrawString(this.Text, this.Font, solidBrush, 0, 0, StringFormat.GenericTypographic);
						solidBrush.Dispose();
						solidBrush = null;
						break;
					case 2:
						//Horizontal Gradient
						Rectangle horizontalRect = new Rectangle(0, 0, this.Width, GetFontHeight());
						LinearGradientBrush horizontalBrush = new LinearGradientBrush(horizontalRect, _primaryColor, _secondaryColor, LinearGradientMode.Horizontal);
						e.Graphics.DrawString(this.Text, this.Font, horizontalBrush, 0, 0, StringFormat.GenericTypographic);
						horizontalBrush.Dispose();
						horizontalBrush = null;
						break;
					case 3:
						//Vertical Gradient
						Rectangle verticalRect = new Rectangle(0, 0, this.Width, GetFontHeight());
						LinearGradientBrush verticalBrush = new LinearGradientBrush(verticalRect, _primaryColor, _secondaryColor, LinearGradientMode.Vertical);
						e.Graphics.DrawString(this.Text, this.Font, verticalBrush, 0, 0, StringFormat.GenericTypographic);
						verticalBrush.Dispose();
						verticalBrush = null;
						break;
					case 4:
						//Forward Diagonal Gradient
						Rectangle FdiagRect = new Rectangle(0, 0, this.Width, GetFontHeight());
						LinearGradientBrush FDiagBrush = new LinearGradientBrush(FdiagRect, _primaryColor, _secondaryColor, LinearGradientMode.ForwardDiagonal);
						e.Graphics.DrawString(this.Text, this.Font, FDiagBrush, 0, 0, StringFormat.GenericTypographic);
						FDiagBrush.Dispose();
						FDiagBrush = null;
						break;
					case 5:
						//Reverse Diagonal Gradient
						Rectangle BdiagRect = new Rectangle(0, 0, this.Width, GetFontHeight());
						LinearGradientBrush BDiagBrush = new LinearGradientBrush(BdiagRect, _primaryColor, _secondaryColor, LinearGradientMode.BackwardDiagonal);
						e.Graphics.DrawString(this.Text, this.Font, BDiagBrush, 0, 0, StringFormat.GenericTypographic);
						BDiagBrush.Dispose();
						BDiagBrush = null;
						break;
					default:
						//Hatch Style Brush
						HatchBrush hatchBrush;
						try {
							// The hatch style is BrushStyle minus 5, so BrushStyle 5 gives style 0
							// and BrushStyle 7 gives style 2.
							hatchBrush = new HatchBrush((HatchStyle)checked(this._brushStyle - 5), _primaryColor, _secondaryColor);
						} catch (Exception ex) {
							//just in case user tries to set enumeration past
							//the highest hatch style in the list
							Exception exc = ex;
							// Falls back to Horizontal if the computed style is rejected or the
							// subtraction overflows.
							hatchBrush = new HatchBrush(HatchStyle.Horizontal, _primaryColor, _secondaryColor);
						}
						e.Graphics.DrawString(this.Text, this.Font, hatchBrush, 0, 0, StringFormat.GenericTypographic);
						hatchBrush.Dispose();
						hatchBrush = null;
						break;
				}
			}
			if (!_MoveControl) {
				// The colour matrix scales only the alpha channel, so at _opacity 50 the handle
				// icon is drawn at half alpha.
				ColorMatrix moveImg = new ColorMatrix(new float[][] {new float[] {1, 0, 0, 0, 0}, new float[] {0, 1, 0, 0, 0}, new float[] {0, 0, 1, 0, 0}, new float[] {0, 0, 0, (float) (this._opacity / 100d), 0}, new float[] {0, 0, 0, 0, 1}});
				ImageAttributes moveImgAttr = new ImageAttributes();
				moveImgAttr.SetColorMatrix(moveImg, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
				e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
				Rectangle gradiant = new Rectangle(0, 0, 2, GetFontHeight());
				LinearGradientBrush flasher = new LinearGradientBrush(gradiant, Color.White, Color.Black, LinearGradientMode.Vertical);
				// The caret bar blinks because Pulse toggles _PulseFlag every 10 ticks of 50 ms,
				// which is 500 ms.
				if (this._PulseFlag) {
					e.Graphics.FillRectangle(flasher, this.GetFontWidthToCaret(), 0, 2, GetFontHeight());
				}
				// The handle's frame and fill alpha is round(255 * opacity / 100); at 50 this is
				// 127.5, which Math.Round takes to the even value 128. The 16x16 frame sits inside
				// the 18-pixel corner that OnMouseDown tests.
				this.DrawRoundedRect(e.Graphics, new Pen(Color.FromArgb((int) (Math.Round(255d * (_opacity / 100d))), Color.Black)), this.Width - 18, this.Height - 18, 16f, 16f, 4f, Color.FromArgb((int)(Math.Round(255d * (_opacity / 100d))), Color.White));
				e.Graphics.DrawImage(ValvoTra.My.Resources.Resources.move, new Rectangle(this.Width - 17, this.Height - 17, 15, 15), 0, 0, ValvoTra.My.Resources.Resources.move.Width, ValvoTra.My.Resources.Resources.move.Height, GraphicsUnit.Pixel, moveImgAttr);
				moveImgAttr.Dispose();
				moveImg = null;
			}
		}
		#endregion // Events (Overrides)
		#region Public Methods
		/// <summary>
		/// Silently keeps the previous texture when the path is null or the file is missing. Load
		/// errors are logged instead of thrown.
		/// </summary>
		public void SetImageTexture(string imgPath) {
			if (imgPath != null) {
				if (System.IO.File.Exists(imgPath)) {
					try {
						_textureImage = Image.FromFile(imgPath);
					} catch (Exception exc) {
						GlobalFile.WriteToErrorLog(exc.ToString());
					}
				}
			}
		}
        /// <summary>
        /// Builds a closed outline of four edges joined by quarter arcs of diameter 2*radius. The
        /// outline is filled unless fillcolor is Color.Empty, then stroked with p.
        /// </summary>
        public void DrawRoundedRect(Graphics g, Pen p, float x, float y, float width, float height, float radius, Color fillcolor) {
            GraphicsPath gp = new GraphicsPath();
            gp.AddLine(x+radius, y, x + width - (radius*2), y);
            gp.AddArc(x + width - (radius*2), y, radius*2, radius*2, 270, 90);
            gp.AddLine(x + width, y + radius, x + width, y + height - (radius*2));
            gp.AddArc(x + width - (radius*2), y + height - (radius*2), radius*2, radius*2, 0, 90);
            gp.AddLine(x + width - (radius*2), y + height , x + radius, y + height);
            gp.AddArc(x, y + height - (radius*2), radius*2, radius*2, 90, 90);
            gp.AddLine(x, y + height - (radius*2), x, y + radius);
            gp.AddArc(x, y, radius*2, radius*2, 180, 90);
            gp.CloseFigure();
            if (fillcolor != Color.Empty) {
                g.FillPath(new SolidBrush(fillcolor), gp);
            }
            g.DrawPath(p, gp);
            gp.Dispose();
        }
        /// <summary>
        /// Entry point for arrow keys handled outside the control; the caret moves one character
        /// per call.
        /// </summary>
        public void ArrowKeyPressed(Keys key) {
            this.MoveCaret(key);
        }
		/// <summary>
		/// Only the key code reaches OnKeyUp; modifier flags in e are not carried into the new
		/// KeyEventArgs.
		/// </summary>
		public void SendKey(KeyEventArgs e) {
			this.OnKeyUp(new KeyEventArgs(e.KeyCode));
		}
		#endregion

		/// <summary>
		/// Any key collapses the selection. Return and Escape call the paint form's EndTextMode
		/// with true and false respectively; other keys get no special handling here.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e) {
			this.SelectionLength = 0;
			switch (e.KeyCode) {
				case Keys.Return:
					if (frmLanneTecPaint.HasInstance() != null) {
						frmLanneTecPaint.HasInstance().EndTextMode(true);
					}
					break;
				case Keys.Escape:
					if (frmLanneTecPaint.HasInstance() != null) {
						frmLanneTecPaint.HasInstance().EndTextMode(false);
					}
					break;
			}
		}
		#region Private Methods


		/// <summary>
		/// Keeps SelectionStart within 0 to Text.Length. With Text "abc" and the caret at 3, Right
		/// fails the 3 &lt;= 2 test and the caret stays put.
		/// </summary>
		private void MoveCaret(Keys key) {
			switch (key) {
				case Keys.Left:
				case Keys.Up:
					if (this.SelectionStart >= 1) {
						this.SelectionStart -= 1;
					} else {
						// no move
					}
					break;
				case Keys.Right:
				case Keys.Down:
					if (this.SelectionStart <= Text.Length - 1) {
						this.SelectionStart += 1;
					}
					break;
			}
			// Shows the caret bar immediately after a move, whatever the blink phase.
			this._PulseFlag = true;
			this.Invalidate();
		}

		/// <summary>
		/// Runs on every timer tick. _opacity starts at 50 with step 5, falls to 0 in 10 ticks,
		/// then the step becomes -5 so it climbs back to 100 over 20 ticks, which is one second.
		/// </summary>
		private void Pulse(object sender, EventArgs e) {
			_IntrvlCount++;
			if (_IntrvlCount == 10) {
				this._PulseFlag = !this._PulseFlag;
				_IntrvlCount = 0;
			}
			this._opacity -= _step;
			// Clamping before reversing keeps _opacity within 0 to 100 and prevents an
			// out-of-range alpha when painting.
			if (this._opacity <= 0) {
				this._step *= -1;
				this._opacity = 0;
			} else if (this._opacity >= 100) {
				this._step *= -1;
				this._opacity = 100;
			}
			// This repaint every tick is also what picks up property changes that do not
			// invalidate themselves.
			this.Invalidate();

		}

		protected override void OnTextChanged(EventArgs e) {
				// The box grows and shrinks with its text, plus the 18-pixel handle margin; empty
				// text leaves it 18 wide.
				this.Width = checked(GetFontWidth() + 18);
		}

		protected override void OnFontChanged(EventArgs e) {
			// The native caret is hidden again here, and both dimensions are rederived from the
			// new font.
			ModApi.HideCaret(this.Handle.ToInt64());
			this.Width = checked(GetFontWidth() + 18);
			this.Height = checked(GetFontHeight() + 18);
		}

		/// <summary>
		/// A press inside the bottom-right 18x18 corner starts a drag. The start point is stored in
		/// the same host coordinates that OnMouseMove reads later.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			ModApi.HideCaret(this.Handle.ToInt64());
			if (e.X >= checked(this.Width - 18)) {
				if (e.Y >= checked(this.Height - 18)) {
					_MoveControl = true;
					if (_pic != null) {
						_MoveStartPoint = _pic.GetPictureCursor;
					}else if (_pnl != null) {
						_MoveStartPoint = _pnl.PointToClient(Cursor.Position);
					}
					this.Cursor = _GrabbedHandCursor;
				}
			}
		}


		/// <summary>
		/// Each axis is moved separately and only while the box stays inside the image once scroll
		/// offsets are added. A move toward smaller values is allowed past the far edge, so a box
		/// that already overhangs can be pulled back.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e) {
			if (_MoveControl && e.Button == MouseButtons.Left) {
				if (_pic != null) {
					Point currCursor = _pic.GetPictureCursor;
					int deltaX = checked(currCursor.X - _MoveStartPoint.X);
					int deltaY = checked(currCursor.Y - _MoveStartPoint.Y);
					_MoveStartPoint.X = currCursor.X;
					_MoveStartPoint.Y = currCursor.Y;
					if (checked(this.Left + deltaX + _pic.ScrollPanel.HorizontalScroll.Value) >= 0) {
						// The right-edge test ignores leftward moves (deltaX < 0), and the
						// left-edge test above still stops the box at image x 0.
						if (checked(this.Left + deltaX + this.Width + _pic.ScrollPanel.HorizontalScroll.Value) <= _pic.MyPicture.Width || deltaX < 0) {
							this.Left += checked(deltaX);
						}
					}
					if (checked(this.Top + deltaY + _pic.ScrollPanel.VerticalScroll.Value) >= 0 && (checked(this.Top + deltaY + this.Height + _pic.ScrollPanel.VerticalScroll.Value) <= _pic.MyPicture.Height || deltaY < 0)) {
						this.Top += checked(deltaY);
					}
				} else if (_pnl != null) {
					Point currCursor = _pnl.PointToClient(Cursor.Position);
					int deltaX = checked(currCursor.X - _MoveStartPoint.X);
					int deltaY = checked(currCursor.Y - _MoveStartPoint.Y);
					_MoveStartPoint.X = currCursor.X;
					_MoveStartPoint.Y = currCursor.Y;
					if (checked(this.Left + deltaX + _pnl.HorizontalScroll.Value) >= 0) {
						if (checked(this.Left + deltaX + this.Width + _pnl.HorizontalScroll.Value) <= _pnl.GetImage.Width || deltaX < 0) {
							this.Left += checked(deltaX);
						}
					}
					if (checked(this.Top + deltaY + _pnl.VerticalScroll.Value) >= 0) {
						if (checked(this.Top + deltaY + this.Height + _pnl.VerticalScroll.Value) <= _pnl.GetImage.Height || deltaY < 0) {
							this.Top += checked(deltaY);
						}
					}
				}
			} else if (e.Button == MouseButtons.None) {
				if (e.X >= checked(this.Width - 18)) {
					if (e.Y >= checked(this.Height - 18)) {
						if (this.Cursor != _HandCursor) {
							this.Cursor = _HandCursor;
						}
					} else if (this.Cursor != Cursors.IBeam) {
						this.Cursor = Cursors.IBeam;
					}
				} else if (this.Cursor != Cursors.IBeam) {
					this.Cursor = Cursors.IBeam;
				}
			}
		}

		protected override void OnMouseUp(MouseEventArgs mevent) {
			base.OnMouseUp(mevent);
		    // Ends any drag; the caret and handle are painted again from the next repaint.
		    _MoveControl = false;
		}

		protected override void OnSelectionChanged(EventArgs e) {
			base.OnSelectionChanged(e);
			// Repaints so the drawn caret bar follows the new SelectionStart.
			this.Invalidate();
		}

		/// <summary>
		/// Stops and disposes the timer before the base dispose. Setting _timer to null goes
		/// through the property setter, which detaches Pulse.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && __timer != null) {
				__timer.Stop();
				__timer.Dispose();
				_timer = null;
			}
			base.Dispose(disposing);
		}
		#endregion // Private Methods

        /// <summary>
        /// Draws the text into the host image itself, using the same brush rules as OnPaint. It
        /// renders onto a transparent bitmap the size of the client area and blends that onto the
        /// image at the box position plus the scroll offsets. Nothing is drawn when the text
        /// measures under 1 pixel wide or the font under 1 pixel high.
        /// </summary>
        public void DrawTextToImage() {
            int scrollX = 0;
            int scrollY = 0;
            if (GetFontWidth() >= 1) {
                if (GetFontHeight() < 1) {
                    return;
                }
                Graphics gImage = null;
                if (_pic != null) {
                    gImage = Graphics.FromImage(_pic.MyPicture.Image);
                    scrollX = _pic.ScrollPanel.HorizontalScroll.Value;
                    scrollY = _pic.ScrollPanel.VerticalScroll.Value;
                }else if (_pnl != null) {
                    gImage = Graphics.FromImage(_pnl.GetImage);
                    scrollX = _pnl.HorizontalScroll.Value;
                    scrollY = _pnl.VerticalScroll.Value;
                }
                gImage.InterpolationMode = InterpolationMode.HighQualityBicubic;
                gImage.TextRenderingHint = TextRenderingHint.AntiAlias;
                // Drawing on a transparent bitmap first means only the glyphs and shadow are
                // blended onto the image; no background is copied.
                Bitmap alphaBitmap = new Bitmap(this.ClientSize.Width, this.ClientSize.Height);
                Graphics alphaGraph = Graphics.FromImage(alphaBitmap);
                alphaGraph.FillRectangle(Brushes.Transparent, 0, 0, alphaBitmap.Width, alphaBitmap.Height);
                alphaGraph.InterpolationMode = InterpolationMode.HighQualityBicubic;
                alphaGraph.TextRenderingHint = TextRenderingHint.AntiAlias;
                if (_dropShadow) {
                    // Same quarter-scale shadow as in OnPaint, with the same 12-pixel effective
                    // offset after it is stretched back.
                    Matrix matty = new Matrix(0.25f, 0f, 0f, 0.25f, 3f, 3f);
                    Bitmap shadow = new Bitmap(this.ClientSize.Width / 4, this.ClientSize.Height / 4);
                    Graphics gShadow = Graphics.FromImage(shadow);
                    gShadow.FillRectangle(Brushes.Transparent, 0, 0, shadow.Width, shadow.Height);
                    gShadow.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    gShadow.TextRenderingHint = TextRenderingHint.AntiAlias;
                    gShadow.Transform = matty;
                    gShadow.DrawString(this.Text, this.Font, new SolidBrush(Color.FromArgb(128, Color.Black)), 0, 0, StringFormat.GenericTypographic);
                    gShadow.Dispose();
                    alphaGraph.DrawImage(shadow, new Rectangle(0, 0, this.Width, this.Height), 0, 0, shadow.Width, shadow.Height, GraphicsUnit.Pixel);
                    shadow.Dispose();
                }
                switch (this.BrushStyle + 1) {
                    case 0:
                        //Textured Brush
                        try {
                            Brush textBrush = null;
                            if (_textureImage != null) {
                                textBrush = new TextureBrush(this._textureImage);
                            } else {
                                textBrush = new SolidBrush(this.PrimaryColor);
                            }
                            alphaGraph.DrawString(this.Text, this.Font, textBrush, 0, 0, StringFormat.GenericTypographic);
                            textBrush.Dispose();
                            textBrush = null;
                        } catch (Exception exc) {
                            GlobalFile.WriteToErrorLog(exc.ToString());
                        }
                        break;
                    case 1:
                        //Solid Brush
                        SolidBrush solidBrush = new SolidBrush(this.PrimaryColor);
                        alphaGraph.DrawString(this.Text, this.Font, solidBrush, 0, 0, StringFormat.GenericTypographic);
                        solidBrush.Dispose();
                        solidBrush = null;
                        break;
                    case 2:
                        //Horizontal Gradient
                        Rectangle horizontalRect = new Rectangle(0, 0, this.Width, this.GetFontHeight());
                        LinearGradientBrush horizontalBrush = new LinearGradientBrush(horizontalRect, this.PrimaryColor, this.SecondaryColor, LinearGradientMode.Horizontal);
                        alphaGraph.DrawString(this.Text, this.Font, horizontalBrush, 0, 0, StringFormat.GenericTypographic);
                        horizontalBrush.Dispose();
                        horizontalBrush = null;
                        break;
                    case 3:
                        //Vertical Gradient
                        Rectangle verticalRect = new Rectangle(0, 0, this.Width, this.GetFontHeight());
                        LinearGradientBrush verticalBrush = new LinearGradientBrush(verticalRect, this.PrimaryColor, this.SecondaryColor, LinearGradientMode.Vertical);
                        alphaGraph.DrawString(this.Text, this.Font, verticalBrush, 0, 0, StringFormat.GenericTypographic);
                        verticalBrush.Dispose();
                        verticalBrush = null;
                        break;
                    case 4:
                        //Forward Diagonal Gradient
                        Rectangle FdiagRect = new Rectangle(0, 0, this.Width, this.GetFontHeight());
                        LinearGradientBrush FDiagBrush = new LinearGradientBrush(FdiagRect, this.PrimaryColor, this.SecondaryColor, LinearGradientMode.ForwardDiagonal);
                        alphaGraph.DrawString(this.Text, this.Font, FDiagBrush, 0, 0, StringFormat.GenericTypographic);
                        FDiagBrush.Dispose();
                        FDiagBrush = null;
                        break;
                    case 5:
                        //Reverse Diagonal Gradient
                        Rectangle BdiagRect = new Rectangle(0, 0, this.Width, this.GetFontHeight());
                        LinearGradientBrush BDiagBrush = new LinearGradientBrush(BdiagRect, this.PrimaryColor, this.SecondaryColor, LinearGradientMode.BackwardDiagonal);
                        alphaGraph.DrawString(this.Text, this.Font, BDiagBrush, 0, 0, StringFormat.GenericTypographic);
                        BDiagBrush.Dispose();
                        BDiagBrush = null;
                        break;
                    default:
                        //Hatch Style Brush
                        HatchBrush hatchBrush;
                        try {
                            hatchBrush = new HatchBrush((HatchStyle)checked(this.BrushStyle - 5), this.PrimaryColor, this.SecondaryColor);
                        } catch (Exception ex) {
                            //just in case user tries to set enumeration past
                            //the highest hatch style in the list
                            Exception exc = ex;
                            hatchBrush = new HatchBrush(HatchStyle.Horizontal, this.PrimaryColor, this.SecondaryColor);
                        }
                        alphaGraph.DrawString(this.Text, this.Font, hatchBrush, 0, 0, StringFormat.GenericTypographic);
                        hatchBrush.Dispose();
                        hatchBrush = null;
                        break;
                }
                // Maps the box's view position back to image coordinates; for example, Left 40
                // with horizontal scroll 100 writes at image x 140.
                gImage.DrawImage(alphaBitmap, new Rectangle(this.Left + scrollX, this.Top + scrollY, this.Width, this.Height), 0, 0, alphaBitmap.Width, alphaBitmap.Height, GraphicsUnit.Pixel);
                alphaBitmap.Dispose();
                alphaGraph.Dispose();
                gImage.Dispose();
                alphaBitmap = null;
                alphaGraph = null;
                gImage = null;
            }			
		}

		/// <summary>
		/// Turns the bitmap resource into a cursor through an icon handle, and uses the default
		/// cursor if no handle is returned.
		/// </summary>
		private Cursor GetHandCursor() {
			IntPtr iCursor = ValvoTra.My.Resources.Resources.Hand.GetHicon();
			if (iCursor != System.IntPtr.Zero)
				return new Cursor(iCursor);
			return Cursors.Default;
		}

		private Cursor GetGrabbedHandCursor() {
			IntPtr iCursor = ValvoTra.My.Resources.Resources.Handsqueezed.GetHicon();
			if (iCursor != System.IntPtr.Zero)
				return new Cursor(iCursor);
			Cursor cursor = new Cursor(iCursor);
			return Cursors.Default;
		}

		/// <summary>
		/// Measures a single "X", so the height depends only on the font, not on the current text.
		/// </summary>
		private int GetFontHeight() {
			Size strMeasure = TextRenderer.MeasureText("X", this.Font);
			int strHeight = strMeasure.Height;
			return Conversion.Fix(strHeight);
		}


		/// <summary>
		/// Uses GenericTypographic like the DrawString calls, so the measurement matches the drawn
		/// text. MeasureTrailingSpaces lets trailing spaces widen the box. The fractional width is
		/// truncated, so 123.7 gives 123.
		/// </summary>
		private int GetFontWidth() {
			if (Text != null && !ReferenceEquals(Text, string.Empty)) {
				StringFormat stringFormat = new StringFormat(StringFormat.GenericTypographic);
				stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces;
				Graphics gfx = this.CreateGraphics();
				var newSize = gfx.MeasureString(this.Text, this.Font,
				                                new SizeF(float.MaxValue, float.MaxValue), stringFormat);
				gfx.Dispose();
				return System.Convert.ToInt32(Math.Round((double) Conversion.Fix(newSize.Width)));
			}
			return 0;
		}

		/// <summary>
		/// Measures only the text before SelectionStart; the result is the x position at which
		/// OnPaint draws the caret bar.
		/// </summary>
		private int GetFontWidthToCaret() {
			if (Text != null && !ReferenceEquals(Text, string.Empty)) {
				StringFormat stringFormat = new StringFormat(StringFormat.GenericTypographic);
				stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces;
				Graphics gfx = this.CreateGraphics();
				var newSize = gfx.MeasureString(this.Text.Substring(0, this.SelectionStart), this.Font,
												new SizeF(float.MaxValue, float.MaxValue), stringFormat);
				gfx.Dispose();
				return System.Convert.ToInt32(Math.Round((double) Conversion.Fix(newSize.Width)));
			}
			return 0;
		}
	}
	#endregion // class LanneTecTextBox

}
