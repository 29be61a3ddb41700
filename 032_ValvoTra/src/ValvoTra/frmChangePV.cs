using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Eingabe einer Zahl für die Parameter eines Funktionsbausteins: neue Gruppe (Modus 0), PV (1),
	/// Offset (2), Verschiebung (4) und weitere; getValue ist die Eingabe.
	/// </summary>
	public partial class frmChangePV : Form
	{
		private readonly NumericUpDown nudWert = new NumericUpDown { Dock = DockStyle.Top, Minimum = -32768, Maximum = 32767 };

		public frmChangePV(int modus, string pvAdresse, int vorgabe)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = "PV " + pvAdresse;
			Size = new System.Drawing.Size(300, 120);
			if (modus <= 1) { nudWert.Minimum = 0; nudWert.Maximum = 255; }
			if (modus == 2) { nudWert.Minimum = 0; nudWert.Maximum = 15; }
			if (vorgabe >= nudWert.Minimum && vorgabe <= nudWert.Maximum) nudWert.Value = vorgabe;
			if (modus == 9) { txtPV.Text = pvAdresse; Controls.Add(txtPV); } else Controls.Add(nudWert);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*OK"), DialogResult.OK);
		}

		// Modus 9: eine ganze PV-Adresse "Gruppe/PV/Offset/Bits".
		private readonly TextBox txtPV = new TextBox { Dock = DockStyle.Top };

		public PVADR getPV
		{
			get { return new PVADR(txtPV.Text); }
		}

		public int getValue
		{
			get { return (int)nudWert.Value; }
		}
	}
}
