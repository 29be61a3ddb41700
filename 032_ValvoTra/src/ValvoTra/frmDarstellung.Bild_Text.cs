using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using ValvoTra.My;
namespace ValvoTra
{
	public partial class frmDarstellung : Form
	{
		private Image fitImage(FileStream imgStream, int gr, int nr)
		{
			Image currImage = Image.FromStream(imgStream);
			int w = currImage.Width;
			int h = currImage.Height;
			int dW = 32;
			int dH = 32;
			var ptr = new IntPtr();

			Image img;
			if (w > dW | h > dH)
			{
				if (w > h)
				{
					img = currImage.GetThumbnailImage(dW, (int)Math.Round(h * (dW / (double)w)), null, ptr);
				}
				else if (h > w)
				{
					img = currImage.GetThumbnailImage((int)Math.Round(w * (dH / (double)h)), dH, null, ptr);
				}
				else
				{
					img = currImage.GetThumbnailImage(dW, dH, null, ptr);
				}
			}
			else
			{
				img = currImage;
			}

			var retImg = new Bitmap(64, 40);
			var g = Graphics.FromImage(retImg);
			g.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(gr, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 0f);
			g.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(nr, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 12f);
			g.DrawImage(img, 32, 0, img.Width, img.Height);
			if (File.Exists(GlobalFile.SymbolPath + Strings.Format(gr, "00") + @"\" + Strings.Format(nr, "00") + ".gif"))
				g.DrawString("G I F", new Font(FontFamily.GenericSerif, 10f, FontStyle.Italic, GraphicsUnit.Pixel), Brushes.DarkRed, 0f, 26f);
			g.Dispose();
			return retImg;
		}

		private void SetUnusedSymbol(int dgvCol, int dgvRow)
		{
			var b = new Bitmap(64, 32);
			var g = Graphics.FromImage(b);
			g.DrawImage(My.Resources.Resources._32x32_Kein_Symbol, 16, 0, 32, 32);
			g.Dispose();

			dgvDarstellung[dgvCol, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
			((DataGridViewImageButtonCell)dgvDarstellung[dgvCol, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
			dgvDarstellung[dgvCol, 0].Value = b;
		}

		private void dgvDarstellung_CurrentCellChanged(object sender, EventArgs e)
		{
			if (dgvDarstellung.CurrentCell is object)
			{
				dgvDarstellung.CurrentCell.Style.SelectionBackColor = dgvDarstellung.CurrentCell.Style.BackColor;
			}
		}
        private void dgvDarstellung_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Return && dgvDarstellung.CurrentCell is object)
            {
                e.Handled = true;           // um ein "ding"-Geraeusch zu vermeiden
                if (dgvDarstellung.CurrentCell is DataGridViewTextBoxButtonCell)
                {
                    int iCol = dgvDarstellung.CurrentCell.ColumnIndex;
                    int iRow = dgvDarstellung.CurrentCell.RowIndex;
                    SetText(iCol, iRow);
                }
                else if (dgvDarstellung.CurrentCell is DataGridViewImageButtonCell)
                {
                    // neu zusammengebaut, weil sonst die InvalidCastExeption kommt
                    int iCol = dgvDarstellung.CurrentCell.ColumnIndex;
                    int iRow = dgvDarstellung.CurrentCell.RowIndex;

                    var args = new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0);
                    var celev = new DataGridViewCellMouseEventArgs(iCol, iRow, args.X, args.Y, args);
                    var e1 = new DataGridViewImageButtonCellMouseEventArgs(celev, 1);

                    DGVImageButtonCellClicked(e1);
                }
                else
                {
                    var args = new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0);
                    var Celev = new DataGridViewCellMouseEventArgs(dgvDarstellung.CurrentCell.ColumnIndex, dgvDarstellung.CurrentCell.RowIndex, 0, 0, args);
                    dgvDarstellung_CellMouseDown(RuntimeHelpers.GetObjectValue(sender), Celev);
                }
            }
        }
		private void SetText(int colIndex, int rowIndex)
		{
			if (m_Field is Feld_Schalter || m_Field is Feld_BitSchalter || m_Field is Feld_MenüSchalter || m_Field is Feld_Taster)
			{
				int fdtNr = TextWahl[colIndex] - 1;
				if (fdtNr <= 0)
				{
					fdtNr = m_lastTextNr;
				}
				var f = new frmFeldTexte(1, fdtNr);
				var ret = (MsgBoxResult)f.ShowDialog();
				if (ret == MsgBoxResult.Ok)
				{

					// hier Text aus der Tabelle übernehmen
					m_lastTextNr = f.dgvFeldTexte.CurrentRow.Index;
					TextWahl[colIndex] = f.dgvFeldTexte.CurrentRow.Index + 1;
					int loopTo = GlobalFile.glbProject.LanguageCount - 1;
					for (int i = 0; i <= loopTo; i++)
					{
						if (f.dgvFeldTexte[i, f.dgvFeldTexte.CurrentRow.Index].Value is object)
						{
							dgvDarstellung[colIndex, i + 3].Value = RuntimeHelpers.GetObjectValue(f.dgvFeldTexte[i, f.dgvFeldTexte.CurrentRow.Index].Value);
						}
						else
						{
							dgvDarstellung[colIndex, i + 3].Value = Conversions.ToString(Strings.Chr(187)) + (f.dgvFeldTexte.CurrentRow.Index + 1).ToString() + Conversions.ToString(Strings.Chr(171));
						}
					}
					if (!ChangedCells.Contains(dgvDarstellung[colIndex, rowIndex]))
					{
						ChangedCells.Add(dgvDarstellung[colIndex, rowIndex]);
					}
				}
				else if (ret == MsgBoxResult.No)
				{
					// hier Feldtextnummer rauswerfen
					TextWahl[colIndex] = 0;
					int loopTo1 = GlobalFile.glbProject.LanguageCount - 1;
					for (int i = 0; i <= loopTo1; i++)
						dgvDarstellung[colIndex, i + 3].Value = Conversions.ToString(Strings.Chr(187)) + 0 + Conversions.ToString(Strings.Chr(171));
					if (!ChangedCells.Contains(dgvDarstellung[colIndex, rowIndex]))
					{
						ChangedCells.Add(dgvDarstellung[colIndex, rowIndex]);
					}
				}
			}
			else if (m_Field is Feld_Menü || m_Field is Feld_ApplikationEnde || m_Field is Feld_Aufruf || m_Field is Feld_RezeptSpeichern || m_Field is Feld_RezeptLaden || m_Field is Feld_RezeptLöschen || m_Field is Feld_DBReport || m_Field is Feld_TextReport || m_Field is Feld_MeldeStatistik || m_Field is Feld_Tastentransfer)
			{
				int lblNr = TextWahl[colIndex] - 1;
				if (lblNr <= 0)
				{
					lblNr = m_lastTextNr;
				}
				var frmLabel = new frmFeldTexte(1, lblNr);
				var retLabel = (MsgBoxResult)frmLabel.ShowDialog();
				if (retLabel == MsgBoxResult.Ok)
				{

					// hier Text aus der Tabelle übernehmen
					m_lastTextNr = frmLabel.dgvFeldTexte.CurrentRow.Index;
					TextWahl[colIndex] = frmLabel.dgvFeldTexte.CurrentRow.Index + 1;
					int loopTo2 = GlobalFile.glbProject.LanguageCount - 1;
					for (int i = 0; i <= loopTo2; i++)
					{
						if (frmLabel.dgvFeldTexte[i, frmLabel.dgvFeldTexte.CurrentRow.Index].Value is object)
						{
							dgvDarstellung[colIndex, i + 2].Value = RuntimeHelpers.GetObjectValue(frmLabel.dgvFeldTexte[i, frmLabel.dgvFeldTexte.CurrentRow.Index].Value);
						}
						else
						{
							dgvDarstellung[colIndex, i + 2].Value = Conversions.ToString(Strings.Chr(187)) + (frmLabel.dgvFeldTexte.CurrentRow.Index + 1).ToString() + Conversions.ToString(Strings.Chr(171));
						}
					}
					if (!ChangedCells.Contains(dgvDarstellung[colIndex, rowIndex]))
					{
						ChangedCells.Add(dgvDarstellung[colIndex, rowIndex]);
					}
				}
				else if (retLabel == MsgBoxResult.No)
				{
					// hier Feldtextnummer rauswerfen
					TextWahl[colIndex] = 0;
					int loopTo3 = GlobalFile.glbProject.LanguageCount - 1;
					for (int i = 0; i <= loopTo3; i++)
						dgvDarstellung[colIndex, i + 2].Value = Conversions.ToString(Strings.Chr(187)) + 0 + Conversions.ToString(Strings.Chr(171));
					if (!ChangedCells.Contains(dgvDarstellung[colIndex, rowIndex]))
					{
						ChangedCells.Add(dgvDarstellung[colIndex, rowIndex]);
					}
				}
			}
		}
    }
}
