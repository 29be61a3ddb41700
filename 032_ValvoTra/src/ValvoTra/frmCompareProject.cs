/*
 * Shows a read-only grid of file differences passed in at construction, one row per entry with its
 * name and two sizes formatted by GetMemoryString. On load the saved form state is restored and
 * the title and column headers are translated through the language table; the state is saved again
 * on closing, and Escape closes the form.
 */
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmCompareProject : global::System.Windows.Forms.Form
	{
		private List<FileDiff> _diffList;

		public frmCompareProject(List<FileDiff> diffList)
		{
			FormClosing += frmCompareProject_FormClosing;
			KeyUp += frmCompareProject_KeyUp;
			Load += frmCompareProject_Load;
			InitializeComponent();
			// The list is only read in Load, so a null or empty list leaves the grid without rows.
			_diffList = diffList;
		}

		private void frmCompareProject_FormClosing(object sender, global::System.Windows.Forms.FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		private void frmCompareProject_KeyUp(object sender, global::System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == global::System.Windows.Forms.Keys.Escape)
			{
				Close();
			}
		}

		private void frmCompareProject_Load(object sender, global::System.EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			Text = GlobalFile.Language.GetString(Text);
			foreach (global::System.Windows.Forms.DataGridViewColumn column in dgvFiles.Columns)
				column.HeaderText = GlobalFile.Language.GetString(column.HeaderText);
			if (_diffList is not null && _diffList.Count > 0)
			{
				// Display files
				dgvFiles.RowCount = _diffList.Count;
				int num = _diffList.Count - 1;
				for (int i = 0; i <= num; i++)
				{
					dgvFiles.Rows[i].HeaderCell.Value = Conversions.ToString(i + 1);
					dgvFiles[0, i].Value = _diffList[i].filename;
					// size2 fills the remote column and size1 the local column, following the
					// designer's column order.
					dgvFiles[1, i].Value = GetMemoryString(_diffList[i].size2);
					dgvFiles[2, i].Value = GetMemoryString(_diffList[i].size1);
				}
			}
		}

		/// <summary>
		/// Picks the largest unit giving at least 1 by dividing by 1024 per step, so 1536 becomes
		/// "1.50 KB"; negative sizes show "-".
		/// </summary>
		private string GetMemoryString(long bytes)
		{
			try
			{
				if (bytes < 0L)
					return ("-");
				else if ((bytes / 1024.0 / 1024.0 / 1024.0) >= 1.0)
					return (Strings.Format((bytes / 1024.0 / 1024.0 / 1024.0), ".00") + " GB");
				else if ((bytes / 1024.0 / 1024.0) >= 1.0)
					return (Strings.Format((bytes / 1024.0 / 1024.0), ".00") + " MB");
				else if ((bytes / 1024.0) >= 1.0)
					return (Strings.Format((bytes / 1024.0), ".00") + " KB");
				else
					return (Conversions.ToString(bytes) + " B");
			}
			catch (global::System.Exception ex)
			{
				// A formatting error is swallowed, and the method falls through to "-".
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			return "-";
		}
	}
}
