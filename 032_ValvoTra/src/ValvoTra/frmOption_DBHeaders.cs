/*
 * Lets the user edit sixteen database header lines in a one-column grid and stores them in
 * DBKopf.ini in the project folder. On load, the form text and its controls are translated, the
 * rows are labelled, saved lines are read into the grid, and then the stored form state is
 * applied. OK sets the change flag, writes the grid to the file and to a copy in the DotNet
 * subfolder, then closes. Cancel and Escape close without saving, and every close saves the window
 * state.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmOption_DBHeaders
    {

        public frmOption_DBHeaders()
        {
            HelpRequested += frmOption_DBHeaders_HelpRequested;
            KeyUp += frmOption_DBHeaders_KeyUp;
            Load += frmOption_DBHeaders_Load;
            FormClosing += frmOption_DBHeaders_FormClosing;
            // The OK and Cancel click handlers are attached by the designer's property setters
            // when InitializeComponent assigns the buttons.
            InitializeComponent();
        }

        private void frmOption_DBHeaders_FormClosing(object sender, FormClosingEventArgs e)
        {
            // This runs on every close path (OK, Cancel, Escape), so the window state is saved
            // even when the settings are not.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmOption_DBHeaders_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 7200);
        }

        private void frmOption_DBHeaders_KeyUp(object sender, KeyEventArgs e)
        {
            // The designer sets KeyPreview, so Escape reaches the form even while a grid cell has
            // focus.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }


        private void frmOption_DBHeaders_Load(object sender, EventArgs e)
        {
            this.Text = GlobalFile.Language.GetString(this.Text);
            // Only direct children are translated; the grid's row labels are set separately below.
            foreach (Control oControl in Controls)
                oControl.Text = GlobalFile.Language.GetString(oControl.Text);

            // The row count must match the sixteen iterations of the save and load loops, which
            // index rows 0 to 15 of column 0 (clmHeader).
            dgvDBHeaders.RowCount = 16;
            short iRow;
            iRow = 0;
            do
            {
                // Row 0 gets key "*frmOption_DBHeaders_lblSeg1" and row 15 gets
                // "*frmOption_DBHeaders_lblSeg16".
                dgvDBHeaders.Rows[iRow].HeaderCell.Value = GlobalFile.Language.GetString("*frmOption_DBHeaders_lblSeg" + (iRow + 1));
                iRow = (short)(iRow + 1);
            }
            while (iRow <= 15);

            loadSettings();
            GlobalFile.LoadFormState(this, "");
        }


        private void btnOK_Click(object sender, EventArgs e)
        {
            // The flag is set before saving, so it stays set even if the save fails.
            GlobalFile.SetChangeFlag(true);
            saveSettings();
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }


        private void saveSettings()
        {
            string strFilename;

            // The check avoids a doubled separator: "Proj\" and "Proj" both resolve to
            // "Proj\DBKopf.ini".
            if (GlobalFile.glbProject.Path.EndsWith(@"\"))
                strFilename = GlobalFile.glbProject.Path + "DBKopf.ini";
            else
                strFilename = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + "DBKopf.ini";
            try
            {
                FileStream oStream = new FileStream(strFilename, FileMode.Create, FileAccess.Write);
                StreamWriter oWriter = new StreamWriter(oStream);

                short iRow;

                iRow = 0;
                do
                {
                    // An empty cell holds null, which WriteLine writes as an empty line, so the
                    // file always has sixteen lines.
                    oWriter.WriteLine(dgvDBHeaders[0, iRow].Value);
                    iRow = (short)(iRow + 1);
                }
                while (iRow <= 15);

                oWriter.Close();
                oStream.Close();


                // If the first write throws, this copy is not written.
                strFilename = Path.Combine(GlobalFile.glbProject.Path, "DotNet", "DBKopf.ini");

                oStream = new FileStream(strFilename, FileMode.Create, FileAccess.Write);
                oWriter = new StreamWriter(oStream);

                iRow = 0;
                do
                {
                    oWriter.WriteLine(dgvDBHeaders[0, iRow].Value);
                    iRow = (short)(iRow + 1);
                }
                while (iRow <= 15);

                oWriter.Close();
                oStream.Close();
            }

            catch (Exception exc)
            {
                GlobalFile.WriteToErrorLog(exc.ToString());
                Interaction.MsgBox(exc.ToString(), MsgBoxStyle.OkOnly, null);
            }
        }


        private void loadSettings()
        {
            short iRow;
            string strFilename;

            if (GlobalFile.glbProject.Path.EndsWith(@"\"))
                strFilename = GlobalFile.glbProject.Path + "DBKopf.ini";
            else
                strFilename = GlobalFile.glbProject.Path + Path.DirectorySeparatorChar + "DBKopf.ini";

            if (File.Exists(strFilename))
            {
                try
                {
                    StreamReader oReader = new StreamReader(strFilename);

                    iRow = 0;
                    do
                    {
                        // ReadLine returns null past the end of the file, so a file with fewer
                        // than sixteen lines leaves the remaining rows empty.
                        dgvDBHeaders[0, iRow].Value = oReader.ReadLine();
                        iRow = (short)(iRow + 1);
                    }
                    while (iRow <= 15);

                    oReader.Close();
                }

                catch (Exception exc)
                {
                    GlobalFile.WriteToErrorLog(exc.ToString());
                    Interaction.MsgBox(exc.ToString(), MsgBoxStyle.OkOnly, null);
                }
            }
        }
    }
}
