/*
 * Draws an ellipse outline directly onto a device context fetched for the desktop window, so
 * coordinates are screen-based, and answers help requests with a fixed help id.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	public partial class frmLanneTecPaint : DockContent
	{
		[StructLayout(LayoutKind.Sequential)]
		private struct BITMAPINFOHEADER
		{
			public int biSize;

			public int biWidth;

			public int biHeight;

			public short biPlanes;

			public short biBitCount;

			public int biCompression;

			public int biSizeImage;

			public int biXPelsPerMeter;

			public int biYPelsPerMeter;

			public int biClrUsed;

			public int biClrImportant;
		}

		public void DrawReversibleEllipse(Rectangle rectangle, Color backColor, FrameStyle style)
		{
			int num;
			Color value;
			// Black, brightness 0, gives mix mode 10 with white; brightness 0.5 or above gives
			// mode 7 with black.
			if (backColor.GetBrightness() < 0.5)
			{
				num = 10;
				value = Color.White;
			}
			else
			{
				num = 7;
				value = Color.Black;
			}
			IntPtr desktopWindow = ModApi.GetDesktopWindow();
			IntPtr ptr = ModApi.IntGetDCEx(new HandleRef(null, desktopWindow), new HandleRef(null, IntPtr.Zero), 1027);
			// Dashed frames use pen style 2 at width 1, others style 0 at width 2, both in
			// backColor.
			IntPtr ptr2 = ((FrameStyle.Dashed == style) ? ModApi.IntCreatePen(2, 1, ColorTranslator.ToWin32(backColor)) : ModApi.IntCreatePen(0, 2, ColorTranslator.ToWin32(backColor)));
			int hDc = ModApi.SetROP2(new HandleRef(null, ptr), num);
			IntPtr hdc = SelectObject(ptr, ModApi.GetStockObject(5));
			IntPtr hdc2 = SelectObject(ptr, ptr2);
			ModApi.SetBkColor(new HandleRef(null, ptr), ColorTranslator.ToWin32(value));
			ModApi.IntEllipse(new HandleRef(null, ptr), rectangle.X, rectangle.Y, rectangle.Right, rectangle.Bottom);
			// Mode and selections are restored before DeleteObject because a pen still selected in
			// a DC must not be deleted; the DC is released last.
			ModApi.SetROP2(new HandleRef(null, ptr), hDc);
			SelectObject(ptr, hdc);
			SelectObject(ptr, hdc2);
			if (ptr2 != IntPtr.Zero)
			{
				DeleteObject(ptr2);
			}
			ModApi.ReleaseDC(IntPtr.Zero, ptr);
		}

		private void frmLanneTecPaint_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			GlobalFile.CallHelp(this, 1520);
		}
	}
}
