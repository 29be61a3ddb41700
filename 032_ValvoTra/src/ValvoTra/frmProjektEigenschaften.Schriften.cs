/*
 * Lets the user pick a font family for one row of the dgvFonts grid and can carry that family into
 * every field font stored at the same row index across the project. A click on a clmSchrift cell
 * opens a font dialog. The chosen family goes into the cell and is shown as a 12-point regular
 * preview. When the cell was empty, or the user confirms a change for all, two passes follow: one
 * over the project's top-level fields, which also collects container numbers, and one over the
 * field lists of the loaded containers with those numbers. Each rewritten font keeps its size and
 * style; only the family changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmProjektEigenschaften
    {

        /// <summary>
        /// Handles clicks on dgvFonts cells and returns nothing. Its effects are on the grid cell,
        /// the project's field fonts, the project's loaded-container list and the template fonts.
        /// The clicked row index selects which slot of each field's font list is touched. Nothing
        /// is rolled back, so work done before an exception stays in place.
        /// </summary>
        private void dgvFonts_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Decides whether the project-wide rewrite runs. It stays false when the user declines
            // or picks the family already in the cell, and then only the grid cell and the
            // templates are updated.
            bool change = false;

            // Any exception below is caught at the bottom and dropped, whether it comes from the
            // dialog, a cast or a font constructor. Fonts already replaced before the failure stay
            // replaced.
            try
            {
                // Header cells report -1 as their row or column index, so clicks on column headers
                // or row headers are ignored here. The non-short-circuit & evaluates both
                // comparisons, which costs nothing for plain integers.
                if (e.ColumnIndex > -1 & e.RowIndex > -1)
                {
                    // Only the clmSchrift column opens the dialog. The column is found by name,
                    // and the false argument selects a case-sensitive binary comparison, so the
                    // text must match the column's Name exactly.
                    if (Operators.CompareString(dgvFonts.Columns[e.ColumnIndex].Name, "clmSchrift", false) == 0)
                    {
                        // The dialog is not preset with the font in the cell, so each click starts
                        // from the dialog's default font.
                        var FD = new FontDialog();

                        // Cancelling or closing the dialog leaves everything unchanged, including
                        // the template screens.
                        if (FD.ShowDialog() == DialogResult.OK)
                        {
                            // Abfragen, ob für alle Seiten benutzt werden soll
                            string oldFont = Conversions.ToString(dgvFonts[e.ColumnIndex, e.RowIndex].Value);
                            // Only the family name is taken from the dialog. The size, style and
                            // any other choice made there are not used, neither for the cell nor
                            // for the fields rewritten below.
                            string newFont = FD.Font.Name;
                            // A cell with no value counts as a first assignment, and the
                            // project-wide rewrite runs without asking.
                            if (oldFont is null)
                            {
                                change = true;
                            }
                            // The prompt appears only when an old name exists and differs from the
                            // new one, because && stops evaluation before MsgBox otherwise.
                            // Example: the cell holds Arial and the user picks Tahoma. Yes sets
                            // change; No leaves it false, so only the cell and the templates get
                            // Tahoma. Picking Arial again shows no prompt. Both prompt texts come
                            // from the language table.
                            if ((oldFont is object) & (Operators.CompareString(oldFont, newFont, false) != 0) && Interaction.MsgBox(GlobalFile.Language.GetString("*font_Change_All_description"), MsgBoxStyle.YesNo | MsgBoxStyle.Question, GlobalFile.Language.GetString("*Font_Change_All")) == MsgBoxResult.Yes)
                            {
                                change = true;
                            }
                            // The row index also serves as the slot index into each field's
                            // per-row font list (Sprache, or Schrift for charts) and is passed to
                            // the template update. Only row 0 reaches the field types that hold a
                            // single font.
                            int page = e.RowIndex;
                            // The cell holds just the family name, and the next click reads that
                            // name back as oldFont.
                            dgvFonts[e.ColumnIndex, e.RowIndex].Value = newFont;
                            // A new style object is built for the cell, so any style values set on
                            // the cell itself before are replaced. Values inherited from the row
                            // or column still apply.
                            var CellStyle = new DataGridViewCellStyle();
                            // The preview is always 12 point regular, whatever sizes the fields
                            // use, so it shows the family and not the real appearance.
                            CellStyle.Font = new Font(newFont, 12f, FontStyle.Regular);
                            dgvFonts.Rows[e.RowIndex].Cells[e.ColumnIndex].Style = CellStyle;


                            // The rewrite runs in two passes: top-level fields first, then fields
                            // inside containers. The order is required because the list of
                            // container numbers is filled during the first pass.
                            if (change)
                            {
                                // Container numbers are stored as decimal strings and matched as
                                // strings in the second pass. The duplicate check below keeps each
                                // number in the list at most once.
                                var containerNummern = new List<string>();
                                // Walks the project's top-level fields. A field's type is found by
                                // comparing Feldtyp with the text the language table returns for a
                                // key, so Feldtyp must hold exactly that text. A field whose text
                                // matches no branch is left as it is.
                                foreach (Feld currentF in GlobalFile.glbProject.fieldProperties)
                                {
                                    // The else-if chain calls GetString again for each key and
                                    // compares in order, so the first matching text decides the
                                    // branch and later branches are not tried.
                                    string fieldType = currentF.Feldtyp;
                                    // A container instance gets no font change of its own here. It
                                    // only supplies its number, so its fields can be handled in
                                    // the second pass.
                                    if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*Container_Instanz"), false) == 0)
                                    {
                                        // The cast assumes that a field with the container type
                                        // text is a Container. If it is not, the cast throws and
                                        // the catch at the bottom ends the handler with the
                                        // earlier changes kept.
                                        int cnNr = ((Container)currentF).Nummer;
                                        // Von allen geladen
                                        bool found = false;
                                        // Linear search of the loaded containers for one with the
                                        // same number. It stops at the first match, so only
                                        // whether a match exists is recorded.
                                        foreach (ContainerData inCon in GlobalFile.glbProject.loadedContainers)
                                        {
                                            if (inCon.ContainerNr == cnNr)
                                            {
                                                found = true;
                                                break;
                                            }
                                        }
                                        // The project state can grow here even when no font is
                                        // rewritten later, because the entry is added before any
                                        // per-field work.
                                        if (!found)
                                        {
                                            // Adds a new ContainerData for a number with no loaded
                                            // entry, so the second pass finds an entry with that
                                            // number in loadedContainers. A later instance with
                                            // the same number finds this entry through the search
                                            // above, so no second entry is added.
                                            GlobalFile.glbProject.loadedContainers.Add(new ContainerData(cnNr, 5, 5));
                                        }
                                        // Several instances can share one container number.
                                        // Example: two instances of container 7. The first adds
                                        // "7"; the second reaches continue. The continue only
                                        // skips the add, because nothing else follows it in the
                                        // loop body.
                                        if (containerNummern.Contains(cnNr.ToString()))
                                        {
                                            continue;
                                        }
                                        containerNummern.Add(cnNr.ToString());
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_taster"), false) == 0)
                                    {
                                        // Keeps the slot index within the field's list. With row 3
                                        // selected and a Taster holding two fonts, that field is
                                        // skipped and no out-of-range exception occurs. The same
                                        // guard pattern repeats for every list-based type below.
                                        if (page < ((Feld_Taster)currentF).Sprache.Count)
                                        {
                                            // Builds a font from the chosen family and the old
                                            // slot's Size and Style, then writes it into the same
                                            // slot. Example: 14 pt Bold Arial with Verdana chosen
                                            // becomes 14 pt Bold Verdana. This constructor creates
                                            // the font in points, and only the Size number of the
                                            // old font is taken over, not its unit.
                                            var f = new Font(newFont, ((Feld_Taster)currentF).Sprache[page].Size, ((Feld_Taster)currentF).Sprache[page].Style);
                                            ((Feld_Taster)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_schalter"), false) == 0)
                                    {
                                        // Switch fields follow the same rule: the slot for the
                                        // clicked row is rewritten only if the field's list is
                                        // long enough.
                                        if (page < ((Feld_Schalter)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_Schalter)currentF).Sprache[page].Size, ((Feld_Schalter)currentF).Sprache[page].Style);
                                            ((Feld_Schalter)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_bitschalter"), false) == 0)
                                    {
                                        // Bit switch fields are handled like switches. Each type
                                        // needs its own cast because the chain works on the base
                                        // Feld type from the loop.
                                        if (page < ((Feld_BitSchalter)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_BitSchalter)currentF).Sprache[page].Size, ((Feld_BitSchalter)currentF).Sprache[page].Style);
                                            ((Feld_BitSchalter)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_rezept_rezeptladen"), false) == 0)
                                    {
                                        // The recipe branches use keys starting with field_rezept
                                        // rather than field_type. Each key must match its entry in
                                        // the language table for these fields to be reached.
                                        if (page < ((Feld_RezeptLaden)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_RezeptLaden)currentF).Sprache[page].Size, ((Feld_RezeptLaden)currentF).Sprache[page].Style);
                                            ((Feld_RezeptLaden)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"), false) == 0)
                                    {
                                        if (page < ((Feld_RezeptSpeichern)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_RezeptSpeichern)currentF).Sprache[page].Size, ((Feld_RezeptSpeichern)currentF).Sprache[page].Style);
                                            ((Feld_RezeptSpeichern)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"), false) == 0)
                                    {
                                        if (page < ((Feld_RezeptLöschen)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_RezeptLöschen)currentF).Sprache[page].Size, ((Feld_RezeptLöschen)currentF).Sprache[page].Style);
                                            ((Feld_RezeptLöschen)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_menu"), false) == 0)
                                    {
                                        // Menu and menu switch fields are separate types with
                                        // separate keys, so each needs its own branch even though
                                        // the font logic is the same.
                                        if (page < ((Feld_Menü)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_Menü)currentF).Sprache[page].Size, ((Feld_Menü)currentF).Sprache[page].Style);
                                            ((Feld_Menü)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_menüschalter"), false) == 0)
                                    {
                                        if (page < ((Feld_MenüSchalter)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_MenüSchalter)currentF).Sprache[page].Size, ((Feld_MenüSchalter)currentF).Sprache[page].Style);
                                            ((Feld_MenüSchalter)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_aufruf"), false) == 0)
                                    {
                                        if (page < ((Feld_Aufruf)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_Aufruf)currentF).Sprache[page].Size, ((Feld_Aufruf)currentF).Sprache[page].Style);
                                            ((Feld_Aufruf)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_applikationende"), false) == 0)
                                    {
                                        if (page < ((Feld_ApplikationEnde)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_ApplikationEnde)currentF).Sprache[page].Size, ((Feld_ApplikationEnde)currentF).Sprache[page].Style);
                                            ((Feld_ApplikationEnde)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_report_text"), false) == 0)
                                    {
                                        // Report fields keep one font per row like the other
                                        // list-based types. A report with fewer entries than the
                                        // clicked row index is left unchanged.
                                        if (page < ((Feld_TextReport)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_TextReport)currentF).Sprache[page].Size, ((Feld_TextReport)currentF).Sprache[page].Style);
                                            ((Feld_TextReport)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_report_db"), false) == 0)
                                    {
                                        if (page < ((Feld_DBReport)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_DBReport)currentF).Sprache[page].Size, ((Feld_DBReport)currentF).Sprache[page].Style);
                                            ((Feld_DBReport)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_meldestatistik"), false) == 0)
                                    {
                                        if (page < ((Feld_MeldeStatistik)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_MeldeStatistik)currentF).Sprache[page].Size, ((Feld_MeldeStatistik)currentF).Sprache[page].Style);
                                            ((Feld_MeldeStatistik)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_tastentransfer"), false) == 0)
                                    {
                                        if (page < ((Feld_Tastentransfer)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_Tastentransfer)currentF).Sprache[page].Size, ((Feld_Tastentransfer)currentF).Sprache[page].Style);
                                            ((Feld_Tastentransfer)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_bezeichnung"), false) == 0)
                                    {
                                        // feldSprache
                                        if (page < ((Feld_Bezeichnung)currentF).Sprache.Count)
                                        {
                                            // Label fields use the same Sprache list, indexed by
                                            // the row.
                                            var f = new Font(newFont, ((Feld_Bezeichnung)currentF).Sprache[page].Size, ((Feld_Bezeichnung)currentF).Sprache[page].Style);
                                            ((Feld_Bezeichnung)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_meldetext"), false) == 0)
                                    {
                                        // feldSprache
                                        if (page < ((Feld_MeldeText)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_MeldeText)currentF).Sprache[page].Size, ((Feld_MeldeText)currentF).Sprache[page].Style);
                                            ((Feld_MeldeText)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_timeline"), false) == 0)
                                    {
                                        // Sprache
                                        if (page < ((Feld_TimeLine)currentF).Sprache.Count)
                                        {
                                            // Timeline fields keep their per-row fonts in Sprache
                                            // like the others. Slots for other rows are not
                                            // touched.
                                            var f = new Font(newFont, ((Feld_TimeLine)currentF).Sprache[page].Size, ((Feld_TimeLine)currentF).Sprache[page].Style);
                                            ((Feld_TimeLine)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_systemfeld"), false) == 0)
                                    {
                                        // sprache
                                        if (page < ((Systemfeld)currentF).Sprache.Count)
                                        {
                                            // System fields are cast to Systemfeld and updated in
                                            // the slot for the clicked row, if that slot exists.
                                            var f = new Font(newFont, ((Systemfeld)currentF).Sprache[page].Size, ((Systemfeld)currentF).Sprache[page].Style);
                                            ((Systemfeld)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_logview"), false) == 0)
                                    {
                                        if (page < ((LogView)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((LogView)currentF).Sprache[page].Size, ((LogView)currentF).Sprache[page].Style);
                                            ((LogView)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_chart"), false) == 0)
                                    {
                                        // Chart fields keep their per-row fonts in Schrift instead
                                        // of Sprache. The same bounds check and family-only
                                        // replacement apply.
                                        if (page < ((Feld_Chart)currentF).Schrift.Count)
                                        {
                                            var f = new Font(newFont, ((Feld_Chart)currentF).Schrift[page].Size, ((Feld_Chart)currentF).Schrift[page].Style);
                                            ((Feld_Chart)currentF).Schrift[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_ Skala"), false) == 0)
                                    {
                                        if (page < ((Skala)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((Skala)currentF).Sprache[page].Size, ((Skala)currentF).Sprache[page].Style);
                                            ((Skala)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_linienschreiber"), false) == 0)
                                    {
                                        // Fields with the linienschreiber type text are handled as
                                        // DBReportPro, and their Sprache slot for the row is
                                        // rewritten.
                                        if (page < ((DBReportPro)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((DBReportPro)currentF).Sprache[page].Size, ((DBReportPro)currentF).Sprache[page].Style);
                                            ((DBReportPro)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_dbdataprovider"), false) == 0)
                                    {
                                        if (page < ((DBDataProvider)currentF).Sprache.Count)
                                        {
                                            var f = new Font(newFont, ((DBDataProvider)currentF).Sprache[page].Size, ((DBDataProvider)currentF).Sprache[page].Style);
                                            ((DBDataProvider)currentF).Sprache[page] = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_dezimal"), false) == 0)
                                    {
                                        // Decimal fields hold a single font, not a list, so only a
                                        // click in row 0 changes them. Example: picking a family
                                        // in row 2 leaves every decimal field's font as it was.
                                        if (page == 0)
                                        {
                                            var f = new Font(newFont, ((Feld_Dezimal)currentF).Sprache.Size, ((Feld_Dezimal)currentF).Sprache.Style);
                                            ((Feld_Dezimal)currentF).Sprache = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_zeit"), false) == 0)
                                    {
                                        // Time fields follow the same single-font rule and change
                                        // only for row 0.
                                        if (page == 0)
                                        {
                                            var f = new Font(newFont, ((Feld_Zeit)currentF).Sprache.Size, ((Feld_Zeit)currentF).Sprache.Style);
                                            ((Feld_Zeit)currentF).Sprache = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_datum"), false) == 0)
                                    {
                                        if (page == 0)
                                        {
                                            var f = new Font(newFont, ((Feld_Datum)currentF).Sprache.Size, ((Feld_Datum)currentF).Sprache.Style);
                                            ((Feld_Datum)currentF).Sprache = f;
                                        }
                                    }
                                    else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_asciistring"), false) == 0)
                                    {
                                        // ASCII string fields are the fourth single-font type.
                                        // Like decimal, time and date fields, they follow row 0
                                        // only.
                                        if (page == 0)
                                        {
                                            var f = new Font(newFont, ((Feld_ASCII)currentF).Sprache.Size, ((Feld_ASCII)currentF).Sprache.Style);
                                            ((Feld_ASCII)currentF).Sprache = f;
                                        }
                                    }
                                }

                                // Second pass over the collected numbers. Each number is compared
                                // against every loaded container, so every entry in the list that
                                // carries that number is rewritten.
                                foreach (string cNr in containerNummern)
                                {
                                    foreach (ContainerData allCon in GlobalFile.glbProject.loadedContainers)
                                    {
                                        int currentCnNR = allCon.ContainerNr;
                                        // Compares the entry's number, turned into text, with the
                                        // stored string. Both sides come from int.ToString, so
                                        // equal texts mean equal numbers.
                                        if (Operators.CompareString(currentCnNR.ToString(), cNr, false) == 0)
                                        {
                                            // Walks the fields inside a matching container. This
                                            // chain has no container branch, so container-type
                                            // fields inside a container add no numbers and are
                                            // left as they are.
                                            foreach (Feld currentCF in allCon.FieldList)
                                            {
                                                string fieldType = currentCF.Feldtyp;
                                                // Repeats the first pass's dispatch and per-type
                                                // rules for fields inside containers. A type handled
                                                // in only one of the two chains is rewritten in only
                                                // one place.
                                                if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_taster"), false) == 0)
                                                {
                                                    // Same bounds rule as for top-level fields: a
                                                    // container field whose list is too short for the
                                                    // clicked row keeps all its fonts.
                                                    if (page < ((Feld_Taster)currentCF).Sprache.Count)
                                                    {
                                                        // A field inside a container gets the same
                                                        // family-only replacement, keeping the slot's own
                                                        // size and style.
                                                        var f = new Font(newFont, ((Feld_Taster)currentCF).Sprache[page].Size, ((Feld_Taster)currentCF).Sprache[page].Style);
                                                        ((Feld_Taster)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_schalter"), false) == 0)
                                                {
                                                    if (page < ((Feld_Schalter)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Schalter)currentCF).Sprache[page].Size, ((Feld_Schalter)currentCF).Sprache[page].Style);
                                                        ((Feld_Schalter)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_bitschalter"), false) == 0)
                                                {
                                                    if (page < ((Feld_BitSchalter)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_BitSchalter)currentCF).Sprache[page].Size, ((Feld_BitSchalter)currentCF).Sprache[page].Style);
                                                        ((Feld_BitSchalter)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_rezept_rezeptladen"), false) == 0)
                                                {
                                                    if (page < ((Feld_RezeptLaden)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_RezeptLaden)currentCF).Sprache[page].Size, ((Feld_RezeptLaden)currentCF).Sprache[page].Style);
                                                        ((Feld_RezeptLaden)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"), false) == 0)
                                                {
                                                    if (page < ((Feld_RezeptSpeichern)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_RezeptSpeichern)currentCF).Sprache[page].Size, ((Feld_RezeptSpeichern)currentCF).Sprache[page].Style);
                                                        ((Feld_RezeptSpeichern)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"), false) == 0)
                                                {
                                                    if (page < ((Feld_RezeptLöschen)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_RezeptLöschen)currentCF).Sprache[page].Size, ((Feld_RezeptLöschen)currentCF).Sprache[page].Style);
                                                        ((Feld_RezeptLöschen)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_menu"), false) == 0)
                                                {
                                                    if (page < ((Feld_Menü)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Menü)currentCF).Sprache[page].Size, ((Feld_Menü)currentCF).Sprache[page].Style);
                                                        ((Feld_Menü)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_menüschalter"), false) == 0)
                                                {
                                                    if (page < ((Feld_MenüSchalter)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_MenüSchalter)currentCF).Sprache[page].Size, ((Feld_MenüSchalter)currentCF).Sprache[page].Style);
                                                        ((Feld_MenüSchalter)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_aufruf"), false) == 0)
                                                {
                                                    if (page < ((Feld_Aufruf)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Aufruf)currentCF).Sprache[page].Size, ((Feld_Aufruf)currentCF).Sprache[page].Style);
                                                        ((Feld_Aufruf)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_applikationende"), false) == 0)
                                                {
                                                    if (page < ((Feld_ApplikationEnde)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_ApplikationEnde)currentCF).Sprache[page].Size, ((Feld_ApplikationEnde)currentCF).Sprache[page].Style);
                                                        ((Feld_ApplikationEnde)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_report_text"), false) == 0)
                                                {
                                                    if (page < ((Feld_TextReport)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_TextReport)currentCF).Sprache[page].Size, ((Feld_TextReport)currentCF).Sprache[page].Style);
                                                        ((Feld_TextReport)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_report_db"), false) == 0)
                                                {
                                                    if (page < ((Feld_DBReport)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_DBReport)currentCF).Sprache[page].Size, ((Feld_DBReport)currentCF).Sprache[page].Style);
                                                        ((Feld_DBReport)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_meldestatistik"), false) == 0)
                                                {
                                                    if (page < ((Feld_MeldeStatistik)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_MeldeStatistik)currentCF).Sprache[page].Size, ((Feld_MeldeStatistik)currentCF).Sprache[page].Style);
                                                        ((Feld_MeldeStatistik)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_tastentransfer"), false) == 0)
                                                {
                                                    if (page < ((Feld_Tastentransfer)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Tastentransfer)currentCF).Sprache[page].Size, ((Feld_Tastentransfer)currentCF).Sprache[page].Style);
                                                        ((Feld_Tastentransfer)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_bezeichnung"), false) == 0)
                                                {
                                                    // feldSprache
                                                    if (page < ((Feld_Bezeichnung)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Bezeichnung)currentCF).Sprache[page].Size, ((Feld_Bezeichnung)currentCF).Sprache[page].Style);
                                                        ((Feld_Bezeichnung)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_meldetext"), false) == 0)
                                                {
                                                    // feldSprache
                                                    if (page < ((Feld_MeldeText)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_MeldeText)currentCF).Sprache[page].Size, ((Feld_MeldeText)currentCF).Sprache[page].Style);
                                                        ((Feld_MeldeText)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_timeline"), false) == 0)
                                                {
                                                    // Sprache
                                                    if (page < ((Feld_TimeLine)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_TimeLine)currentCF).Sprache[page].Size, ((Feld_TimeLine)currentCF).Sprache[page].Style);
                                                        ((Feld_TimeLine)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_systemfeld"), false) == 0)
                                                {
                                                    // sprache
                                                    if (page < ((Systemfeld)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Systemfeld)currentCF).Sprache[page].Size, ((Systemfeld)currentCF).Sprache[page].Style);
                                                        ((Systemfeld)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_logview"), false) == 0)
                                                {
                                                    if (page < ((LogView)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((LogView)currentCF).Sprache[page].Size, ((LogView)currentCF).Sprache[page].Style);
                                                        ((LogView)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_chart"), false) == 0)
                                                {
                                                    // A chart inside a container uses its Schrift list,
                                                    // as at top level.
                                                    if (page < ((Feld_Chart)currentCF).Schrift.Count)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Chart)currentCF).Schrift[page].Size, ((Feld_Chart)currentCF).Schrift[page].Style);
                                                        ((Feld_Chart)currentCF).Schrift[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_ Skala"), false) == 0)
                                                {
                                                    if (page < ((Skala)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((Skala)currentCF).Sprache[page].Size, ((Skala)currentCF).Sprache[page].Style);
                                                        ((Skala)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_linienschreiber"), false) == 0)
                                                {
                                                    if (page < ((DBReportPro)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((DBReportPro)currentCF).Sprache[page].Size, ((DBReportPro)currentCF).Sprache[page].Style);
                                                        ((DBReportPro)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_dbdataprovider"), false) == 0)
                                                {
                                                    if (page < ((DBDataProvider)currentCF).Sprache.Count)
                                                    {
                                                        var f = new Font(newFont, ((DBDataProvider)currentCF).Sprache[page].Size, ((DBDataProvider)currentCF).Sprache[page].Style);
                                                        ((DBDataProvider)currentCF).Sprache[page] = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_dezimal"), false) == 0)
                                                {
                                                    // A decimal field inside a container also changes
                                                    // only when row 0 was clicked.
                                                    if (page == 0)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Dezimal)currentCF).Sprache.Size, ((Feld_Dezimal)currentCF).Sprache.Style);
                                                        ((Feld_Dezimal)currentCF).Sprache = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_zeit"), false) == 0)
                                                {
                                                    if (page == 0)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Zeit)currentCF).Sprache.Size, ((Feld_Zeit)currentCF).Sprache.Style);
                                                        ((Feld_Zeit)currentCF).Sprache = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_datum"), false) == 0)
                                                {
                                                    if (page == 0)
                                                    {
                                                        var f = new Font(newFont, ((Feld_Datum)currentCF).Sprache.Size, ((Feld_Datum)currentCF).Sprache.Style);
                                                        ((Feld_Datum)currentCF).Sprache = f;
                                                    }
                                                }
                                                else if (Operators.CompareString(fieldType, GlobalFile.Language.GetString("*field_type_asciistring"), false) == 0)
                                                {
                                                    if (page == 0)
                                                    {
                                                        var f = new Font(newFont, ((Feld_ASCII)currentCF).Sprache.Size, ((Feld_ASCII)currentCF).Sprache.Style);
                                                        ((Feld_ASCII)currentCF).Sprache = f;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            // Vorlagen Bildschirme
                            GlobalFile.ChangeVorlagenFont(newFont, page);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Records the exception in the Visual Basic runtime's error state and clears it
                // again right after. The handler then ends without telling the user, and changes
                // made before the failure remain.
                ProjectData.SetProjectError(ex);
                var e1 = ex;
                string message = e1.ToString();
                ProjectData.ClearProjectError();
            }
        }
    }
}
