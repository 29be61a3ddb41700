/*
 * Borderless progress bar: the caller passes a total count and colours, then calls SetValue after
 * each step. OnPaint draws a bar in proportion to value over count and centres the text over it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
	// Fortschrittsanzeige beim Laden der zuletzt geöffneten Bilder.
	public partial class frmLoading : Form
	{
		private readonly int m_Anzahl;
		private readonly string m_Text;
		private readonly Color m_Vorne;
		private readonly Color m_Hinten;
		private int m_Wert;

		public frmLoading(Form owner, int anzahl, string text, Color vorne, Color hinten, Font font)
		{
			Owner = owner;
			// The count is clamped to at least 1 so that the division in OnPaint never divides by
			// zero.
			m_Anzahl = Math.Max(1, anzahl);
			m_Text = text;
			m_Vorne = vorne;
			m_Hinten = hinten;
			Font = font;
			FormBorderStyle = FormBorderStyle.None;
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			Size = new Size(400, 60);
			DoubleBuffered = true;
		}

		public void SetValue(int wert)
		{
			m_Wert = wert;
			Refresh();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			e.Graphics.Clear(m_Hinten);
			// The value is capped at the count. With width 400 and count 4, a value of 3 gives a
			// 300-pixel bar and a value of 7 gives the full 400.
			using (Brush b = new SolidBrush(m_Vorne))
				e.Graphics.FillRectangle(b, 0, 0, Width * Math.Min(m_Wert, m_Anzahl) / m_Anzahl, Height);
			TextRenderer.DrawText(e.Graphics, m_Text, Font, ClientRectangle, Color.White, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
		}
	}
}
