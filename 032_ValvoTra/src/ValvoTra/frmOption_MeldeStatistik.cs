/*
 * Shows a 13-row grid of message statistic texts in three languages and lets the user choose the
 * field-text row where they start. Load translates the captions, builds the rows in init, restores
 * the form state and then LoadTexts fills the rows from glbProject.FieldTextList, starting at
 * MeldeStatistikTexteStart. btnStatistik opens frmFeldTexte. OK copies 13 rows from the chosen row
 * onward and stores its 1-based number, while No clears the grid and sets the start to 0. Closing
 * the form saves its state.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmOption_MeldeStatistik
    {
        private void btnClose_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        private void frmOption_MeldeStatistik_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmOption_MeldeStatistik_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 7300);
        }

        private void frmOption_MeldeStatistik_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is set on the form, so Escape reaches this handler even when a child
            // control has focus.
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        private void frmOption_MeldeStatistik_Load(object sender, System.EventArgs e)
        {
            // text multilanguage 
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control ctl in Controls)
                ctl.Text = GlobalFile.Language.GetString(ctl.Text);
            dgvStat.Columns[0].HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvStat.Columns[0].HeaderCell.Value));
            dgvStat.Columns[1].HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvStat.Columns[1].HeaderCell.Value));
            // Replaces the designer headers of columns 2 to 4 with the translated language word
            // plus a 1-based number, e.g. column 2 becomes "<word> 1".
            for (int i = 2, loopTo = dgvStat.ColumnCount - 1; i <= loopTo; i++)
                dgvStat.Columns[i].HeaderCell.Value = GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(i - 1);
            // The order matters: init must add the rows before LoadTexts writes into rows 0 to 12,
            // or the indexers would be out of range.
            init();
            GlobalFile.LoadFormState(this, "");
            LoadTexts();
        }

        private void init()
        {
            // Exactly 13 rows, indexes 0 to 12, match the 0..12 loops in clearStat, LoadTexts and
            // btnStatistik_Click.
            dgvStat.Rows.Add(13);
            dgvStat.RowTemplate.Height = 18;
            dgvStat.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgvStat.Columns[0].Width = 50;
            dgvStat.Columns[1].Width = 100;
            dgvStat.Columns[2].Width = 130;
            dgvStat.Columns[3].Width = 130;
            dgvStat.Columns[4].Width = 130;
            int i = 0;
            do
            {
                dgvStat[0, i].Value = "-";
                // The key carries the row number, e.g. row 3 gives a key ending in "Vorgabe3", and
                // the next line translates it in place.
                dgvStat[1, i].Value = "*frmOption_MeldeStatistik_dgvStat_Vorgabe" + Conversions.ToString(i);
                dgvStat[1, i].Value = GlobalFile.Language.GetString(dgvStat[1, i].Value.ToString());
                i += 1;
            }
            while (i <= 12);
        }

        // übernimmt die gewählte Vorgabe
        private void btnStatistik_Click(object sender, System.EventArgs e)
        {
            var f = new frmFeldTexte(1, 0);
            var Result = f.ShowDialog();
            if (Result == DialogResult.OK)
            {
                GlobalFile.SetChangeFlag(true);
                clearStat();
                // The row index is 0-based and the stored start is 1-based, e.g. selected row 4 is
                // shown and saved as 5.
                btnStatistik.Text = Conversions.ToString(f.dgvFeldTexte.CurrentCell.RowIndex + 1);
                GlobalFile.glbProject.MeldeStatistikTexteStart = f.dgvFeldTexte.CurrentCell.RowIndex + 1;
                for (int i = 0, loopTo = 12; i <= loopTo; i++)
                {
                    // Rows past the end of the source grid keep the "-" set by clearStat, e.g. 20
                    // source rows with row 15 selected fill only rows 0 to 4.
                    if (f.dgvFeldTexte.CurrentCell.RowIndex + i < f.dgvFeldTexte.Rows.Count)
                        dgvStat[0, i].Value = f.dgvFeldTexte.CurrentCell.RowIndex + i + 1;
                    for (int j = 2, loopTo1 = 4; j <= loopTo1; j++)
                    {
                        if (i + f.dgvFeldTexte.CurrentCell.RowIndex < f.dgvFeldTexte.Rows.Count)
                            dgvStat[j, i].Value = RuntimeHelpers.GetObjectValue(f.dgvFeldTexte[j - 2, i + f.dgvFeldTexte.CurrentCell.RowIndex].Value);
                    }
                }

                GlobalFile.SetChangeFlag(true);
            }
            else if (Result == DialogResult.No)
            {
                clearStat();
                GlobalFile.glbProject.MeldeStatistikTexteStart = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }

        // zeigt die gespeicherten Stati Texte
        private void LoadTexts()
        {
            int i, j;
            object ow;
            // A start of 0 means nothing is chosen, so the grid keeps the values from init.
            if (GlobalFile.glbProject.MeldeStatistikTexteStart > 0)
            {
                i = GlobalFile.glbProject.MeldeStatistikTexteStart;
                btnStatistik.Text = i.ToString();
                for (int loopTo = 12, h = 0; h <= loopTo; h++)
                {
                    dgvStat[0, h].Value = (i + h).ToString();
                    for (j = 0; j <= 2; j++)
                    {
                        // The key pairs the 1-based row number with a language number of 1 to 3,
                        // e.g. start 5, h 0, j 0 reads TextKey(5, 1) into column 2.
                        var FeldTextKey = new TextKey(i + h, j + 1);
                        if (GlobalFile.glbProject.FieldTextList is object && GlobalFile.glbProject.FieldTextList.ContainsKey(FeldTextKey))
                        {
                            ow = RuntimeHelpers.GetObjectValue(GlobalFile.glbProject.FieldTextList[FeldTextKey]);
                            // Only string values are shown; anything else leaves the cell
                            // unchanged.
                            if (ow is object && ow is string)
                                dgvStat[j + 2, h].Value = RuntimeHelpers.GetObjectValue(ow);
                        }
                    }
                }
            }
        }

        // setzt alle Zeilen auf default
        private void clearStat()
        {
            int j;
            for (int loopTo = 12, h = 0; h <= loopTo; h++)
            {
                // Column 1 keeps its translated preset text; only the number and the three
                // language columns are reset.
                dgvStat[0, h].Value = "-";
                for (j = 2; j <= 4; j++)
                    dgvStat[j, h].Value = "";
            }
        }
    }
}
