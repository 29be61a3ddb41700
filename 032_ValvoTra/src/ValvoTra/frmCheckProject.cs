/*
 * Checks the project for pictures that contain several fields with the same field number, and
 * lists them when the form loads. Prüfen groups the fields by picture and number, keeps each field
 * after the first in every group, and enables renumbering only if any remain. Renumbering hands
 * that list to frmDoppelteFeldnummern. After OK it flags the project as changed and refreshes
 * every open picture window, and the check then runs again in either case.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Projekt -> Prüfen: sucht Felder eines Bildes mit derselben Feldnummer. Die Liste nennt je
	/// Bild und Nummer die Felder nach dem ersten; "Nummern ändern" gibt ihnen in
	/// frmDoppelteFeldnummern freie Nummern.
	/// </summary>
	public partial class frmCheckProject : Form
	{
		private readonly ListBox lstErgebnis = new ListBox { Name = "lstErgebnis", Dock = DockStyle.Fill, IntegralHeight = false };
		private readonly Button btnRenumber;
		private List<Feld> m_Doppelte = new List<Feld>();

		public frmCheckProject()
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = GlobalFile.Language.GetString("*frmCheckProject");
			Size = new Size(480, 320);
			Controls.Add(lstErgebnis);
			lstErgebnis.BringToFront();
			// DialogResult.None keeps these buttons from closing the form on their own. Close
			// closes it explicitly, while renumbering leaves it open.
			Button btnClose = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*btnClose"), DialogResult.None);
			btnClose.Name = "btnClose";
			btnClose.Click += (s, e) => Close();
			btnRenumber = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*frmCheckProject_btnRenumber"), DialogResult.None);
			btnRenumber.Name = "btnRenumber";
			btnRenumber.Click += (s, e) => Umnummerieren();
			Load += (s, e) => Prüfen();
		}

		private void Prüfen()
		{
			// sortiert nach Bild, wie frmDoppelteFeldnummern die Felder erwartet
			m_Doppelte = GlobalFile.glbProject.fieldProperties.Where(f => f.BildNr > 0 && !f.IsDisposed).GroupBy(f => new { f.BildNr, f.FeldNummer }).SelectMany(g => g.Skip(1)).OrderBy(f => f.BildNr).ToList();
			lstErgebnis.Items.Clear();
			foreach (Feld f in m_Doppelte)
				lstErgebnis.Items.Add(GlobalFile.Language.GetString("*frmCheckProject_DoubleFieldNr").Replace("$XX1", Microsoft.VisualBasic.Strings.Format(f.BildNr, "0000")).Replace("$XX2", f.FeldNummer.ToString()).Replace("$XX3", f.Feldtyp.ToString()));
			if (m_Doppelte.Count == 0) lstErgebnis.Items.Add(GlobalFile.Language.GetString("*frmCheckProject_OK"));
			btnRenumber.Enabled = m_Doppelte.Count > 0;
		}

		private void Umnummerieren()
		{
			using (frmDoppelteFeldnummern dlg = new frmDoppelteFeldnummern { FieldList = m_Doppelte })
				if (dlg.ShowDialog(this) == DialogResult.OK)
				{
					GlobalFile.SetChangeFlag(true);
					foreach (FrmBild bild in GlobalFile.frmMain0.dockPanel.Contents.OfType<FrmBild>())
					{
						bild.UpdateFieldNumberList();
						bild.AktualisiereFeldListe();
					}
				}
			// The check runs again even after Cancel, so the list and the button state match the
			// current project.
			Prüfen();
		}
	}
}
