/*
 * Prepares the color dialog on load: the bar panels become hit regions, the color circle is sized
 * from the hue bar's position, and its marker is placed from the current HSV values. After that,
 * the numeric fields and the preview show the stored color.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
	// Vorbereitung: Trefferbereiche der Farbbalken, Farbkreis, Zahlenfelder, Liste der benannten Farben.
	public partial class CustomColorDialog : Form
	{
		private void CustomColorDialog_Load(object sender, EventArgs e)
		{
			_AlphaRegion = new Region(pnlA.Bounds);
			_RedRegion = new Region(pnlR.Bounds);
			_GreenRegion = new Region(pnlG.Bounds);
			_BlueRegion = new Region(pnlB.Bounds);
			_HRegion = new Region(pnlH.Bounds);
			_SRegion = new Region(pnlS.Bounds);
			_VRegion = new Region(pnlV.Bounds);
			// Der Farbkreis steht links über den Balken.
			_circleRadius = Math.Max(1, (pnlH.Top - 16) / 2);
			_circleCenter = new Point(pnlH.Left + _circleRadius, 8 + _circleRadius);
			System.Drawing.Drawing2D.GraphicsPath kreis = new System.Drawing.Drawing2D.GraphicsPath();
			kreis.AddEllipse(_circleCenter.X - _circleRadius, _circleCenter.Y - _circleRadius, 2 * _circleRadius, 2 * _circleRadius);
			_circleRegion = new Region(kreis);
			Point colorPoint = GetColorCirclePointFromHSV();
			_colorPointX = colorPoint.X;
			_colorPointY = colorPoint.Y;
			_modificationSource = ColorModificationSource.ColorCircle;
			nudA.Value = _Alpha;
			nudR.Value = _Red;
			nudG.Value = _Green;
			nudB.Value = _Blue;
			nudH.Value = _H;
			nudS.Value = _S;
			nudV.Value = _V;
			_modificationSource = ColorModificationSource.None;
			pnlSelectedColor.BackColor = Color.FromArgb(_Alpha, _Red, _Green, _Blue);
			GetKnownColorList();
		}
	}
}
