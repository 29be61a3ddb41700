/*
 * Lays out the button strip of the small dialogs. Unten docks a right-to-left panel at the bottom
 * of a form, turns the form into a fixed, centred dialog and returns the panel that Knopf then
 * fills, so the first button added sits rightmost. OkAbbrechen builds its own panel with localized
 * OK and Cancel buttons and adds the given content controls.
 */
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

		// OK und Abbrechen unten rechts (Eingabe- und Escape-Taste), der Inhalt darüber.
		public static void OkAbbrechen(Form f, params Control[] inhalt)
		{
			Button ok = new Button { Text = GlobalFile.Language.GetString("*OK"), DialogResult = DialogResult.OK };
			Button abbrechen = new Button { Text = GlobalFile.Language.GetString("*Cancel"), DialogResult = DialogResult.Cancel };
			FlowLayoutPanel unten = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
			// Cancel is added first, so the right-to-left flow puts it at the right edge with OK
			// to its left.
			unten.Controls.Add(abbrechen);
			unten.Controls.Add(ok);
			foreach (Control c in inhalt) f.Controls.Add(c);
			f.Controls.Add(unten);
			f.AcceptButton = ok;
			f.CancelButton = abbrechen;
		}
	}
}
