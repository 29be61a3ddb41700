/*
 * Shows the project's field texts in a grid and, in edit mode, writes them back. The constructor
 * builds one row per text number and one column per language, and fills each cell from
 * FieldTextList under TextKey(row + 1, column + 1). The closing handler walks the same grid with
 * the same keys. It stores the cells only when the dialog is in edit mode and closes with OK;
 * selection mode never changes the list.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Die Feldtexte des Projekts: eine Zeile je Textnummer, eine Spalte je Sprache. Modus 0
	/// bearbeitet sie (OK übernimmt die Änderungen), Modus 1 wählt einen Text (die aktuelle Zeile);
	/// textNr ist die Zeile, die anfangs gewählt ist.
	/// </summary>
	public partial class frmFeldTexte : Form
	{
		public DataGridView dgvFeldTexte = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false };
		private readonly int m_Modus;

		public frmFeldTexte(int modus, int textNr)
		{
			m_Modus = modus;
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			FormBorderStyle = FormBorderStyle.Sizable;
			Text = GlobalFile.Language.GetString("*frmFeldTexte");
			Size = new System.Drawing.Size(700, 500);
			// At least one language column is created, even when the project reports zero
			// languages.
			int sprachen = Math.Max(1, (int)GlobalFile.glbProject.LanguageCount);
			for (int l = 0; l < sprachen; l++)
				dgvFeldTexte.Columns.Add("L" + l, (l + 1).ToString());
			// There are always at least 4096 rows, or two more than the highest known text number
			// if that is larger.
			dgvFeldTexte.RowCount = Math.Max(4096, TextKey.MaxTextNr + 2);
			for (int r = 0; r < dgvFeldTexte.RowCount; r++)
			{
				dgvFeldTexte.Rows[r].HeaderCell.Value = (r + 1).ToString();
				for (int l = 0; l < sprachen; l++)
				{
					TextKey k = new TextKey(r + 1, l + 1);
					if (GlobalFile.glbProject.FieldTextList.ContainsKey(k))
						dgvFeldTexte[l, r].Value = GlobalFile.glbProject.FieldTextList[k];
				}
			}
			dgvFeldTexte.ReadOnly = modus != 0;
			dgvFeldTexte.RowHeadersWidth = 60;
			if (textNr >= 0 && textNr < dgvFeldTexte.RowCount)
				dgvFeldTexte.CurrentCell = dgvFeldTexte[0, textNr];
			Controls.Add(dgvFeldTexte);
			dgvFeldTexte.BringToFront();
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*OK"), DialogResult.OK);
			// In selection mode a double-click on a row closes the dialog with OK. Header clicks
			// have RowIndex -1 and are ignored.
			dgvFeldTexte.CellDoubleClick += (s, e) => { if (m_Modus == 1 && e.RowIndex >= 0) { DialogResult = DialogResult.OK; } };
			FormClosing += frmFeldTexte_FormClosing;
		}

		private void frmFeldTexte_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Cancel, or selection mode, leaves FieldTextList exactly as it was.
			if (m_Modus != 0 || DialogResult != DialogResult.OK) return;
			for (int r = 0; r < dgvFeldTexte.RowCount; r++)
				for (int l = 0; l < dgvFeldTexte.ColumnCount; l++)
				{
					TextKey k = new TextKey(r + 1, l + 1);
					object wert = dgvFeldTexte[l, r].Value;
					// A null or empty cell removes its key, so clearing a cell deletes that text.
					// Any other value replaces the entry or adds it.
					if (wert == null || wert.ToString().Length == 0)
						GlobalFile.glbProject.FieldTextList.Remove(k);
					else
						GlobalFile.glbProject.FieldTextList[k] = wert.ToString();
				}
			// The project is marked changed after every OK in edit mode, even when no cell
			// differs.
			GlobalFile.SetChangeFlag(true);
		}
	}
}
