/*
 * Edits one script condition in a small dialog. The caller sets the public fields, calls anzeige()
 * to copy them into the five inputs, shows the form, and reads the fields again after it closes.
 * The constructor lays out one label and one input per row in a two-column table. The FormClosing
 * handler copies the inputs back only when DialogResult is OK, so Cancel leaves every field as it
 * was.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Bedingung eines Skripts: die Prozessvariable (GR/PV/Offset), ihr globaler Name und der
	/// Modus der Bedingung. anzeige() überträgt die Werte in die Eingaben; OK übernimmt sie.
	/// </summary>
	public partial class SCRIPT_FRM_VDF_BEDINGUNG : Form
	{
		public int GR;
		public int PV;
		public int Offset;
		public int Modus;
		public string GlobalName = string.Empty;

		/// <summary>
		/// These maximums are the same limits that anzeige() clamps to, so any value it assigns
		/// fits.
		/// </summary>
		private readonly NumericUpDown nudGR = new NumericUpDown { Maximum = 255 };
		private readonly NumericUpDown nudPV = new NumericUpDown { Maximum = 255 };
		private readonly NumericUpDown nudOffset = new NumericUpDown { Maximum = 15 };
		private readonly NumericUpDown nudModus = new NumericUpDown { Maximum = 255 };
		private readonly TextBox txtName = new TextBox();

		public SCRIPT_FRM_VDF_BEDINGUNG()
		{
			Text = "VDF";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			Size = new System.Drawing.Size(300, 240);
			TableLayoutPanel t = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
			string[] namen = { "GR", "PV", "Offset", "Modus", "Name" };
			Control[] eingaben = { nudGR, nudPV, nudOffset, nudModus, txtName };
			for (int i = 0; i < namen.Length; i++)
			{
				t.Controls.Add(new Label { Text = namen[i], AutoSize = true }, 0, i);
				eingaben[i].Dock = DockStyle.Fill;
				t.Controls.Add(eingaben[i], 1, i);
			}
			DialogAufbau.OkAbbrechen(this, t);
			// Runs on every close, but writes only on OK, so the public fields always keep either
			// their old values or the confirmed input.
			FormClosing += (s, e) =>
			{
				if (DialogResult != DialogResult.OK) return;
				GR = (int)nudGR.Value;
				PV = (int)nudPV.Value;
				Offset = (int)nudOffset.Value;
				Modus = (int)nudModus.Value;
				GlobalName = txtName.Text;
			};
		}

		public void anzeige()
		{
			// NumericUpDown.Value throws outside Minimum..Maximum, so each value is clamped first.
			// Example: GR = 300 shows 255 and Offset = -3 shows 0. The clamped value replaces the
			// field only if the user then confirms with OK.
			nudGR.Value = Math.Max(0, Math.Min(255, GR));
			nudPV.Value = Math.Max(0, Math.Min(255, PV));
			nudOffset.Value = Math.Max(0, Math.Min(15, Offset));
			nudModus.Value = Math.Max(0, Math.Min(255, Modus));
			txtName.Text = GlobalName;
		}
	}
}
