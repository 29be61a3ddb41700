/*
 * Shortcut settings are edited here, along with the object-marker preview and the path pickers of
 * the editor settings form. Each shortcut row in dgvShortCuts is normalized by removing spaces and
 * replacing "Umschalt" and "Strg" with "Shift" and "Control". The normalized text is then parsed
 * into Keys and assigned by row index to menu items on GlobalFile.frmMain0, so grid row order must
 * match the fixed menu order. Clicking a shortcut cell opens frmShortcuts and accepts the pick
 * only if ShortCutExists finds no clash with another row or the reserved list.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmEditorSettings : Form
    {
        /// <summary>
        /// Needs at least eleven grid rows, because sc[0] to sc[10] are read. With fewer rows the
        /// indexing throws into the catch below, and menu items assigned before the missing index
        /// keep their new keys.
        /// </summary>
        private void updateShortCuts()
        {
            try
            {
                // The array is sized to RowCount, so it holds one normalized string per grid row.
                var sc = new string[dgvShortCuts.RowCount - 1 + 1];
                int i;
                var loopTo = dgvShortCuts.RowCount - 1;
                for (i = 0; i <= loopTo; i++)
                {
                    // Spaces are stripped before the modifier words are replaced, so "Strg +
                    // Umschalt + S" becomes "Control+Shift+S", which KeysConverter's invariant
                    // parsing accepts.
                    sc[i] = dgvShortCuts["clmShortCuts", i].Value.ToString().Replace(" ", string.Empty);
                    if (sc[i].Contains("Umschalt"))
                    {
                        sc[i] = sc[i].Replace("Umschalt", "Shift");
                    }

                    if (sc[i].Contains("Strg"))
                    {
                        sc[i] = sc[i].Replace("Strg", "Control");
                    }
                }

                // Row index is the mapping key: row 0 drives Save, row 1 Print, and so on through
                // row 10 for field search.
                GlobalFile.frmMain0.ProjectSaveToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[0]);
                GlobalFile.frmMain0.ProjectPrintToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[1]);
                GlobalFile.frmMain0.ProjectTestToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[2]);
                GlobalFile.frmMain0.PictureEditToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[3]);
                GlobalFile.frmMain0.PictureEditStdAppToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[4]);
                GlobalFile.frmMain0.CommunicationChannelToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[5]);
                GlobalFile.frmMain0.CommunicationVDFToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[6]);
                GlobalFile.frmMain0.AppearanceFullScreenToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[7]);
                GlobalFile.frmMain0.AppearanceZoom2xToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[8]);
                GlobalFile.frmMain0.AppearanceZoom4xToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[9]);
                GlobalFile.frmMain0.FieldSearchToolStripMenuItem.ShortcutKeys = CreateShortCut(sc[10]);
                // Runs only after every ShortcutKeys value is set, so the main form's displayed
                // shortcut texts reflect the whole new set.
                GlobalFile.frmMain0.SetShortcutDisplayStrings();
                sc = null;
            }
            catch (Exception ex)
            {
                // A failure anywhere in the update is logged and shown with the full exception
                // text, and is not rethrown.
                ProjectData.SetProjectError(ex);
                var ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Returns Keys.None for the localized "*None" text and for any text KeysConverter cannot
        /// parse, so a malformed entry clears the shortcut without raising an error.
        /// </summary>
        private Keys CreateShortCut(string sc)
        {
            Keys result;
            try
            {
                // CompareString with TextCompare false is a case-sensitive binary comparison
                // against the localized "none" wording.
                if (Operators.CompareString(sc, GlobalFile.Language.GetString("*None"), false) == 0)
                {
                    result = Keys.None;
                }
                else
                {
                    var kc = new KeysConverter();
                    // ConvertFromInvariantString returns a boxed Keys value, which goes through an
                    // integer before the cast back. For example, "Control+S" yields Keys.Control |
                    // Keys.S.
                    var mykey = (Keys)Conversions.ToInteger(kc.ConvertFromInvariantString(sc));
                    kc = null;
                    result = mykey;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                result = Keys.None;
                ProjectData.ClearProjectError();
            }

            return result;
        }

        /// <summary>
        /// The chosen colour is applied to the marker preview only when the dialog closes with OK.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            if (cdMarkerColor.ShowDialog() == DialogResult.OK)
            {
                setMarkerColor(cdMarkerColor.Color);
            }
        }

        /// <summary>
        /// All eight markers framing btnObjectMarker share one colour, so they are set together.
        /// </summary>
        private void setMarkerColor(Color c)
        {
            ObjectMarker_Left_Bottom.BackColor = c;
            ObjectMarker_Left_Middle.BackColor = c;
            ObjectMarker_Left_Top.BackColor = c;
            ObjectMarker_Middle_Bottom.BackColor = c;
            ObjectMarker_Middle_Top.BackColor = c;
            ObjectMarker_Right_Bottom.BackColor = c;
            ObjectMarker_Right_Middle.BackColor = c;
            ObjectMarker_Right_Top.BackColor = c;
        }

        /// <summary>
        /// The picture box's ErrorImage and InitialImage serve as the off and on indicators for the
        /// tooltip setting.
        /// </summary>
        private void chkToolTips_CheckedChanged(object sender, EventArgs e)
        {
            if (!chkToolTips.Checked)
            {
                picToolTips.Image = picToolTips.ErrorImage;
            }
            else
            {
                picToolTips.Image = picToolTips.InitialImage;
            }
        }

        private void dgvShortCuts_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // The dialog is seeded with the current cell text, which is still in display form with
            // spaces and German modifier names.
            var frm = new frmShortcuts(dgvShortCuts.CurrentCell.Value.ToString());
            if (frm.ShowDialog() == DialogResult.OK)
            {
                // The current cell is also compared against its own value, so choosing the
                // shortcut it already holds is reported as taken.
                if (!ShortCutExists(frm.getShortcut))
                {
                    dgvShortCuts.CurrentCell.Value = frm.getShortcut;
                }
                else
                {
                    // "XXX" in the localized message is replaced by the rejected shortcut.
                    Interaction.MsgBox(GlobalFile.Language.GetString("*invalidShortcut").Replace("XXX", frm.getShortcut), MsgBoxStyle.Exclamation);
                }
            }
        }

        /// <summary>
        /// Returns true when the shortcut matches any grid row after normalization, or exactly
        /// matches an entry in the reserved list. The localized "*None" text never counts as a
        /// clash, so any number of rows may be unassigned.
        /// </summary>
        private bool ShortCutExists(string shortCut)
        {
            if (Operators.CompareString(shortCut, GlobalFile.Language.GetString("*None"), false) == 0)
            {
                return false;
            }

            // These combinations are always reported as taken, whatever the grid holds.
            var SpecialShortcuts = new[] { "Strg + C", "Strg + V", "Strg + X", "Strg + K", "Strg + I", "Strg + A", "Alt + M", "Alt + V", "Strg + W", "F1", "F2" };
            string sc2;
            bool result = false;
            sc2 = shortCut.Replace(" ", string.Empty);
            if (sc2.Contains("Umschalt"))
            {
                sc2 = sc2.Replace("Umschalt", "Shift");
            }

            if (sc2.Contains("Strg"))
            {
                sc2 = sc2.Replace("Strg", "Control");
            }

            var sc = new string[dgvShortCuts.RowCount - 1 + 1];
            int i;
            var loopTo = dgvShortCuts.RowCount - 1;
            for (i = 0; i <= loopTo; i++)
            {
                sc[i] = dgvShortCuts["clmShortCuts", i].Value.ToString().Replace(" ", string.Empty);
                if (sc[i].Contains("Umschalt"))
                {
                    sc[i] = sc[i].Replace("Umschalt", "Shift");
                }

                if (sc[i].Contains("Strg"))
                {
                    sc[i] = sc[i].Replace("Strg", "Control");
                }

                // Both sides are normalized the same way, so "Strg + S" and "Control+S" compare
                // equal. The loop keeps scanning after a match, which does not change the result.
                if (Operators.CompareString(sc[i], sc2, false) == 0)
                {
                    result = true;
                }
            }

            // This lookup uses the raw input rather than sc2, so it matches only the exact display
            // spelling, such as "Strg + C" with its spaces.
            if (Array.IndexOf(SpecialShortcuts, shortCut) > -1)
            {
                result = true;
            }

            sc2 = null;
            SpecialShortcuts = null;
            sc = null;
            return result;
        }

        /// <summary>
        /// Only rows 0 to 9 are reset, and row 10 keeps its current text. The values are written in
        /// display form and change only the grid, so the menu items are unaffected until
        /// updateShortCuts runs.
        /// </summary>
        private void btnResetShortCutDefaults_Click(object sender, EventArgs e)
        {
            if (Interaction.MsgBox(GlobalFile.Language.GetString("*ConfirmResetDefaults"), MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
            {
                dgvShortCuts["clmShortCuts", 0].Value = "Strg + S";
                dgvShortCuts["clmShortCuts", 1].Value = "Strg + D";
                dgvShortCuts["clmShortCuts", 2].Value = "F5";
                dgvShortCuts["clmShortCuts", 3].Value = "Strg + P";
                dgvShortCuts["clmShortCuts", 4].Value = "Strg + O";
                dgvShortCuts["clmShortCuts", 5].Value = "Alt + F";
                dgvShortCuts["clmShortCuts", 6].Value = "F11";
                dgvShortCuts["clmShortCuts", 7].Value = "Strg + F2";
                dgvShortCuts["clmShortCuts", 8].Value = "Strg + F4";
                dgvShortCuts["clmShortCuts", 9].Value = "Strg + F";
            }
        }

        /// <summary>
        /// The dependent IntelliVDF controls are enabled or disabled together, following the master
        /// checkbox.
        /// </summary>
        private void chkIntelliVDFActive_CheckedChanged(object sender, EventArgs e)
        {
            if (chkIntelliVDFActive.Checked)
            {
                lblIntelliScope.Enabled = true;
                rdbIntelliScopePic.Enabled = true;
                rdbIntelliScopeProject.Enabled = true;
                lblIntelliSensitivity.Enabled = true;
                chkIntelliGroup.Enabled = true;
                chkIntelliPV.Enabled = true;
                chkIntelliOffset.Enabled = true;
                chkIntelliBitCount.Enabled = true;
            }
            else
            {
                lblIntelliScope.Enabled = false;
                rdbIntelliScopePic.Enabled = false;
                rdbIntelliScopeProject.Enabled = false;
                lblIntelliSensitivity.Enabled = false;
                chkIntelliGroup.Enabled = false;
                chkIntelliPV.Enabled = false;
                chkIntelliOffset.Enabled = false;
                chkIntelliBitCount.Enabled = false;
            }
        }

        /// <summary>
        /// Resizes the eight square markers and places them just outside btnObjectMarker. Left
        /// markers end at its left edge and right markers start at its right edge, and middle
        /// markers are centred on the edge midpoints. For example, with Left 100, Top 50, Width 80,
        /// Height 40 and size 6, x_M is 140 and y_M is 70. Left_Top lands at (94,44), Middle_Bottom
        /// at (137,90) and Right_Middle at (180,67).
        /// </summary>
        private void nudMarkerSize_ValueChanged(object sender, EventArgs e)
        {
            int size;
            Size MarkerSize;
            int X;
            int X2;
            int Y;
            int Y2;
            int x_M;
            int y_M;
            size = Conversions.ToInteger(nudMarkerSize.Value);
            MarkerSize = new Size(size, size);
            ObjectMarker_Left_Bottom.Size = MarkerSize;
            ObjectMarker_Left_Middle.Size = MarkerSize;
            ObjectMarker_Left_Top.Size = MarkerSize;
            ObjectMarker_Middle_Bottom.Size = MarkerSize;
            ObjectMarker_Middle_Top.Size = MarkerSize;
            ObjectMarker_Right_Bottom.Size = MarkerSize;
            ObjectMarker_Right_Middle.Size = MarkerSize;
            ObjectMarker_Right_Top.Size = MarkerSize;
            X = btnObjectMarker.Left;
            // Checked arithmetic throws OverflowException rather than wrapping if an edge
            // coordinate exceeds int range.
            X2 = checked(btnObjectMarker.Left + btnObjectMarker.Width);
            Y = btnObjectMarker.Top;
            Y2 = checked(btnObjectMarker.Top + btnObjectMarker.Height);
            // Math.Round uses round-half-to-even. With an odd size such as 5, a midpoint of 67.5
            // becomes 68, so the middle markers can shift by one pixel.
            x_M = Conversions.ToInteger(Math.Round(X2 - btnObjectMarker.Width / 2d));
            y_M = Conversions.ToInteger(Math.Round(Y2 - btnObjectMarker.Height / 2d));
            ObjectMarker_Left_Bottom.Location = new Point(checked(X - size), Y2);
            ObjectMarker_Left_Middle.Location = checked(new Point(X - size, Conversions.ToInteger(Math.Round(y_M - size / 2d))));
            ObjectMarker_Left_Top.Location = checked(new Point(X - size, Y - size));
            ObjectMarker_Middle_Bottom.Location = new Point(checked(Conversions.ToInteger(Math.Round(x_M - size / 2d))), Y2);
            ObjectMarker_Middle_Top.Location = checked(new Point(Conversions.ToInteger(Math.Round(x_M - size / 2d)), Y - size));
            ObjectMarker_Right_Bottom.Location = new Point(X2, Y2);
            ObjectMarker_Right_Middle.Location = new Point(X2, Conversions.ToInteger(Math.Round(y_M - size / 2d)));
            ObjectMarker_Right_Top.Location = new Point(X2, checked(Y - size));
        }

        /// <summary>
        /// The dialog opens at the current text, and the text box changes only on OK.
        /// </summary>
        private void btnChangeProjectDir_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog diaFolder = new FolderBrowserDialog();
            diaFolder.Description = GlobalFile.Language.GetString("*SelectNewDefaultProjectDirectory");
            diaFolder.SelectedPath = txtProjectDirectory.Text;
            diaFolder.ShowNewFolderButton = true;
            if (diaFolder.ShowDialog() == DialogResult.OK)
            {
                txtProjectDirectory.Text = diaFolder.SelectedPath;
            }
        }

        private void btnRemoteDisplay_Click(object sender, EventArgs e)
        {
            var dlgFile = new OpenFileDialog();
            dlgFile.Filter = "*.exe|*.exe";
            // The initial file comes from GlobalFile.RemoteDisplayExecutablePath, not from the
            // text box, so an unsaved edit in txtRemoteDisplay is not the starting point.
            dlgFile.FileName = GlobalFile.RemoteDisplayExecutablePath;
            var DialogResult = dlgFile.ShowDialog();
            if (DialogResult == DialogResult.OK)
            {
                txtRemoteDisplay.Text = dlgFile.FileName;
            }

            // The file dialog is disposed whether or not a file was chosen.
            dlgFile.Dispose();
            dlgFile = null;
        }

        /// <summary>
        /// Same pattern as the project directory picker, applied to the style directory text box.
        /// </summary>
        private void btnStyleDirectory_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog diaFolder = new FolderBrowserDialog();
            diaFolder.Description = GlobalFile.Language.GetString("*SelectNewStyleDirectory");
            diaFolder.SelectedPath = txtStyleDirectory.Text;
            diaFolder.ShowNewFolderButton = true;
            if (diaFolder.ShowDialog() == DialogResult.OK)
            {
                txtStyleDirectory.Text = diaFolder.SelectedPath;
            }
        }

        /// <summary>
        /// Same pattern again, for the symbol directory.
        /// </summary>
        private void btnSymbolDirectory_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog diaFolder = new FolderBrowserDialog();
            diaFolder.Description = GlobalFile.Language.GetString("*SelectNewSymbolDirectory");
            diaFolder.SelectedPath = txtSymbolDirectory.Text;
            diaFolder.ShowNewFolderButton = true;
            if (diaFolder.ShowDialog() == DialogResult.OK)
            {
                txtSymbolDirectory.Text = diaFolder.SelectedPath;
            }
        }
    }
}
