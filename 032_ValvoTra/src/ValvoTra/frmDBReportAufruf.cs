/*
 * Shows a dialog for picking one of 16 segments and a display mode, diagram "D" or table "T". The
 * constructor stores validated start values. Load translates the texts, fills the grid from bits
 * of the project's protocol words and applies the start selection. The OK button is enabled once
 * both a row and a mode are chosen. After the dialog closes, callers read Segment and Darstellung.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	[DesignerGenerated()]
	public partial class frmDBReportAufruf : Form
	{
		
		private void frmDBReportAufruf_FormClosing(object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}
		
		private void frmDBReportAufruf_Load(object sender, EventArgs e)
		{
			// The current Text of each control serves as the lookup key, so it must be translated
			// only once, here.
			GlobalFile.LoadFormState(this, "");
			
			this.Text = GlobalFile.Language.GetString(this.Text);
			
			// durchläuft die einzelnen Controls des Formulars und aktualisiert die darin enthaltenen Texte
			foreach (Control ctl in this.Controls) {
				ctl.Text = GlobalFile.Language.GetString(ctl.Text);
				
				foreach (Control c in ctl.Controls) {
					c.Text = GlobalFile.Language.GetString(c.Text);
				}
			}
			
			// The 16 rows must exist before the loop below indexes them.
			dgvProtokoll.RowCount = 16;
			
			// Both styles are created here and used by the hover handlers, which need them to
			// exist first.
			this._MouseOverCellStyle = new DataGridViewCellStyle();
			this._MouseOverCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 123, 180, 217);
			this._CheckBoxColumnStyle = new DataGridViewCellStyle();
			this._CheckBoxColumnStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			
			for (int i = 0; i <= 15; i++) {
				dgvProtokoll.Rows[i].HeaderCell.Value = (i + 1).ToString();
				// Row i reads bit i+1 of each word. Columns 1 to 4 take Protok5 indexes 0, 1, 4
				// and 2 in that order; column 5 is left unset.
				dgvProtokoll[1, i].Value = getBit(GlobalFile.glbProject.Protok5[0], (short)(i + 1));
				dgvProtokoll[2, i].Value = getBit(GlobalFile.glbProject.Protok5[1], (short)(i + 1));
				dgvProtokoll[3, i].Value = getBit(GlobalFile.glbProject.Protok5[4], (short)(i + 1));
				dgvProtokoll[4, i].Value = getBit(GlobalFile.glbProject.Protok5[2], (short)(i + 1));
				
				// A picture name is shown only for rows where at least one of the four output
				// flags is set.
				if (Operators.ConditionalCompareObjectEqual(dgvProtokoll[1, i].Value, true, false) || Operators.ConditionalCompareObjectEqual(dgvProtokoll[2, i].Value, true, false) || Operators.ConditionalCompareObjectEqual(dgvProtokoll[3, i].Value, true, false) || Operators.ConditionalCompareObjectEqual(dgvProtokoll[4, i].Value, true, false)) {
					dgvProtokoll[0, i].Value = GlobalFile.frmPictureListe0.getItemString(GlobalFile.glbProject.Protok1[i] + 1);
				}
			}
			
			// _initSegment is 1-based, so segment 3 selects row index 2.
			if (_initSegment >= 1 && _initSegment <= dgvProtokoll.RowCount) {
				dgvProtokoll.CurrentCell = dgvProtokoll[0, _initSegment - 1];
			}
			
			switch (_initDarstellung) {
				case "D":
					rdbDiagramm.Checked = true;
					break;
				case "T":
					rdbTabelle.Checked = true;
					break;
			}
		}
		
		/// <summary>
		/// pos is 1-based. For pos 1 to 15 the mask is 2^(pos-1): pos 3 gives mask 4, and val 5
		/// gives 5 &amp; 4 = 4, so true. For pos 16 the sign of val is returned instead.
		/// </summary>
		private bool getBit(System.Int32 val, System.Int16 pos)
		{
			if (pos == 16) {
				return val < 0;
			}
			return (val & System.Convert.ToInt64(System.Math.Round(System.Math.Pow(2, (pos - 1))))) != 0L;
		}
		
		private void dgvFields_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
		{
			// Header cells report index -1 and are skipped.
			if (e.RowIndex > -1 && e.ColumnIndex > -1) {
				foreach (DataGridViewCell cell in ((DataGridView)sender).Rows[e.RowIndex].Cells) {
					cell.Style = _MouseOverCellStyle;
				}
			}
		}
		
		private void dgvFields_CellMouseLeave(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex > -1 && e.ColumnIndex > -1) {
				foreach (DataGridViewCell cell in ((DataGridView)sender).Rows[e.RowIndex].Cells) {
					// Restores column 0 to the grid default and the checkbox columns to centered
					// alignment.
					if (cell.ColumnIndex == 0) {
						cell.Style = ((DataGridView)sender).DefaultCellStyle;
					} else {
						cell.Style = _CheckBoxColumnStyle;
					}
				}
			}
		}
		
		public System.Int32 Segment
		{
			// Needs a current row. Converts the zero-based index to a segment number, so row 4
			// gives 5.
			get { return checked(dgvProtokoll.CurrentRow.Index + 1); }
		}
		
		public string Darstellung
		{
			get {
				// Every state other than "diagram checked" yields "T".
				if (this.rdbDiagramm.Checked) {
					return "D";
				} else {
					return "T";
				}
			}
		}
		
		private void rdbTabelle_CheckedChanged(object sender, EventArgs e)
		{
			// OK stays disabled until a row is current.
			if (dgvProtokoll.CurrentRow != null && dgvProtokoll.CurrentRow.Index != -1) {
				btnOK.Enabled = true;
			}
		}
		
		private void rdbDiagramm_CheckedChanged(object sender, EventArgs e)
		{
			if (dgvProtokoll.CurrentRow != null && dgvProtokoll.CurrentRow.Index != -1) {
				btnOK.Enabled = true;
			}
		}
		
		private void dgvProtokoll_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex != -1) {
				if (rdbDiagramm.Checked || rdbTabelle.Checked) {
					btnOK.Enabled = true;
				}
			}
		}
		

		//==========================Constructor=============================
		private DataGridViewCellStyle _MouseOverCellStyle;
		private DataGridViewCellStyle _CheckBoxColumnStyle;
		
		private string _initDarstellung = "D"; //Standard Diagramm
		
		private System.Int32 _initSegment = 1; //Standard 1
		
		public frmDBReportAufruf()
		{
			FormClosing += new FormClosingEventHandler(frmDBReportAufruf_FormClosing);
			Load += new EventHandler(frmDBReportAufruf_Load);
			
			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}
		
		public frmDBReportAufruf(System.Int32 seg, string darstellung)
		{
			FormClosing += new FormClosingEventHandler(frmDBReportAufruf_FormClosing);
			Load += new EventHandler(frmDBReportAufruf_Load);
			this.InitializeComponent();
			// Out-of-range segments keep the default 1, and unknown modes keep "D".
			if (seg >= 1 && seg <= 16) {
				this._initSegment = seg;
			}
			
			switch (darstellung) {
				case "D":
				case "T":
					this._initDarstellung = darstellung;
					break;
			}
		}
		
		//=============================Controller Events==================
		
		private void btnOK_Click(object sender, EventArgs e)
		{
			// The button's DialogResult is OK, so Close reports OK to the caller.
			if (dgvProtokoll.CurrentRow != null && dgvProtokoll.CurrentRow.Index != -1) {
				if (rdbDiagramm.Checked || rdbTabelle.Checked) {
					this.Close();
				}
			}
		}
		
		private void btnCancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
