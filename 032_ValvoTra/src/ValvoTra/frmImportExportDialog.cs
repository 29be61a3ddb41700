/*
 * Imports or exports the caller's two-dimensional PV_Struct table to or from an xlsx file through
 * JalneLia, after the user picks a path, a group range and, for import, an optional group shift.
 * The constructor keeps the caller's arrays in public fields and the mode. Load sets the title and
 * visibility for that mode, translates the control texts and fills the path from VSettings.xml. OK
 * validates the path and writes it back to VSettings.xml. In the two Excel modes it then starts a
 * BackgroundWorker whose DoWork hands bw_DoWork (export) or bw_DoWorkImport (import) back to the
 * dialog's thread, and the completion handler closes the dialog with OK. An import swaps a new
 * array into VDF_Bu, so the caller has to read the result through VDFReturn or VDF_Bu.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.IO;
using Microsoft.VisualBasic;

using System.Xml;

namespace ValvoTra
{
    public partial class frmImportExportDialog : Form
    {
        #region locale

        /// <summary>
        /// Path that the workers read. It is null until OK_CLICK or Button2_Click assigns it from
        /// TextBox1. In export mode it can hold either a directory or an .xlsx file until OK_CLICK
        /// turns it into a full file name.
        /// </summary>
        private string selectedFile;
        private frmBusyIndicator busyind;
        /// <summary>
        /// Set once by the constructor. It picks the branches in Load, OK_CLICK and Button2_Click.
        /// Only the two Excel modes start a worker or open a file picker.
        /// </summary>
        private ImExDialogMode mode = ImExDialogMode.None;

        /// <summary>
        /// Normalized group range, filled in OK_CLICK. The smaller spin value goes to _startGruppe
        /// and the larger to _endGruppe. Both stay 0 until OK has been pressed once.
        /// </summary>
        private int _startGruppe = 0;
        private int _endGruppe = 0;
        /// <summary>
        /// Follows RadioButton3 through RadioButton3_CheckedChanged. It starts as true to match the
        /// designer, which checks RadioButton3. When true, both workers use the full range 0 to 255
        /// and ignore the spin boxes.
        /// </summary>
        private bool _alleGruppen = true;

        #endregion

        #region public properties

        /// <summary>
        /// Gives the ordered start group only after OK_CLICK has run. OK_CLICK reads it while it
        /// builds the export file name.
        /// </summary>
        public int StartGruppe
        {
            get
            {
                return _startGruppe;
            }
        }
        public int EndGruppe
        {
            get
            {
                return _endGruppe;
            }
        }

        /// <summary>
        /// Returns whatever VDF_Bu points to now. After a successful import that is a newly
        /// allocated array, not the one the caller passed in.
        /// </summary>
        public PV_Struct[,] VDFReturn
        {
            get
            {
                return VDF_Bu;
            }

        }

        #endregion

        /// <summary>
        /// These fields share the caller's array objects from the constructor. Assigning a new
        /// array to a field later does not reach the caller's variables, although changing elements
        /// of a shared array does. Reserved_Bu is passed by ref to ReadData, so it can be replaced
        /// the same way.
        /// </summary>
        public PV_Struct[,] VDF_Bu;
        public string[] GroupNames_Bu;
        public byte[] Reserved_Bu;

        #region constructors

        /// <summary>
        /// The ref parameters are only read here and copied into the fields. Nothing is written
        /// back to them, so the caller gets import results through VDFReturn and the public fields.
        /// </summary>
        public frmImportExportDialog(ImExDialogMode MyMode, ref PV_Struct[,] VDF_Backup, ref String[] Groups_Backup, ref byte[] Reserved_Backup)
        {
            InitializeComponent();
            // With no control box the title-bar close button is gone, so the dialog normally ends
            // through btnOK or btnCancel.
            this.ControlBox = false;
            // TextBox1_TextChanged enables OK again once the path text is non-empty.
            // LoadExportPath in Load can trigger this by filling the box.
            this.btnOK.Enabled = false;
            VDF_Bu = VDF_Backup;
            Reserved_Bu = Reserved_Backup;
            GroupNames_Bu = Groups_Backup;
            mode = MyMode;
        }
        #endregion

        #region help

        /// <summary>
        /// F1 on the dialog opens the import/export help page.
        /// </summary>
        private void frmImportExportDialog_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, GlobalFile.HelpPage.VDF_Item_Import_Export);
        }
        #endregion

        #region events

        /// <summary>
        /// Runs once when the form first shows. The mode decides whether the group-shift box
        /// (GroupBox2) is visible and which localized title is set. Then the control texts are
        /// passed through the language lookup, and the last saved path is loaded.
        /// </summary>
        private void frmImportExportDialog_Load(object sender, System.EventArgs e)
        {
            if (mode == ImExDialogMode.ImportVDFExcel)
            {
                this.GroupBox2.Visible = true;
                this.RadioButton2.Text = GlobalFile.Language.GetString("*frmImportExportDialog_KeineVerschiebung");
                this.RadioButton1.Text = GlobalFile.Language.GetString("*frmImportExportDialog_Verschiebung");
                this.Text = GlobalFile.Language.GetString("*frmImportExportDialog_XLSX_Import");
                // selectedFile is still null on first load, so this branch always enables
                // GroupBox1 here.
                if (string.IsNullOrEmpty(selectedFile))
                {
                    this.GroupBox1.Enabled = true;
                }
            }
            else if (mode == ImExDialogMode.ImportVDFCSV)
            {
                this.GroupBox2.Visible = true;
                this.Text = GlobalFile.Language.GetString("*frmImportExportDialog_CSV_Import");
            }
            else if (mode == ImExDialogMode.ExportVDFCSV)
            {
                this.GroupBox2.Visible = false;
                this.Text = GlobalFile.Language.GetString("*frmImportExportDialog_CSV_Export");
            }
            else if (mode == ImExDialogMode.ExportVDFExcel)
            {
                this.GroupBox2.Visible = false;
                this.Text = GlobalFile.Language.GetString("*frmImportExportDialog_XLSX_Export");
            }

            // These two loops cover the top-level controls and the direct children of GroupBox1.
            // The nested walk below repeats the lookup for the same controls and also reaches
            // GroupBox2's children.
            foreach (Control ctrl in this.Controls)
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
            foreach (Control ctrl in this.GroupBox1.Controls)
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);

            // Filling the path here raises TextChanged, which enables OK when a path was saved.
            // The text is set before the nested loop below, so that loop also passes the path
            // through GetString.
            this.TextBox1.Text = LoadExportPath(this);


            // Goes through up to five levels of nested controls and replaces each Text with its
            // lookup result. Controls nested deeper than five levels are not visited.
            foreach (System.Windows.Forms.Control ctrl in this.Controls)
            {
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);


                foreach (System.Windows.Forms.Control ctrl2 in ctrl.Controls)
                {

                    ctrl2.Text = GlobalFile.Language.GetString(ctrl2.Text);

                    foreach (System.Windows.Forms.Control ctrl3 in ctrl2.Controls)
                    {
                        ctrl3.Text = GlobalFile.Language.GetString(ctrl3.Text);

                        foreach (System.Windows.Forms.Control ctrl4 in ctrl3.Controls)
                        {
                            ctrl4.Text = GlobalFile.Language.GetString(ctrl4.Text);

                            foreach (System.Windows.Forms.Control ctrl5 in ctrl4.Controls)
                            {
                                ctrl5.Text = GlobalFile.Language.GetString(ctrl5.Text);

                            }

                        }

                    }

                }

            }

        }

        /// <summary>
        /// Returns false on null or on any character from Path.GetInvalidPathChars. After that, it
        /// checks only the part after the last directory separator against the file-name
        /// characters. On Windows, a path like C:\out\a?b.xlsx passes the first check but fails the
        /// second on '?'. An empty string returns true, but OK_CLICK rejects empty text before it
        /// calls this.
        /// </summary>
        public bool IsValidFileNameOrPath(string name)
        {

            if (name == null)
            {
                return false;
            }

            foreach (char badChar in Path.GetInvalidPathChars())
            {
                if (name.IndexOf(badChar) >= 0)
                {
                    return false;
                }
            }

            // If there is no separator, LastIndexOf returns -1 and the whole string is treated as
            // the file name.
            string fileName = name.Substring(name.LastIndexOf(Path.DirectorySeparatorChar) + 1);

            foreach (char badChar in Path.GetInvalidFileNameChars())
            {
                if (fileName.IndexOf(badChar) >= 0)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Runs the whole OK action. It validates the text, saves the path, disables input, orders
        /// the group range and, in the Excel modes, starts the worker. RunWorkerAsync returns at
        /// once, so the code at the end of this method runs while the work is still queued or
        /// running.
        /// </summary>
        private void OK_CLICK()
        {

            // An empty box is rejected before the character check. The dialog stays open so the
            // user can type a path.
            if (TextBox1.Text.Length == 0)
            {
                MessageBox.Show(GlobalFile.Language.GetString("*missingFileName"));
                this.Cursor = Cursors.Default;
                return;
            }
            else
            {
                if (IsValidFileNameOrPath(TextBox1.Text) == false)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*InvalidFileName"));
                    return;
                }
            }

            this.Cursor = Cursors.WaitCursor;

            // CheckBox1 is hidden and checked by default in the designer. So the dialog becomes
            // fully transparent whenever validation passes.
            if (CheckBox1.Checked)
                this.Opacity = 0;

            // The path is stored before any file work. It stays saved even if the import then
            // reports a missing file or a wrong format.
            SaveExportPath(this, TextBox1.Text);


            JalneLia.JalneLia myExcel = new JalneLia.JalneLia(GlobalFile.Language.Sprache);


            // One worker per click. Each Excel branch attaches its own handlers to it, and the
            // modes exclude each other, so only one pair is ever attached.
            System.ComponentModel.BackgroundWorker bw = new System.ComponentModel.BackgroundWorker();

            // Locks the inputs so a second OK cannot start another worker. bw_RunWorkerCompleted
            // and the import validation failures below enable them again.
            if (mode == ImExDialogMode.ExportVDFExcel || mode == ImExDialogMode.ImportVDFExcel)
            {
                btnOK.Enabled = false;
                btnCancel.Enabled = false;
                TextBox1.Enabled = false;
                GroupBox1.Enabled = false;
                GroupBox2.Enabled = false;
            }

            // The spin boxes are limited to 0 to 255 in the designer, so the conversion cannot
            // overflow.
            _startGruppe = Convert.ToInt32(NumericUpDown1.Value);
            _endGruppe = Convert.ToInt32(NumericUpDown2.Value);
            int X;



            // Swaps the values so start is not above end. For example, spin values 10 and 3 become
            // start 3 and end 10.
            if (_startGruppe > _endGruppe)
            {

                X = _startGruppe;
                _startGruppe = _endGruppe;
                _endGruppe = X;
            }

            // The absolute difference of the two groups. For 3 and 10 this gives 7. It is computed
            // from the spin boxes even when all groups are selected.
            int NOG = Math.Abs(_startGruppe - _endGruppe);
            busyind = new frmBusyIndicator(NOG);


            // The export path for Excel. The file name is built here, and bw_DoWork does the
            // writing.
            if (mode == ImExDialogMode.ExportVDFExcel)
            {
                // 001 zeigt Fortschritt und Meldungen selbst und ruft Application.DoEvents: die Arbeit
                // läuft auf dem Thread des Dialogs (auf dem des BackgroundWorkers wartet Monos DoEvents
                // auf X-Ereignisse, und ein Dialog dort zerstört die Fenster des Editors).
                bw.DoWork += (s, a) => Invoke(new DoWorkEventHandler(bw_DoWork), s, a);
                bw.RunWorkerCompleted += new RunWorkerCompletedEventHandler(bw_RunWorkerCompleted);

                // The timestamp comes from the current culture's date format. Spaces become "_"
                // and colons and slashes become "-" because they cannot appear in a file name.
                string test = DateTime.Now.ToString();
                test = test.Replace(" ", "_");
                test = test.Replace(":", "-");
                test = test.Replace("/", "-");
                // Appends the localized group word and the ordered range to the timestamp, for
                // example "_<group word>_3-10". The range comes from the StartGruppe and EndGruppe
                // properties, which are the swapped values.
                test = test + "_" + GlobalFile.Language.GetString("*frmImportExportDialog_Gruppe") + "_" + Convert.ToString(StartGruppe) + "-" + Convert.ToString(EndGruppe);

                selectedFile = TextBox1.Text;

                // This check is case-sensitive. Text that does not end in "xlsx" is treated as a
                // folder, created if missing, and given a generated name. For example, a folder
                // D:\exp becomes D:\exp\export_<timestamp>_<group word>_3-10.xlsx.
                if (selectedFile.EndsWith("xlsx") == false)
                {
                    if (System.IO.Directory.Exists(selectedFile) == false)
                    {
                        System.IO.Directory.CreateDirectory(selectedFile);
                    }
                    selectedFile = selectedFile + Path.DirectorySeparatorChar + "export_" + test + ".xlsx";
                }


                Lang language = GlobalFile.Language.Sprache;
                string spr = "DE"; //default
                if (language == Lang.Deutsch) { spr = "DE"; }
                else if (language == Lang.Englisch) { spr = "EN"; }
                else if (language == Lang.Polnisch) { spr = "PL"; }
                else if (language == Lang.Griechisch) { spr = "FR"; }
                else if (language == Lang.Französisch) { spr = "GR"; }


                string GroupText = string.Empty;
                List<string> headerList = new List<string>();

                if (language == Lang.Deutsch)
                {
                    headerList.Add("PV");
                    headerList.Add("PV-Name (Globalname)");
                    headerList.Add("Variablentyp");
                    headerList.Add("Kanal");
                    headerList.Add("Stationsnr");
                    headerList.Add("Datenbereich");
                    headerList.Add("Wort Offset");
                    headerList.Add("Anzahl");
                    headerList.Add("Modus");
                    headerList.Add("Aktualisierungsintervall");
                    headerList.Add("Vorgabe");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Englisch)
                {
                    headerList.Add("PV");
                    headerList.Add("PV-Name (global name)");
                    headerList.Add("type of variable");
                    headerList.Add("channel");
                    headerList.Add("Station");
                    headerList.Add("Data range");
                    headerList.Add("Offset");
                    headerList.Add("Count");
                    headerList.Add("Mode");
                    headerList.Add("Intervall");
                    headerList.Add("Preset");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Polnisch)
                {
                    headerList.Add("PV");
                    headerList.Add("Nazwa PV (nazwa globalna)");
                    headerList.Add("Typ zmiennej");
                    headerList.Add("Kana³");
                    headerList.Add("Numer stacji");
                    headerList.Add("Zakres danych");
                    headerList.Add("Ofset s³owa");
                    headerList.Add("lloᴔæ");
                    headerList.Add("Tryb");
                    headerList.Add("Okres odᴔwie?ania");
                    headerList.Add("Domyᴔlna");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Griechisch)
                {
                    headerList.Add("PV");
                    headerList.Add("Nom PV (Nom global)");
                    headerList.Add("Typ variable");
                    headerList.Add("Voie de transmission");
                    headerList.Add("Nombre station");
                    headerList.Add("Domaine données");
                    headerList.Add("Décalage");
                    headerList.Add("Nombre");
                    headerList.Add("Mode");
                    headerList.Add("Intervalle actualisation");
                    headerList.Add("Objectif");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Französisch)
                {
                    headerList.Add("PV");
                    headerList.Add("PV-Name (global name)");
                    headerList.Add("type of variable");
                    headerList.Add("channel");
                    headerList.Add("Station");
                    headerList.Add("Data range");
                    headerList.Add("Offset");
                    headerList.Add("Count");
                    headerList.Add("Mode");
                    headerList.Add("Intervall");
                    headerList.Add("Preset");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }


                // DoWork runs on a pool thread, and its lambda immediately Invokes bw_DoWork on
                // the dialog's thread. Completion follows after that call returns.
                bw.RunWorkerAsync();

            }

            // The import path for Excel. The file must exist and end in .xlsx, checked
            // case-insensitively, before the worker starts.
            if (mode == ImExDialogMode.ImportVDFExcel)
            {

                bw.DoWork += (s, a) => Invoke(new DoWorkEventHandler(bw_DoWorkImport), s, a);
                bw.RunWorkerCompleted += new RunWorkerCompletedEventHandler(bw_RunWorkerCompleted);
                selectedFile = TextBox1.Text;


                // On failure, the controls locked above are enabled again, opacity and cursor are
                // restored, and the dialog stays open for a new path.
                if (System.IO.File.Exists(selectedFile) == false)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_FileNotFound"));
                    btnOK.Enabled = true;
                    btnCancel.Enabled = true;
                    TextBox1.Enabled = true;
                    GroupBox1.Enabled = true;
                    this.Opacity = 100;
                    this.Cursor = Cursors.Default;
                    return;
                }
                // ToLower lets ".XLSX" pass, unlike the case-sensitive check in the export branch.
                if (selectedFile.ToLower().EndsWith("xlsx") == false)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_FileWrongFormat"));
                    btnOK.Enabled = true;
                    btnCancel.Enabled = true;
                    TextBox1.Enabled = true;
                    GroupBox1.Enabled = true;
                    this.Opacity = 100;
                    this.Cursor = Cursors.Default;
                    return;
                }


                bw.RunWorkerAsync();


            }

            // This is reached right after RunWorkerAsync too, so the dialog becomes visible again
            // and the cursor resets before the worker has finished.
            this.Opacity = 100;

            this.Cursor = Cursors.Default;

        }

        /// <summary>
        /// Ends the modal dialog with Cancel and leaves VDF_Bu as the caller's original array.
        /// </summary>
        private void Chancel_click()
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Raised on the dialog's thread after DoWork returns. It does not inspect e. So the dialog
        /// closes with OK whether the export wrote a file, the import replaced VDF_Bu, the user
        /// answered No, or an exception was caught and shown.
        /// </summary>
        private void bw_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            btnOK.Enabled = true;
            btnCancel.Enabled = true;
            TextBox1.Enabled = true;
            GroupBox1.Enabled = true;
            this.Cursor = Cursors.WaitCursor;
            DialogResult = DialogResult.OK;
            Close();
        }
        /// <summary>
        /// Runs on the dialog's thread through the Invoke in OK_CLICK. It copies the whole table
        /// into the JalneLia struct layout, builds a header row for the current language and hands
        /// everything to WriteData.
        /// </summary>
        private void bw_DoWork(object sender, DoWorkEventArgs e)
        {

            JalneLia.JalneLia myExcel = new JalneLia.JalneLia(GlobalFile.Language.Sprache);

            // An empty path writes nothing, but the worker still completes and the dialog closes
            // with OK.
            if (!string.IsNullOrEmpty(selectedFile))
            {

                // The two-argument overload copies every row and column of VDF_Bu. Because
                // myExcel.VDFCopy is passed by ref, it points to the new copy afterwards.
                CopyVDFToxlsxVDF(ref VDF_Bu, ref myExcel.VDFCopy);

                Lang language = GlobalFile.Language.Sprache;

                // Each language branch adds 28 entries: 11 column captions, one empty column, then
                // Bit 0 to Bit 15. Any language outside the five listed leaves the list empty.
                List<string> headerList = new List<string>();
                string GroupText = "Gr.";



                if (language == Lang.Deutsch)
                {
                    headerList.Add("PV");
                    headerList.Add("PV-Name (Globalname)");
                    headerList.Add("Variablentyp");
                    headerList.Add("Kanal");
                    headerList.Add("Stationsnr");
                    headerList.Add("Datenbereich");
                    headerList.Add("Wort Offset");
                    headerList.Add("Anzahl");
                    headerList.Add("Modus");
                    headerList.Add("Aktualisierungsintervall");
                    headerList.Add("Vorgabe");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Englisch)
                {
                    headerList.Add("PV");
                    headerList.Add("PV-Name (global name)");
                    headerList.Add("type of variable");
                    headerList.Add("channel");
                    headerList.Add("Station");
                    headerList.Add("Data range");
                    headerList.Add("Offset");
                    headerList.Add("Count");
                    headerList.Add("Mode");
                    headerList.Add("Intervall");
                    headerList.Add("Preset");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Polnisch)
                {
                    headerList.Add("PV");
                    headerList.Add("Nazwa PV (nazwa globalna)");
                    headerList.Add("Typ zmiennej");
                    headerList.Add("Kana³");
                    headerList.Add("Numer stacji");
                    headerList.Add("Zakres danych");
                    headerList.Add("Ofset s³owa");
                    headerList.Add("lloᴔæ");
                    headerList.Add("Tryb");
                    headerList.Add("Okres odᴔwie?ania");
                    headerList.Add("Domyᴔlna");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Griechisch)
                {
                    headerList.Add("PV");
                    headerList.Add("Nom PV (Nom global)");
                    headerList.Add("Typ variable");
                    headerList.Add("Voie de transmission");
                    headerList.Add("Nombre station");
                    headerList.Add("Domaine données");
                    headerList.Add("Décalage");
                    headerList.Add("Nombre");
                    headerList.Add("Mode");
                    headerList.Add("Intervalle actualisation");
                    headerList.Add("Objectif");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }
                else if (language == Lang.Französisch)
                {
                    headerList.Add("PV");
                    headerList.Add("PV-Name (global name)");
                    headerList.Add("type of variable");
                    headerList.Add("channel");
                    headerList.Add("Station");
                    headerList.Add("Data range");
                    headerList.Add("Offset");
                    headerList.Add("Count");
                    headerList.Add("Mode");
                    headerList.Add("Intervall");
                    headerList.Add("Preset");
                    headerList.Add("");
                    headerList.Add("Bit 0");
                    headerList.Add("Bit 1");
                    headerList.Add("Bit 2");
                    headerList.Add("Bit 3");
                    headerList.Add("Bit 4");
                    headerList.Add("Bit 5");
                    headerList.Add("Bit 6");
                    headerList.Add("Bit 7");
                    headerList.Add("Bit 8");
                    headerList.Add("Bit 9");
                    headerList.Add("Bit 10");
                    headerList.Add("Bit 11");
                    headerList.Add("Bit 12");
                    headerList.Add("Bit 13");
                    headerList.Add("Bit 14");
                    headerList.Add("Bit 15");
                    GroupText = "Gr.";
                }


                // With all groups, the range passed is 0 to 0xFF (255). Otherwise the spin boxes
                // are read directly, not the normalized _startGruppe and _endGruppe from OK_CLICK.
                if (_alleGruppen)
                {
                    myExcel.WriteData(selectedFile, myExcel.VDFCopy, 257, headerList, Convert.ToString(GroupText), 0, 0xFF, GroupNames_Bu, Reserved_Bu);
                }
                else
                {
                    int StartG = Convert.ToInt32(NumericUpDown1.Value);
                    int EndG = Convert.ToInt32(NumericUpDown2.Value);
                    myExcel.WriteData(selectedFile, myExcel.VDFCopy, 257, headerList, Convert.ToString(GroupText), StartG, EndG, GroupNames_Bu, Reserved_Bu);

                }

            }

        }
        /// <summary>
        /// Also runs on the dialog's thread, so the Yes/No question is shown modally over the
        /// dialog. No means nothing is read and VDF_Bu stays as it was.
        /// </summary>
        private void bw_DoWorkImport(object sender, DoWorkEventArgs e)
        {
            JalneLia.JalneLia myExcel = new JalneLia.JalneLia(GlobalFile.Language.Sprache);
            System.Windows.Forms.DialogResult res = MessageBox.Show(GlobalFile.Language.GetString("*frmVDF_ImportQuestion"),
                                                                     GlobalFile.Language.GetString("*frmVDF_ImportQuestionaption"),
                                                                     MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);
            if (res == DialogResult.Yes)
            {
                try
                {
                    JalneLia.Structs.PV_Struct[,] Import = new JalneLia.Structs.PV_Struct[256, 256];
                    // Gives the JalneLia instance an empty 256 by 256 table before reading. The
                    // result is taken from ReadData's return value, not from this field.
                    myExcel.VDFCopy = new JalneLia.Structs.PV_Struct[256, 256];
                    Lang language = GlobalFile.Language.Sprache;
                    string spr = string.Empty;
                    // The group label passed to ReadData. Export uses "Gr." as well for every
                    // language, so the sheet labels match.
                    spr = "Gr.";

                    // Option1 is true when "shift" (RadioButton1) is chosen. NOG is the shift
                    // amount from NumericUpDown3, between 0 and 255.
                    bool Option1 = RadioButton1.Checked;
                    int NOG = Convert.ToInt32(NumericUpDown3.Value);
                    JalneLia.Structs.PV_Struct[,] VDFCopyBu = new JalneLia.Structs.PV_Struct[256, 256];
                    // Makes a copy of rows 0 to 255 of the current table for ReadData to use. If
                    // VDF_Bu has fewer than 256 rows, the copy throws inside CopyVDFToxlsxVDF,
                    // where the exception is caught, logged and shown.
                    CopyVDFToxlsxVDF(ref VDF_Bu, ref VDFCopyBu, 0, 255);

                    if (_alleGruppen)
                    {
                        Import = myExcel.ReadData(selectedFile, spr, 0, 255, VDFCopyBu, GroupNames_Bu, ref Reserved_Bu, Option1, NOG);
                    }
                    else
                    {

                        Import = myExcel.ReadData(selectedFile, spr, Convert.ToInt32(NumericUpDown1.Value), Convert.ToInt32(NumericUpDown2.Value), VDFCopyBu, GroupNames_Bu, ref Reserved_Bu, Option1, NOG);

                    }
                    // A null result leaves VDF_Bu unchanged.
                    if (Import != null)
                    {
                        // Replaces VDF_Bu with a newly allocated array that holds rows 0 to 255 of
                        // the import. The caller's original array is left untouched.
                        CopyxlsxVDFToVDF(ref Import, ref VDF_Bu, 0, 255);
                    }
                }
                catch (Exception ex)
                {
                    // Any read or copy error is logged and shown here. It does not reach
                    // RunWorkerCompleted, so the dialog still closes with OK.
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                }
            }
        }

        /// <summary>
        /// Opens a file picker that starts in the folder of the current path. For example,
        /// D:\a\b.xlsx starts in D:\a. Text with no backslash starts in c:\. Cancel returns the old
        /// path, and a chosen file that is not .xlsx shows an error and returns an empty string.
        /// selectedFile must not be null, which Button2_Click ensures by filling it first.
        /// </summary>
        private string ChooseFileName()
        {
            string loadFile = string.Empty;
            string path = "";
            int n = selectedFile.LastIndexOf(@"\");
            // The non-short-circuit & evaluates both sides. That is harmless here because n was
            // already computed.
            if (!(selectedFile == "") & n >= 0)
            {
                path = selectedFile.Substring(0, n);
            }

            OpenFileDialog fd = new OpenFileDialog();
            fd.Title = GlobalFile.Language.GetString("*frmImportExportDialog_ChooseImportFile");
            if (path == "")
            {
                fd.InitialDirectory = "c:\\";
            }
            else
            {
                fd.InitialDirectory = path;
            }
            fd.Filter = "xlsx files (*.xlsx)|*.xlsx|All files (*.*)|*.*";
            fd.FilterIndex = 1;
            fd.RestoreDirectory = true;
            // A name that does not exist can be confirmed here. OK_CLICK checks that the file
            // exists before it imports.
            fd.CheckFileExists = false;
            fd.FileName = selectedFile;
            if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    loadFile = fd.FileName;
                    if (loadFile.ToLower().EndsWith(".xlsx") == false)
                    {
                        MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_FileWrongFormat"), GlobalFile.Language.GetString("#frmImportExportDialog_Error"));
                        loadFile = string.Empty;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_CannotReadFile") + ":" + ex.Message);
                }
            }
            else
            {
                loadFile = selectedFile;
            }
            return loadFile;
        }

        /// <summary>
        /// Same start-folder rule as ChooseFileName, but with a save dialog. Any name the user
        /// confirms gets ".xlsx" appended unless it already ends with it, for example "report"
        /// becomes "report.xlsx". Cancel returns the old path.
        /// </summary>
        private string ChooseExportFileName()
        {
            string loadFile = string.Empty;
            string path = "";
            int n = selectedFile.LastIndexOf(@"\");
            if (!(selectedFile == "") & n >= 0)
            {
                path = selectedFile.Substring(0, n);
            }

            SaveFileDialog fd = new SaveFileDialog();
            fd.Title = GlobalFile.Language.GetString("*frmImportExportDialog_ChooseImportFile");
            if (path == "")
            {                
                fd.InitialDirectory = "c:\\";
            }
            else
            {
                fd.InitialDirectory = path;
            }
            fd.Filter = "xlsx files (*.xlsx)|*.xlsx|All files (*.*)|*.*";
            fd.FilterIndex = 1;
            fd.CheckFileExists = false;
            fd.CheckPathExists = true;
            // An existing file can be picked without a prompt. What happens to it on export is up
            // to WriteData.
            fd.OverwritePrompt = false;
            fd.RestoreDirectory = true;
            fd.FileName = selectedFile;
            if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    loadFile = fd.FileName;
                    if (loadFile.ToLower().EndsWith(".xlsx") == false)
                    {
                        loadFile = loadFile + ".xlsx";
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_CannotReadFile") + ":" + ex.Message);
                }
            }
            else
            {
                loadFile = selectedFile;
            }
            return loadFile;
        }


        /// <summary>
        /// Shows a folder browser rooted at the Desktop. It returns the chosen folder, or an empty
        /// string on cancel.
        /// </summary>
        private string ChooseDirectory()
        {
            string loadPath = string.Empty;

            FolderBrowserDialog fd = new FolderBrowserDialog();
            fd.Description = GlobalFile.Language.GetString("*frmImportExportDialog_FileSavedInFolder");

            fd.ShowNewFolderButton = true;
            fd.RootFolder = Environment.SpecialFolder.Desktop;

            if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                try
                {

                    loadPath = fd.SelectedPath;

                }
                catch (Exception ex)
                {
                    MessageBox.Show(GlobalFile.Language.GetString("*frmImportExportDialog_CannotReadFile") + ":" + ex.Message);
                }
            }
            else
            {
                return String.Empty;
            }
            return loadPath;
        }

        /// <summary>
        /// Deep-copies every cell of src into a new array of the same size in the JalneLia struct
        /// type. It copies field by field, turns null or empty names into string.Empty and
        /// duplicates each BitNamen array element by element. Because tar is passed by ref, the
        /// caller's variable ends up pointing to the new array. A null src leaves tar unchanged.
        /// </summary>
        private void CopyVDFToxlsxVDF(ref PV_Struct[,] src, ref JalneLia.Structs.PV_Struct[,] tar)
        {
            try
            {
                if (src != null)
                {

                    // A fresh allocation, so cells whose BitNamen is null keep the default null in
                    // the target.
                    tar = new JalneLia.Structs.PV_Struct[src.GetLength(0), src.GetLength(1)];
                    for (var i = 0; i <= src.GetLength(0) - 1; i++)
                    {
                        for (var j = 0; j <= src.GetLength(1) - 1; j++)
                        {
                            int k = i;
                            int l = j;
                            // Null and empty names both become string.Empty. Otherwise string.Copy
                            // creates a separate string instance.
                            if (src[i, j].GlobalName != null && src[i, j].GlobalName != string.Empty)
                            {
                                tar[k, l].GlobalName = string.Copy(src[i, j].GlobalName);
                            }
                            else
                            {
                                tar[k, l].GlobalName = string.Empty;
                            }
                            tar[k, l].VariablenTyp = src[i, j].VariablenTyp;
                            tar[k, l].Kopplung = src[i, j].Kopplung;
                            tar[k, l].StationsNR = src[i, j].StationsNR;
                            tar[k, l].DatenBereich = src[i, j].DatenBereich;
                            tar[k, l].Offset = src[i, j].Offset;
                            tar[k, l].Anzahl = src[i, j].Anzahl;
                            tar[k, l].Modus = src[i, j].Modus;
                            tar[k, l].Intervall = src[i, j].Intervall;
                            tar[k, l].Vorgabe = src[i, j].Vorgabe;
                            tar[k, l].GeändertFlag = src[i, j].GeändertFlag;
                            tar[k, l].SchreibenFlag = src[i, j].SchreibenFlag;
                            tar[k, l].Reserve = src[i, j].Reserve;
                            tar[k, l].Wert = src[i, j].Wert;
                            tar[k, l].PV = src[i, j].PV;
                            tar[k, l].GR = src[i, j].GR;

                            // The target's bit-name array has the same length as the source's.
                            // Null entries become empty strings.
                            if (src[i, j].BitNamen != null)
                            {
                                tar[k, l].BitNamen = new string[src[i, j].BitNamen.Length];
                                for (var m = 0; m <= src[i, j].BitNamen.Length - 1; m++)
                                {
                                    if (src[i, j].BitNamen[m] != null && src[i, j].BitNamen[m] != string.Empty)
                                    {
                                        tar[k, l].BitNamen[m] = string.Copy(src[i, j].BitNamen[m]);
                                    }
                                    else
                                    {
                                        tar[k, l].BitNamen[m] = string.Empty;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception is logged and shown, and the method returns normally. tar may
                // already point to a partly filled array at that point.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }

        }

        /// <summary>
        /// Copies the JalneLia table back into the application's PV_Struct type. Only the rows
        /// start to ende inclusive are copied. The target is allocated at full size, so any rows
        /// outside that range keep default values.
        /// </summary>
        private void CopyxlsxVDFToVDF(ref JalneLia.Structs.PV_Struct[,] src, ref PV_Struct[,] tar, int start, int ende)
        {
            try
            {
                if (src != null)
                {
                    tar = new PV_Struct[src.GetLength(0), src.GetLength(1)];
                    // Row bounds come from the arguments, not from src. With 0 to 255 and a
                    // 256-row src, every row is copied. A smaller src throws here and ends up in
                    // the catch below.
                    for (int i = start; i <= ende; i++)
                    {
                        for (int j = 0; j <= src.GetLength(1) - 1; j++)
                        {
                            int k = i;
                            int l = j;
                            if (src[i, j].GlobalName != null && src[i, j].GlobalName != string.Empty)
                            {
                                tar[k, l].GlobalName = string.Copy(src[i, j].GlobalName);
                            }
                            else
                            {
                                tar[k, l].GlobalName = string.Empty;
                            }
                            tar[k, l].VariablenTyp = src[i, j].VariablenTyp;
                            tar[k, l].Kopplung = src[i, j].Kopplung;
                            tar[k, l].StationsNR = src[i, j].StationsNR;
                            tar[k, l].DatenBereich = src[i, j].DatenBereich;
                            tar[k, l].Offset = src[i, j].Offset;
                            tar[k, l].Anzahl = src[i, j].Anzahl;
                            tar[k, l].Modus = src[i, j].Modus;
                            tar[k, l].Intervall = src[i, j].Intervall;
                            tar[k, l].Vorgabe = src[i, j].Vorgabe;
                            tar[k, l].GeändertFlag = src[i, j].GeändertFlag;
                            tar[k, l].SchreibenFlag = src[i, j].SchreibenFlag;
                            tar[k, l].Reserve = src[i, j].Reserve;
                            tar[k, l].Wert = src[i, j].Wert;
                            tar[k, l].PV = src[i, j].PV;
                            tar[k, l].GR = src[i, j].GR;

                            if (src[i, j].BitNamen != null)
                            {
                                tar[k, l].BitNamen = new string[src[i, j].BitNamen.Length];
                                for (int m = 0; m <= src[i, j].BitNamen.Length - 1; m++)
                                {
                                    if (src[i, j].BitNamen[m] != null && src[i, j].BitNamen[m] != string.Empty)
                                    {
                                        tar[k, l].BitNamen[m] = string.Copy(src[i, j].BitNamen[m]);
                                    }
                                    else
                                    {
                                        tar[k, l].BitNamen[m] = string.Empty;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }

        }

        /// <summary>
        /// The ranged form of the copy above. It allocates the full size but fills only the rows
        /// start to ende. The import uses it with 0 to 255 to give ReadData a copy of the current
        /// table.
        /// </summary>
        private void CopyVDFToxlsxVDF(ref PV_Struct[,] src, ref JalneLia.Structs.PV_Struct[,] tar, int start, int ende)
        {
            try
            {
                if (src != null)
                {

                    tar = new JalneLia.Structs.PV_Struct[src.GetLength(0), src.GetLength(1)];
                    for (int i = start; i <= ende; i++)
                    {
                        for (int j = 0; j <= src.GetLength(1) - 1; j++)
                        {
                            int k = i;
                            int l = j;
                            if (src[i, j].GlobalName != null && src[i, j].GlobalName != string.Empty)
                            {
                                tar[k, l].GlobalName = string.Copy(src[i, j].GlobalName);
                            }
                            else
                            {
                                tar[k, l].GlobalName = string.Empty;
                            }
                            tar[k, l].VariablenTyp = src[i, j].VariablenTyp;
                            tar[k, l].Kopplung = src[i, j].Kopplung;
                            tar[k, l].StationsNR = src[i, j].StationsNR;
                            tar[k, l].DatenBereich = src[i, j].DatenBereich;
                            tar[k, l].Offset = src[i, j].Offset;
                            tar[k, l].Anzahl = src[i, j].Anzahl;
                            tar[k, l].Modus = src[i, j].Modus;
                            tar[k, l].Intervall = src[i, j].Intervall;
                            tar[k, l].Vorgabe = src[i, j].Vorgabe;
                            tar[k, l].GeändertFlag = src[i, j].GeändertFlag;
                            tar[k, l].SchreibenFlag = src[i, j].SchreibenFlag;
                            tar[k, l].Reserve = src[i, j].Reserve;
                            tar[k, l].Wert = src[i, j].Wert;
                            tar[k, l].PV = src[i, j].PV;
                            tar[k, l].GR = src[i, j].GR;

                            if (src[i, j].BitNamen != null)
                            {
                                tar[k, l].BitNamen = new string[src[i, j].BitNamen.Length];
                                for (var m = 0; m <= src[i, j].BitNamen.Length - 1; m++)
                                {
                                    if (src[i, j].BitNamen[m] != null && src[i, j].BitNamen[m] != string.Empty)
                                    {
                                        tar[k, l].BitNamen[m] = string.Copy(src[i, j].BitNamen[m]);
                                    }
                                    else
                                    {
                                        tar[k, l].BitNamen[m] = string.Empty;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Fires when RadioButton3 is checked or unchecked. It shares GroupBox1 with RadioButton4,
        /// so choosing either one raises this handler. Each change resets the shift to "no shift".
        /// Group shifting is only allowed when a partial range is selected.
        /// </summary>
        private void RadioButton3_CheckedChanged(object sender, System.EventArgs e)
        {
            if (RadioButton3.Checked == true)
            {
                _alleGruppen = true;
                RadioButton2.Checked = true;
                GroupBox2.Enabled = false;
            }
            else
            {
                _alleGruppen = false;
                RadioButton2.Checked = true;
                GroupBox2.Enabled = true;
            }
        }

        /// <summary>
        /// Shared by both range spin boxes. Entering either one selects "start group", and through
        /// RadioButton3_CheckedChanged that clears _alleGruppen and enables GroupBox2.
        /// </summary>
        private void NumericUpDown_Enter(object sender, System.EventArgs e)
        {
            RadioButton4.Checked = true;
        }

        /// <summary>
        /// Opens the picker that fits the mode. selectedFile is filled from the box first so the
        /// picker gets a non-null path and starts in its folder. The choice, or the old path on
        /// cancel, goes back into the box. In the CSV modes this button does nothing.
        /// </summary>
        private void Button2_Click(object sender, System.EventArgs e)
        {
            JalneLia.JalneLia myExcel = new JalneLia.JalneLia(GlobalFile.Language.Sprache);



            if (mode == ImExDialogMode.ImportVDFExcel)
            {
                selectedFile = TextBox1.Text;
                selectedFile = ChooseFileName();
                TextBox1.Text = selectedFile;
            }
            else if (mode == ImExDialogMode.ExportVDFExcel)
            {
                selectedFile = TextBox1.Text;
                selectedFile = ChooseExportFileName();
                TextBox1.Text = selectedFile;
            }
        }

        private void TextBox1_TextChanged(object sender, System.EventArgs e)
        {
            // Only enables OK, never disables it. Once the box is cleared, OK stays enabled and
            // OK_CLICK's empty check rejects the click.
            if (TextBox1.Text !=  string.Empty)
            {
                btnOK.Enabled = true;
            }
        }

        /// <summary>
        /// Stores the path in VSettings.xml under SysPath, as
        /// ValvoTra_Settings/ValvoTra_WindowSettings/&lt;form Name&gt;/ExportPath/path.
        /// </summary>
        public void SaveExportPath(System.Windows.Forms.Form frm, string ExportPath)
        {

            // A null form writes nothing and leaves the file untouched.
            if (frm == null)
            {
                return;
            }

            string documentName;

            try
            {

                // Both branches give the same file name. For example, a SysPath ending in a
                // separator gets "VSettings.xml" appended directly.
                if (GlobalFile.SysPath.EndsWith("\\"))
                {
                    documentName = GlobalFile.SysPath + "VSettings.xml";
                }
                else
                {
                    documentName = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                }

                XmlDocument xDoc = new XmlDocument();
                // With no resolver, loading does not fetch external DTDs or entities that the file
                // refers to.
                xDoc.XmlResolver = null;
                XmlNode xForm = null;

                string name = String.Empty;
                name = frm.Name;

                // If the file exists but has no ValvoTra_Settings root, xForm stays null and the
                // document is saved back unchanged.
                if (File.Exists(documentName))
                {

                    xDoc.Load(documentName);

                    XmlNode xDocSettings = xDoc["ValvoTra_Settings"];
                    if (xDocSettings != null)
                    {
                        XmlNode xWindowSettings;
                        if (xDocSettings["ValvoTra_WindowSettings"] != null)
                        {
                            xWindowSettings = xDocSettings["ValvoTra_WindowSettings"];
                            if (xWindowSettings != null)
                            {
                                // If an element for this form already exists, RemoveAll empties it
                                // so that only one ExportPath child is left. This also drops any
                                // other children or attributes stored under that form's element.
                                if (xWindowSettings[name] == null)
                                {
                                    xForm = xWindowSettings.AppendChild(xDoc.CreateElement(name));
                                }
                                else
                                {
                                    xForm = xWindowSettings[name];
                                    xForm.RemoveAll();
                                }
                            }
                        }
                        else
                        {
                            // Adds the window-settings level to a file that has a root but no such
                            // section yet.
                            xWindowSettings = xDocSettings.AppendChild(xDoc.CreateElement("ValvoTra_WindowSettings"));
                            xForm = xWindowSettings.AppendChild(xDoc.CreateElement(name));
                        }
                    }
                }
                else
                {

                    // No file yet, so the whole path is built from the root down before saving.
                    XmlNode xDocSettings = xDoc.AppendChild(xDoc.CreateElement("ValvoTra_Settings"));
                    XmlNode xWindowSettings = xDocSettings.AppendChild(xDoc.CreateElement("ValvoTra_WindowSettings"));
                    xForm = xWindowSettings.AppendChild(xDoc.CreateElement(name));
                }

                // xForm stays null when the existing file has no ValvoTra_Settings root. The
                // document is then saved back without the path.
                if (xForm != null)
                {
                    XmlNode xNodeModeSettings = xForm.AppendChild(xDoc.CreateElement("ExportPath"));

                    xNodeModeSettings.AppendChild(xDoc.CreateElement("path")).InnerText = ExportPath;
                }

                // Saving creates the file if it did not exist. Access errors land in the first
                // catch below.
                xDoc.Save(documentName);
            }

            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }

            // Unbekannter Fehler
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Reads the path stored by SaveExportPath for this form's Name. A null form, a missing
        /// file or node, or any error returns an empty string. Errors here are only logged and no
        /// message box is shown, unlike in SaveExportPath.
        /// </summary>
        public string LoadExportPath(System.Windows.Forms.Form frm)
        {
            if (frm == null)
            {
                return "";
            }

            string documentName;


            try
            {

                if (GlobalFile.SysPath.EndsWith("\\"))
                {
                    documentName = GlobalFile.SysPath + "VSettings.xml";
                }
                else
                {
                    documentName = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
                }

                // Überprüfen, ob Datei existiert
                if (File.Exists(documentName))
                {
                    XmlDocument xDoc = new XmlDocument();
                    xDoc.XmlResolver = null;
                    xDoc.Load(documentName);
                    XmlNode xDocSettings = xDoc["ValvoTra_Settings"];
                    if (xDocSettings != null && xDocSettings["ValvoTra_WindowSettings"] != null)
                    {
                        XmlNode xWindowSettings = xDocSettings["ValvoTra_WindowSettings"];
                        // Each level is checked before it is used, so a partly written settings
                        // file still gives an empty string.
                        if (xWindowSettings[frm.Name] != null)
                        {
                            XmlNode xForm = xWindowSettings[frm.Name];
                            if (xForm != null && xForm["ExportPath"] != null && xForm["ExportPath"]["path"] != null)
                            {
                                return xForm["ExportPath"]["path"].InnerText;
                            }
                        }
                    }
                }
            }

            // Falsche Zugriffsrechte
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            // Unbekannter Fehler
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

            return "";
        }

        /// <summary>
        /// Changing the shift amount selects the "shift" option, so a value that was set is
        /// actually used by bw_DoWorkImport.
        /// </summary>
        private void NumericUpDown3_ValueChanged(object sender, System.EventArgs e)
        {
            RadioButton1.Checked = true;
        }

        /// <summary>
        /// Entering the shift box selects "shift" as well, even if the value is not changed.
        /// </summary>
        private void NumericUpDown3_Enter(object sender, System.EventArgs e)
        {
            RadioButton1.Checked = true;
        }

        /// <summary>
        /// Hands the button click to OK_CLICK, which does all the validation and starts the work.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            OK_CLICK();
        }

        /// <summary>
        /// Closes the dialog with Cancel. Any import already applied to VDF_Bu stays in the field.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            Chancel_click();
        }
        #endregion
    }
}
