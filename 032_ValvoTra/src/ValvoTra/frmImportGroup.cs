/*
 * Asks for a project file and a group number in a fixed dialog. The entries are copied into the
 * public fields Projekt and Gruppe only when the dialog closes with OK.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Wahl des Projekts und der VDF-Gruppe, aus der eine Gruppe übernommen wird. Projekt ist die
	/// Projektdatei, Gruppe die Gruppennummer.
	/// </summary>
	public partial class frmImportGroup : Form
	{
		public string Projekt;
		public int Gruppe;

		private readonly TextBox txtProjekt = new TextBox();
		/// <summary>
		/// Group numbers run from 0 to 255.
		/// </summary>
		private readonly NumericUpDown nudGruppe = new NumericUpDown { Maximum = 255 };

		/// <summary>
		/// Starts with an empty project box.
		/// </summary>
		public frmImportGroup() : this(null)
		{
		}

		public frmImportGroup(string projekt)
		{
			Projekt = projekt;
			Text = GlobalFile.Language.GetString("*ImportVDFGroup");
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			Size = new System.Drawing.Size(460, 160);
			txtProjekt.Text = projekt;
			Button suchen = new Button { Text = "...", Width = 30 };
			suchen.Click += (s, e) =>
			{
				using (OpenFileDialog dlg = new OpenFileDialog { FileName = txtProjekt.Text })
					if (dlg.ShowDialog() == DialogResult.OK) txtProjekt.Text = dlg.FileName;
			};
			TableLayoutPanel t = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3 };
			t.Controls.Add(new Label { Text = GlobalFile.Language.GetString("*Projekt"), AutoSize = true }, 0, 0);
			txtProjekt.Dock = DockStyle.Fill;
			t.Controls.Add(txtProjekt, 1, 0);
			t.Controls.Add(suchen, 2, 0);
			t.Controls.Add(new Label { Text = GlobalFile.Language.GetString("*Gruppe"), AutoSize = true }, 0, 1);
			t.Controls.Add(nudGruppe, 1, 1);
			DialogAufbau.OkAbbrechen(this, t);
			// On Cancel, Projekt keeps the value passed in and Gruppe keeps its previous value,
			// which is 0 for a new dialog.
			FormClosing += (s, e) =>
			{
				if (DialogResult != DialogResult.OK) return;
				Projekt = txtProjekt.Text;
				Gruppe = (int)nudGruppe.Value;
			};
		}
	}
}
