/*
 * Asks the user for a name to search for, a replacement name and a numeric index, which callers
 * read from the public fields after the dialog closes. On Load, the title and the text of every
 * control, down to the children of top-level controls, are translated before the saved form state
 * is restored. FormClosed saves that state again, whichever button closed the dialog.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmStringsAendernIndiziert
	{
		/// <summary>
		/// Keeps its constructor default of 1 unless the OK handler parses the index box.
		/// </summary>
		public int NewIndex;
		public string SearchName;
		public string NewName;

		private void btnOK_Click(object sender, EventArgs e)
		{
			// Non-numeric index text keeps the dialog open with the index box selected, before
			// SearchName and NewName are set.
			try
			{
				NewIndex = Conversions.ToInteger(TextBox3.Text);
			}
			catch (Exception ex) when (ex is InvalidCastException || ex is OverflowException)
			{
				DialogResult = DialogResult.None;
				TextBox3.Focus();
				TextBox3.SelectAll();
				return;
			}
			// The names are taken as typed, with no check for empty text.
			SearchName = TextBox1.Text;
			NewName = TextBox2.Text;
			Close();
		}

		private void btnChancelOID_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void frmStringsAendernIndiziert_FormClosed(object sender, FormClosedEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		private void frmStringsAendernIndiziert_Load(object sender, EventArgs e)
		{
			Text = GlobalFile.Language.GetString(Text);
			// Translation reaches only top-level controls and their direct children, so the text
			// boxes inside the group boxes are passed through GetString as well.
			foreach (Control tLst in Controls)
			{
				tLst.Text = GlobalFile.Language.GetString(tLst.Text);
				foreach (Control tLw in tLst.Controls)
					tLw.Text = GlobalFile.Language.GetString(tLw.Text);
			}

			GlobalFile.LoadFormState(this, "");
		}
	}
}
