/*
 * Lets the user pick one font per project language and copies it into every field of a given list
 * that keeps fonts per language. The constructor creates one grid row per language and calls
 * LoadFonts, which fills a row only when all fields holding a font for that language agree on it.
 * A cell click or the Return key opens a font dialog through SelectFont, which stores the choice
 * in _fonts and records the language index in _fontsChanged. OK runs StoreFonts to write the
 * recorded fonts back into the fields and then closes; Cancel and Escape close without writing
 * anything.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmFontSelection
    {
        /// <summary>
        /// The fields being edited; StoreFonts writes new fonts directly into these objects, so the
        /// caller sees the changes.
        /// </summary>
        private List<Feld> _fields;

        /// <summary>
        /// One slot per language index; null means no field had a font for that language or the
        /// fields disagreed, and the row is then shown empty.
        /// </summary>
        private Font[] _fonts;

        /// <summary>
        /// Language indexes the user picked a font for; StoreFonts writes only these, so untouched
        /// languages keep each field's own font even where the fields differ.
        /// </summary>
        private List<int> _fontsChanged;

        public frmFontSelection(List<Feld> fields)
        {
            FormClosing += frmFontSelection_FormClosing;
            Load += frmFontSelection_Load;
            KeyUp += frmFontSelection_KeyUp;

            InitializeComponent();

            _fields = fields;
            _fontsChanged = new List<int>();
            // LanguageCount - 1 + 1 equals LanguageCount, e.g. 3 languages give slots 0 to 2, the
            // same indexes as the grid rows created next.
            _fonts = new Font[GlobalFile.glbProject.LanguageCount - 1 + 1];
            dgvFonts.RowCount = (int)GlobalFile.glbProject.LanguageCount;
            // Header texts set in the designer, such as "*Font", serve as keys for the language
            // lookup and are replaced by the translation.
            foreach (DataGridViewColumn column in dgvFonts.Columns)
                column.HeaderCell.Value = GlobalFile.Language.GetString(column.HeaderCell.Value.ToString());

            // Must run after RowCount is set, because LoadFonts writes row headers and cells by
            // row index.
            LoadFonts();
        }

        private void frmFontSelection_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Pairs with LoadFormState in the Load handler, which uses the same empty key.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmFontSelection_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        private void frmFontSelection_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");            
            // Only direct children of the form are translated, here the grid and the two buttons;
            // the grid's column header was already translated in the constructor.
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control control in Controls)
                control.Text = GlobalFile.Language.GetString(control.Text);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Fonts are written before closing; the FormClosing handler only saves the window
            // state.
            StoreFonts();
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Actualize fonts of the window
        /// </summary>
        private void LoadFonts()
        {
            // For each language i the fields are scanned in order: the first non-null font becomes
            // the candidate, and a later non-null font that differs clears the slot and ends the
            // scan. Example: fields with Arial 10 and Arial 12 for language 0 leave row 0 empty,
            // while Arial 10 and null show Arial 10.
            int i = 0;
            while (i <= _fonts.Length - 1)
            {
                dgvFonts.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*Language") + ' ' + (i + 1).ToString();

                foreach (Feld field in _fields)
                {
                    if (field is Feld_Bezeichnung)
                    {
                        var feld = (Feld_Bezeichnung)field;
                        // A field with fewer language entries than i + 1 has no say for this
                        // language and is skipped.
                        if (i >= feld.Sprache.Count) continue;

                        if (_fonts[i] is null)
                        {
                            // A new Font is built from the field's font, so _fonts does not hold
                            // the field's own instance.
                            if (feld.Sprache[i] is not null)
                                _fonts[i] = new Font(feld.Sprache[i], feld.Sprache[i].Style);
                        }
                        else if (feld.Sprache[i] is not null && !feld.Sprache[i].Equals(_fonts[i]))
                        {
                            _fonts[i] = null;
                            break;
                        }
                    }
                    else if (field is Skala)
                    {
                        var feld = (Skala)field;
                        if (i >= feld.Sprache.Count) continue;

                        if (_fonts[i] is null)
                        {
                            if (feld.Sprache[i] is not null)
                                _fonts[i] = new Font(feld.Sprache[i], feld.Sprache[i].Style);
                        }
                        else if (feld.Sprache[i] is not null && !feld.Sprache[i].Equals(_fonts[i]))
                        {
                            _fonts[i] = null;
                            break;
                        }
                    }

                    else if (field is DBReportPro)
                    {
                        var feld = (DBReportPro)field;
                        if (i >= feld.Sprache.Count) continue;

                        if (_fonts[i] is null)
                        {
                            if (feld.Sprache[i] is not null)
                                _fonts[i] = new Font(feld.Sprache[i], feld.Sprache[i].Style);
                        }
                        else if (feld.Sprache[i] is not null && !feld.Sprache[i].Equals(_fonts[i]))
                        {
                            _fonts[i] = null;
                            break;
                        }
                    }

                    else if (field is LogView)
                    {
                        var feld = (LogView)field;
                        if (i >= feld.Sprache.Count) continue;

                        if (_fonts[i] is null)
                        {
                            if (feld.Sprache[i] is not null)
                                _fonts[i] = new Font(feld.Sprache[i], feld.Sprache[i].Style);
                        }
                        else if (feld.Sprache[i] is not null && !feld.Sprache[i].Equals(_fonts[i]))
                        {
                            _fonts[i] = null;
                            break;
                        }
                    }
                    
                    else if (field is Feld_Chart)
                    {
                        var feld = (Feld_Chart)field;
                        // Charts keep their fonts in Schrift instead of Sprache, but the same
                        // agreement rule applies.
                        if (i >= feld.Schrift.Count) continue;

                        if (_fonts[i] is null)
                        {
                            if (feld.Schrift[i] is not null)
                                _fonts[i] = new Font(feld.Schrift[i], feld.Schrift[i].Style);
                        }
                        else if (feld.Schrift[i] is not null && !feld.Schrift[i].Equals(_fonts[i]))
                        {
                            _fonts[i] = null;
                            break;
                        }
                    }
                }

                // The cell shows the name and the size rounded to a whole number, e.g. Arial at
                // 10.5 points shows "Arial, 10" because Math.Round rounds halves to even.
                if (_fonts[i] is null)
                    dgvFonts[0, i].Value = string.Empty;
                else
                    dgvFonts[0, i].Value = _fonts[i].Name + ", " + Math.Round(_fonts[i].Size);
                i += 1;
            }
        }

        /// <summary>
        /// Save fonts
        /// </summary>
        private void StoreFonts()
        {           
            // The list is created in the constructor, so this block runs and sets the change flag
            // on every OK, even when no font was picked.
            if (_fontsChanged is not null)
            {
                foreach (var lang in _fontsChanged)
                {
                    foreach (var field in _fields)
                    {
                        if (field is Feld_Bezeichnung)
                        {
                            var feld = (Feld_Bezeichnung)field;
                            // _fonts[lang] is non-null here, because SelectFont adds an index to
                            // _fontsChanged only after filling that slot; each field gets its own
                            // new Font instance.
                            if (lang < feld.Sprache.Count && lang < _fonts.Length)
                            {
                                feld.Sprache[lang] = new Font(_fonts[lang], _fonts[lang].Style);
                                // Only fields in the language currently shown are repainted; the
                                // others show the new font when that language becomes current.
                                if (lang == GlobalFile.glbProject.AktuelleSprache)
                                    field.Invalidate();
                            }           
                        }
                        else if (field is Skala)
                        {
                            var feld = (Skala)field;
                            if (lang < feld.Sprache.Count && lang < _fonts.Length)
                            {
                                feld.Sprache[lang] = new Font(_fonts[lang], _fonts[lang].Style);
                                if (lang == GlobalFile.glbProject.AktuelleSprache)
                                    field.Invalidate();
                            }           
                        }
                        else if (field is DBReportPro)
                        {
                            var feld = (DBReportPro)field;
                            if (lang < feld.Sprache.Count && lang < _fonts.Length)
                            {
                                feld.Sprache[lang] = new Font(_fonts[lang], _fonts[lang].Style);
                                if (lang == GlobalFile.glbProject.AktuelleSprache)
                                    field.Invalidate();
                            }           
                        }
                        else if (field is LogView)
                        {
                            var feld = (LogView)field;
                            if (lang < feld.Sprache.Count && lang < _fonts.Length)
                            {
                                feld.Sprache[lang] = new Font(_fonts[lang], _fonts[lang].Style);
                                if (lang == GlobalFile.glbProject.AktuelleSprache)
                                    field.Invalidate();
                            }           
                        }
                        else if (field is Feld_Chart)
                        {
                            var feld = (Feld_Chart)field;
                            if (lang < feld.Schrift.Count && lang < _fonts.Length)
                            {
                                feld.Schrift[lang] = new Font(_fonts[lang], _fonts[lang].Style);
                                if (lang == GlobalFile.glbProject.AktuelleSprache)
                                    field.Invalidate();
                            }
                        }
                    }
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        private void SelectFont(int nr)
        {
            // Guards against a row index beyond the language count.
            if (_fonts.Length>nr)
            {
                var fontDialog = new FontDialog();
                if (_fonts[nr] is not null)
                {
                    // The dialog starts with the shared font only when the fields agreed;
                    // otherwise it opens with its default font.
                    fontDialog.Font = _fonts[nr];
                }
                if ((fontDialog.ShowDialog() == DialogResult.OK))
                {
                    var f = fontDialog.Font;
                    // The size is rounded to whole points while name, style, unit and character
                    // set are kept, e.g. 9.75 becomes 10, so the stored font matches the size
                    // shown in the cell.
                    _fonts[nr] = new Font(f.Name, (float)Math.Round(f.Size), f.Style, f.Unit, f.GdiCharSet);
                    dgvFonts[0, nr].Value = _fonts[nr].Name + ", " + _fonts[nr].Size;
                    // Each language index is recorded once, so StoreFonts writes it once per
                    // field.
                    if (!_fontsChanged.Contains(nr))
                        _fontsChanged.Add(nr);
                }
            }
        }

        private void dgvFonts_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Header clicks have index -1, so clicks on the column header or on a row header open
            // no dialog.
            if (e.ColumnIndex >= 0 && e.RowIndex >= 0)
            {
                SelectFont(e.RowIndex);
            }
        }

        private void dgvFonts_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return && dgvFonts.CurrentCell is not null)
            {
                // Marking the key as handled stops the grid's default Return action of moving to
                // the next row, so the dialog opens for the row the user is on.
                e.Handled = true;
                SelectFont(dgvFonts.CurrentCell.RowIndex);
            }
        }
    }
}
