using System;
using System.Windows.Forms;

namespace ValvoTra
{
	public enum ProgressType
	{
		Import,
		Export
	}

	/// <summary>
	/// Fortschritt eines Imports oder Exports: Ausgabezeilen, Fortschrittsbalken und die Knöpfe, auf
	/// die WaitForButtonPressed wartet: nach einer Meldung OK, nach dem Import OK (das Projekt laden)
	/// oder Schließen.
	/// </summary>
	public partial class frmProgress : Form
	{
		private readonly TextBox txtAusgabe = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Fill };
		private readonly ProgressBar pbFortschritt = new ProgressBar { Dock = DockStyle.Bottom, Height = 16 };
		private readonly Button btnOK;
		private readonly Button btnClose;
		private bool m_Gedrückt;
		// Lässt den Balken laufen, solange die Dauer unbekannt ist.
		public readonly Timer Timer1 = new Timer { Interval = 200 };

		public frmProgress(ProgressType typ, string titel, bool mitBalken)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			FormBorderStyle = FormBorderStyle.FixedToolWindow;
			Text = (typ == ProgressType.Import ? "Import " : "Export ") + titel;
			Size = new System.Drawing.Size(520, 320);
			Controls.Add(txtAusgabe);
			pbFortschritt.Visible = mitBalken;
			Controls.Add(pbFortschritt);
			btnOK = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*btnOK"), DialogResult.None);
			btnOK.Name = "btnOK";
			btnOK.Enabled = false;
			btnOK.Click += (s, e) => { m_Gedrückt = true; Close(); };
			btnClose = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*btnClose"), DialogResult.None);
			btnClose.Name = "btnClose";
			btnClose.Visible = false;
			btnClose.Click += (s, e) => Close();
			Timer1.Tick += (s, e) => pbFortschritt.Value = (pbFortschritt.Value + 5) % 100;
			FormClosed += (s, e) => Timer1.Enabled = false;
		}

		public void setOutput(string zeile)
		{
			txtAusgabe.AppendText(zeile + Environment.NewLine);
			Application.DoEvents();
		}

		public void setProgress(int prozent)
		{
			pbFortschritt.Value = Math.Max(0, Math.Min(100, prozent));
			Application.DoEvents();
		}

		// nurOK: eine Meldung ist zu bestätigen; sonst wählt der Bediener zwischen OK und Schließen.
		public void activateButtons(bool nurOK)
		{
			btnOK.Enabled = true;
			btnClose.Visible = !nurOK;
		}

		// Wartet, bis OK gedrückt oder das Fenster geschlossen ist; 1 heißt OK.
		public int WaitForButtonPressed()
		{
			while (!m_Gedrückt && !IsDisposed && Visible)
			{
				Application.DoEvents();
				System.Threading.Thread.Sleep(20);
			}
			return m_Gedrückt ? 1 : 0;
		}
	}
}
