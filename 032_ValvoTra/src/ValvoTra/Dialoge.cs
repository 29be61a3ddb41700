using System;
using System.Windows.Forms;

namespace ValvoTra
{
	// Gemeinsamer Aufbau der kleinen Dialoge: Inhalt oben, Knöpfe unten rechts.
	internal static class DialogAufbau
	{
		public static Button Knopf(Form f, FlowLayoutPanel unten, string text, DialogResult ergebnis)
		{
			Button b = new Button { Text = text, DialogResult = ergebnis, AutoSize = true };
			unten.Controls.Add(b);
			return b;
		}

		public static FlowLayoutPanel Unten(Form f)
		{
			FlowLayoutPanel unten = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
			f.Controls.Add(unten);
			f.FormBorderStyle = FormBorderStyle.FixedDialog;
			f.StartPosition = FormStartPosition.CenterParent;
			f.MinimizeBox = false;
			f.MaximizeBox = false;
			return unten;
		}
	}
}
