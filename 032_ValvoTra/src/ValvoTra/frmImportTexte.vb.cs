/*
 * Shows a dialog that loads translation texts from an .xlsx workbook or from a project folder
 * holding FeldTexte.txt, InfoTexte.txt or MeldeTexte.txt, and displays them in a read-only grid
 * with one column per language. ComboBox1 lists a "choose from file" entry, the last import path
 * and the sibling project folders; its handlers fill ComboBox2 with the text types whose files
 * exist and decide whether the load button is enabled. LoadFile validates the entry, stores the
 * path and starts a BackgroundWorker whose work is marshalled back onto the form's thread; the
 * completion handler then labels the columns and rows. Column widths and the last path are kept in
 * VSettings.xml under ValvoTra_Settings/TEXTIMPORT_Settings. They are read on load and after each
 * import, and written before each import and on closing. A context menu copies, cuts, pastes or
 * clears cells through GlobalFile helpers, and column header clicks select whole columns, with
 * Ctrl and Shift variants.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using JalneLia;
using ValvoTra.My;

namespace ValvoTra
{
    public partial class frmImportTexte : Form
    {
        /// <summary>
        /// Path of the file or folder being imported; set by the file chooser and again from
        /// ComboBox1 in LoadFile. ChooseFileName also uses it for the dialog's start folder and as
        /// its result when the dialog is cancelled.
        /// </summary>
        private string selectedFile;
        /// <summary>
        /// ComboBox1 text at the moment of loading or selecting; bw_DoWorkImport checks its ending
        /// to pick the importer, and ComboBox1_SelectedIndexChanged probes it as a folder for text
        /// files.
        /// </summary>
        private string selectedTextSource = "";
        /// <summary>
        /// Snapshot from getProjects taken on load: index 0 is the localized "choose from file"
        /// label, index 1 the last import path, and the rest are project folders.
        /// </summary>
        private string[] knownProjects = null;

        /// <summary>
        /// Language list handed in by the caller and passed unchanged to the workbook importer.
        /// </summary>
        public List<string>[] langArr;
        /// <summary>
        /// Result of the last import; stays null when the import throws, in which case the
        /// completion handler leaves the grid unfilled.
        /// </summary>
        public DataTable langTab = null;
        /// <summary>
        /// A fresh worker is created for every LoadFile call, so handlers never pile up on one
        /// instance.
        /// </summary>
        private BackgroundWorker bw = null;
        public bool cancel;

        /// <summary>
        /// Anchor column for Shift-clicks on column headers; -1 until a header has been clicked,
        /// and set by each plain or first Shift click.
        /// </summary>
        private int selIdx = -1;
        private int rowIndexTar = 0;
        /// <summary>
        /// Grid position that paste starts at, with X as the column and Y as the row; the default
        /// is the top-left cell (0,0).
        /// </summary>
        private Point pasteCell;
        /// <summary>
        /// Text type passed to GlobalFile.LoadTextToListDotNet for project folders; set from
        /// ComboBox2 either by its selection handler or by LoadFile.
        /// </summary>
        private TextTypen selectedTextTyp = TextTypen.FeldTexte;
        /// <summary>
        /// Together with oldEndIndex, this records the column range of the last Shift-click; both
        /// are -1 when that click produced no range.
        /// </summary>
        private int oldStartIndex = -1;
        private int oldEndIndex = -1;
        /// <summary>
        /// Last import path. It is read from VSettings.xml by LoadCellWidths, shown as the second
        /// ComboBox1 entry, and updated by LoadFile before SaveCellWidths writes it back.
        /// </summary>
        private string ImExPortPath = "";

        public frmImportTexte(List<string>[] LanguagesArray)
        {
            cancel = false;
            // Controls must exist before the event handlers below can be attached and before
            // anything reads them.
            InitializeComponent();
            HelpRequested += frmImportTexte_HelpRequested;
            Load += frmImportTexte_Load;
            FormClosing += frmImportTexte_FormClosing;
            langArr = LanguagesArray;
        }

        private string[] getProjects()
        {
            var allPaths = new List<string>();
            string prjPath;
            string tp;

            // GlobalFile.glbProject.Path is the current project's folder; its parent is searched
            // for the other folders listed as projects.
            prjPath = GlobalFile.glbProject.Path; // prj files path (Project folder)
            // The folder that holds the project path is treated as the parent whose subfolders are
            // listed as other projects; a path with no separator makes LastIndexOf return -1 and
            // Substring throw.
            tp = GlobalFile.glbProject.Path.Substring(0, GlobalFile.glbProject.Path.LastIndexOf(Path.DirectorySeparatorChar)); // installation path (other texts folder)
            // This label must use the same language key as the comparisons in
            // ComboBox1_SelectedIndexChanged, which detect the entry by its translated text.
            allPaths.Add(GlobalFile.Language.GetString("*AusDateiWaehlen"));
            // Placed at index 1 on purpose: frmImportTexte_Load preselects Items[1], and LoadFile
            // overwrites Items[1] with the current text. The list therefore always has at least
            // these two entries.
            allPaths.Add(ImExPortPath);
            // GetDirectories returns full paths. Each subfolder becomes an entry from index 2 on;
            // DrawItem paints these entries light yellow, and SelectedIndexChanged treats them as
            // projects.
            allPaths.AddRange(Directory.GetDirectories(tp));
            {
                var withBlock = ComboBox2;
                // This only ever enables the type box; disabling it for workbooks is left to the
                // ComboBox1 handlers.
                if (!ImExPortPath.EndsWith(".xlsx"))
                    withBlock.Enabled = true;
            }
            return allPaths.ToArray();
        }

        private void bw_DoWorkImport(object sender, DoWorkEventArgs e)
        {
            var eximport = new JalneLia.JalneLia(GlobalFile.Language.Sprache);
            // An .xlsx ending on selectedTextSource routes to the JalneLia importer with
            // selectedFile and langArr. Any other source is read as a project folder with the
            // chosen text type. Because the work runs on the form's thread through Invoke, the
            // exception handler can touch Button1 and show message boxes directly.
            try
            {
                Lang eximLang = GlobalFile.Language.Sprache;
                // einlesen der texte, hinterlegen in der DataTable
                if (selectedTextSource.EndsWith(".xlsx"))
                    langTab = eximport.ImportFeldtexteDataTable(selectedFile, langArr);
                else
                    langTab = GlobalFile.LoadTextToListDotNet(selectedTextSource, selectedTextTyp);
            }
            catch (Exception ex)
            {
                // langTab stays null, and the completion handler then leaves the grid empty and
                // enables Button1 again.
                Button1.Enabled = true;
                GlobalFile.WriteToErrorLog(ex.ToString());
                // The full exception text, with its stack trace, is both logged and shown.
                Interaction.MsgBox(ex.ToString());
            }
        }

        private void bw_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Cursor, button and widths are reset below even when the import failed and langTab is
            // null.
            if (langTab is not null)
            {
                List<string> columnHeaders;
                var withBlock = DataGridView1;
                // The table is bound as DataSource, so the grid generates one column per DataTable
                // column before the header texts are set.
                withBlock.VirtualMode = true;
                withBlock.DataSource = langTab;
                // A workbook's first data row holds the column titles. For example, a first row
                // reading "Deutsch | English" becomes the two header texts, and the grid then
                // starts at the second row.
                if (selectedFile.EndsWith(".xlsx"))
                {
                    columnHeaders = new List<string>();
                    int i;
                    {
                        var withBlock1 = langTab;
                        int loDimension1 = 0;
                        int up = withBlock1.Columns.Count - 1;
                        for (i = loDimension1; i <= up; i++)
                            columnHeaders.Add(withBlock1.Rows[0][i].ToString());
                        // Delete only marks the row as deleted, which is enough to drop it from
                        // the bound view the grid shows.
                        withBlock1.Rows[0].Delete();
                        int loDimension = 0;
                        int up1 = columnHeaders.Count - 1;
                        for (i = loDimension; i <= up1; i++)
                        {
                            var withBlock2 = withBlock.Columns[i];
                            withBlock2.HeaderText = columnHeaders[i];
                        }
                    }
                }
                else
                {
                    {
                        // Project folder texts carry no titles, so columns are numbered from 1.
                        // For example, three columns become the translated "*Language" text
                        // followed by 1, 2 and 3, written into columns 0 to 2.
                        int loopTo = withBlock.Columns.Count;
                        for (int i = 1; i <= loopTo; i++)
                            withBlock.Columns[i - 1].HeaderText = GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(i);
                    }
                }

                // zeilenheader beschriftung
                foreach (DataGridViewRow r in withBlock.Rows)
                {
                    // Row headers show 1-based positions, so grid row 0 is labelled "1".
                    var withBlock3 = r.HeaderCell;
                    int localToString() { int argexpression = r.Index + 1; return argexpression; }

                    withBlock3.Value = localToString().ToString();
                }

                // alle spalten sortierung deaktivieren
                foreach (DataGridViewColumn column in DataGridView1.Columns)
                {
                    // Without sorting, a header click cannot reorder rows, so the row numbers
                    // above stay in step with the source order. Header clicks are used for column
                    // selection instead.
                    var withBlock4 = column;
                    withBlock4.SortMode = DataGridViewColumnSortMode.NotSortable;
                }
            }

            Cursor = Cursors.Default;
            Button1.Enabled = true;
            // Reapplies the stored widths to the freshly generated columns and reloads
            // ImExPortPath from the settings file.
            LoadCellWidths();
        }

        public bool IsValidFileNameOrPath(string name)
        {
            // The check has two stages: the whole string is tested against the invalid path
            // characters, then the part after the last separator is tested against the invalid
            // file name characters.
            if (name is null)
                return false; // Cannot be null

            // Test for invalid path chars
            char[] invalidPathChars = Path.GetInvalidPathChars();
            foreach (var c in invalidPathChars)
            {
                // InStr is 1-based and returns 0 when nothing is found, so any value above 0 means
                // the character occurs.
                if (Strings.InStr(name, c.ToString(), Microsoft.VisualBasic.CompareMethod.Binary) > 0) // path contains illegal character
                    return false;
            }

            // Test for invalid file name chars
            string sFileName = name.Substring(name.LastIndexOf(Path.DirectorySeparatorChar) + 1);
            char[] invalidFileNameChars = Path.GetInvalidFileNameChars();
            foreach (var c in invalidFileNameChars)
            {
                if (Strings.InStr(sFileName, c.ToString(), Microsoft.VisualBasic.CompareMethod.Binary) > 0) // filename contains illegal character
                    return false;
            }

            // If we got this far, the path/filename does not contain illegal characters
            return true;
        }

        private void Cancel_Button_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // Button2 is the "..." button next to ComboBox1.
            FileSelectionSelected();
        }

        private void FileSelectionSelected()
        {
            // TextBox1 is hidden. Its text only seeds selectedFile so that ChooseFileName can
            // derive a start folder; the next line replaces the value with the chosen name.
            selectedFile = TextBox1.Text;
            selectedFile = ChooseFileName();
            // A workbook can be loaded straight away; folder entries are enabled later by the
            // ComboBox1 handlers.
            if (selectedFile.EndsWith(".xlsx"))
            {
                Button1.Enabled = true;
            }

            // A chosen project file is reduced to its folder path. For example, "D:\P\Alpha.prj"
            // becomes "D:\P\Alpha", which ComboBox1_TextChanged recognises because the folder and
            // Alpha.prj next to it both exist.
            if (selectedFile.ToLower().EndsWith(".prj"))
                selectedFile = selectedFile.Remove(selectedFile.Length - 4);
            // Each choice is appended, even when it repeats an existing entry or is empty after a
            // cancelled dialog or a rejected format.
            ComboBox1.Items.Add(selectedFile);
            // Selecting index 0 and then the new last entry fires the selection handlers, so
            // ComboBox2 and Button1 are refreshed for the added entry.
            ComboBox1.SelectedIndex = 0;
            if (ComboBox1.Items.Count > 0)
                ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1;
        }

        private string ChooseFileName()
        {
            string fileName = string.Empty;
            string FilePath = "";
            // The start folder is everything before the last backslash. For example, "D:\P\a.xlsx"
            // gives "D:\P"; an empty name or one without a backslash falls back to c:\.
            int iPos = selectedFile.LastIndexOf(@"\");
            if (selectedFile != "" & iPos >= 0)
                FilePath = selectedFile.Substring(0, iPos);
            var dlgOpen = new OpenFileDialog();
            {
                var withBlock = dlgOpen;
                withBlock.Title = GlobalFile.Language.GetString("*frmImportExportDialog_ChooseImportFile");
                if (FilePath == "")
                    withBlock.InitialDirectory = @"c:\";
                else
                    withBlock.InitialDirectory = FilePath;
                withBlock.Filter = "xlsx files (*.xlsx)|*.xlsx|prj files (*.Prj)|*.Prj|All files (*.*)|*.*";
                // FilterIndex is 1-based, so workbooks are offered first.
                withBlock.FilterIndex = 1;
                withBlock.RestoreDirectory = true;
                // Typed names are accepted even if missing; only the extension is checked
                // afterwards, and LoadFile checks existence for workbooks.
                withBlock.CheckFileExists = false;
                withBlock.FileName = selectedFile;
            }

            if (dlgOpen.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    fileName = dlgOpen.FileName;
                    // Only .xlsx and .prj endings are accepted, in any letter case; anything else
                    // is rejected with a message and yields an empty name.
                    if (!(fileName.ToLower().EndsWith(".xlsx") | fileName.ToLower().EndsWith(".prj")))
                    {
                        MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_FileWrongFormat"), GlobalFile.Language.GetString("#frmImportExportDialog_Error"));
                        fileName = string.Empty;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_CannotReadFile") + ":" + ex.Message);
                }
            }
            else
                fileName = selectedFile;
            return fileName;
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            // Button1 is the load button; it stays disabled while an import runs.
            LoadFile();
        }

        private void LoadFile()
        {
            // The completion handler re-enables the button once the import finishes.
            Button1.Enabled = false;
            DataGridView1.Columns.Clear();
            // This mirrors the current text into the second entry. It needs at least two items,
            // which getProjects always provides.
            ComboBox1.Items[1] = ComboBox1.Text;
            selectedTextSource = ComboBox1.Text;
            if (ComboBox1.Text.Length == 0)
            {
                MessageBox.Show(GlobalFile.Language.GetString("*missingFileName"));
                Cursor = Cursors.Default;
                return;
            }

            if (!IsValidFileNameOrPath(ComboBox1.Text))
            {
                MessageBox.Show(GlobalFile.Language.GetString("*InvalidFileName"));
                return;
            }

            // The path is stored and persisted before the import starts, so it survives even if
            // the import fails.
            ImExPortPath = ComboBox1.Text;
            SaveCellWidths();
            ComboBox1.Enabled = true;
            bw = new BackgroundWorker();
            // 001 zeigt Fortschritt und Meldungen selbst und ruft Application.DoEvents: die Arbeit
            // läuft auf dem Thread des Dialogs (auf dem des BackgroundWorkers wartet Monos DoEvents
            // auf X-Ereignisse, und ein Dialog dort zerstört die Fenster des Editors).
            bw.DoWork += (s, a) => Invoke(new DoWorkEventHandler(bw_DoWorkImport), s, a);
            // RunWorkerCompleted is raised on the thread that called RunWorkerAsync, so the grid
            // can be updated there.
            bw.RunWorkerCompleted += bw_RunWorkerCompleted;
            selectedFile = ComboBox1.Text;
            if (selectedFile.ToLower().EndsWith(".xlsx"))
            {
                // A missing workbook stops the load before the worker starts; folder sources are
                // not checked for existence here.
                if (!File.Exists(selectedFile))
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_FileNotFound"));
                    btnOK.Enabled = true;
                    ComboBox1.Enabled = true;
                    Cursor = Cursors.Default;
                    return;
                }
                else
                {
                    Text = GlobalFile.Language.GetString("*frmImportTexte") + " | " + selectedFile;
                }
            }

            if (!selectedFile.ToLower().EndsWith(".xlsx"))
            {
                btnOK.Enabled = true;
                ComboBox1.Enabled = true;
                Text = GlobalFile.Language.GetString("*frmImportTexte") + " | " + selectedFile + " | " + ComboBox2.SelectedItem.ToString();
            }

            // These are compared with untranslated names. When ComboBox2 shows translated texts
            // that differ, none of the branches match, and the type set by
            // ComboBox2_SelectedIndexChanged is kept.
            if (ComboBox2.Text.ToLower() == "infotexte")
            {
                selectedTextTyp = TextTypen.InfoTexte;
            }
            else if (ComboBox2.Text.ToLower() == "meldetexte")
            {
                selectedTextTyp = TextTypen.MeldeTexte;
            }
            else if (ComboBox2.Text.ToLower() == "feldtexte")
            {
                selectedTextTyp = TextTypen.FeldTexte;
            }

            // The wait cursor is reset in bw_RunWorkerCompleted.
            Cursor = Cursors.WaitCursor;
            bw.RunWorkerAsync();
        }

        /// <summary>
        /// Orders cell values from top to bottom and joins them with CRLF, with no trailing line
        /// break.
        /// </summary>
        private string SortCells(DataGridViewSelectedCellCollection selectedCells)
        {
            int firstRow = selectedCells[0].RowIndex;
            string clipboard = "";
            string sortedClipboard = "";
            var outpuList = new List<string>();
            // Keyed by row index, so the values come out in row order. For example, cells in rows
            // 3 and 1 holding "b" and "a" give "a\r\nb". Two selected cells in the same row make
            // Add throw.
            var dicCells = new SortedDictionary<int, DataGridViewCell>();
            foreach (DataGridViewCell cell in selectedCells)
                dicCells.Add(cell.RowIndex, cell);
            foreach (DataGridViewCell cell in dicCells.Values)
                outpuList.Add(Conversions.ToString(cell.Value));
            int n;
            {
                var withBlock = outpuList;
                int loopTo = withBlock.Count - 1;
                for (n = 0; n <= loopTo; n++)
                {
                    if (n == withBlock.Count - 1)
                        sortedClipboard = sortedClipboard + withBlock[n];
                    else
                        sortedClipboard = sortedClipboard + withBlock[n] + "\r\n";
                }
            }

            return sortedClipboard;
        }

        private void DataGridView1_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape first leaves edit mode, and only closes the dialog when no cell is being
            // edited. Handled keeps the grid from acting on the key itself.
            if (e.KeyCode == Keys.Escape)
            {
                if (DataGridView1.IsCurrentCellInEditMode)
                {
                    e.Handled = true;
                    DataGridView1.EndEdit();
                }
                else
                {
                    e.Handled = true;
                    Close();
                }
            }
        }

        private void KopierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var withBlock = DataGridView1;
            // The helper takes the grid by ref. Assigning it back goes through the property
            // setter, which detaches and then reattaches the grid handlers, so subscriptions are
            // not doubled.
            GlobalFile.copyFromGridToClipBoard(ref withBlock);
            DataGridView1 = withBlock;
        }

        private void EinfügenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The current cell is moved to pasteCell first, because the paste helper works from
            // the current cell. An out-of-range position makes the indexer throw.
            DataGridView1.CurrentCell = DataGridView1[pasteCell.X, pasteCell.Y];
            var withBlock = DataGridView1;
            GlobalFile.PasteFromClipBoardToGrid(ref withBlock);
            DataGridView1 = withBlock;
        }

        private void DeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Clears the cell values to empty strings; rows and columns are kept.
            foreach (DataGridViewCell item in DataGridView1.SelectedCells)
                item.Value = string.Empty;
        }

        private void CutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var withBlock = DataGridView1;
            // Cut is a copy followed by clearing the same selected cells.
            GlobalFile.copyFromGridToClipBoard(ref withBlock);
            DataGridView1 = withBlock;
            foreach (DataGridViewCell item in DataGridView1.SelectedCells)
                item.Value = string.Empty;
        }

        private void ComboBox2_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The list holds only the texts whose files exist, under their translated names, so
            // the type is taken from the chosen name, not from its index: without FeldTexte.txt
            // the first item is the info texts.
            if (Conversions.ToString(ComboBox2.SelectedItem) == GlobalFile.Language.GetString("*InfoTexte"))
                selectedTextTyp = TextTypen.InfoTexte;
            else if (Conversions.ToString(ComboBox2.SelectedItem) == GlobalFile.Language.GetString("*MeldeTexte"))
                selectedTextTyp = TextTypen.MeldeTexte;
            else if (Conversions.ToString(ComboBox2.SelectedItem) == GlobalFile.Language.GetString("*FeldTexte"))
                selectedTextTyp = TextTypen.FeldTexte;
        }

        private void ComboBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only the "choose from file" branch and the project branch return, and both do so on
            // the first matching loop step. Entries from index 2 on, including files added by the
            // chooser, match at i = 0 through the index test.
            if (knownProjects is not null && knownProjects.Length > 0)
            {
                {
                    var withBlock = knownProjects;
                    int loDimension = 0;
                    int up = withBlock.Length - 1;
                    for (int i = loDimension; i <= up; i++)
                    {
                        selectedTextSource = ComboBox1.Text;
                        // Picking the label disables the type box and the load button, leaving
                        // only "..." usable.
                        if (ComboBox1.SelectedItem.ToString() == GlobalFile.Language.GetString("*AusDateiWaehlen"))
                        {
                            ComboBox2.Enabled = false;
                            Button2.Enabled = true;
                            Button1.Enabled = false;
                            return;
                        }
                        else if (ComboBox1.SelectedIndex >= 2 | withBlock[i] == ComboBox1.SelectedItem.ToString())
                        {
                            ComboBox2.Enabled = true;
                            ComboBox2.Items.Clear();
                            Button2.Enabled = true;
                            Button1.Enabled = true;
                            // This tests knownProjects[i] rather than the selected text. For an
                            // entry matched at i = 0 through its index, that is the label, so
                            // workbook entries are handled by the file probe below.
                            if (withBlock[i].ToLower().EndsWith(".xlsx"))
                            {
                                ComboBox2.Enabled = false;
                            }
                            ComboBox2.Items.Clear();
                            string FeldTxtSrc = "FeldTexte.txt";
                            string InfoTxtSrc = "InfoTexte.txt";
                            string MeldeTxtSrc = "MeldeTexte.txt";
                            // Each text file is probed inside the selected folder; list order is
                            // FeldTexte, InfoTexte, MeldeTexte. A workbook path has no such files,
                            // so it ends with a single disabled "*KeineTexte" entry.
                            if (File.Exists(selectedTextSource + @"\" + FeldTxtSrc))
                            {
                                ComboBox2.Items.Add(GlobalFile.Language.GetString("*FeldTexte"));
                                ComboBox2.Enabled = true;
                            }
                            if (File.Exists(selectedTextSource + @"\" + InfoTxtSrc))
                            {
                                ComboBox2.Items.Add(GlobalFile.Language.GetString("*InfoTexte"));
                                ComboBox2.Enabled = true;
                            }
                            if (File.Exists(selectedTextSource + @"\" + MeldeTxtSrc))
                            {
                                ComboBox2.Items.Add(GlobalFile.Language.GetString("*MeldeTexte"));
                                ComboBox2.Enabled = true;
                            }
                            if (ComboBox2.Items.Count == 0)
                            {
                                ComboBox2.Items.Add(GlobalFile.Language.GetString("*KeineTexte"));
                                ComboBox2.Enabled = false;
                            }
                            // Selecting index 0 fires ComboBox2_SelectedIndexChanged, which sets
                            // selectedTextTyp from the first available type.
                            ComboBox2.SelectedIndex = 0;
                            return;
                        }
                        else
                        {
                            Button2.Enabled = true;
                            Button1.Enabled = false;
                            if (ComboBox1.SelectedItem.ToString().ToLower().EndsWith(".xlsx"))
                            {
                                ComboBox2.Enabled = false;
                            }
                        }
                    }
                }
            }

            // Reached only when no branch returned, for example when Items[1] no longer equals the
            // snapshot in knownProjects. Here only an existing, valid .xlsx path enables loading.
            if (IsValidFileNameOrPath(ComboBox1.Text) == true && ComboBox1.Text.ToLower().EndsWith(".xlsx") && File.Exists(ComboBox1.Text) == true && ComboBox1.Text.Length > 0)
            {
                Button1.Enabled = true;
            }
            else
            {
                Button1.Enabled = false;
            }
        }

        private void ComboBox1_DrawItem(object sender, DrawItemEventArgs e)
        {
            // DrawMode is switched to OwnerDrawFixed in frmImportTexte_Load; without that this
            // handler is not called.
            if ((e.State & DrawItemState.Selected) != 0)
            {
                e.Graphics.FillRectangle(Brushes.RoyalBlue, e.Bounds);
                e.DrawFocusRectangle();
                e.Graphics.DrawString(Conversions.ToString(ComboBox1.Items[e.Index]), e.Font, Brushes.White, e.Bounds);
            }
            else
            {
                // The label and the last path, at indexes 0 and 1, get an azure background;
                // project folders get light yellow.
                if (e.Index < 2)
                {
                    e.Graphics.FillRectangle(Brushes.Azure, e.Bounds);
                }
                else
                {
                    e.Graphics.FillRectangle(Brushes.LightYellow, e.Bounds);
                }

                e.Graphics.DrawString(Conversions.ToString(ComboBox1.Items[e.Index]), e.Font, Brushes.Black, e.Bounds);
            }
        }

        private void ComboBox1_TextChanged(object sender, EventArgs e)
        {
            // Runs on every text change, including typing, so the button state follows what is in
            // the box right now.
            if (IsValidFileNameOrPath(ComboBox1.Text) == true && ComboBox1.Text.ToLower().EndsWith(".xlsx") && File.Exists(ComboBox1.Text) == true)
            {
                Button1.Enabled = true;
            }
            else
            {
                Button1.Enabled = false;
            }

            if (ComboBox1.Text.ToLower().EndsWith(".xlsx"))
            {
                ComboBox2.Items.Clear();
                ComboBox2.Items.Add(GlobalFile.Language.GetString("*KeineTexte"));
                ComboBox2.SelectedIndex = 0;
                ComboBox2.Enabled = false;
            }
            else if (Directory.Exists(ComboBox1.Text) == true && File.Exists(ComboBox1.Text + ".prj") == true)
            {
                ComboBox2.Items.Clear();
                string FeldTxtSrc = "FeldTexte.txt";
                string InfoTxtSrc = "InfoTexte.txt";
                string MeldeTxtSrc = "MeldeTexte.txt";
                if (File.Exists(ComboBox1.Text + @"\" + FeldTxtSrc))
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*FeldTexte"));
                    ComboBox2.Enabled = true;
                }
                if (File.Exists(ComboBox1.Text + @"\" + InfoTxtSrc))
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*InfoTexte"));
                    ComboBox2.Enabled = true;
                }
                if (File.Exists(ComboBox1.Text + @"\" + MeldeTxtSrc))
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*MeldeTexte"));
                    ComboBox2.Enabled = true;
                }
                if (ComboBox2.Items.Count == 0)
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*KeineTexte"));
                    ComboBox2.Enabled = false;
                }
                ComboBox2.SelectedIndex = 0;
                // A recognised project folder can be loaded even when none of its text files
                // exist.
                Button1.Enabled = true;
            }
            else
            {
                ComboBox2.Items.Clear();
                ComboBox2.Items.Add(GlobalFile.Language.GetString("*KeineTexte"));
                ComboBox2.SelectedIndex = 0;
                ComboBox2.Enabled = false;
            }
        }

        private void DataGridView1_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Strg -> ausgewählte Spalte(n)
            if (MyProject.Computer.Keyboard.CtrlKeyDown)
            {
                for (int r = 0, loopTo = DataGridView1.RowCount - 2; r <= loopTo; r++)
                    DataGridView1.Rows[r].Cells[e.ColumnIndex].Selected = true;
            }
            // Shift / alle Spalten zwischen markierten und neu-markierter auswählen
            else if (MyProject.Computer.Keyboard.ShiftKeyDown)
            {
                int selIdxNew = -1;
                // Without an earlier plain click, the clicked column becomes the anchor, and the
                // range then collapses to nothing.
                if (selIdx == -1)
                    selIdx = e.ColumnIndex;
                foreach (DataGridViewColumn column in DataGridView1.Columns)
                {
                    if (selIdx > -1 && e.ColumnIndex != selIdx)
                        selIdxNew = e.ColumnIndex;
                }

                int startIndex = -1;
                int endIndex = -1;
                bool bothSelected = selIdx > -1 && selIdxNew > -1;

                // The range always runs from the lower to the higher column. For example, anchor 1
                // and click 3 selects columns 1 to 3, and anchor 3 and click 1 does the same.
                // Clicking the anchor itself leaves the selection unchanged.
                if (bothSelected & selIdx < selIdxNew)
                {
                    startIndex = selIdx;
                    endIndex = selIdxNew;
                }
                else if (bothSelected & selIdx > selIdxNew)
                {
                    startIndex = e.ColumnIndex;
                    endIndex = selIdx;
                }
                else if (selIdx == -1)
                {
                    for (int r = 0, loopTo = DataGridView1.RowCount - 2; r <= loopTo; r++)
                        DataGridView1.Rows[r].Cells[e.ColumnIndex].Selected = false;
                }

                if (startIndex > -1 && endIndex > -1)
                {
                    // The whole selection is cleared first, so a Shift-click replaces the previous
                    // selection rather than adding to it.
                    for (int c = 0, loopTo1 = DataGridView1.Columns.Count - 1; c <= loopTo1; c++)
                    {
                        for (int r = 0, loopTo2 = DataGridView1.RowCount - 2; r <= loopTo2; r++)
                            DataGridView1.Rows[r].Cells[c].Selected = false;
                    }

                    for (int c = startIndex; c <= endIndex; c++)
                    {
                        for (int r = 0, loopTo4 = DataGridView1.RowCount - 2; r <= loopTo4; r++)
                            DataGridView1.Rows[r].Cells[c].Selected = true;
                    }
                }

                oldStartIndex = startIndex;
                oldEndIndex = endIndex;
            }
            else
            {
                // A plain click sets the anchor for later Shift-clicks and selects only this
                // column.
                selIdx = e.ColumnIndex;
                for (int c = 0, loopTo5 = DataGridView1.Columns.Count - 1; c <= loopTo5; c++)
                {
                    for (int r = 0, loopTo1 = DataGridView1.RowCount - 2; r <= loopTo1; r++)
                        DataGridView1.Rows[r].Cells[c].Selected = false;
                }

                for (int r = 0, loopTo2 = DataGridView1.RowCount - 2; r <= loopTo2; r++)
                    DataGridView1.Rows[r].Cells[e.ColumnIndex].Selected = true;
            }
        }

        private void frmImportTexte_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, Conversions.ToInteger("5050"));
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // OK only closes the dialog; the loaded table remains available in the public langTab
            // field.
            Close();
        }

        private void frmImportTexte_Load(object sender, EventArgs e)
        {
            // The caption and the Text of controls up to four levels deep are passed through the
            // language lookup.
            Text = GlobalFile.Language.GetString(Text);

            // Sprachunterstützung
            foreach (Control c in Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control ctr in c.Controls)
                {
                    ctr.Text = GlobalFile.Language.GetString(ctr.Text);
                    foreach (Control ctr2 in ctr.Controls)
                    {
                        ctr2.Text = GlobalFile.Language.GetString(ctr2.Text);
                        foreach (Control ctr3 in ctr2.Controls)
                        {
                            ctr3.Text = GlobalFile.Language.GetString(ctr3.Text);
                        }
                    }
                }
            }

            GlobalFile.LoadFormState(this);
            // This must run before getProjects, because it loads ImExPortPath, which becomes the
            // second ComboBox1 entry.
            LoadCellWidths();
            string FeldTxtSrc = "FeldTexte.txt";
            string InfoTxtSrc = "InfoTexte.txt";
            string MeldeTxtSrc = "MeldeTexte.txt";
            knownProjects = getProjects();
            var withBlock = ComboBox1;
            withBlock.DrawMode = DrawMode.OwnerDrawFixed;
            withBlock.Items.AddRange(knownProjects);
            if (withBlock.Items.Count > 0)
                withBlock.SelectedItem = withBlock.Items[1];
            ComboBox2.Items.Clear();
            if (ComboBox1.Text.ToLower().EndsWith(".xlsx"))
            {
                ComboBox2.Items.Add(GlobalFile.Language.GetString("*KeineTexte"));
                ComboBox2.Enabled = false;
                ComboBox2.SelectedIndex = 0;
            }
            else
            {
                // This uses the same text file probe as ComboBox1_TextChanged, but without
                // requiring the sibling .prj file.
                if (File.Exists(ComboBox1.Text + @"\" + FeldTxtSrc))
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*FeldTexte"));
                    {
                        var withBlock1 = ComboBox2;
                        withBlock1.Enabled = true;
                    }
                }

                if (File.Exists(ComboBox1.Text + @"\" + InfoTxtSrc))
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*InfoTexte"));
                    {
                        var withBlock1 = ComboBox2;
                        withBlock1.Enabled = true;
                    }
                }

                if (File.Exists(ComboBox1.Text + @"\" + MeldeTxtSrc))
                {
                    ComboBox2.Items.Add(GlobalFile.Language.GetString("*MeldeTexte"));
                    {
                        var withBlock1 = ComboBox2;
                        withBlock1.Enabled = true;
                    }
                }

                if (ComboBox2.Items.Count > 0)
                {
                    ComboBox2.SelectedIndex = 0;
                    {
                        var withBlock1 = ComboBox2;
                        withBlock1.Enabled = true;
                    }
                }
            }

            foreach (ToolStripItem item in conMenu.Items)
            {
                // Separators are skipped; only menu items carry text to translate.
                if (item is ToolStripMenuItem)
                {
                    item.Text = GlobalFile.Language.GetString(item.Text);
                }
            }
            // Final load button state: an existing workbook enables it. A folder with no text
            // files gets a disabled "*KeineTexte" entry and a disabled button. Any found text type
            // enables it.
            if (IsValidFileNameOrPath(ComboBox1.Text) == true && ComboBox1.Text.ToLower().EndsWith(".xlsx") && File.Exists(ComboBox1.Text) == true)
            {
                Button1.Enabled = true;
            }
            else if (ComboBox2.Items.Count == 0)
            {
                {
                    var withBlock1 = ComboBox2;
                    string argItem = GlobalFile.Language.GetString("*KeineTexte");
                    withBlock1.Items.Add(argItem);
                    withBlock1.Enabled = false;
                }
                Button1.Enabled = false;
            }
            else
            {
                Button1.Enabled = true;
            }
        }

        private void frmImportTexte_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Widths and the path are written before the form state is saved.
            SaveCellWidths();
            GlobalFile.SaveFormState(this, "");
        }

        private void SaveCellWidths()
        {
            string settingsPath;
            // Both branches give the same file, SysPath followed by VSettings.xml.
            if (GlobalFile.SysPath.EndsWith(@"\"))
            {
                settingsPath = GlobalFile.SysPath + "VSettings.xml";
            }
            else
            {
                settingsPath = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            }

            var xmlDocument = new XmlDocument();
            // With no resolver, no external resources such as DTDs are fetched while loading.
            xmlDocument.XmlResolver = null;
            XmlNode xmlNode = default;
            XmlNode xmlNode2 = default;
            try
            {
                if (File.Exists(settingsPath))
                {
                    xmlDocument.Load(settingsPath);
                    // When the settings file exists but has no ValvoTra_Settings root, xmlNode
                    // stays null and the first column or the ImExPortPath lookup throws; the
                    // general catch below then logs it and shows the unknown-error message, so
                    // nothing is saved.
                    var root = xmlDocument["ValvoTra_Settings"];
                    if (root is not null)
                    {
                        xmlNode = root["TEXTIMPORT_Settings"];
                        if (xmlNode is null)
                            xmlNode = root.AppendChild(xmlDocument.CreateElement("TEXTIMPORT_Settings"));
                    }
                }
                else
                {
                    // A new file gets the root and the section in memory; nothing is written until
                    // Save at the end succeeds.
                    xmlNode = xmlDocument.AppendChild(xmlDocument.CreateElement("ValvoTra_Settings"));
                    xmlNode = xmlNode.AppendChild(xmlDocument.CreateElement("TEXTIMPORT_Settings"));
                }

                // save column width
                foreach (DataGridViewColumn column in DataGridView1.Columns)
                {
                    // Each column is stored as an element named after the column, holding its
                    // width as text. For example, a column named Col1 that is 120 wide becomes
                    // element Col1 with text 120. A column name that is not a valid XML name makes
                    // CreateElement throw, which ends up in the general catch.
                    xmlNode2 = xmlNode[column.Name];
                    if (xmlNode2 is null)
                        xmlNode2 = xmlNode.AppendChild(xmlDocument.CreateElement(column.Name));
                    xmlNode2.InnerText = column.Width.ToString();
                }

                // save import path
                xmlNode2 = xmlNode["ImExPortPath"];
                if (xmlNode2 is null)
                    xmlNode2 = xmlNode.AppendChild(xmlDocument.CreateElement("ImExPortPath"));
                xmlNode2.InnerText = ImExPortPath;
                // The whole document is rewritten, so other sections under the root are saved back
                // unchanged.
                xmlDocument.Save(settingsPath);
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (Exception ex2)
            {
                GlobalFile.WriteToErrorLog(ex2.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        private void LoadCellWidths()
        {
            string FilePath = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            XmlDocument xmlDocument;
            XmlNode xmlNode;
            try
            {
                if (File.Exists(FilePath))
                {
                    xmlDocument = new XmlDocument();
                    xmlDocument.XmlResolver = null;
                    xmlDocument.Load(FilePath);
                    var root = xmlDocument["ValvoTra_Settings"];
                    // Nothing is applied unless both the root and the section exist, so a missing
                    // or partial file leaves the default widths and path.
                    if (root is not null && root["TEXTIMPORT_Settings"] is not null)
                    {
                        xmlNode = root["TEXTIMPORT_Settings"];
                        foreach (DataGridViewColumn column in DataGridView1.Columns)
                        {
                            if (xmlNode[column.Name] is not null)
                                DataGridView1.Columns[column.Name].Width = (int)Math.Round(Conversion.Val(xmlNode[column.Name].InnerText));
                        }

                        // load import path
                        if (xmlNode["ImExPortPath"] is not null)
                            ImExPortPath = xmlNode["ImExPortPath"].InnerText;
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                // Errors are only logged, with no message, so a damaged settings file does not
                // interrupt opening or loading.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            catch (Exception ex2)
            {
                GlobalFile.WriteToErrorLog(ex2.ToString());
            }
        }
    }
}
