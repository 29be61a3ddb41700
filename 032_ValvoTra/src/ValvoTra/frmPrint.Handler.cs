/*
 * Handles the print form's controls: three From/To number pairs (pictures, fields, variables) are
 * kept in order, a click in a number box selects its text, and buttons open help, the printer
 * dialog and the print preview. Both ValueChanged handlers of a pair call VonBis with a flag that
 * names the side that moved, so the other side is pushed to match. The preview button gives the
 * shared Document to the preview dialog. Under Mono it also attaches a print action to the
 * dialog's toolbars once, using Leisten to find toolbars at any depth.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace ValvoTra
{
	// Bereiche (von ≤ bis), Druckereinstellungen, Vorschau und Druck.
	public partial class frmPrint
	{
		/// <summary>
		/// Restores From ≤ To by moving the side that did not change. Example: To is 10 and From
		/// goes to 12, so To becomes 12. If To.Maximum is 11, To becomes 11; its own ValueChanged
		/// then calls back with vonGeändert false, and From is pulled down to 11. The nested call
		/// returns at the first check once the pair is in order, so the two handlers do not keep
		/// calling each other.
		/// </summary>
		private static void VonBis(NumericUpDown von, NumericUpDown bis, bool vonGeändert)
		{
			if (von.Value <= bis.Value) return;
			if (vonGeändert) bis.Value = Math.Min(bis.Maximum, von.Value);
			else von.Value = Math.Max(von.Minimum, bis.Value);
		}

		private void nudBildVon_ValueChanged(object sender, EventArgs e) { VonBis(nudBildVon, nudBildBis, true); }
		private void nudBildBis_ValueChanged(object sender, EventArgs e) { VonBis(nudBildVon, nudBildBis, false); }
		private void nudFeldVon_ValueChanged(object sender, EventArgs e) { VonBis(nudFeldVon, nudFeldBis, true); }
		private void nudFeldBis_ValueChanged(object sender, EventArgs e) { VonBis(nudFeldVon, nudFeldBis, false); }
		private void nudVDFVon_ValueChanged(object sender, EventArgs e) { VonBis(nudVDFVon, nudVDFBis, true); }
		private void nudVDFBis_ValueChanged(object sender, EventArgs e) { VonBis(nudVDFVon, nudVDFBis, false); }

		// Ein Klick in die Auf-/Ab-Pfeile wählt den Inhalt, damit eine Eingabe ihn ersetzt.
		private void nudBildVon_MouseUp(object sender, MouseEventArgs e) { nudBildVon.Select(0, nudBildVon.Text.Length); }
		private void nudBildBis_MouseUp(object sender, MouseEventArgs e) { nudBildBis.Select(0, nudBildBis.Text.Length); }
		private void nudFeldVon_MouseUp(object sender, MouseEventArgs e) { nudFeldVon.Select(0, nudFeldVon.Text.Length); }
		private void nudFeldBis_MouseUp(object sender, MouseEventArgs e) { nudFeldBis.Select(0, nudFeldBis.Text.Length); }
		private void nudVDFVon_MouseUp(object sender, MouseEventArgs e) { nudVDFVon.Select(0, nudVDFVon.Text.Length); }
		private void nudVDFBis_MouseUp(object sender, MouseEventArgs e) { nudVDFBis.Select(0, nudVDFBis.Text.Length); }

		private void btnHelp_Click(object sender, EventArgs e)
		{
			GlobalFile.CallHelp(this, 1270);
		}

		private void btnPrinterSettings_Click(object sender, EventArgs e)
		{
			using (PrintDialog dlg = new PrintDialog { Document = Document, UseEXDialog = true })
				dlg.ShowDialog();
		}

		private void btnPrint_Click(object sender, EventArgs e)
		{
			PrintPreviewDialog1.Document = Document;
			// Monos Vorschau druckt mit ihrem Druckknopf nicht (sie schreibt nur eine Zeile auf die
			// Konsole): dort druckt der Knopf das Dokument auf den gewählten Drucker.
			if (!m_VorschauDruckt && Type.GetType("Mono.Runtime") != null)
				foreach (ToolBar leiste in Leisten(PrintPreviewDialog1))
					leiste.ButtonClick += (s, a) =>
					{
						if (a.Button.ToolTipText != "Print") return;
						// die Vorschau hat dem Dokument ihren eigenen Druckablauf gegeben
						PrintPreviewDialog1.Document.PrintController = new System.Drawing.Printing.StandardPrintController();
						PrintPreviewDialog1.Document.Print();
					};
			// Set after the first click so the toolbar handlers are attached only once to the same
			// preview dialog instance; otherwise every further click would add another handler.
			m_VorschauDruckt = true;
			PrintPreviewDialog1.ShowDialog();
		}

		private bool m_VorschauDruckt;

		private static System.Collections.Generic.IEnumerable<ToolBar> Leisten(Control c)
		{
			return c.Controls.OfType<ToolBar>().Concat(c.Controls.Cast<Control>().SelectMany(Leisten));
		}

		private string GetTriggerStringforIndex(int Index)
		{
			return frm_FB_EDITOR.GetTriggerStringforIndex(Index);
		}
	}
}
