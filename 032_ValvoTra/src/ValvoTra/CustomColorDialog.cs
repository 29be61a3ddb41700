/*
 * Implements a color picker that keeps one color in two synchronised forms: byte fields for alpha,
 * red, green and blue, and integer HSV fields (hue 0 to 359, saturation and value 0 to 100),
 * converted by GetHSVFromRGB and RGBColorFromHSV. A left press on the form is hit-tested against
 * stored regions to choose a _modificationSource. While it is set, CalculateNewColor maps the
 * pointer onto one component, derives the others and writes every value into the numeric boxes.
 * The boxes' ValueChanged handlers act only while _modificationSource is None, so typed edits
 * change the color but a drag's own updates do not loop back. Palette swatches, the known-color
 * list, the eyedropper and palette import or export all feed the same fields, and OK copies them
 * into _selectedColor.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	public partial class CustomColorDialog : Form
	{
		// Constants
		private const double DEGREES_PER_RADIAN = 360 / (2 * Math.PI);
		/// <summary>
		/// Number of hue steps around the wheel: 6 * 256 = 1536 entries, so each whole degree
		/// covers about 4.27 entries.
		/// </summary>
		private const int COLOR_COUNT = 6 * 256;
		/// <summary>
		/// Divisor for the eyedropper capture size: a 60 pixel palette panel gives a 60 / 5 = 12
		/// pixel square bitmap.
		/// </summary>
		private const int ZOOMFACTOR = 5;

		/// <summary>
		/// When alpha is disabled, both the getter and the setter force A to 255, so callers always
		/// get an opaque color in that mode.
		/// </summary>
		public Color SelectedColor
		{
			get
			{
				if (_alphaEnabled)
				{
					return _selectedColor;
				}
				else
				{
					return Color.FromArgb(255, _selectedColor);
				}
			}

			set
			{
				if (_alphaEnabled)
				{
					if (! value.Equals(_selectedColor))
					{
						_selectedColor = value;
					}
				}
				else if (! value.Equals(_selectedColor))
				{
						_selectedColor = Color.FromArgb(255, value);
				}
			}
		}

		/// <summary>
		/// The color handed back to the caller. Edits go to the component fields first and reach
		/// this field only through OK, the system-color list or the eyedropper.
		/// </summary>
		private Color _selectedColor;

		private Bitmap _texturedBMP;

		private Bitmap _linearGradientBMP; // Linear Gradient image

		private Bitmap _ColorWheelBMP; // Color Wheel image

		private Point _circleCenter;

		private int _circleRadius;

		/// <summary>
		/// Hit-test area of the color wheel in form coordinates. It is null until assigned, which
		/// is why MouseDown checks each region for null before use.
		/// </summary>
		private Region _circleRegion;

		private Region _AlphaRegion;

		private Region _RedRegion;

		private Region _GreenRegion;

		private Region _BlueRegion;

		private Region _HRegion;

		private Region _SRegion;

		private Region _VRegion;

		private enum ColorModificationSource
		{
			None,
			ColorCircle,
			RGB_Alpha,
			RGB_Red,
			RGB_Green,
			RGB_Blue,
			HSV_Hue,
			HSV_Saturation,
			HSV_Value
		}

		/// <summary>
		/// Identifies the control being dragged. None means no drag is active, and it is the only
		/// state in which the numeric boxes' handlers apply their values.
		/// </summary>
		private ColorModificationSource _modificationSource;

		/// <summary>
		/// Screen position of the wheel marker, kept in step with _H and _S after every change,
		/// whatever its source.
		/// </summary>
		private int _colorPointX = 0;

		private int _colorPointY = 0;

		private double _RGBFactor;

		private double _HFactor;

		private double _SVFactor;

		private byte _Alpha;

		private byte _Red;

		private byte _Green;

		private byte _Blue;

		private int _H;

		private int _S;

		private int _V;

		private bool _alphaEnabled;

		private Bitmap _zoomBMP = null;

		private Color _eyeDropperColor;

		// Note that _eyeDropperColor IS NOT same as _selectedColor

		private bool _usingEyeDropper = false;

		/// <summary>
		/// Handlers are attached before InitializeComponent, so the designer-created controls and
		/// the form's own events are wired by the time Load fires.
		/// </summary>
		public CustomColorDialog(Color selectedColor, bool alpha = true)
		{
			FormClosed += CustomColorDialog_FormClosed;
			HelpRequested += CustomColorDialog_HelpRequested;
			MouseUp += CustomColorDialog_MouseUp;
			MouseDown += CustomColorDialog_MouseDown;
			MouseMove += CustomColorDialog_MouseMove;
			Load += CustomColorDialog_Load;
			InitializeComponent();

			Text = GlobalFile.Language.GetString(Text);
			// Localizes the form caption, each top-level control and its direct children. The
			// children are needed for the palette buttons inside pnlPalette. Anything nested
			// deeper is not translated.
			foreach (Control control in Controls)
			{
				control.Text = GlobalFile.Language.GetString(control.Text);
				foreach (Control child in control.Controls)
				{
					child.Text = GlobalFile.Language.GetString(child.Text);
				}
			}

			// Double-buffered user painting keeps the wheel and sliders from flickering during the
			// repeated Invalidate calls made while dragging.
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

			_alphaEnabled = alpha;
			if (_alphaEnabled)
			{
				_selectedColor = selectedColor;
				_Alpha = _selectedColor.A;
			}
			else
			{
				// Without alpha, the incoming color is made opaque and the alpha box is disabled;
				// the alpha slider is ignored in MouseDown for the same reason.
				_selectedColor = Color.FromArgb(255, selectedColor);
				_Alpha = 255;
				nudA.Enabled = false;
			}

			_Red = _selectedColor.R;
			_Green = _selectedColor.G;
			_Blue = _selectedColor.B;
			// Derives the starting HSV fields so both representations describe the initial color
			// before anything is drawn.
			GetHSVFromRGB(_Red, _Green, _Blue);
		}

		public CustomColorDialog(CustomColor selectedColor, bool alpha = true)
			: this(selectedColor.ToColor(false), alpha)
		{
		}

		/// <summary>
		/// Releases the cached bitmaps, the hit-test regions and the form icon, nulling each field
		/// so a repeated call skips them. Any exception is swallowed so that base.Dispose always
		/// runs.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (_ColorWheelBMP != null)
				{
					_ColorWheelBMP.Dispose();
					_ColorWheelBMP = null;
				}
				if (_texturedBMP != null)
				{
					_texturedBMP.Dispose();
					_texturedBMP = null;
				}
				if (_linearGradientBMP != null)
				{
					_linearGradientBMP.Dispose();
					_linearGradientBMP = null;
				}
				if (_circleRegion != null)
				{
					_circleRegion.Dispose();
					_circleRegion = null;
				}
				if (_AlphaRegion != null)
				{
					_AlphaRegion.Dispose();
					_AlphaRegion = null;
				}
				if (_RedRegion != null)
				{
					_RedRegion.Dispose();
					_RedRegion = null;
				}
				if (_GreenRegion != null)
				{
					_GreenRegion.Dispose();
					_GreenRegion = null;
				}
				if (_BlueRegion != null)
				{
					_BlueRegion.Dispose();
					_BlueRegion = null;
				}
				if (_HRegion != null)
				{
					_HRegion.Dispose();
					_HRegion = null;
				}
				if (_SRegion != null)
				{
					_SRegion.Dispose();
					_SRegion = null;
				}
				if (_VRegion != null)
				{
					_VRegion.Dispose();
					_VRegion = null;
				}
				if (Icon != null)
				{
					Icon.Dispose();
					Icon = null;
				}
			}
			catch (Exception)
			{
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds one fully saturated, full-value color per wheel entry. The integer division maps
		/// index 5 to 5 * 360 / 1536 = 1 degree and the last index 1535 to 359, so the hue never
		/// reaches 360.
		/// </summary>
		private Color[] GetColors()
		{
			Color[] colors = new Color[COLOR_COUNT];
			for (int index = 0; index < COLOR_COUNT; index++)
			{
				colors[index] = RGBColorFromHSV(index * 360 / COLOR_COUNT, 100, 100);
			}
			return colors;
		}

		/// <summary>
		/// Uses floating-point division, unlike GetColors, so the points are spread evenly around
		/// the circle rather than in whole-degree steps.
		/// </summary>
		private Point[] GetPoints(double radius, Point centerPoint)
		{
			Point[] points = new Point[COLOR_COUNT];
			for (int index = 0; index < COLOR_COUNT; index++)
			{
				points[index] = GetPoint(index * 360 / (double)COLOR_COUNT, radius, centerPoint);
			}
			return points;
		}

		/// <summary>
		/// Angles run counter-clockwise from the positive X axis. Y is subtracted because screen Y
		/// grows downward. For example, 90 degrees with radius 75 around (103,103) gives (103, 28),
		/// straight above the center.
		/// </summary>
		private Point GetPoint(double degrees, double radius, Point centerPoint)
		{
			double radians = degrees / DEGREES_PER_RADIAN;
			return new Point(
				(int)Math.Round(centerPoint.X + Math.Floor(radius * Math.Cos(radians))),
				(int)Math.Round(centerPoint.Y - Math.Floor(radius * Math.Sin(radians))));
		}

		/// <summary>
		/// Hue picks the angle and saturation the fraction of the radius. For example, _S = 50 with
		/// a radius of 75 puts the marker 37.5 pixels out along angle _H.
		/// </summary>
		private Point GetColorCirclePointFromHSV()
		{
			return GetPoint(_H, _S / 100d * _circleRadius, _circleCenter);
		}

		/// <summary>
		/// Standard RGB to HSV conversion on 0..1 decimals. For example, (255,128,0): max 1, min 0,
		/// delta 1, saturation 1; red is the max, so hue = (0.502 - 0) / 1 * 60 = 30.1, giving H
		/// 30, S 100, V 100. Black and grays (max or delta 0) get hue and saturation 0.
		/// </summary>
		private void GetHSVFromRGB(byte Red, byte Green, byte Blue)
		{
			decimal red = Red / 255m;
			decimal green = Green / 255m;
			decimal blue = Blue / 255m;
			decimal min = Math.Min(Math.Min(red, green), blue);
			decimal max = Math.Max(Math.Max(red, green), blue);
			decimal value = max;
			decimal delta = max - min;
			decimal saturation;
			decimal hue;

			if (max == 0 | delta == 0)
			{
				saturation = 0;
				hue = 0;
			}
			else
			{
				saturation = delta / max;
				if (red == max)
				{
					hue = (green - blue) / delta;
				}
				else if (green == max)
				{
					hue = 2 + (blue - red) / delta;
				}
				else
				{
					hue = 4 + (red - green) / delta;
				}
			}

			hue *= 60;
			if (hue < 0)
			{
				hue += 360;
			}

			// Convert.ToInt32 on a decimal rounds half to even. A hue such as 359.6 rounds to 360,
			// and the clamp below brings it back into the 0..359 range that the numeric box and
			// RGBColorFromHSV accept.
			_H = Convert.ToInt32(hue);
			_S = Convert.ToInt32(saturation * 100);
			_V = Convert.ToInt32(value * 100);
			if (_H > 359)
			{
				_H = 359;
			}
			if (_H < 0)
			{
				_H = 0;
			}
		}

		/// <summary>
		/// Hue must be 0..359: a hue of 360 would give sector 6, which matches no case and leaves
		/// the channels at 0. Example h=30, s=100, v=100: sector 0, fraction 0.5, p=0, t=0.5, so
		/// the result is (255, 128, 0), since 127.5 rounds to even.
		/// </summary>
		private Color RGBColorFromHSV(int hue, int saturation, int value)
		{
			decimal red = 0;
			decimal green = 0;
			decimal blue = 0;
			decimal h = hue;
			decimal s = saturation / 100m;
			decimal v = value / 100m;

			if (s == 0)
			{
				red = v;
				green = v;
				blue = v;
			}
			else
			{
				decimal sectorPosition = h / 60;
				int sector = Convert.ToInt32(Math.Floor(sectorPosition));
				decimal fraction = sectorPosition - sector;
				decimal p = v * (1 - s);
				decimal q = v * (1 - s * fraction);
				decimal t = v * (1 - s * (1 - fraction));

				switch (sector)
				{
					case 0:
						red = v;
						green = t;
						blue = p;
						break;
					case 1:
						red = q;
						green = v;
						blue = p;
						break;
					case 2:
						red = p;
						green = v;
						blue = t;
						break;
					case 3:
						red = p;
						green = q;
						blue = v;
						break;
					case 4:
						red = t;
						green = p;
						blue = v;
						break;
					case 5:
						red = v;
						green = p;
						blue = q;
						break;
				}
			}

			return Color.FromArgb(Convert.ToInt32(red * 255), Convert.ToInt32(green * 255), Convert.ToInt32(blue * 255));
		}

		/// <summary>
		/// Applies one pointer position to the component chosen at MouseDown, recomputes the
		/// dependent representation and pushes all values into the numeric boxes. Those writes do
		/// not re-enter the color logic, because the handlers ignore changes while a source is set.
		/// </summary>
		private void CalculateNewColor(int x, int y)
		{
			switch (_modificationSource)
			{
				case ColorModificationSource.ColorCircle:
				{
					Point colorPoint = new Point(x, y);
					Point offset = new Point(x - _circleCenter.X, y - _circleCenter.Y);
					int degrees = CalcDegrees(offset);
					// Distance is a fraction of the radius. A click outside the wheel is capped at
					// 1 and the marker is snapped to the rim at the same angle. For example, with
					// center (103,103) and radius 75, a press at (200,103) gives hue 0, S 100,
					// marker (178,103).
					double distance = Math.Sqrt(offset.X * offset.X + offset.Y * offset.Y) / _circleRadius;
					if (distance > 1d)
					{
						distance = 1d;
						colorPoint = GetPoint(degrees, _circleRadius, new Point(_circleCenter.X, _circleCenter.Y));
					}

					_H = degrees;
					if (_H > 359)
					{
						_H = 359;
					}
					if (_H < 0)
					{
						_H = 0;
					}
					_S = (int)Math.Round(distance * 100d);
					// The wheel shows only full-value colors, so picking from it always resets V
					// to 100.
					_V = 100;

					Color color = RGBColorFromHSV(_H, _S, 100);
					_Red = color.R;
					_Green = color.G;
					_Blue = color.B;
					_colorPointX = colorPoint.X;
					_colorPointY = colorPoint.Y;
					break;
				}
				case ColorModificationSource.RGB_Alpha:
				{
					int position = x - pnlA.Left;
					if (position <= 0)
					{
						_Alpha = 0;
					}
					else if (position >= pnlA.Width)
					{
						_Alpha = 255;
					}
					else
					{
						// Linear mapping of the offset into the slider. For example, 40 pixels
						// into a 100 pixel bar gives round(0.4 * 255) = 102.
						_Alpha = (byte)Math.Round((double)position / pnlA.Width * 255d);
					}
					nudA.Value = _Alpha;
					break;
				}
				case ColorModificationSource.RGB_Red:
				{
					int position = x - pnlR.Left;
					if (position <= 0)
					{
						_Red = 0;
					}
					else if (position >= pnlA.Width)
					{
						_Red = 255;
					}
					else
					{
						_Red = (byte)Math.Round((double)position / pnlR.Width * 255d);
					}
					GetHSVFromRGB(_Red, _Green, _Blue);
					break;
				}
				case ColorModificationSource.RGB_Green:
				{
					int position = x - pnlG.Left;
					if (position <= 0)
					{
						_Green = 0;
					}
					else if (position >= pnlA.Width)
					{
						_Green = 255;
					}
					else
					{
						_Green = (byte)Math.Round((double)position / pnlG.Width * 255d);
					}
					GetHSVFromRGB(_Red, _Green, _Blue);
					break;
				}
				case ColorModificationSource.RGB_Blue:
				{
					int position = x - pnlB.Left;
					if (position <= 0)
					{
						_Blue = 0;
					}
					else if (position >= pnlA.Width)
					{
						_Blue = 255;
					}
					else
					{
						_Blue = (byte)Math.Round((double)position / pnlB.Width * 255d);
					}
					GetHSVFromRGB(_Red, _Green, _Blue);
					break;
				}
				case ColorModificationSource.HSV_Hue:
				{
					int position = x - pnlH.Left;
					if (position <= 0)
					{
						_H = 0;
					}
					else if (position >= pnlH.Width)
					{
						_H = 359;
					}
					else
					{
						// Hue scales to 359, not 360, so the right end stays valid. For example,
						// 50 of 100 pixels gives 179.5, which Math.Round takes to 180.
						_H = (int)Math.Round((double)position / pnlH.Width * 359d);
					}
					Color color = RGBColorFromHSV(_H, _S, _V);
					_Red = color.R;
					_Green = color.G;
					_Blue = color.B;
					break;
				}
				case ColorModificationSource.HSV_Saturation:
				{
					int position = x - pnlS.Left;
					if (position <= 0)
					{
						_S = 0;
					}
					else if (position >= pnlS.Width)
					{
						_S = 100;
					}
					else
					{
						_S = (int)Math.Round((double)position / pnlS.Width * 100d);
					}
					Color color = RGBColorFromHSV(_H, _S, _V);
					_Red = color.R;
					_Green = color.G;
					_Blue = color.B;
					break;
				}
				case ColorModificationSource.HSV_Value:
				{
					int position = x - pnlV.Left;
					if (position <= 0)
					{
						_V = 0;
					}
					else if (position >= pnlV.Width)
					{
						_V = 100;
					}
					else
					{
						_V = (int)Math.Round((double)position / pnlV.Width * 100d);
					}
					Color color = RGBColorFromHSV(_H, _S, _V);
					_Red = color.R;
					_Green = color.G;
					_Blue = color.B;
					break;
				}
			}

			nudR.Value = _Red;
			nudG.Value = _Green;
			nudB.Value = _Blue;
			nudH.Value = _H;
			nudS.Value = _S;
			nudV.Value = _V;

			// Slider drags change H or S without moving the pointer over the wheel, so the marker
			// is recomputed from HSV. A wheel drag already set it from the pointer.
			if (_modificationSource != ColorModificationSource.ColorCircle && _modificationSource != ColorModificationSource.None)
			{
				Point colorPoint = GetColorCirclePointFromHSV();
				_colorPointX = colorPoint.X;
				_colorPointY = colorPoint.Y;
			}
		}

		/// <summary>
		/// Returns the angle of an offset from the wheel center in 0..359 degrees,
		/// counter-clockwise with up at 90. The atan result is negated because screen Y points
		/// down. For example, (10,-10) gives 45 and (-10,-10) gives -45 + 180 = 135. Straight above
		/// the center, or the center itself, gives 90, and straight below gives 270.
		/// </summary>
		private int CalcDegrees(Point pt)
		{
			int degrees;
			if (pt.X == 0)
			{
				degrees = pt.Y > 0 ? 270 : 90;
			}
			else
			{
				degrees = (int)Math.Round(-Math.Atan((double)pt.Y / pt.X) * DEGREES_PER_RADIAN);
				if (pt.X < 0)
				{
					degrees += 180;
				}
				degrees = (degrees + 360) % 360;
			}
			return degrees;
		}

		/// <summary>
		/// Handles typed or programmatic edits of the A, R, G and B boxes. It is ignored during a
		/// drag, when CalculateNewColor is the one writing the boxes. Each call refreshes HSV and
		/// the wheel marker from the changed channel.
		/// </summary>
		private void NumericUpDown_RGB_ValueChanged(object sender, EventArgs e)
		{
			if (_modificationSource == ColorModificationSource.None)
			{
				if (sender == nudA)
				{
					_Alpha = Convert.ToByte(nudA.Value);
				}
				else if (sender == nudR)
				{
					_Red = Convert.ToByte(nudR.Value);
				}
				else if (sender == nudG)
				{
					_Green = Convert.ToByte(nudG.Value);
				}
				else if (sender == nudB)
				{
					_Blue = Convert.ToByte(nudB.Value);
				}

				GetHSVFromRGB(_Red, _Green, _Blue);
				Invalidate(false);
				Point colorPoint = GetColorCirclePointFromHSV();
				_colorPointX = colorPoint.X;
				_colorPointY = colorPoint.Y;
			}
		}

		/// <summary>
		/// Mirror of the RGB handler for the HSV boxes: it takes the edited component, rebuilds RGB
		/// from all three HSV fields, then repaints and moves the marker.
		/// </summary>
		private void NumericUpDown_HSV_ValueChanged(object sender, EventArgs e)
		{
			if (_modificationSource == ColorModificationSource.None)
			{
				if (sender == nudH)
				{
					_H = Convert.ToInt32(nudH.Value);
				}
				else if (sender == nudS)
				{
					_S = Convert.ToInt32(nudS.Value);
				}
				else if (sender == nudV)
				{
					_V = Convert.ToInt32(nudV.Value);
				}

				Color color = RGBColorFromHSV(_H, _S, _V);
				_Red = color.R;
				_Green = color.G;
				_Blue = color.B;
				Invalidate(false);
				Point colorPoint = GetColorCirclePointFromHSV();
				_colorPointX = colorPoint.X;
				_colorPointY = colorPoint.Y;
			}
		}

		private void CustomColorDialog_FormClosed(object sender, FormClosedEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		private void CustomColorDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			GlobalFile.CallHelp(this, 80250);
		}

		/// <summary>
		/// Ends any drag and restores the cursor hidden when the drag began.
		/// </summary>
		private void CustomColorDialog_MouseUp(object sender, MouseEventArgs e)
		{
			_modificationSource = ColorModificationSource.None;
			Cursor.Show();
		}

		private void CustomColorDialog_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Left)
			{
				return;
			}

			// Regions are tested in this order and the first hit wins. A press on the alpha bar
			// while alpha is disabled matches that branch but sets nothing, so no drag starts.
			if (_circleRegion != null && _circleRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.ColorCircle;
			}
			else if (_AlphaRegion != null && _AlphaRegion.IsVisible(e.X, e.Y))
			{
				if (_alphaEnabled)
				{
					_modificationSource = ColorModificationSource.RGB_Alpha;
				}
			}
			else if (_RedRegion != null && _RedRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.RGB_Red;
			}
			else if (_GreenRegion != null && _GreenRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.RGB_Green;
			}
			else if (_BlueRegion != null && _BlueRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.RGB_Blue;
			}
			else if (_HRegion != null && _HRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.HSV_Hue;
			}
			else if (_SRegion != null && _SRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.HSV_Saturation;
			}
			else if (_VRegion != null && _VRegion.IsVisible(e.X, e.Y))
			{
				_modificationSource = ColorModificationSource.HSV_Value;
			}

			if (_modificationSource != ColorModificationSource.None)
			{
				// The cursor stays hidden for the whole drag and is shown again in MouseUp.
				Cursor.Hide();
				CalculateNewColor(e.X, e.Y);
				Invalidate(false);
			}
		}

		private void CustomColorDialog_MouseMove(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && _modificationSource != ColorModificationSource.None)
			{
				CalculateNewColor(e.X, e.Y);
				Invalidate(false);
			}
		}

		/// <summary>
		/// Resets the 22 swatches to fixed opaque colors. Panels 1 to 11 form the top row and 12 to
		/// 22 the bottom row.
		/// </summary>
		private void GetPaletteDefaults()
		{
			pnlCol1.BackColor = Color.FromArgb(255, 0, 0, 0);
			pnlCol2.BackColor = Color.FromArgb(255, 64, 64, 64);
			pnlCol3.BackColor = Color.FromArgb(255, 255, 0, 0);
			pnlCol4.BackColor = Color.FromArgb(255, 255, 106, 0);
			pnlCol5.BackColor = Color.FromArgb(255, 76, 255, 0);
			pnlCol6.BackColor = Color.FromArgb(255, 0, 255, 144);
			pnlCol7.BackColor = Color.FromArgb(255, 0, 106, 179);
			pnlCol8.BackColor = Color.FromArgb(255, 0, 38, 255);
			pnlCol9.BackColor = Color.FromArgb(255, 72, 0, 255);
			pnlCol10.BackColor = Color.FromArgb(255, 178, 0, 255);
			pnlCol11.BackColor = Color.FromArgb(255, 255, 0, 110);
			pnlCol12.BackColor = Color.FromArgb(255, 255, 255, 255);
			pnlCol13.BackColor = Color.FromArgb(255, 128, 128, 128);
			pnlCol14.BackColor = Color.FromArgb(255, 127, 0, 0);
			pnlCol15.BackColor = Color.FromArgb(255, 127, 51, 0);
			pnlCol16.BackColor = Color.FromArgb(255, 38, 127, 0);
			pnlCol17.BackColor = Color.FromArgb(255, 0, 127, 70);
			pnlCol18.BackColor = Color.FromArgb(255, 0, 74, 127);
			pnlCol19.BackColor = Color.FromArgb(255, 0, 19, 127);
			pnlCol20.BackColor = Color.FromArgb(255, 33, 0, 127);
			pnlCol21.BackColor = Color.FromArgb(255, 87, 0, 127);
			pnlCol22.BackColor = Color.FromArgb(255, 127, 0, 55);
		}

		/// <summary>
		/// Owner-draws each known-color entry. The highlighted entry is filled edge to edge with
		/// its color and its name centered. Other entries get a swatch twice the row height wide,
		/// and the name starts 6 pixels past it.
		/// </summary>
		private void cmbSysColors_DrawItem(object sender, DrawItemEventArgs e)
		{
			ComboBox comboBox = sender as ComboBox;
			if (comboBox == null || e.Index < 0)
			{
				return;
			}

			SolidBrush colorBrush = null;
			SolidBrush textBrush = null;
			try
			{
				string colorName = comboBox.Items[e.Index].ToString();
				Color color = Color.FromArgb(255, Color.FromName(colorName));
				colorBrush = new SolidBrush(color);
				textBrush = new SolidBrush(e.ForeColor);
				SizeF textSize = e.Graphics.MeasureString(colorName, e.Font);
				Rectangle bounds = e.Bounds;
				float textTop = (float)(bounds.Y + (bounds.Height / 2d - textSize.Height / 2f));

				if ((e.State & DrawItemState.HotLight) == DrawItemState.Selected || (e.State & DrawItemState.Selected) == DrawItemState.Selected)
				{
					// Rec. 601 luma weights scaled by 1000, giving 0..255000. Below 96000 the name
					// is drawn in white, otherwise black. For example, Navy (0,0,128) scores 14592
					// and gets white text.
					long brightness = color.R * 299 + color.G * 587 + color.B * 114;
					if (brightness < 96000L)
					{
						textBrush = new SolidBrush(Color.White);
					}
					else
					{
						textBrush = new SolidBrush(Color.Black);
					}

					e.Graphics.FillRectangle(colorBrush, bounds.X + 1, bounds.Y + 1, bounds.Width - 2, bounds.Height - 2);
					e.Graphics.DrawRectangle(Pens.Black, bounds.X + 1, bounds.Y + 1, bounds.Width - 2, bounds.Height - 2);
					e.Graphics.DrawString(colorName, e.Font, textBrush, (float)(bounds.Width / 2d - textSize.Width / 2f), textTop);
				}
				else
				{
					e.DrawBackground();
					e.Graphics.FillRectangle(colorBrush, bounds.X + 1, bounds.Y + 1, bounds.Height * 2, bounds.Height - 2);
					e.Graphics.DrawRectangle(Pens.Black, bounds.X + 1, bounds.Y + 1, bounds.Height * 2, bounds.Height - 2);
					e.Graphics.DrawString(colorName, e.Font, textBrush, bounds.Height * 2 + 1 + 5, textTop);
				}
			}
			catch (Exception)
			{
			}
			finally
			{
				if (textBrush != null)
				{
					textBrush.Dispose();
				}
				if (colorBrush != null)
				{
					colorBrush.Dispose();
				}
			}
		}

		/// <summary>
		/// Takes the chosen known color including its own alpha, then rewrites every box. Because
		/// no drag is active, each box's ValueChanged handler also runs on the value just stored.
		/// </summary>
		private void cmbSysColors_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				if (cmbSysColors.SelectedItem != null)
				{
					string colorName = cmbSysColors.SelectedItem.ToString();
					_selectedColor = Color.FromName(colorName);
					_Alpha = _selectedColor.A;
					_Red = _selectedColor.R;
					_Green = _selectedColor.G;
					_Blue = _selectedColor.B;
					GetHSVFromRGB(_Red, _Green, _Blue);
					nudA.Value = _Alpha;
					nudR.Value = _Red;
					nudG.Value = _Green;
					nudB.Value = _Blue;
					nudH.Value = _H;
					nudS.Value = _S;
					nudV.Value = _V;
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox("cmbSysColors_SelectedIndexChanged():\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}

		/// <summary>
		/// Lists every KnownColor name and widens the drop-down to fit the longest one plus 80
		/// pixels for the swatch. It only ever widens beyond the designer's 128 and never narrows.
		/// </summary>
		private void GetKnownColorList()
		{
			Graphics graphics = null;
			try
			{
				string[] colorNames = Enum.GetNames(typeof(KnownColor));
				int dropDownWidth = cmbSysColors.DropDownWidth;
				graphics = CreateGraphics();
				foreach (string colorName in colorNames)
				{
					SizeF textSize = graphics.MeasureString(colorName, cmbSysColors.Font);
					int textWidth = (int)Math.Round((double)textSize.Width);
					if (textWidth > dropDownWidth)
					{
						dropDownWidth = textWidth;
					}
				}
				dropDownWidth += 80;

				cmbSysColors.Items.AddRange(colorNames);
				cmbSysColors.Sorted = true;
				if (dropDownWidth > cmbSysColors.DropDownWidth)
				{
					cmbSysColors.DropDownWidth = dropDownWidth;
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox("GetKnownColorList():\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
			}
			finally
			{
				if (graphics != null)
				{
					graphics.Dispose();
				}
			}
		}

		/// <summary>
		/// Left click loads the swatch color into the editor and moves the wheel marker. Right
		/// click stores the current color, with alpha, into the swatch.
		/// </summary>
		private void SelectColorFromPalette(object sender, MouseEventArgs e)
		{
			try
			{
				Panel panel = sender as Panel;
				if (panel == null)
				{
					return;
				}

				if (e.Button == MouseButtons.Left)
				{
					Color color = panel.BackColor;
					_Alpha = color.A;
					_Red = color.R;
					_Green = color.G;
					_Blue = color.B;
					GetHSVFromRGB(_Red, _Green, _Blue);
					nudA.Value = _Alpha;
					nudR.Value = _Red;
					nudG.Value = _Green;
					nudB.Value = _Blue;
					nudH.Value = _H;
					nudS.Value = _S;
					nudV.Value = _V;
					Point colorPoint = GetColorCirclePointFromHSV();
					_colorPointX = colorPoint.X;
					_colorPointY = colorPoint.Y;
				}
				else if (e.Button == MouseButtons.Right)
				{
					panel.BackColor = Color.FromArgb(_Alpha, _Red, _Green, _Blue);
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox("SelectColorFromPalette():\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}

		/// <summary>
		/// Commits the component fields. The button's DialogResult of OK then closes the form, so
		/// SelectedColor reflects this value afterwards.
		/// </summary>
		private void btnOK_Click(object sender, EventArgs e)
		{
			_selectedColor = Color.FromArgb(_Alpha, _Red, _Green, _Blue);
		}

		private void btnEyeDropper_MouseEnter(object sender, EventArgs e)
		{
			btnEyeDropper.FlatAppearance.BorderSize = 1;
		}

		private void btnEyeDropper_MouseLeave(object sender, EventArgs e)
		{
			btnEyeDropper.FlatAppearance.BorderSize = 0;
		}

		/// <summary>
		/// While the left button is held after pressing the eyedropper, copies a small screen
		/// square centered on the pointer and samples its middle pixel. With a 12 pixel bitmap,
		/// that is pixel (6,6). The bitmap is created lazily on the first move and reused.
		/// </summary>
		private void btnEyeDropper_MouseMove(object sender, MouseEventArgs e)
		{
			try
			{
				if (e.Button == MouseButtons.Left)
				{
					if (_zoomBMP == null)
					{
						int zoomSize = (int)Math.Round(pnlPalette.Height / (double)ZOOMFACTOR);
						_zoomBMP = new Bitmap(zoomSize, zoomSize);
					}

					Point location = Control.MousePosition;
					location.X = (int)Math.Round(location.X - _zoomBMP.Width / 2d);
					location.Y = (int)Math.Round(location.Y - _zoomBMP.Height / 2d);

					using (Graphics graphics = Graphics.FromImage(_zoomBMP))
					{
						graphics.CopyFromScreen(location.X, location.Y, 0, 0, _zoomBMP.Size);
					}

					_eyeDropperColor = _zoomBMP.GetPixel((int)Math.Round(_zoomBMP.Width / 2d), (int)Math.Round(_zoomBMP.Height / 2d));
					// Repaints only the area the hidden palette panel occupied, rather than the
					// whole form, on each move.
					Invalidate(pnlPalette.Bounds);
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox("btnEyeDropper_MouseMove:\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}

		/// <summary>
		/// Starts sampling: the palette panel is hidden and the label changed so that area is free
		/// while the button is held.
		/// </summary>
		private void btnEyeDropper_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				btnEyeDropper.Cursor = Cursors.Cross;
				lblPalette.Text = "EyeDroppper";
				pnlPalette.Visible = false;
				_usingEyeDropper = true;
			}
		}

		private void btnEyeDropper_MouseUp(object sender, MouseEventArgs e)
		{
			try
			{
				if (e.Button == MouseButtons.Left)
				{
					// Applies the last sampled color as opaque. If the pointer never moved while
					// held, the color from the previous sampling is used, or all channels 0 on
					// first use.
					_selectedColor = _eyeDropperColor;
					_Alpha = 255;
					_Red = _eyeDropperColor.R;
					_Green = _eyeDropperColor.G;
					_Blue = _eyeDropperColor.B;
					GetHSVFromRGB(_Red, _Green, _Blue);

					if (_zoomBMP != null)
					{
						// The capture bitmap is released on each release so the next sampling
						// session creates a fresh one.
						_zoomBMP.Dispose();
						_zoomBMP = null;
					}

					nudA.Value = _Alpha;
					nudR.Value = _Red;
					nudG.Value = _Green;
					nudB.Value = _Blue;
					nudH.Value = _H;
					nudS.Value = _S;
					nudV.Value = _V;

					lblPalette.Text = "Palette";
					_usingEyeDropper = false;
					pnlPalette.Visible = true;
					btnEyeDropper.Cursor = Cursors.Default;
					Invalidate();
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox("btnEyeDropper_MouseUp:\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}

		private void btnImportPalette_Click(object sender, EventArgs e)
		{
			frmColorPaletteManager paletteManager = new frmColorPaletteManager(ColorPaletteAction.Import);
			if (paletteManager.ShowDialog() == DialogResult.OK)
			{
				Color[] palette = paletteManager.GetPalette();
				if (palette != null && palette.Length > 0)
				{
					// Copies at most 22 colors in order into pnlCol1 to pnlCol22, looked up by
					// control name. A shorter palette leaves the remaining swatches unchanged.
					int lastIndex = Math.Min(21, palette.Length - 1);
					for (int index = 0; index <= lastIndex; index++)
					{
						Panel panel = pnlPalette.Controls["pnlCol" + (index + 1).ToString()] as Panel;
						if (panel != null)
						{
							panel.BackColor = palette[index];
						}
					}
				}
			}
			paletteManager.Dispose();
		}

		private void btnExportPalette_Click(object sender, EventArgs e)
		{
			frmColorPaletteManager paletteManager = new frmColorPaletteManager(ColorPaletteAction.Export);
			if (paletteManager.ShowDialog() == DialogResult.OK)
			{
				// Collects the 22 swatches in name order. A swatch that cannot be found leaves its
				// slot as the default Color value.
				Color[] palette = new Color[22];
				for (int index = 0; index <= 21; index++)
				{
					Panel panel = pnlPalette.Controls["pnlCol" + (index + 1).ToString()] as Panel;
					if (panel != null)
					{
						palette[index] = panel.BackColor;
					}
				}
				paletteManager.SavePalette(ref palette);
			}
			paletteManager.Dispose();
		}

		private void btnDefaultPalette_Click(object sender, EventArgs e)
		{
			GetPaletteDefaults();
		}
	}
}
