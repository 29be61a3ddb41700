/*
 * Shows a two-column grid that maps font names to installed replacement fonts. Fonts passed in
 * come first, highlighted green and defaulting to Microsoft Sans Serif, followed by every entry of
 * the global replacement table. Without a font list the grid becomes a plain sorted list that
 * takes over the label's space; with a list, edits to the replacement column are tracked. OK
 * writes each row as "font:replacement" to a file in the system path, rebuilds the global table
 * and may offer to reload the project. Window state is restored on load and saved on closing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.Drawing.Text;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public partial class frmFontReplacement
    {
        private List<string[]> _ftList;
        /// <summary>
        /// Number of passed-in fonts, which fill the grid rows from index 0 upward, ahead of the
        /// table entries.
        /// </summary>
        private int _newInvalidFontCount;
        /// <summary>
        /// Set by CellValueChanged on a replacement edit; makes btnOK_Click ask whether to reload
        /// the project.
        /// </summary>
        private bool _newReplacementSet;

        #region "Constructor"
        public frmFontReplacement(string desc, List<string> ftList)
        {
            FormClosing += frmFontReplacement_FormClosing;
            HelpRequested += frmFontReplacement_HelpRequested;
            KeyUp += frmHinweise_KeyUp;
            Load += frmFontReplacement_Load;

            // Dieser Aufruf ist für den Designer erforderlich.

            InitializeComponent();

            _newReplacementSet = false;

            // The title depends on the mode: passed-in font list or plain view of the replacement
            // table.
            if (ftList != null)
                Text = GlobalFile.Language.GetString("*frmFontReplacement");
            else
                Text = GlobalFile.Language.GetString("*Option_FontReplacement");

            // Control texts and column headers hold language keys and are replaced by their
            // translated strings.
            foreach (Control ctrl in Controls)
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);

            foreach (DataGridViewColumn clm in dgvFonts.Columns)
            {
                clm.HeaderText = GlobalFile.Language.GetString(clm.HeaderText);
                // Each column gets half the grid width minus 2, e.g. 392 / 2 - 2 = 194 pixels.
                clm.Width = dgvFonts.Width / 2 - 2;
            }

            this.lblDescription.Text = desc;

            _ftList = new List<string[]>();

            InstalledFontCollection ifc = new InstalledFontCollection();

            // The combo column offers the names of all installed font families, so a replacement
            // can only be picked from those.
            DataGridViewComboBoxColumn cmbCol = (DataGridViewComboBoxColumn)this.dgvFonts.Columns[1];
            for (int i = 0; i <= ifc.Families.Length - 1; i++)
            {
                cmbCol.Items.Add(ifc.Families[i].Name);
            }
            ifc = null;


            if (ftList != null)   //new project loaded
            {
                // Rows are reserved for both parts at once, e.g. 3 passed fonts plus 5 table
                // entries give 8 rows, with table rows starting at index 3.
                this.dgvFonts.RowCount = ftList.Count + GlobalFile.FontReplacementTable.Count;
                _newInvalidFontCount = ftList.Count;
                DataGridView dgv;

                for (int i = 0; i <= ftList.Count - 1; i++)
                {
                    dgv = this.dgvFonts;
                    dgv.Rows[i].DefaultCellStyle.BackColor = Color.FromArgb(200, 255, 200);
                    dgv[0, i].Value = ftList[i];
                    dgv[1, i].Value = "Microsoft Sans Serif";
                }

            }
            else
            {
                dgvFonts.RowCount = GlobalFile.FontReplacementTable.Count;
            }
            
            // Index of the first table row, directly after any passed-in fonts.
            int row = 0;
            if(ftList != null)
                row = ftList.Count;

            foreach(String ignoreFontName in GlobalFile.FontReplacementTable.Keys)
            {
                DataGridView dgv = this.dgvFonts;
                dgv[0, row].Value = ignoreFontName;

                // A stored replacement that is not an installed family falls back to Microsoft
                // Sans Serif, so every combo cell holds one of its items.
                if (cmbCol.Items.Contains(GlobalFile.FontReplacementTable[ignoreFontName]))
                {
                    dgv[1, row].Value = GlobalFile.FontReplacementTable[ignoreFontName];
                }
                else
                {
                    dgv[1, row].Value = "Microsoft Sans Serif";
                }

                row++;
            }


            // The change handler is attached only after all cells are filled, so the initial
            // values do not count as edits.
            if (ftList == null)  //Font List
            {
                // The grid moves up to the label's top and grows by the same amount, keeping its
                // bottom edge in place while the label is hidden.
                int yDiff = dgvFonts.Top - lblDescription.Top;
                this.dgvFonts.Top = lblDescription.Top;
                this.dgvFonts.Height = this.dgvFonts.Height + yDiff;

                this.lblDescription.Visible = false;

                this.dgvFonts.Sort(this.dgvFonts.Columns[0], ListSortDirection.Ascending);
            }
            else
            {
                //only in case something is new or when invalid fonts are sent to this dialog
                dgvFonts.CellValueChanged += CellValueChanged;
            }

            cmbCol = null;

        }
        #endregion


        #region "EventHandler"
        private void CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Column 1 is the replacement column; the row check limits tracking to the rows near
            // the top that hold passed-in fonts.
            if (e.ColumnIndex == 1 && e.RowIndex <= _newInvalidFontCount)
            {
                _newReplacementSet = true;
            }
        }

        private void SaveFontReplacementList()
        {
            try
            {
                // The file is overwritten with one line per grid row, in grid order; btnOK_Click
                // calls BuildFontReplacementTable right after this.
                string sPath = System.IO.Path.Combine(GlobalFile.SysPath, "FontReplace");

                StreamWriter sw = new StreamWriter(sPath);

                for (int i = 0; i <= dgvFonts.RowCount - 1; i++)
                {
                    sw.WriteLine(dgvFonts[0, i].Value + ":" + dgvFonts[1, i].Value);
                }

                sw.Close();
                sw.Dispose();
                sw = null;
                sPath = null;
            }
            catch (Exception ex)
            {
                // On failure the user sees a message and the exception is logged, and the dialog
                // carries on closing.
                Interaction.MsgBox(GlobalFile.Language.GetString("*ErrorWritingFtRepTable"), MsgBoxStyle.OkOnly, null);
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        
        private void frmFontReplacement_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        } 
        

        private void btnCancel_Click(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }


        private void btnOK_Click(System.Object sender, System.EventArgs e)
        {
            // With an empty grid nothing is written, so the file and the global table stay as they
            // were.
            if (dgvFonts.RowCount > 0)
            {
                SaveFontReplacementList();
                GlobalFile.BuildFontReplacementTable();
            }

            if (_newReplacementSet)
            {
                MsgBoxResult dr = Interaction.MsgBox(GlobalFile.Language.GetString("*frmFontReplacement_ReloadPrj"),
                             MsgBoxStyle.YesNo | MsgBoxStyle.Question,
                             GlobalFile.Language.GetString("*frmFontReplacement_ReloadPrjTitle"));

                if (dr == MsgBoxResult.Yes)
                {
                    // Reloads the current project, passed by reference to the loader.
                    GlobalFile.LoadProject(ref GlobalFile.glbProject);
                }
            }

            this.Close();
        }

        private void frmFontReplacement_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            //Hilfethema FontReplace
            GlobalFile.CallHelp(this, 7580);
        }


        private void frmHinweise_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }



        #endregion

        private void frmFontReplacement_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            // The list button works only when the current project folder contains
            // InvalidFonts.txt.
            btnList.Enabled = File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "InvalidFonts.txt"));
        }

        private void btnList_Click(object sender, EventArgs e)
        {
            // The list is shown modally and disposed once it closes.
            frmInvalidFontList f = new frmInvalidFontList();
            f.ShowDialog();
            f.Dispose();
            f = null;
        }
    }
}
