/*
 * A dialog that picks a source and a target channel number for one group of the variable table.
 * The constructor only reads the array and presets the source with the Kopplung of the first entry
 * in that group's row whose value is nonzero. The caller reads KanalNR_From and KanalNR_To after
 * the dialog closes with Yes.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Tauscht den Kanal der Variablen einer VDF-Gruppe: von KanalNR_From nach KanalNR_To (Ja bestätigt).
	/// </summary>
	public partial class Frm_ChannelExChange : Form
	{
		/// <summary>
		/// Both spinners allow 0 to 255, because the default Minimum is 0.
		/// </summary>
		private readonly NumericUpDown nudVon = new NumericUpDown { Maximum = 255 };
		private readonly NumericUpDown nudNach = new NumericUpDown { Maximum = 255 };

		public Frm_ChannelExChange(ref PV_Struct[,] vdf, int gruppe)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = GlobalFile.Language.GetString("*Kanal") + " - " + GlobalFile.glbProject.GruppenNamen[gruppe];
			Size = new System.Drawing.Size(300, 150);
			// Vorgabe: der Kanal der ersten gekoppelten Variable der Gruppe.
			for (int pv = 0; pv < vdf.GetLength(1); pv++)
				if (vdf[gruppe, pv].Kopplung != 0) { nudVon.Value = vdf[gruppe, pv].Kopplung; break; }
			TableLayoutPanel t = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
			t.Controls.Add(new Label { Text = GlobalFile.Language.GetString("*Von"), AutoSize = true }, 0, 0);
			t.Controls.Add(nudVon, 1, 0);
			t.Controls.Add(new Label { Text = GlobalFile.Language.GetString("*Nach"), AutoSize = true }, 0, 1);
			t.Controls.Add(nudNach, 1, 1);
			Controls.Add(t);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel);
			// OK returns DialogResult.Yes rather than OK, so callers must test for Yes.
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*OK"), DialogResult.Yes);
		}

		public int KanalNR_From
		{
			// The decimal Value is cast to int, and the 0 to 255 range cannot overflow.
			get { return (int)nudVon.Value; }
		}

		public int KanalNR_To
		{
			get { return (int)nudNach.Value; }
		}
	}
}
