/*
 * The options dialog sets up its event handlers, fills a text field with a PV address picked in a
 * dialog, and sets the bit checkbox from the address the user typed. It keeps the three storage
 * checkboxes mutually exclusive, with the database list enabled only for the database option. It
 * also colours the From/To fields of any of the 16 message ranges that overlap another range.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	// Adressfelder, Ablageart der Meldungen und Prüfung der Meldebereiche.
	public partial class frmOption_MeldeSystem
	{
		public frmOption_MeldeSystem()
		{
			FormClosing += frmOption_MeldeSystem_FormClosing;
			HelpRequested += frmOption_MeldeSystem_HelpRequested;
			KeyPress += frmOption_MeldeSystem_KeyPress;
			KeyUp += frmOption_MeldeSystem_KeyUp;
			Load += frmOption_MeldeSystem_Load;
			InitializeComponent();
		}

		// Ein Klick in ein Adressfeld öffnet die VDF zur Auswahl der PV.
		private void PV_Click(object sender, EventArgs e)
		{
			TextBox tBox = (TextBox)sender;
			using (frmVDFGruppe f = new frmVDFGruppe(new PVADR(tBox.Text), 2))
				if (f.ShowDialog() == DialogResult.OK)
					tBox.Text = f.ActualPV.ToString();
		}

		private void txtMeldeBits_TextChanged(object sender, EventArgs e)
		{
			// The checkbox is ticked when the typed address yields a bit count above zero.
			chkMeldeBits.Checked = new PVADR(txtMeldeBits.Text).BitAnzahl > 0;
		}

		// Die Meldungen gehen in genau eine Ablage: ASCII-Datei, MGD-Datei oder Datenbank.
		private void chkASCII_CheckedChanged(object sender, EventArgs e) { Ablage(chkASCII); }
		private void chkMGD_CheckedChanged(object sender, EventArgs e) { Ablage(chkMGD); }
		private void chkDatabase_CheckedChanged(object sender, EventArgs e) { Ablage(chkDatabase); }

		private void Ablage(CheckBox gewählt)
		{
			// Only a tick clears the others. Unticking the chosen box leaves no storage selected.
			// Clearing the others re-runs this method for them, but they are now unticked, so
			// nothing more happens.
			if (gewählt.Checked)
				foreach (CheckBox c in new[] { chkASCII, chkMGD, chkDatabase })
					if (c != gewählt) c.Checked = false;
			cmbDatabase.Enabled = chkDatabase.Checked;
		}

		private void GetDBConnections()
		{
			// The empty first entry lets the user choose no connection.
			cmbDatabase.Items.Add(string.Empty);
			if (GlobalFile.glbProject.dbConnections != null)
				foreach (DBConnection c in GlobalFile.glbProject.dbConnections)
					if (c != null) cmbDatabase.Items.Add(c.ToString());
		}

		// Überschneiden sich zwei Meldebereiche (Zeilen von-bis), werden ihre Felder rot hinterlegt.
		private void detectAreaCollisions(object sender, EventArgs e)
		{
			TextBox[] von = new TextBox[16], bis = new TextBox[16];
			for (int i = 0; i <= 15; i++)
			{
				// Each tab page holds four ranges. For example, i = 5 gives page 1 and the field
				// txtVon6.
				von[i] = (TextBox)tabAreas.TabPages[i / 4].Controls["txtVon" + (i + 1)];
				bis[i] = (TextBox)tabAreas.TabPages[i / 4].Controls["txtBis" + (i + 1)];
			}
			for (int i = 0; i <= 15; i++)
			{
				bool kollision = false;
				double v1 = Conversion.Val(von[i].Text), b1 = Conversion.Val(bis[i].Text);
				// A row whose To value is 0 or non-numeric is never flagged. It is also skipped as
				// a partner through b2 > 0.
				for (int j = 0; j <= 15 && b1 > 0; j++)
				{
					double v2 = Conversion.Val(von[j].Text), b2 = Conversion.Val(bis[j].Text);
					// Both bounds are inclusive, so 10–20 and 20–30 collide because 20 <= 20.
					if (j != i && b2 > 0 && v1 <= b2 && v2 <= b1) kollision = true;
				}
				von[i].BackColor = bis[i].BackColor = kollision ? Color.LightCoral : SystemColors.Window;
			}
		}
	}
}
