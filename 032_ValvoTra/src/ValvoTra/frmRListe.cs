/*
 * Lets the user pick where a report record gets its data: a database entry, the VDF with a
 * variable type, or a file. Each radio button change calls CheckRadioButtons, which enables only
 * the inputs of the chosen source. When the form closes with OK, the chosen input is turned into
 * the Eintrag string.
 */
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	/// <summary>
	/// Wahl der Datenquelle eines Berichtsdatensatzes: ein Datensatz der Datenbankverbindungen
	/// (RadioButton1, ListBox1), die VDF mit einem Variablentyp (RadioButton2, ListBox2) oder eine
	/// Datei (RadioButton3: CSV, oder MDB mit Tabellenname). Eintrag ist "Name", "VDF@Typ",
	/// "CSV@Datei" oder "MDB@Datei@Tabelle".
	/// </summary>
	public partial class frmRListe : Form
	{
		public RadioButton RadioButton1 = new RadioButton();
		public RadioButton RadioButton2 = new RadioButton();
		public RadioButton RadioButton3 = new RadioButton();
		public ListBox ListBox1 = new ListBox();
		public ListBox ListBox2 = new ListBox();
		public TextBox tbFile = new TextBox();
		public TextBox tbTableName = new TextBox();

		/// <summary>
		/// Stays empty unless the dialog closes with OK and the chosen source has a selection or a
		/// file name.
		/// </summary>
		public string Eintrag = string.Empty;

		public frmRListe()
		{
			Size = new System.Drawing.Size(360, 420);
			StartPosition = FormStartPosition.Manual;
			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			RadioButton1.Text = "DB";
			RadioButton2.Text = "VDF";
			RadioButton3.Text = "CSV / MDB";
			TableLayoutPanel t = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 1 };
			// The order of this array is the top-to-bottom order of the controls in the single
			// column.
			foreach (Control c in new Control[] { RadioButton1, ListBox1, RadioButton2, ListBox2, RadioButton3, tbFile, tbTableName })
			{
				c.Dock = DockStyle.Fill;
				t.Controls.Add(c);
			}
			DialogAufbau.OkAbbrechen(this, t);
			RadioButton1.CheckedChanged += (s, e) => CheckRadioButtons();
			RadioButton2.CheckedChanged += (s, e) => CheckRadioButtons();
			RadioButton3.CheckedChanged += (s, e) => CheckRadioButtons();
			FormClosing += frmRListe_FormClosing;
		}

		public void FillListBox2()
		{
			ListBox2.Items.Clear();
			ListBox2.Items.AddRange(new object[] { "INT", "DINT", "REAL", "STRING" });
		}

		/// <summary>Gibt nur die Eingaben der gewählten Quelle frei; ohne Wahl die erste verfügbare.</summary>
		public void CheckRadioButtons()
		{
			// Setting Checked raises CheckedChanged, which calls this method again. By then one
			// button is checked, so the second call does not recurse further.
			if (!RadioButton1.Checked && !RadioButton2.Checked && !RadioButton3.Checked)
				(RadioButton1.Enabled ? RadioButton1 : RadioButton2).Checked = true;
			ListBox1.Enabled = RadioButton1.Checked;
			ListBox2.Enabled = RadioButton2.Checked;
			tbFile.Enabled = RadioButton3.Checked;
			tbTableName.Enabled = RadioButton3.Checked;
		}

		private void frmRListe_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Any other result leaves Eintrag unchanged.
			if (DialogResult != DialogResult.OK) return;
			if (RadioButton1.Checked && ListBox1.SelectedItem != null)
				Eintrag = ListBox1.SelectedItem.ToString();
			else if (RadioButton2.Checked && ListBox2.SelectedItem != null)
				Eintrag = "VDF@" + ListBox2.SelectedItem;
			else if (RadioButton3.Checked && tbFile.Text.Trim().Length > 0)
				Eintrag = tbTableName.Text.Trim().Length > 0 ? "MDB@" + tbFile.Text.Trim() + "@" + tbTableName.Text.Trim() : "CSV@" + tbFile.Text.Trim();
		}
	}
}
