/*
 * Stores, removes, selects and prints symbol images for the symbol manager dialog. Files that are
 * dropped or downloaded into a grid cell are saved in a two-digit group folder under a two-digit
 * number. Any earlier file with that number, in any of the four known formats, is replaced, and
 * then the group is reloaded. A cell at row r and column c holds symbol number r*10+c, and
 * selecting, confirming and printing all use this mapping. The print menu handler sets
 * _druckGruppe before Document.Print raises PrintPage.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Net;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	// Symbole umwandeln, löschen, einfügen, auswählen und drucken.
	public partial class frmSymbolManager : Form
	{
		/// <summary>
		/// The order matters: printing draws the first existing file in this order.
		/// </summary>
		private static readonly string[] SymbolEndungen = { ".wmf", ".bmp", ".png", ".gif" };
		/// <summary>
		/// Group row index captured when printing starts and read by Document_PrintPage.
		/// </summary>
		private int _druckGruppe;

		// Speichert ein Symbol (wmf, bmp, ...) als PNG.
		public static void convertImage(string sourceFileName, string targetFileName)
		{
			// Errors are only logged, so callers go on even if the target file was not written.
			try
			{
				using (Image img = Image.FromFile(sourceFileName))
				using (Bitmap b = new Bitmap(img))
					b.Save(targetFileName, ImageFormat.Png);
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		private bool isImage(string filename)
		{
			// The extension is lowercased, so ".PNG" matches; a name without an extension returns
			// false.
			return filename != null && Array.IndexOf(SymbolEndungen, Path.GetExtension(filename).ToLower()) >= 0;
		}

		// path ist der Symbolname ohne Endung; alle vier Formate werden gelöscht.
		private bool deleteSymbol(string path)
		{
			try
			{
				// Every format is removed so that only the new file remains for that number.
				foreach (string ext in SymbolEndungen)
					if (File.Exists(path + ext)) File.Delete(path + ext);
				return true;
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
				return false;
			}
		}

		private void downloadSymbol(DragDropDataGridView dgv, string url, int colIndex, int rowIndex)
		{
			// The download goes to the temp folder under the file name taken from the URL path.
			string datei = Path.Combine(Path.GetTempPath(), Path.GetFileName(new Uri(url).LocalPath));
			try
			{
				using (WebClient wc = new WebClient())
					wc.DownloadFile(url, datei);
				// The downloaded file then goes through the same import path as dropped files.
				importSymbols(dgv, new[] { datei }, colIndex, rowIndex);
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
		}

		// Legt Bilddateien ab der Zelle (colIndex, rowIndex) in der aktuellen Gruppe ab, als PNG (GIF bleibt GIF).
		private void importSymbols(DragDropDataGridView dgv, string[] files, int colIndex, int rowIndex)
		{
			if (files == null || colIndex < 0 || rowIndex < 0) return;
			// A case-insensitive grid name check chooses between the project and the other library
			// folder and table.
			bool projekt = string.Compare(dgv.Name, "dgvProjectSymbols", true) == 0;
			string dir = Path.Combine(projekt ? _projectSymbolPath : _callaroSymbolPath, Strings.Format(dgv.CurrentGroup, "00"));
			System.Data.DataTable dt = projekt ? _dtProjectSymbols : _dtCALLAROSymbols;
			Directory.CreateDirectory(dir);
			// Example: row 3, column 4 gives index 34, and further files take 35, 36 and so on.
			int index = rowIndex * 10 + colIndex;
			foreach (string f in files)
			{
				// Non-image files are skipped without using up a number; once the index passes 99,
				// the remaining files are ignored.
				if (!isImage(f) || index > 99) continue;
				string ziel = Path.Combine(dir, Strings.Format(index, "00"));
				deleteSymbol(ziel);
				if (string.Compare(Path.GetExtension(f), ".gif", true) == 0)
					File.Copy(f, ziel + ".gif", true);
				else
					convertImage(f, ziel + ".png");
				// The cached image is dropped so the grid does not show the old symbol.
				DeleteSymbolFromCache(dgv.CurrentGroup, index);
				index++;
			}
			// The parent of dir is the library root, which is passed so the whole group reloads.
			loadSymbols(dgv.CurrentGroup, Path.GetDirectoryName(dir), dt, projekt);
		}

		// Markiert das vorgewählte Symbol (_selectedsymbol: X Gruppe, Y Nummer) in der Projektbibliothek.
		private void SelectCurrentSymbol()
		{
			int gruppe = _selectedsymbol.X;
			int nr = _selectedsymbol.Y;
			// A group outside the grid or a negative number leaves the selection unchanged.
			if (gruppe < 0 || gruppe >= dgvProjectGroups.RowCount || nr < 0) return;
			dgvProjectGroups.CurrentCell = dgvProjectGroups[0, gruppe];
			// Example: number 47 gives row 4, column 7; it is selected only if the grid has that
			// cell.
			if (nr / 10 < dgvProjectSymbols.RowCount && nr % 10 < dgvProjectSymbols.ColumnCount)
				dgvProjectSymbols.CurrentCell = dgvProjectSymbols[nr % 10, nr / 10];
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			if (_selectionMode && dgvProjectSymbols.CurrentCell != null && dgvProjectGroups.CurrentCell != null)
			{
				// X holds the group row and Y holds row*10+column, the inverse of
				// SelectCurrentSymbol.
				_selectedsymbol = new Point(dgvProjectGroups.CurrentCell.RowIndex, dgvProjectSymbols.CurrentCell.RowIndex * 10 + dgvProjectSymbols.CurrentCell.ColumnIndex);
				DialogResult = DialogResult.OK;
			}
			// The dialog closes either way; DialogResult is OK only when a symbol was chosen in
			// selection mode.
			Close();
		}

		private void CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			if (_selectionMode && sender == dgvProjectSymbols && e.RowIndex >= 0 && e.ColumnIndex >= 0)
				btnOK_Click(sender, e);
		}

		private void BtnPrintToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// With no current group, group 0 is printed.
			_druckGruppe = dgvProjectGroups.CurrentCell != null ? dgvProjectGroups.CurrentCell.RowIndex : 0;
			Document.Print();
		}

		// Druckt die Symbole der aktuellen Projektgruppe als Raster 10 x 10 mit ihren Nummern.
		private void Document_PrintPage(object sender, PrintPageEventArgs e)
		{
			Rectangle r = e.MarginBounds;
			// Integer division drops any remainder of the margin area.
			int w = r.Width / 10, h = r.Height / 10;
			Font font = new Font(FontFamily.GenericSansSerif, 7f);
			string dir = Path.Combine(_projectSymbolPath, Strings.Format(_druckGruppe, "00"));
			for (int i = 0; i <= 99; i++)
			{
				int x = r.Left + (i % 10) * w, y = r.Top + (i / 10) * h;
				e.Graphics.DrawRectangle(Pens.Gray, x, y, w, h);
				e.Graphics.DrawString(Strings.Format(i, "00"), font, Brushes.Black, x + 1, y + 1);
				foreach (string ext in SymbolEndungen)
				{
					string datei = Path.Combine(dir, Strings.Format(i, "00") + ext);
					if (!File.Exists(datei)) continue;
					// Width and height are each capped to the cell minus padding, leaving room for
					// the number above the image.
					using (Image img = Image.FromFile(datei))
						e.Graphics.DrawImage(img, x + 4, y + 12, Math.Min(w - 8, img.Width), Math.Min(h - 16, img.Height));
					break;
				}
			}
			// All 100 cells fit on one page.
			e.HasMorePages = false;
		}
	}
}
