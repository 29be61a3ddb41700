/*
 * Records which grid cell a right click hit, so that a later paste knows its target, for four text
 * forms. It also adds two small VDF helpers, one that takes a PV from the name list and one that
 * asks for a string length. Each form's MouseUp handler passes its own grid and its own pasteCell
 * field to ZielZelle.Merken, which changes that field by reference. loadVTP fills the
 * target-system combo from the VTP info it has just stored.
 */
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
	// Rechtsklick in die Textlisten: die Zelle unter der Maus ist das Ziel von "Einfügen" (pasteCell).
	internal static class ZielZelle
	{
		public static void Merken(DataGridView dgv, MouseEventArgs e, ref Point pasteCell)
		{
			// Header cells and empty space report index -1. Clicks there, and any left click,
			// leave the previous target unchanged. The point stores the column in X and the row in
			// Y.
			DataGridView.HitTestInfo hit = dgv.HitTest(e.X, e.Y);
			if (e.Button == MouseButtons.Right && hit.ColumnIndex > -1 && hit.RowIndex > -1)
				pasteCell = new Point(hit.ColumnIndex, hit.RowIndex);
		}
	}

	public partial class frmInfotexte
	{
		private void dgvInfoTexte_MouseUp(object sender, MouseEventArgs e) { ZielZelle.Merken(dgvInfoTexte, e, ref pasteCell); }
	}

	public partial class frmMeldetexte
	{
		private void dgvMeldeTexte_MouseUp(object sender, MouseEventArgs e) { ZielZelle.Merken(dgvMeldeTexte, e, ref pasteCell); }
	}

	public partial class frmOnlineTexte
	{
		private void dgvOnlineTexte_MouseUp(object sender, MouseEventArgs e) { ZielZelle.Merken(dgvOnlineTexte, e, ref pasteCell); }
	}

	public partial class frmVDFGruppe
	{
		private void Gruppe_Einzel_MouseUp(object sender, MouseEventArgs e) { ZielZelle.Merken(Gruppe_Einzel, e, ref pasteCell); }

		// Übernimmt die Variable der Zeile der Namensliste als gewählte PV und schließt.
		private void SelectPVFromNameList(int rowIndex)
		{
			// An invalid row is ignored and the dialog stays open with ActualPV unchanged.
			if (rowIndex < 0 || rowIndex >= Name_List.RowCount) return;
			// Val reads the leading number of the cell text, so "12 abc" gives 12 and text without
			// a number gives 0. The result is cast to short.
			System.Func<string, short> wert = spalte => (short)Microsoft.VisualBasic.Conversion.Val(Name_List[Name_List.Columns[spalte].Index, rowIndex].Value);
			ActualPV.GR = wert("clmNameList_Gr");
			ActualPV.PV = wert("clmNameList_PV");
			ActualPV.Offset = wert("clmNameList_Offset");
			ActualPV.BitAnzahl = wert("clmNameList_BitAnzahl");
			DialogResult = DialogResult.OK;
			Close();
		}
	}

	/// <summary>Länge einer String-Variablen der VDF in Zeichen (höchstens maxZeichen).</summary>
	public class frmVDFString : Form
	{
		private readonly NumericUpDown nudZeichen = new NumericUpDown { Dock = DockStyle.Top, Minimum = 1 };

		public frmVDFString(int maxZeichen, int zeichen)
		{
			FlowLayoutPanel unten = DialogAufbau.Unten(this);
			Text = GlobalFile.Language.GetString("*VDF_StringLength");
			Size = new Size(300, 120);
			// Minimum is 1, so Maximum is kept at 1 or more. Maximum is set before Value because
			// Value must lie inside the range.
			nudZeichen.Maximum = System.Math.Max(1, maxZeichen);
			// Clamps the start value into 1..Maximum. Example: zeichen 40 with maxZeichen 32 shows
			// 32, and maxZeichen 0 shows 1.
			nudZeichen.Value = System.Math.Max(1, System.Math.Min(zeichen, maxZeichen));
			Controls.Add(nudZeichen);
			DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*Cancel"), DialogResult.Cancel);
			AcceptButton = DialogAufbau.Knopf(this, unten, GlobalFile.Language.GetString("*OK"), DialogResult.OK);
		}

		public int CharCount
		{
			get { return (int)nudZeichen.Value; }
		}
	}
}

namespace ValvoTra
{
	public partial class frmTransmission
	{
		private void loadVTP()
		{
			// The VTP info is stored in _vtpInfo first and the combo is then filled from that same
			// object.
			_vtpInfo = GlobalFile.GetVTPInfo();
			GlobalFile.FillVTPList(cmbZielsysteme, _vtpInfo);
		}
	}
}
