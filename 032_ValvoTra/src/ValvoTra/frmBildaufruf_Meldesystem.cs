/*
 * Offers every named picture of the project in a drop-down, after an empty first entry, and
 * returns the chosen picture's index as text through Aufruf. Entries show the 1-based number with
 * four digits and the trimmed name, but they store the 0-based index.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	/// <summary>Wahl des Bildes, das eine Meldung aufruft; Aufruf ist die Bildnummer (0-basiert) oder leer.</summary>
	public partial class frmBildaufruf_Meldesystem : Form
	{
		private readonly ComboBox cmbBild = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };

		public frmBildaufruf_Meldesystem(string aufruf)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			StartPosition = FormStartPosition.Manual;
			Text = GlobalFile.Language.GetString("*Bildaufruf");
			Size = new System.Drawing.Size(360, 120);
			cmbBild.Items.Add(string.Empty);
			for (int i = 0; i < GlobalFile.glbProject.BildNamen.Length; i++)
				if (GlobalFile.glbProject.BildNamen[i] != null)
				{
					// Example: index 4 named " Pumpe" is shown as "[0005] Pumpe" and stores Nr 4.
					cmbBild.Items.Add(new BildEintrag { Nr = i, Text = "[" + Strings.Format(i + 1, "0000") + "] " + GlobalFile.glbProject.BildNamen[i].Trim() });
					// Preselects the entry whose index equals the parsed aufruf. If nothing
					// matches, nothing is selected and Aufruf returns empty.
					if (int.TryParse(aufruf, out int nr) && nr == i) cmbBild.SelectedIndex = cmbBild.Items.Count - 1;
				}
			Controls.Add(cmbBild);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*OK"), DialogResult.OK);
		}

		private class BildEintrag
		{
			public int Nr;
			public string Text;
			public override string ToString() { return Text; }
		}

		public string Aufruf
		{
			// The empty first entry is a plain string, not a BildEintrag, so choosing it also
			// yields an empty string.
			get { return cmbBild.SelectedItem is BildEintrag b ? b.Nr.ToString() : string.Empty; }
		}
	}
}
