/*
 * Edits the project's permission names in a one-column grid. There is one row per entry of
 * glbProject.Berechtigung, with 1-based row headers. Edits go back into that array, and the
 * project is flagged as changed, only when the dialog closes with OK.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Texte -> Berechtigungen: die Namen der 32 Berechtigungsstufen (Passwortstufe n = Zeile n), die
	/// die Felder zur Wahl anbieten (PasswortConverter) und die Laufzeit aus VREBEZ.TXT liest.
	/// </summary>
	public partial class frmBerechtigungen : Form
	{
		internal DataGridView dgvBerechtigungen = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersWidth = 50 };

		public frmBerechtigungen()
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			FormBorderStyle = FormBorderStyle.Sizable;
			Text = GlobalFile.Language.GetString("*frmBerechtigungen");
			Size = new System.Drawing.Size(420, 600);
			dgvBerechtigungen.Columns.Add("Name", GlobalFile.Language.GetString("*Name"));
			dgvBerechtigungen.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			// The row count follows the array length, so the write-back loop stays inside the
			// array.
			dgvBerechtigungen.RowCount = GlobalFile.glbProject.Berechtigung.Length;
			for (int i = 0; i < dgvBerechtigungen.RowCount; i++)
			{
				dgvBerechtigungen.Rows[i].HeaderCell.Value = (i + 1).ToString();
				dgvBerechtigungen[0, i].Value = GlobalFile.glbProject.Berechtigung[i];
			}
			Controls.Add(dgvBerechtigungen);
			// Bringing the filled grid to the front makes it dock last, so it takes only the space
			// left by the bottom button panel.
			dgvBerechtigungen.BringToFront();
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*OK"), DialogResult.OK);
			FormClosing += frmBerechtigungen_FormClosing;
		}

		private void frmBerechtigungen_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (DialogResult != DialogResult.OK) return;
			// Commits a cell that is still being edited, so the last typed name is saved too.
			dgvBerechtigungen.EndEdit();
			for (int i = 0; i < dgvBerechtigungen.RowCount; i++)
				GlobalFile.glbProject.Berechtigung[i] = Convert.ToString(dgvBerechtigungen[0, i].Value) ?? string.Empty;
			GlobalFile.SetChangeFlag(true);
		}
	}
}
