/*
 * Lets the user move a contiguous block of texts from one range of numbers to another, in the list
 * chosen by the mode passed to the constructor: mode 0 uses FieldTextList, mode 1 InfoTextList and
 * mode 2 NotificationTextList. Two grids show that list side by side, with one row per text number
 * and one column per language. TextBox1 holds the first source number, TextBox2 the count,
 * TextBox3 the first target number and TextBox4 the computed last target number; clicks and keys
 * in the grids fill these boxes, and ZeigeSource and zeigeDestination scroll the grids and
 * highlight the matching rows. For modes 0 and 1, btnOK_Click moves the texts, rewrites the text
 * numbers in project and container fields that point into the moved block, and reloads both grids.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmFeldtexte_Verschieben
	{
		/// <summary>
		/// The mode is stored before InitializeComponent, and the three form events are hooked, so
		/// the Load handler can read the mode. The designer-created controls get their handlers
		/// through the property setters in the designer part.
		/// </summary>
		public frmFeldtexte_Verschieben(int Modus) : base()
		{
			FormClosing += frmFeldtexte_Verschieben_FormClosing;
			Resize += frmFeldtexte_Verschieben_Resize;
			Load += frmFeldtexte_Verschieben_Load;
			m_modus = Modus;
			InitializeComponent();
		}
		/// <summary>
		/// Saves the window state and both grids' column widths under keys built from the form
		/// Name. Load reads back the same keys, so changing the Name or these suffixes loses the
		/// stored layout.
		/// </summary>
		private void frmFeldtexte_Verschieben_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
			GlobalFile.SaveColumnWidth(dgvFeldTexte_Source, Name + "_TABLE_Source");
			GlobalFile.SaveColumnWidth(dgvFeldTexte_Destination, Name + "_TABLE_Destination");
		}

		/// <summary>
		/// Chooses the list the form works on: 0 selects FieldTextList, 1 InfoTextList and 2
		/// NotificationTextList. Any other value leaves the grids without rows and loads no texts.
		/// </summary>
		private int m_modus;

		private void frmFeldtexte_Verschieben_Load(object sender, EventArgs e)
		{
			// Each caption is passed through Language.GetString. The loops below only cover the
			// form's direct controls and their direct children, which reaches the labels and boxes
			// inside the two group boxes.
			Text = GlobalFile.Language.GetString(Text);

			foreach (Control ctl in Controls)
			{
				ctl.Text = GlobalFile.Language.GetString(ctl.Text);
				foreach (Control ctl1 in ctl.Controls)
				{
					ctl1.Text = GlobalFile.Language.GetString(ctl1.Text);
				}
			}


			// With "0" in the boxes, ZeigeSource and zeigeDestination compute row -1 and return
			// before touching the grids. As a result nothing is scrolled or selected when the form
			// first shows.
			TextBox1.Text = "0";
			TextBox2.Text = "0";
			TextBox3.Text = "0";
			TextBox4.Text = "0";
			GlobalFile.LoadFormState(this, "");
			// This first load runs before setCol has created the language columns.
			GlobalFile.LoadColumnWidth(dgvFeldTexte_Source, Name + "_TABLE_Source");
			GlobalFile.LoadColumnWidth(dgvFeldTexte_Destination, Name + "_TABLE_Destination");
			// setCol creates one column per project language and sets every width to 100. The
			// saved widths are therefore loaded a second time right after it.
			setCol(dgvFeldTexte_Source, GlobalFile.glbProject.LanguageCount);
			setCol(dgvFeldTexte_Destination, GlobalFile.glbProject.LanguageCount);


			GlobalFile.LoadColumnWidth(dgvFeldTexte_Source, Name + "_TABLE_Source");
			GlobalFile.LoadColumnWidth(dgvFeldTexte_Destination, Name + "_TABLE_Destination");


			// The row count is 4096, or MaxTextNr + 2 when MaxTextNr is larger, so every text
			// number present gets its own row. For example, MaxTextNr 5000 gives 5002 rows. Modes
			// 0 and 1 follow the same rule and differ only in the title.
			if (m_modus == 0)
			{
				Text = GlobalFile.Language.GetString("*frmFeldtexte_Verschieben");
				if (TextKey.MaxTextNr > 4096)
				{
					dgvFeldTexte_Source.RowCount = TextKey.MaxTextNr + 2;
					dgvFeldTexte_Destination.RowCount = TextKey.MaxTextNr + 2;
				}
				else
				{
					dgvFeldTexte_Source.RowCount = 4096;
					dgvFeldTexte_Destination.RowCount = 4096;
				}
			}
			else if (m_modus == 1)
			{
				Text = GlobalFile.Language.GetString("*frmInfotexte_Verschieben");
				if (TextKey.MaxTextNr > 4096)
				{
					dgvFeldTexte_Source.RowCount = TextKey.MaxTextNr + 2;
					dgvFeldTexte_Destination.RowCount = TextKey.MaxTextNr + 2;
				}
				else
				{
					dgvFeldTexte_Source.RowCount = 4096;
					dgvFeldTexte_Destination.RowCount = 4096;
				}
			}
			
			// Mode 2 sizes the grids by the message bit count instead, again with 4096 as the
			// minimum. For example, BitAnzahl 6000 gives 6000 rows.
			if (m_modus == 2)
			{
				int sz = 4096;
				if (GlobalFile.glbProject.MeldeBits_PV.BitAnzahl > sz)
					sz = GlobalFile.glbProject.MeldeBits_PV.BitAnzahl;
				dgvFeldTexte_Source.RowCount = sz;
				dgvFeldTexte_Destination.RowCount = sz;
			}

			try
			{
				int i;
				int row = 0;
				// Row headers show 1-based text numbers, so header "1" is row index 0. Every
				// method below converts between the two by adding or subtracting 1. Errors in this
				// block are swallowed.
				for (i = row; i <= dgvFeldTexte_Source.RowCount - 1; i++)
				{
					dgvFeldTexte_Source.Rows[i].HeaderCell.Value = (i + 1).ToString();
				}
				row = 0;
				for (i = row; i <= dgvFeldTexte_Destination.RowCount - 1; i++)
				{
					dgvFeldTexte_Destination.Rows[i].HeaderCell.Value = (i + 1).ToString();
				}
			}
			catch (Exception ex)
			{
			}
			// Spalten in die Haupttexte einstellmöglichkeiten
			int col = 0;
			// When RemoteZusatz has a non-empty entry at a column's language index, that column
			// gets its own font and a width of 50, overriding the saved width. RemoteZusatz is
			// indexed by column, so it must have at least LanguageCount entries.
			for (int i = col, loopTo = dgvFeldTexte_Source.ColumnCount - 1; i <= loopTo; i++)
			{
				if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != "")
				{
					dgvFeldTexte_Source.Columns[i].DefaultCellStyle.Font = GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]);
					dgvFeldTexte_Source.Columns[i].Width = 50;
				}
			}
			int col2 = 0;
			for (int i = col2, loopTo1 = dgvFeldTexte_Destination.ColumnCount - 1; i <= loopTo1; i++)
			{
				if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != "")
				{
					dgvFeldTexte_Destination.Columns[i].DefaultCellStyle.Font = GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]);
					dgvFeldTexte_Destination.Columns[i].Width = 50;
				}
			}

			// Texts are loaded only after rows and columns exist, because ladeTexte_in_DGV skips
			// keys that fall outside the grid. The source grid is put back to FullRowSelect
			// because setCol left it in ColumnHeaderSelect; the destination grid keeps
			// ColumnHeaderSelect.
			this.ladeTexte_in_DGV();
			dgvFeldTexte_Source.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.ZeigeSource();
			this.zeigeDestination();
			dgvFeldTexte_Source.RowHeadersWidth = 70;
			dgvFeldTexte_Destination.RowHeadersWidth = 70;
		}

		/// <summary>
		/// Copies the current mode's list into the grids. LangNr 1 maps to column 0 and TextNr 1 to
		/// row 0, so a key with TextNr 5 and LangNr 2 lands in column 1, row 4. Keys outside the
		/// grid are skipped without error. Cells are not emptied first, so a caller must clear
		/// cells whose text was removed, as btnOK_Click does.
		/// </summary>
		public void ladeTexte_in_DGV()
		{
			// Haupttexte
			if (m_modus == 0)
			{
				foreach (object skey in GlobalFile.glbProject.FieldTextList.Keys)
				{
					var key = (TextKey)skey;
					int klang = key.LangNr - 1;
					int ktext = key.TextNr - 1;
					// Only the source grid's bounds are checked here. Load gives both grids the
					// same row and column counts, so the same cell also exists in the destination
					// grid.
					if (klang >= 0 && klang < dgvFeldTexte_Source.ColumnCount && ktext >= 0 && ktext < dgvFeldTexte_Source.RowCount)
					{
						dgvFeldTexte_Source[klang, ktext].Value = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.FieldTextList[key]);
						dgvFeldTexte_Destination[klang, ktext].Value = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.FieldTextList[key]);
					}
				}
			}
			// Infotexte
			if (m_modus == 1)
			{
				foreach (object skey in GlobalFile.glbProject.InfoTextList.Keys)
				{
					var key = (TextKey)skey;
					int klang = key.LangNr - 1;
					int ktext = key.TextNr - 1;
					if (klang >= 0 && klang < dgvFeldTexte_Source.ColumnCount && ktext >= 0 && ktext < dgvFeldTexte_Source.RowCount)
					{
						dgvFeldTexte_Source[klang, ktext].Value = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.InfoTextList[key]);
					}
					// In mode 1 each grid is checked against its own bounds.
					if (klang >= 0 && klang < dgvFeldTexte_Destination.ColumnCount && ktext >= 0 && ktext < dgvFeldTexte_Destination.RowCount)
					{
						dgvFeldTexte_Destination[klang, ktext].Value = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.InfoTextList[key]);
					}
				}
			}
			// Meldetexte
			if (m_modus == 2)
			{
				foreach (object skey in GlobalFile.glbProject.NotificationTextList.Keys)
				{
					var key = (TextKey)skey;
					int klang = key.LangNr - 1;
					int ktext = key.TextNr - 1;
					// In notification mode every language column is within the language
					// range.
					if (klang >= 0 && klang < dgvFeldTexte_Source.ColumnCount && ktext >= 0 && ktext < dgvFeldTexte_Source.RowCount)
					{
						dgvFeldTexte_Source[klang, ktext].Value = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.NotificationTextList[key]);
						dgvFeldTexte_Destination[klang, ktext].Value = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.NotificationTextList[key]);
					}
				}
			}
		}
		/// <summary>
		/// Scrolls the source grid to the number in TextBox1 and highlights TextBox2 rows from
		/// there. An empty TextBox1 means row 0. Text that is not a number makes
		/// Conversions.ToInteger throw, and the outer catch ends the method silently.
		/// </summary>
		public void ZeigeSource()
		{
			try
			{
				int row = 0;

				if (TextBox1.Text == null)
				{
					return;
				}

				if (Strings.Len(TextBox1.Text) < 1)
				{
					row = 0;
				}
				else
				{
					row = Conversions.ToInteger(TextBox1.Text) - 1;
				}


				// A start outside the grid, including "0" (which gives row -1), leaves the grid
				// untouched.
				if (row >= 0 && row < dgvFeldTexte_Source.RowCount)
				{
					dgvFeldTexte_Source.CurrentCell = dgvFeldTexte_Source[0, row];
					dgvFeldTexte_Source.FirstDisplayedCell = dgvFeldTexte_Source.CurrentCell;
				}
				else
				{
					return;
				}

				// In full-row mode, setting CurrentCell selects that row, so the selection is
				// cleared before the wanted range is marked. With a count of 0, no row stays
				// selected.
				dgvFeldTexte_Source.ClearSelection();

				int anzahl = 0;
				try
				{
					// A count that does not parse stays 0, so the grid only scrolls to the start
					// row.
					anzahl = Conversions.ToInteger(TextBox2.Text);
				}
				catch (Exception ex)
				{
				}

				if (row >= 0)
				{
					// Clamps the count so the last grid row is never selected. With 4096 rows,
					// start 4090 (row 4089) and count 20, the sum 4089 + 20 is at least 4095, so
					// anzahl becomes 4096 - 4089 - 1 = 6 and rows 4089 to 4094 are selected.
					if (row + anzahl >= dgvFeldTexte_Source.Rows.Count - 1)
					{
						anzahl = dgvFeldTexte_Source.Rows.Count - row - 1;
					}
					if (anzahl > 0)
					{
						int i;
						int col = row;
						for (i = col; i <= row + (anzahl - 1); i++)
						{
							if (i < dgvFeldTexte_Source.Rows.Count)
								dgvFeldTexte_Source.Rows[i].Selected = true;
						}
					}
				}
			}
			catch (Exception ex)
			{
			}
		}
		/// <summary>
		/// Works like ZeigeSource for the destination grid. It takes its start from TextBox3 but
		/// shares the count in TextBox2, so both sides highlight blocks of the same length. There
		/// is no clamp here; rows past the end are skipped only by the i &lt; Rows.Count check.
		/// </summary>
		public void zeigeDestination()
		{
			try
			{
				int row = 0;

				if (TextBox3.Text == null)
				{
					return;
				}

				if (Strings.Len(TextBox3.Text) < 1)
				{
					row = 0;
				}
				else
				{
					row = Conversions.ToInteger(TextBox3.Text) - 1;
				}

				if (row >= 0 && row < dgvFeldTexte_Destination.RowCount)
				{
					dgvFeldTexte_Destination.CurrentCell = dgvFeldTexte_Destination[0, row];
					dgvFeldTexte_Destination.FirstDisplayedCell = dgvFeldTexte_Destination.CurrentCell;
				}
				else
				{
					return;
				}

				dgvFeldTexte_Destination.ClearSelection();

				int anzahl = 0;
				try
				{
					anzahl = Conversions.ToInteger(TextBox2.Text);
				}
				catch (Exception ex)
				{
				}

				if (row >= 0)
				{
					int i;
					int col = row;
					for (i = col; i <= row + (anzahl - 1); i++)
					{
						if (i < dgvFeldTexte_Destination.Rows.Count)
							dgvFeldTexte_Destination.Rows[i].Selected = true;
					}
				}
			}
			catch (Exception ex)
			{
			}
		}
		/// <summary>
		/// WinForms refuses ColumnHeaderSelect while any column is sortable, and columns created
		/// through ColumnCount start out sortable. The grid is therefore kept in CellSelect while
		/// the columns are created and made NotSortable, and is switched to ColumnHeaderSelect only
		/// afterwards; reversing these steps throws.
		/// </summary>
		private void setCol(DataGridView dgvFeldTexte, int count)
		{
			// blockiert das Neusortieren der DGV-Tabelle (bei Namen)
			dgvFeldTexte.SelectionMode = DataGridViewSelectionMode.CellSelect;
			dgvFeldTexte.ColumnCount = count;
			foreach (DataGridViewColumn c in dgvFeldTexte.Columns)
			{
				// Each header is the translated "*Language" text followed by the 1-based column
				// number, which matches LangNr.
				c.HeaderCell.Value = GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(c.Index + 1);
				c.Width = 100;
				c.SortMode = DataGridViewColumnSortMode.NotSortable;
			}

			// ermöglicht wieder das Neusortieren der DGV-Tabelle (bei Namen)
			dgvFeldTexte.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect;
		}
		/// <summary>
		/// On Enter (vbCr) with a non-empty start number, both ZeigeSource and zeigeDestination run
		/// again. An empty box is ignored.
		/// </summary>
		private void TextBox1_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(Conversions.ToString(e.KeyChar), Constants.vbCr, false) == 0)
			{
				switch (TextBox1.Text ?? "")
				{
					case var @case when @case == "":
						{
							break;
						}
					default:
						{
							this.ZeigeSource();
							this.zeigeDestination();
							break;
						}
				}
			}
		}
		/// <summary>
		/// Leaving the box has the same effect as pressing Enter.
		/// </summary>
		private void TextBox1_LostFocus(object sender, EventArgs e)
		{
			switch (TextBox1.Text ?? "")
			{
				case var @case when @case == "":
					{
						break;
					}
				default:
					{
						this.ZeigeSource();
						this.zeigeDestination();
						break;
					}
			}
		}
		/// <summary>
		/// Both grids use the count in TextBox2, so pressing Enter here or leaving this box re-runs
		/// both.
		/// </summary>
		private void TextBox2_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(Conversions.ToString(e.KeyChar), Constants.vbCr, false) == 0)
			{
				this.ZeigeSource();
				this.zeigeDestination();
			}
		}
		private void TextBox2_LostFocus(object sender, EventArgs e)
		{
			this.ZeigeSource();
			this.zeigeDestination();
		}
		/// <summary>
		/// Keeps TextBox4 as the last target number, computed as target start + count - 1; for
		/// example, TextBox3 "50" with count 3 gives "52". Values that do not parse count as 0, and
		/// a count of 0 or less leaves TextBox4 unchanged. This handler runs on every change to
		/// TextBox2, including the assignments made in source_up and btnOK_Click.
		/// </summary>
		private void TextBox2_TextChanged(object sender, EventArgs e)
		{
			int i = 0;

			try
			{
				i = Conversions.ToInteger(TextBox3.Text);
			}
			catch (Exception ex)
			{
			}

			int anzahl = 0;
			try
			{
				anzahl = Conversions.ToInteger(TextBox2.Text);
			}
			catch (Exception ex)
			{
			}

			if (anzahl > 0)
			{
				TextBox4.Text = (i + anzahl - 1).ToString();
			}
		}
		/// <summary>
		/// Only the destination grid depends on TextBox3, so only it is refreshed.
		/// </summary>
		private void TextBox3_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(Conversions.ToString(e.KeyChar), Constants.vbCr, false) == 0)
			{
				this.zeigeDestination();
			}
		}
		private void TextBox3_LostFocus(object sender, EventArgs e)
		{
			this.zeigeDestination();
		}
		/// <summary>
		/// Clicking the content of a source cell makes that row the new start number (row index +
		/// 1).
		/// </summary>
		private void dgvFeldTexte_Source_CellContentClick(object sender, DataGridViewCellEventArgs e)
		{
			int i = e.RowIndex + 1;
			TextBox1.Text = i.ToString();
		}
		/// <summary>
		/// Turns whatever rows are selected in the source grid into one contiguous block. The
		/// lowest selected index becomes the start, the span becomes the count, and every row in
		/// between is selected as well. For example, selecting indexes 3 and 7 sets TextBox1 to "4"
		/// and TextBox2 to "5" and highlights rows 3 to 7; the destination grid is then
		/// re-highlighted with the new count.
		/// </summary>
		public void source_up()
		{
			if (dgvFeldTexte_Source.SelectedRows.Count > 0)
			{
				int cnt = dgvFeldTexte_Source.SelectedRows.Count;
				if (cnt > 0)
				{
					// This count is replaced by the span just below; the two differ when the
					// selection has gaps.
					TextBox2.Text = Conversions.ToString(cnt);
					int min = dgvFeldTexte_Source.Rows.Count;
					int max = 0;
					foreach (DataGridViewRow c in dgvFeldTexte_Source.SelectedRows)
					{
						if (c.Index < min)
							min = c.Index;
						if (c.Index > max)
							max = c.Index;
					}
					TextBox1.Text = (min + 1).ToString();
					TextBox2.Text = (max - min + 1).ToString();
					int i;
					int loopTo = max;
					for (i = min; i <= loopTo; i++)
					{
						if (i < dgvFeldTexte_Source.Rows.Count)
							dgvFeldTexte_Source.Rows[i].Selected = true;
					}
					this.zeigeDestination();
				}
			}
		}
		/// <summary>
		/// Runs on every key release in the source grid, so keyboard selection feeds the text boxes
		/// just as the mouse does.
		/// </summary>
		private void dgvFeldTexte_Source_KeyUp(object sender, KeyEventArgs e)
		{
			this.source_up();
		}
		private void dgvFeldTexte_Source_MouseUp(object sender, MouseEventArgs e)
		{
			this.source_up();
		}
		public void Destination_up()
		{
		}
		/// <summary>
		/// The current destination row becomes the target start, and TextBox4 is recomputed with
		/// the current count; for example, row index 49 with count 3 gives "50" and "52". Setting
		/// TextBox3 here does not re-highlight the grid, because TextBox3 only reacts to Enter and
		/// to losing focus.
		/// </summary>
		private void dgvFeldTexte_Destination_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
		{
			int i = dgvFeldTexte_Destination.CurrentRow.Index + 1;
			int j = 0;
			try
			{
				j = Conversions.ToInteger(TextBox2.Text);
			}
			catch (Exception ex)
			{
			}
			TextBox3.Text = i.ToString();
			if (j > 0)
			{
				TextBox4.Text = (i + j - 1).ToString();
			}
		}
		/// <summary>
		/// Same as the mouse handler, but for moving through the destination grid with the
		/// keyboard.
		/// </summary>
		private void dgvFeldTexte_Destination_KeyUp(object sender, KeyEventArgs e)
		{
			int i = dgvFeldTexte_Destination.CurrentRow.Index + 1;
			int j = 0;
			try
			{
				j = Conversions.ToInteger(TextBox2.Text);
			}
			catch (Exception ex)
			{
			}
			TextBox3.Text = i.ToString();
			if (j > 0)
			{
				TextBox4.Text = (i + j - 1).ToString();
			}
		}
		/// <summary>
		/// Works like CellMouseUp, and also calls zeigeDestination so the block starting at the
		/// clicked row is highlighted.
		/// </summary>
		private void dgvFeldTexte_Destination_CellContentClick(object sender, DataGridViewCellEventArgs e)
		{
			int i = e.RowIndex + 1;
			int j = 0;
			try
			{
				j = Conversions.ToInteger(TextBox2.Text);
			}
			catch (Exception ex)
			{
			}
			TextBox3.Text = i.ToString();
			if (j > 0)
			{
				TextBox4.Text = (i + j - 1).ToString();
			}
			this.zeigeDestination();
		}
		/// <summary>
		/// Lays out the form by hand, since the grids and group boxes have Anchor None. The group
		/// boxes sit along the top, the two grids split the width in half below them, and the
		/// buttons and hint label sit in the bottom right. With a client width of 756, the source
		/// grid is 378 wide and the destination grid starts at 379 with a width of 377.
		/// </summary>
		private void frmFeldtexte_Verschieben_Resize(object sender, EventArgs e)
		{
			GroupBox1.Left = 0;
			GroupBox1.Top = 0;
			GroupBox2.Left = (int)Math.Round(ClientSize.Width / 2d + 1d);
			GroupBox2.Top = 0;
			btnOK.Left = ClientSize.Width - btnOK.Width - btnClose.Width - 10;
			btnOK.Top = ClientSize.Height - btnOK.Height - 5;
			btnClose.Left = ClientSize.Width - btnClose.Width - 5;
			btnClose.Top = ClientSize.Height - btnClose.Height - 5;
			Label5.Left = btnOK.Left - 10 - Label5.Width;
			Label5.Top = btnOK.Top + 10;
			dgvFeldTexte_Source.Left = 0;
			dgvFeldTexte_Source.Top = GroupBox1.Bottom + 10;
			dgvFeldTexte_Source.Width = (int)Math.Round(ClientSize.Width / 2d);
			dgvFeldTexte_Source.Height = ClientSize.Height - dgvFeldTexte_Source.Top - btnOK.Height - 10;
			dgvFeldTexte_Destination.Top = GroupBox2.Bottom + 10;
			dgvFeldTexte_Destination.Left = dgvFeldTexte_Source.Width + 1;
			dgvFeldTexte_Destination.Width = (int)Math.Round(ClientSize.Width / 2d - 1d);
			dgvFeldTexte_Destination.Height = dgvFeldTexte_Source.Height;
		}
		/// <summary>
		/// Moves the block and rewrites references to it. The worked example used below: TextBox1
		/// "10", TextBox2 "3" and TextBox3 "50" move text numbers 10, 11 and 12 in every language
		/// to 50, 51 and 52. Any exception is shown in a message box, and changes made before it
		/// are kept.
		/// </summary>
		private void btnOK_Click(object sender, EventArgs e)
		{
			try
			{
				// anzahl is read from TextBox1, so it holds the first source number; startQuelle
				// is read from TextBox2, so it holds the count. All the arithmetic below uses them
				// this way. Values that do not parse stay -1 and fail the checks, so the click
				// then does nothing.
				int anzahl = -1;
				int startZiel = -1;
				int startQuelle = -1;
				try
				{
					anzahl = Conversions.ToInteger(TextBox1.Text);
				}
				catch (Exception ex)
				{
				}

				try
				{
					startZiel = Conversions.ToInteger(TextBox3.Text);
				}
				catch (Exception ex)
				{
				}

				try
				{
					startQuelle = Conversions.ToInteger(TextBox2.Text);
				}
				catch (Exception ex)
				{
				}

				if (startQuelle >= 1)
				{
					if (anzahl >= 1)
					{
						if (startZiel >= 1)
						{
							// Both blocks must end inside their grids. Here 10 + 3 = 13 and 50 + 3
							// = 53 must each be below the row count, so with 4096 rows the last
							// number of a block can be at most 4094.
							if (anzahl + startQuelle < dgvFeldTexte_Source.RowCount)
							{
								if (startZiel + startQuelle < dgvFeldTexte_Destination.RowCount)
								{
									// Every old entry is collected into Table and removed from the
									// list before any new entry is written. This keeps overlapping
									// ranges, such as moving 10 to 12 onto 11 to 13, from
									// overwriting texts that have not yet been moved.
									var Table = new Hashtable();
									int i = anzahl;
									int l;
									int loopTo = anzahl + startQuelle - 1;
									// Table gets one entry for each number and language, whether
									// or not the list held a text there. Mode 2 has no case in the
									// switch below, so in that mode only the grid cells are
									// cleared.
									for (l = i; l <= loopTo; l++)
									{
										int j;
										int loopTo1 = GlobalFile.glbProject.LanguageCount - 1;
										for (j = 0; j <= loopTo1; j++)
										{
											switch (this.m_modus)
											{
												case 0:
													{
														// The key takes the text number first and the
														// language second, the same argument order used for
														// Nr_to below.
														var k = new TextKey(l, j + 1);
														string sValue = Conversions.ToString(GlobalFile.glbProject.FieldTextList[k]);
														Table.Add(k, sValue);
														GlobalFile.glbProject.FieldTextList.Remove(k);
														break;
													}
												case 1:
													{
														var k = new TextKey(l, j + 1);
														string sValue = Conversions.ToString(GlobalFile.glbProject.InfoTextList[k]);
														Table.Add(k, sValue);
														GlobalFile.glbProject.InfoTextList.Remove(k);
														break;
													}
											}
											// Number l sits at row l - 1 in both grids. The cell
											// is emptied because ladeTexte_in_DGV only writes keys
											// that exist, so the cell must already be blank when
											// the grids are reloaded.
											dgvFeldTexte_Source[j, l - 1].Value = RuntimeHelpers.GetObjectValue("");
											dgvFeldTexte_Destination[j, l - 1].Value = RuntimeHelpers.GetObjectValue("");
										}
									}
									// Neue Texte eintragen
									foreach (object key in Table.Keys)
									{
										var skey = (TextKey)key;
										TextKey tkey = skey;
										var val = Conversions.ToString(Table[tkey]);
										int Lang = tkey.LangNr;
										int Text = tkey.TextNr;
										// The offset within the block is kept: text 11 has offset
										// 1 and goes to 50 + 1 = 51. A text already stored at the
										// target number is replaced.
										int Nr_min = Text - anzahl;
										var Nr_to = new TextKey(Nr_min + startZiel, Lang);
										if (m_modus == 1)
										{
											if (GlobalFile.glbProject.InfoTextList.ContainsKey(Nr_to))
												GlobalFile.glbProject.InfoTextList.Remove(Nr_to);
											GlobalFile.glbProject.InfoTextList.Add(Nr_to, val);
										}
										else
										{
											if (GlobalFile.glbProject.FieldTextList.ContainsKey(Nr_to))
												GlobalFile.glbProject.FieldTextList.Remove(Nr_to);
											GlobalFile.glbProject.FieldTextList.Add(Nr_to, val);
										}
									}
									// Texte in Feldern verändern
									foreach (Feld field in GlobalFile.glbProject.fieldProperties)
									{
										if (m_modus == 1)
										{
											// Mode 1 finds references by reflection: every
											// property whose display name starts with "InfoText"
											// and whose type name contains System.Int32. A value
											// of 11 becomes 50 + (11 - 10) = 51.
											PropertyDescriptorCollection variousResults = TypeDescriptor.GetProperties(field);
											foreach (PropertyDescriptor pInfo in variousResults)
											{
												if (pInfo.DisplayName.StartsWith("InfoText"))
												{
													if (pInfo.PropertyType.ToString().Contains("System.Int32"))
													{
														int val = (int)pInfo.GetValue(field);
														int valTo = -1;
														if (val >= anzahl && val <= anzahl + (startQuelle - 1))
														{
															int valmin = val - anzahl;
															valTo = startZiel + valmin;
														}
														if (valTo > -1)
															pInfo.SetValue(field, valTo);
													}
												}
											}
										}

										if (m_modus == 0)
										{
											int idxmin = 0;
											int idxmax = -1;
											int val = -1;
											// Feldtyp is compared with translated type names from
											// Language.GetString, so it must hold the name in the
											// current UI language. idxmax is the highest text slot
											// checked: 0 for bezeichnung and skala, 1 for the
											// menu-like group, 2 for systemfeld, and 7 for
											// schalter, bitschalter, taster and timeline.
											// Container instances and unknown types are skipped.
											switch (field.Feldtyp ?? "")
											{
												case var @case when @case == GlobalFile.Language.GetString("*Container_Instanz"): // Container
													{
														break;
													}
												case var case1 when case1 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
												case var case2 when case2 == GlobalFile.Language.GetString("*field_type_skala"):
													{
														idxmax = 0;
														break;
													}
												case var case3 when case3 == GlobalFile.Language.GetString("*field_type_menu"):
												case var case4 when case4 == GlobalFile.Language.GetString("*field_type_menüschalter"):
												case var case5 when case5 == GlobalFile.Language.GetString("*field_type_aufruf"):
												case var case6 when case6 == GlobalFile.Language.GetString("*field_type_applikationende"):
												case var case7 when case7 == GlobalFile.Language.GetString("*field_report_text"):
												case var case8 when case8 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
												case var case9 when case9 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
												case var case10 when case10 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
												case var case11 when case11 == GlobalFile.Language.GetString("*field_report_db"):
												case var case12 when case12 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
												case var case13 when case13 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
												case var case14 when case14 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
													{
														idxmax = 1;
														break;
													}
												case var case15 when case15 == GlobalFile.Language.GetString("*field_type_systemfeld"):
													{
														idxmax = 2;
														break;
													}
												case var case16 when case16 == GlobalFile.Language.GetString("*field_type_timeline"):
													{
														idxmax = 7;
														// Timeline fields also have TextBezeichnung, which
														// is remapped on its own just below.
														val = ((Feld_TimeLine)field).TextBezeichnung;
														break;
													}
												case var case17 when case17 == GlobalFile.Language.GetString("*field_type_schalter"):
												case var case18 when case18 == GlobalFile.Language.GetString("*field_type_bitschalter"):
												case var case19 when case19 == GlobalFile.Language.GetString("*field_type_taster"):
													{
														idxmax = 7;
														break;
													}
												default:
													{
														idxmax = -1;
														break;
													}
											}
											// Here -1 means there is no TextBezeichnung to check.
											// With the example values, a TextBezeichnung of 12
											// becomes 52.
											if (val != -1)
											{
												if (val >= anzahl && val <= anzahl + (startQuelle - 1))
												{
													int valmin = val - anzahl;
													val = startZiel + valmin;
													((Feld_TimeLine)field).TextBezeichnung = val;
												}
												val = -1;
											}

											if (idxmax > -1)
											{
												int j;
												int loopTo2 = idxmax;
												for (j = idxmin; j <= loopTo2; j++)
												{
													int textnr = 0;
													// The schalter, bitschalter, taster and menu-like
													// types yield a slot number only when AnzeigeAls is
													// 0. Otherwise textnr stays 0, which counts as no
													// text and is skipped. The timeline, bezeichnung,
													// skala and systemfeld types are read without that
													// check.
													switch (field.Feldtyp ?? "")
													{
														case var case20 when case20 == GlobalFile.Language.GetString("*field_type_schalter"):
															{
																if (((Feld_Schalter)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_Schalter)field).get_TextNr(j);
																}
																break;
															}
														case var case21 when case21 == GlobalFile.Language.GetString("*field_type_bitschalter"):
															{
																if (((Feld_BitSchalter)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_BitSchalter)field).get_TextNr(j);
																}
																break;
															}
														case var case22 when case22 == GlobalFile.Language.GetString("*field_type_taster"):
															{
																if (((Feld_Taster)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_Taster)field).get_TextNr(j);
																}
																break;
															}
														case var case23 when case23 == GlobalFile.Language.GetString("*field_type_timeline"):
															{
																// The timeline indexer reads slot j directly,
																// covering slots 0 to 7.
																textnr = ((Feld_TimeLine)field)[j];
																break;
															}
														case var case24 when case24 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
															{
																textnr = ((Feld_Bezeichnung)field).TextNr;
																break;
															}
														case var case25 when case25 == GlobalFile.Language.GetString("*field_type_skala"):
															{
																textnr = ((Skala)field).TextNr;
																break;
															}
														case var case26 when case26 == GlobalFile.Language.GetString("*field_type_menu"):
															{
																if (((Feld_Menü)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_Menü)field).get_TextNr(j);
																}
																break;
															}
														case var case27 when case27 == GlobalFile.Language.GetString("*field_type_menüschalter"):
															{
																if (((Feld_MenüSchalter)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_MenüSchalter)field).get_TextNr(j);
																}
																break;
															}
														case var case28 when case28 == GlobalFile.Language.GetString("*field_type_aufruf"):
															{
																if (((Feld_Aufruf)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_Aufruf)field).get_TextNr(j);
																}
																break;
															}
														case var case29 when case29 == GlobalFile.Language.GetString("*field_type_applikationende"):
															{
																if (((Feld_ApplikationEnde)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_ApplikationEnde)field).get_TextNr(j);
																}
																break;
															}
														case var case30 when case30 == GlobalFile.Language.GetString("*field_report_text"):
															{
																if (((Feld_TextReport)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_TextReport)field).get_TextNr(j);
																}
																break;
															}
														case var case31 when case31 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
															{
																if (((Feld_RezeptLaden)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_RezeptLaden)field).get_TextNr(j);
																}
																break;
															}
														case var case32 when case32 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
															{
																if (((Feld_RezeptSpeichern)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_RezeptSpeichern)field).get_TextNr(j);
																}
																break;
															}
														case var case33 when case33 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
															{
																if (((Feld_RezeptLöschen)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_RezeptLöschen)field).get_TextNr(j);
																}
																break;
															}
														case var case34 when case34 == GlobalFile.Language.GetString("*field_report_db"):
															{
																if (((Feld_DBReport)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_DBReport)field).get_TextNr(j);
																}
																break;
															}
														case var case35 when case35 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
															{
																if (((Feld_MeldeStatistik)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_MeldeStatistik)field).get_TextNr(j);
																}
																break;
															}
														case var case36 when case36 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
															{
																if (((Feld_Tastentransfer)field).AnzeigeAls == 0)
																{
																	textnr = ((Feld_Tastentransfer)field).get_TextNr(j);
																}
																break;
															}
														case var case37 when case37 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
															{
																if (((DBDataProvider)field).AnzeigeAls == 0)
																{
																	textnr = ((DBDataProvider)field).get_TextNr(j);
																}
																break;
															}
														case var case38 when case38 == GlobalFile.Language.GetString("*field_type_systemfeld"):
															{
																textnr = ((Systemfeld)field).get_TextNr(j);
																break;
															}
													}

													// Same remapping rule as for info texts: 11 becomes
													// 51, and numbers outside 10 to 12 stay unchanged.
													if (textnr != 0)
													{
														int valTo = -1;
														if (textnr >= anzahl && textnr <= anzahl + (startQuelle - 1))
														{
															int valmin = textnr - anzahl;
															valTo = startZiel + valmin;
														}
														if (valTo > -1)
														{
															textnr = valTo;
															// The new number is written back through the same
															// accessor and slot used to read it.
															switch (field.Feldtyp ?? "")
															{
																case var case39 when case39 == GlobalFile.Language.GetString("*field_type_schalter"):
																	{
																		((Feld_Schalter)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case40 when case40 == GlobalFile.Language.GetString("*field_type_bitschalter"):
																	{
																		((Feld_BitSchalter)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case41 when case41 == GlobalFile.Language.GetString("*field_type_taster"):
																	{
																		((Feld_Taster)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case42 when case42 == GlobalFile.Language.GetString("*field_type_timeline"):
																	{
																		if (textnr != -1)
																		{
																			((Feld_TimeLine)field)[j] = textnr;
																		}
																		break;
																	}
																case var case43 when case43 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
																	{
																		((Feld_Bezeichnung)field).TextNr = textnr;
																		break;
																	}
																case var case44 when case44 == GlobalFile.Language.GetString("*field_type_skala"):
																	{
																		((Skala)field).TextNr = textnr;
																		break;
																	}
																case var case45 when case45 == GlobalFile.Language.GetString("*field_type_menu"):
																	{
																		((Feld_Menü)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case46 when case46 == GlobalFile.Language.GetString("*field_type_menüschalter"):
																	{
																		((Feld_MenüSchalter)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case47 when case47 == GlobalFile.Language.GetString("*field_type_aufruf"):
																	{
																		((Feld_Aufruf)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case48 when case48 == GlobalFile.Language.GetString("*field_type_applikationende"):
																	{
																		((Feld_ApplikationEnde)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case49 when case49 == GlobalFile.Language.GetString("*field_report_text"):
																	{
																		((Feld_TextReport)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case50 when case50 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
																	{
																		((Feld_RezeptLaden)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case51 when case51 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
																	{
																		((Feld_RezeptSpeichern)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case52 when case52 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
																	{
																		((Feld_RezeptLöschen)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case53 when case53 == GlobalFile.Language.GetString("*field_report_db"):
																	{
																		((Feld_DBReport)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case54 when case54 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
																	{
																		((Feld_MeldeStatistik)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case55 when case55 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
																	{
																		((Feld_Tastentransfer)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case56 when case56 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
																	{
																		((DBDataProvider)field).set_TextNr(j, textnr);
																		break;
																	}
																case var case57 when case57 == GlobalFile.Language.GetString("*field_type_systemfeld"):
																	{
																		((Systemfeld)field).set_TextNr(j, textnr);
																		break;
																	}
															}
														}
													}
												}
											}
										}
										// Update and Refresh run for each field after its numbers
										// have been rewritten, in every mode.
										field.Update();
										field.Refresh();
									}


									// loadedContainers 
									int cidx = 0;
									string filestr;
									do
									{
										filestr = GlobalFile.glbProject.Path + "\\FELDC" + Strings.Format(cidx, "000");
										if (System.IO.File.Exists(filestr))
										{
											// bfree becomes true when a container with this number
											// is already loaded.
											bool bfree = false;
											foreach (var db in GlobalFile.glbProject.loadedContainers)
											{
												if (db.ContainerNr == cidx)
												{
													bfree = true;
													break;
												}
											}
											if (!bfree)
												GlobalFile.glbProject.loadedContainers.Add(new ContainerData(cidx, 5, 5));
										}
										cidx = cidx + 1;
									}
									while (!(cidx > 9999));



									// Applies the same remapping as for the project fields to
									// every field of every loaded container, using the same type
									// matching, slot counts and AnzeigeAls checks.
									foreach (var dbEx in GlobalFile.glbProject.loadedContainers)
									{
										foreach (var field in dbEx.FieldList)
										{
											if (m_modus == 1)
											{
												PropertyDescriptorCollection variousResults = TypeDescriptor.GetProperties(field);
												foreach (PropertyDescriptor pInfo in variousResults)
												{
													if (pInfo.DisplayName.StartsWith("InfoText"))
													{
														if (pInfo.PropertyType.ToString().Contains("System.Int32"))
														{
															int val = (int)pInfo.GetValue(field);
															int valTo = -1;
															if (val >= anzahl && val <= anzahl + (startQuelle - 1))
															{
																int valmin = val - anzahl;
																valTo = startZiel + valmin;
															}
															if (valTo > -1)
																pInfo.SetValue(field, valTo);
														}
													}
												}
											}

											if (m_modus == 0)
											{
												int idxmin = 0;
												int idxmax = -1;
												int val = -1;
												switch (field.Feldtyp ?? "")
												{
													// Container instances nested in a container are
													// skipped, as they are at project level.
													case var @case when @case == GlobalFile.Language.GetString("*Container_Instanz"): // Container
														{
															break;
														}
													case var case58 when case58 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
													case var case59 when case59 == GlobalFile.Language.GetString("*field_type_skala"):
														{
															idxmax = 0;
															break;
														}
													case var case60 when case60 == GlobalFile.Language.GetString("*field_type_menu"):
													case var case61 when case61 == GlobalFile.Language.GetString("*field_type_menüschalter"):
													case var case62 when case62 == GlobalFile.Language.GetString("*field_type_aufruf"):
													case var case63 when case63 == GlobalFile.Language.GetString("*field_type_applikationende"):
													case var case64 when case64 == GlobalFile.Language.GetString("*field_report_text"):
													case var case65 when case65 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
													case var case66 when case66 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
													case var case67 when case67 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
													case var case68 when case68 == GlobalFile.Language.GetString("*field_report_db"):
													case var case69 when case69 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
													case var case70 when case70 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
													case var case71 when case71 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
														{
															idxmax = 1;
															break;
														}
													case var case72 when case72 == GlobalFile.Language.GetString("*field_type_systemfeld"):
														{
															idxmax = 2;
															break;
														}
													case var case73 when case73 == GlobalFile.Language.GetString("*field_type_timeline"):
														{
															idxmax = 7;
															val = ((Feld_TimeLine)field).TextBezeichnung;
															break;
														}
													case var case74 when case74 == GlobalFile.Language.GetString("*field_type_schalter"):
													case var case75 when case75 == GlobalFile.Language.GetString("*field_type_bitschalter"):
													case var case76 when case76 == GlobalFile.Language.GetString("*field_type_taster"):
														{
															idxmax = 7;
															break;
														}
													default:
														{
															idxmax = -1;
															break;
														}
												}
												if (val != -1)
												{
													if (val >= anzahl && val <= anzahl + (startQuelle - 1))
													{
														int valmin = val - anzahl;
														val = startZiel + valmin;
														((Feld_TimeLine)field).TextBezeichnung = val;
													}

													val = -1;
												}

												if (idxmax > -1)
												{
													int j;
													int loopTo3 = idxmax;
													for (j = idxmin; j <= loopTo3; j++)
													{
														int textnr = 0;

														switch (field.Feldtyp ?? "")
														{
															case var case77 when case77 == GlobalFile.Language.GetString("*field_type_schalter"):
																{
																	if (((Feld_Schalter)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_Schalter)field).get_TextNr(j);
																	}
																	break;
																}
															case var case78 when case78 == GlobalFile.Language.GetString("*field_type_bitschalter"):
																{
																	if (((Feld_BitSchalter)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_BitSchalter)field).get_TextNr(j);
																	}
																	break;
																}
															case var case79 when case79 == GlobalFile.Language.GetString("*field_type_taster"):
																{
																	if (((Feld_Taster)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_Taster)field).get_TextNr(j);
																	}
																	break;
																}
															case var case80 when case80 == GlobalFile.Language.GetString("*field_type_timeline"):
																{
																	textnr = ((Feld_TimeLine)field)[j];
																	break;
																}
															case var case81 when case81 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
																{
																	textnr = ((Feld_Bezeichnung)field).TextNr;
																	break;
																}
															case var case82 when case82 == GlobalFile.Language.GetString("*field_type_skala"):
																{
																	textnr = ((Skala)field).TextNr;
																	break;
																}
															case var case83 when case83 == GlobalFile.Language.GetString("*field_type_menu"):
																{
																	if (((Feld_Menü)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_Menü)field).get_TextNr(j);
																	}
																	break;
																}
															case var case84 when case84 == GlobalFile.Language.GetString("*field_type_menüschalter"):
																{
																	if (((Feld_MenüSchalter)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_MenüSchalter)field).get_TextNr(j);
																	}
																	break;
																}
															case var case85 when case85 == GlobalFile.Language.GetString("*field_type_aufruf"):
																{
																	if (((Feld_Aufruf)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_Aufruf)field).get_TextNr(j);
																	}
																	break;
																}
															case var case86 when case86 == GlobalFile.Language.GetString("*field_type_applikationende"):
																{
																	if (((Feld_ApplikationEnde)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_ApplikationEnde)field).get_TextNr(j);
																	}
																	break;
																}
															case var case87 when case87 == GlobalFile.Language.GetString("*field_report_text"):
																{
																	if (((Feld_TextReport)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_TextReport)field).get_TextNr(j);
																	}
																	break;
																}
															case var case88 when case88 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
																{
																	if (((Feld_RezeptLaden)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_RezeptLaden)field).get_TextNr(j);
																	}
																	break;
																}
															case var case89 when case89 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
																{
																	if (((Feld_RezeptSpeichern)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_RezeptSpeichern)field).get_TextNr(j);
																	}
																	break;
																}
															case var case90 when case90 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
																{
																	if (((Feld_RezeptLöschen)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_RezeptLöschen)field).get_TextNr(j);
																	}
																	break;
																}
															case var case91 when case91 == GlobalFile.Language.GetString("*field_report_db"):
																{
																	if (((Feld_DBReport)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_DBReport)field).get_TextNr(j);
																	}
																	break;
																}
															case var case92 when case92 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
																{
																	if (((Feld_MeldeStatistik)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_MeldeStatistik)field).get_TextNr(j);
																	}
																	break;
																}
															case var case93 when case93 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
																{
																	if (((Feld_Tastentransfer)field).AnzeigeAls == 0)
																	{
																		textnr = ((Feld_Tastentransfer)field).get_TextNr(j);
																	}
																	break;
																}
															case var case94 when case94 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
																{
																	if (((DBDataProvider)field).AnzeigeAls == 0)
																	{
																		textnr = ((DBDataProvider)field).get_TextNr(j);
																	}
																	break;
																}
															case var case95 when case95 == GlobalFile.Language.GetString("*field_type_systemfeld"):
																{
																	textnr = ((Systemfeld)field).get_TextNr(j);
																	break;
																}
														}

														if (textnr != 0)
														{
															int valTo = -1;
															if (textnr >= anzahl && textnr <= anzahl + (startQuelle - 1))
															{
																int valmin = textnr - anzahl;
																valTo = startZiel + valmin;
															}
															if (valTo > -1)
															{
																textnr = valTo;
																switch (field.Feldtyp ?? "")
																{
																	case var case96 when case96 == GlobalFile.Language.GetString("*field_type_schalter"):
																		{
																			((Feld_Schalter)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case97 when case97 == GlobalFile.Language.GetString("*field_type_bitschalter"):
																		{
																			((Feld_BitSchalter)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case98 when case98 == GlobalFile.Language.GetString("*field_type_taster"):
																		{
																			((Feld_Taster)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case99 when case99 == GlobalFile.Language.GetString("*field_type_timeline"):
																		{
																			if (textnr != -1)
																			{
																				((Feld_TimeLine)field)[j] = textnr;
																			}
																			break;
																		}
																	case var case100 when case100 == GlobalFile.Language.GetString("*field_type_bezeichnung"):
																		{
																			((Feld_Bezeichnung)field).TextNr = textnr;
																			break;
																		}
																	case var case101 when case101 == GlobalFile.Language.GetString("*field_type_skala"):
																		{
																			((Skala)field).TextNr = textnr;
																			break;
																		}
																	case var case102 when case102 == GlobalFile.Language.GetString("*field_type_menu"):
																		{
																			((Feld_Menü)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case103 when case103 == GlobalFile.Language.GetString("*field_type_menüschalter"):
																		{
																			((Feld_MenüSchalter)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case104 when case104 == GlobalFile.Language.GetString("*field_type_aufruf"):
																		{
																			((Feld_Aufruf)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case105 when case105 == GlobalFile.Language.GetString("*field_type_applikationende"):
																		{
																			((Feld_ApplikationEnde)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case106 when case106 == GlobalFile.Language.GetString("*field_report_text"):
																		{
																			((Feld_TextReport)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case107 when case107 == GlobalFile.Language.GetString("*field_rezept_rezeptladen"):
																		{
																			((Feld_RezeptLaden)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case108 when case108 == GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"):
																		{
																			((Feld_RezeptSpeichern)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case109 when case109 == GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"):
																		{
																			((Feld_RezeptLöschen)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case110 when case110 == GlobalFile.Language.GetString("*field_report_db"):
																		{
																			((Feld_DBReport)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case111 when case111 == GlobalFile.Language.GetString("*field_type_meldestatistik"):
																		{
																			((Feld_MeldeStatistik)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case112 when case112 == GlobalFile.Language.GetString("*field_type_tastentransfer"):
																		{
																			((Feld_Tastentransfer)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case113 when case113 == GlobalFile.Language.GetString("*field_type_dbdataprovider"):
																		{
																			((DBDataProvider)field).set_TextNr(j, textnr);
																			break;
																		}
																	case var case114 when case114 == GlobalFile.Language.GetString("*field_type_systemfeld"):
																		{
																			((Systemfeld)field).set_TextNr(j, textnr);
																			break;
																		}
																}
															}
														}
													}
												}
											}
											field.Update();
											field.Refresh();
										}
										// Each container is refreshed once, after all of its
										// fields have been updated.
										dbEx.RefreshData();
									}

									// Reloading writes the moved texts into their new rows; the
									// old rows were already emptied above. Resetting TextBox2 to
									// "0" also fires its TextChanged handler, which leaves
									// TextBox4 unchanged because the count is no longer positive.
									ladeTexte_in_DGV();
									dgvFeldTexte_Source.ClearSelection();
									dgvFeldTexte_Destination.ClearSelection();
									TextBox2.Text = "0";
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Shows the full exception text; changes already made to the lists and fields are
				// not rolled back.
				Interaction.MsgBox(ex.ToString());
			}
		}
	}
}
