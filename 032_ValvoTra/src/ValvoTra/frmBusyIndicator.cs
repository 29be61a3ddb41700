/*
 * Shows a small tool window with a marquee progress bar. The count only sets Maximum, kept at
 * least 1, and the marquee style does not show progress against it.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	// Anzeige während eines langen Excel-Exports über anzahl Gruppen.
	public partial class frmBusyIndicator : Form
	{
		public frmBusyIndicator(int anzahl)
		{
			FormBorderStyle = FormBorderStyle.FixedToolWindow;
			StartPosition = FormStartPosition.CenterParent;
			Size = new System.Drawing.Size(300, 80);
			Controls.Add(new ProgressBar { Dock = DockStyle.Fill, Style = ProgressBarStyle.Marquee, Maximum = Math.Max(1, anzahl) });
		}
	}
}
