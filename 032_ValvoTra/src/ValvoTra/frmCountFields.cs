/*
 * Counts the fields of a project by type, either for the whole project or for one picture, and
 * shows each type that occurs with its count in a grid, plus a total. On load, the form translates
 * its own texts and fills the picture combo box from the picture list. It then selects an entry,
 * and that selection starts the count. Each selection change runs resetCount, then addToCount once
 * for every matching field, then printResults. These steps share the per-type counter fields of
 * the form. Closing saves the window state, which Load restores at its end.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmCountFields : Form
    {
        /// <summary>
        /// Attaches the form's own handlers and then builds the controls. Creating cmbPicture
        /// inside InitializeComponent goes through its property setter, which also attaches
        /// cmbPicture_SelectedIndexChanged, so every later selection in the combo box triggers a
        /// recount.
        /// </summary>
        public frmCountFields()
        {
            FormClosing += frmCountFields_FormClosing;
            KeyUp += frmCountFields_KeyUp;
            Load += frmCountFields_Load;
            InitializeComponent();
        }

        // Feld - FormFarbschalter
        private int FormFarbSchalter;     // 1
                                          // Feld - Schalter
        private int Schalter;             // 2
                                          // Feld - Dezimal
        private int Dezimal;              // 3
                                          // Feld - AnalogBalken / Skala
        private int Analog_Balken;        // 4 
                                          // Feld - MeldeText
        private int MeldeText;            // 5
                                          // Feld - Menü
        private int Menü;                 // 6
                                          // Feld - Aufruf
        private int Aufruf;               // 7
                                          // Feld - ApplikationEnde
        private int Applikation_Ende;     // 8
                                          // Feld - TextReport
        private int TextReport;           // 9
                                          // Feld - Rezept_Speichern
        private int Rezept_Speichern;     // 10
                                          // Feld - Rezept_Laden
        private int Rezept_Laden;         // 11
                                          // Feld - Rezept_Löschen
        private int Rezept_Löschen;       // 12
                                          // Feld - Zeit
        private int Zeit;                 // 13
                                          // Feld - Datum
        private int Datum;                // 14
                                          // Feld - ASCII
        private int Ascii;                // 15
                                          // Feld - LinienAnimation
        private int Linien_Animation;     // 16
                                          // Feld - Taster
        private int Taster;               // 17
                                          // Feld - ProFormat
        private int ProFormat;            // 18
                                          // Feld - LinienDiagramm
        private int Linien_Diagramm;      // 19
                                          // Feld - SymbolAnimation
        private int Symbol_animation;     // 20
                                          // Feld - BildFormat
        private int BildFormat;           // 21
                                          // Feld - Tastentransfer
        private int Tastentransfer;       // 22
                                          // Feld - DBReport
        private int DBReport;             // 23
                                          // Feld - Protokollblock
        private int ProtokollBlock;       // 24
                                          // Feld - KreisZeiger
        private int KreisZeiger;          // 25
                                          // Feld - Tabelle
        private int Tabelle;              // 26
                                          // Feld - Bezeichnung
        private int Bezeichnung;          // 27
                                          // Feld - MenüSchalter
        private int MenüSchalter;         // 28
                                          // Feld - Media
        private int MediaFeld;            // 29
                                          // Feld - BitSchalter
        private int BitSchalter;          // 30
                                          // Feld - MeldeStatistik
        private int MeldeStatistik;       // 31
                                          // Feld - DBReportPro
        private int Linienschreiber;      // 32
                                          // Feld - Skala
        private int Skala;                // 33
                                          // Feld - DBDatenProvider
        private int DBSteuerung;          // 34
                                          // Feld - Systemfeld
        private int Systemfeld;           // 35
                                          // Feld - Report (LogView)
        private int ReportFeld;           // 36
                                          // Feld - Makro
        private int Makro;                // 37
                                          // Feld - Container
        private int fContainer;           // 38
                                          // total
        private int fields_total;

        /// <summary>
        /// Stores the form's window state when it closes. The empty string is the same second
        /// argument that Load passes to LoadFormState, so the saved state and the restored state
        /// refer to the same entry.
        /// </summary>
        private void frmCountFields_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// The designer sets KeyPreview, so the form sees these keys even while the grid or combo
        /// box has focus. Escape closes the form, and the close then runs FormClosing, which saves
        /// the state. F1 opens help for this form with the fixed value shown.
        /// </summary>
        private void frmCountFields_KeyUp(object sender, KeyEventArgs e)
        {
            // Escape and F1 are checked one after the other rather than as alternatives, but a
            // single key release can match only one of them.
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }

            if (e.KeyCode == Keys.F1)
            {
                GlobalFile.CallHelp(this, 2150);
            }
        }

        /// <summary>
        /// Sets up the form before it is shown: it translates the texts, fills the picture list and
        /// selects the starting picture. Setting SelectedIndex fires the selection handler, so the
        /// first count and grid fill happen inside this method, before the saved layout is applied
        /// at the end.
        /// </summary>
        private void frmCountFields_Load(object sender, EventArgs e)
        {
            // Set language on related controls
            Text = GlobalFile.Language.GetString(Text);

            // Set language on form.
            foreach (Control ctl in Controls)
                // Set current text to language file.
                ctl.Text = GlobalFile.Language.GetString(ctl.Text);
            // Set DataGridView Header to the Language-File
            foreach (DataGridViewColumn column in dgvResults.Columns)
                column.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(column.HeaderCell.Value));

            // COMBOBOX
            cmbPicture.Items.Clear();
            // The translated "all pictures" entry is always item 0.
            // cmbPicture_SelectedIndexChanged relies on that position and treats index 0 as "count
            // every field in the project" rather than as a picture.
            cmbPicture.Items.Add(GlobalFile.Language.GetString("*AllPictures"));
            // Bildnummer
            int i = GlobalFile.frmPictureListe0.dgvPictures.Columns["clmNr"].Index;
            // ----Bildliste ergänzen----
            for (int k = 0, loopTo = GlobalFile.frmPictureListe0.dgvPictures.RowCount - 1; k <= loopTo; k++)
            {
                // Reads the picture number from the clmNr cell of each row in the picture list
                // grid. Conversion.Val turns the cell text into a double, and Math.Round turns it
                // into an int; for example, a cell holding "12" gives 12.
                int tempNr = (int)Math.Round(Conversion.Val(GlobalFile.frmPictureListe0.dgvPictures[i, k].Value));
                // getItemString builds the text shown for a picture number. The selection handler
                // later takes the first four characters of that text as the picture number, so
                // each entry must begin with a four-character number.
                string tempName = GlobalFile.frmPictureListe0.getItemString(tempNr);

                // Only non-empty names are added. The null-coalescing step makes a null result
                // count as empty, so a picture number without a name gets no entry and cannot be
                // selected.
                if ((tempName ?? "") != "")
                {
                    cmbPicture.Items.Add(tempName);
                }
            }

            // ComboBox - Bild auswählen
            if (GlobalFile.frmMain0.currentPicture is object)
            {
                // Formats the current picture number with four digits, so 7 becomes "0007". This
                // matches the start of the combo box entries, which lets FindString find the right
                // one.
                string tempString = Strings.Format(GlobalFile.frmMain0.currentPicture.Nr, "0000");
                // FindString returns the index of the first item whose text begins with the given
                // string, or -1 if there is none. A -1 here leaves nothing selected. Any matching
                // index fires the selection handler and starts the count for that picture.
                cmbPicture.SelectedIndex = cmbPicture.FindString(tempString);
            }
            else
            {
                // With no current picture, index 0 is chosen, so the form opens with the count for
                // the whole project.
                cmbPicture.SelectedIndex = 0;
            }

            // Restores the saved window state after the controls have been filled. The key is the
            // same empty string that FormClosing uses.
            GlobalFile.LoadFormState(this, "");
        }

        /// <summary>
        /// Adds one field to exactly one counter, found by its runtime type, and then recomputes
        /// fields_total. The chain stops at the first type test that matches, and `is` also matches
        /// derived types, so the order of the tests decides which counter a field lands in when
        /// types inherit from each other. A field that matches none of the types changes no
        /// counter, and the total stays the same.
        /// </summary>
        private void addToCount(Feld f)
        {
            // Each branch raises only its own counter. The totals only make sense after resetCount
            // has set every counter to zero, and the selection handler does that before it starts
            // the loop.
            if (f is Feld_FormFarbSchalter)
            {
                FormFarbSchalter = FormFarbSchalter + 1;
            }
            else if (f is Feld_Schalter)
            {
                Schalter = Schalter + 1;
            }
            else if (f is Feld_Dezimal)
            {
                Dezimal = Dezimal + 1;
            }
            else if (f is Feld_AnalogBalken)
            {
                Analog_Balken = Analog_Balken + 1;
            }
            else if (f is Feld_MeldeText)
            {
                MeldeText = MeldeText + 1;
            }
            else if (f is Feld_Menü)
            {
                Menü = Menü + 1;
            }
            else if (f is Feld_Aufruf)
            {
                Aufruf = Aufruf + 1;
            }
            else if (f is Feld_ApplikationEnde)
            {
                Applikation_Ende = Applikation_Ende + 1;
            }
            else if (f is Feld_TextReport)
            {
                TextReport = TextReport + 1;
            }
            else if (f is Feld_RezeptSpeichern)
            {
                Rezept_Speichern = Rezept_Speichern + 1;
            }
            else if (f is Feld_RezeptLaden)
            {
                Rezept_Laden = Rezept_Laden + 1;
            }
            else if (f is Feld_RezeptLöschen)
            {
                Rezept_Löschen = Rezept_Löschen + 1;
            }
            else if (f is Feld_Zeit)
            {
                Zeit = Zeit + 1;
            }
            else if (f is Feld_Datum)
            {
                Datum = Datum + 1;
            }
            else if (f is Feld_ASCII)
            {
                Ascii = Ascii + 1;
            }
            else if (f is Feld_LinienAnimation)
            {
                Linien_Animation = Linien_Animation + 1;
            }
            else if (f is Feld_Taster)
            {
                Taster = Taster + 1;
            }
            else if (f is Feld_ProFormat)
            {
                ProFormat = ProFormat + 1;
            }
            else if (f is Feld_LinienDiagramm)
            {
                Linien_Diagramm = Linien_Diagramm + 1;
            }
            else if (f is Feld_SymbolAnimation)
            {
                Symbol_animation = Symbol_animation + 1;
            }
            else if (f is Feld_BildFormat)
            {
                BildFormat = BildFormat + 1;
            }
            else if (f is Feld_Tastentransfer)
            {
                Tastentransfer = Tastentransfer + 1;
            }
            else if (f is Feld_DBReport)
            {
                DBReport = DBReport + 1;
            }
            else if (f is Feld_Protokollblock)
            {
                ProtokollBlock = ProtokollBlock + 1;
            }
            else if (f is Feld_KreisZeiger)
            {
                KreisZeiger = KreisZeiger + 1;
            }
            else if (f is Feld_Tabelle)
            {
                Tabelle = Tabelle + 1;
            }
            else if (f is Feld_Bezeichnung)
            {
                Bezeichnung = Bezeichnung + 1;
            }
            else if (f is Feld_MenüSchalter)
            {
                MenüSchalter = MenüSchalter + 1;
            }
            else if (f is Feld_Media)
            {
                MediaFeld = MediaFeld + 1;
            }
            else if (f is Feld_BitSchalter)
            {
                BitSchalter = BitSchalter + 1;
            }
            else if (f is Feld_MeldeStatistik)
            {
                MeldeStatistik = MeldeStatistik + 1;
            }
            else if (f is DBReportPro)
            {
                // DBReportPro fields are counted in Linienschreiber, and printResults shows that
                // counter under the "*field_type_linienschreiber" text.
                Linienschreiber = Linienschreiber + 1;
            }
            else if (f is Skala)
            {
                Skala = Skala + 1;
            }
            else if (f is DBDataProvider)
            {
                // DBDataProvider fields go into DBSteuerung, which printResults shows with the
                // "*field_type_dbdataprovider" text.
                DBSteuerung = DBSteuerung + 1;
            }
            else if (f is Systemfeld)
            {
                Systemfeld = Systemfeld + 1;
            }
            else if (f is LogView)
            {
                // LogView fields go into ReportFeld, which printResults shows with the
                // "*field_type_logview" text.
                ReportFeld = ReportFeld + 1;
            }
            else if (f is Makro)
            {
                Makro = Makro + 1;
            }
            else if (f is Container)
            {
                fContainer = fContainer + 1;
            }

            // The total is rebuilt from all 38 counters after every call rather than increased by
            // one. So it always equals the sum of the counters. For example, after three Schalter
            // fields and two Zeit fields it is 5. A new counter must be added to this sum, to
            // resetCount and to printResults, or the total and the grid will disagree.
            fields_total = FormFarbSchalter + Schalter + Dezimal + Analog_Balken + MeldeText + Menü + Aufruf + Applikation_Ende + TextReport + Rezept_Speichern + Rezept_Laden + Rezept_Löschen + Zeit + Datum + Ascii + Linien_Animation + Taster + ProFormat + Linien_Diagramm + Symbol_animation + BildFormat + Tastentransfer + DBReport + ProtokollBlock + KreisZeiger + Tabelle + Bezeichnung + MenüSchalter + MediaFeld + BitSchalter + MeldeStatistik + Linienschreiber + Skala + DBSteuerung + Systemfeld + ReportFeld + Makro + fContainer;
        }

        /// <summary>
        /// Rebuilds the grid from the counters. Clearing the rows first makes sure only the current
        /// selection's numbers are shown. Counters that are zero produce no row, so the grid lists
        /// only the types that occur, in the fixed order of the blocks below.
        /// </summary>
        private void printResults()
        {
            dgvResults.Rows.Clear();
            if (FormFarbSchalter > 0)
            {
                // Rows.Add appends an empty row. The designer turns off AllowUserToAddRows, so no
                // placeholder row comes after it, and Rows.Count - 1 is always the row just added.
                // Column 0 is clmCount, the number, and column 1 is clmType, the translated type
                // name.
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = FormFarbSchalter;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_formfarbschalter");
            }

            if (Schalter > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Schalter;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_schalter");
            }

            if (Dezimal > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Dezimal;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_dezimal");
            }

            if (Analog_Balken > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Analog_Balken;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_analogbalken");
            }

            if (MeldeText > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = MeldeText;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_meldetext");
            }

            if (Menü > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Menü;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_menu");
            }

            if (Aufruf > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Aufruf;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_aufruf");
            }

            if (Applikation_Ende > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Applikation_Ende;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_applikationende");
            }

            if (TextReport > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = TextReport;
                // This entry uses a "*field_report_" key rather than "*field_type_". The key
                // decides which text from the language file appears in the grid.
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_report_text");
            }

            if (Rezept_Speichern > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Rezept_Speichern;
                // The three recipe counters use "*field_rezept_" keys, so their labels come from
                // that group of the language file.
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_rezept_rezeptspeichern");
            }

            if (Rezept_Laden > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Rezept_Laden;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_rezept_rezeptladen");
            }

            if (Rezept_Löschen > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Rezept_Löschen;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_rezept_rezeptlöschen");
            }

            if (Zeit > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Zeit;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_zeit");
            }

            if (Datum > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Datum;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_datum");
            }

            if (Ascii > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Ascii;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_asciistring");
            }

            if (Linien_Animation > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Linien_Animation;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_linienanimation");
            }

            if (Taster > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Taster;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_taster");
            }

            if (ProFormat > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = ProFormat;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_proformat");
            }

            if (Linien_Diagramm > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Linien_Diagramm;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_liniendiagramm");
            }

            if (Symbol_animation > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Symbol_animation;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_symbolanimation");
            }

            if (BildFormat > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = BildFormat;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_bildformat");
            }

            if (Tastentransfer > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Tastentransfer;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_tastentransfer");
            }

            if (DBReport > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = DBReport;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_report_db");
            }

            if (ProtokollBlock > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = ProtokollBlock;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_protokollblock");
            }

            if (KreisZeiger > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = KreisZeiger;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_kreiszeiger");
            }

            if (Tabelle > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Tabelle;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_tabelle");
            }

            if (Bezeichnung > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Bezeichnung;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_bezeichnung");
            }

            if (MenüSchalter > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = MenüSchalter;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_menüschalter");
            }

            if (MediaFeld > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = MediaFeld;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_media");
            }

            if (BitSchalter > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = BitSchalter;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_bitschalter");
            }

            if (MeldeStatistik > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = MeldeStatistik;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_meldestatistik");
            }

            if (Linienschreiber > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Linienschreiber;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_linienschreiber");
            }

            if (Skala > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Skala;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_skala");
            }

            if (DBSteuerung > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = DBSteuerung;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_dbdataprovider");
            }

            if (Systemfeld > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Systemfeld;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_systemfeld");
            }

            if (ReportFeld > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = ReportFeld;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*field_type_logview");
            }

            if (Makro > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = Makro;
                // Makro and container counts use their own keys, which do not follow the
                // "*field_type_" pattern.
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*Makro");
            }

            if (fContainer > 0)
            {
                dgvResults.Rows.Add();
                dgvResults[0, dgvResults.Rows.Count - 1].Value = fContainer;
                dgvResults[1, dgvResults.Rows.Count - 1].Value = GlobalFile.Language.GetString("*Container_Instanz");
            }

            // Shows the total below the grid, for example "5 " followed by the translated
            // "*fields_total" text. This replaces the placeholder label text that Load had only
            // translated.
            lblCount.Text = fields_total.ToString() + " " + GlobalFile.Language.GetString("*fields_total");
        }

        /// <summary>
        /// Recounts whenever the combo box selection changes, including the selection made
        /// programmatically in Load. It resets the counters, adds every field that matches the
        /// selection, and then fills the grid and the total label.
        /// </summary>
        private void cmbPicture_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Resetting is required because the counters are form fields that persist between
            // selections. Without it, switching from one picture to another would add the new
            // picture's fields on top of the old counts.
            resetCount();
            // Index 0 is the "all pictures" entry added first in Load, so every field in the
            // project is counted without any picture filter.
            if (cmbPicture.SelectedIndex == 0)
            {
                foreach (Feld f in GlobalFile.glbProject.fieldProperties)
                {
                    addToCount(f);
                }
            }
            else
            {
                foreach (Feld f in GlobalFile.glbProject.fieldProperties)
                {
                    // Takes the first four characters of the selected entry and reads them as a
                    // number with Val, so an entry beginning "0012" selects the fields whose
                    // BildNr equals 12. The entry must be at least four characters long for
                    // Substring to succeed.
                    if (f.BildNr == Conversion.Val(cmbPicture.SelectedItem.ToString().Substring(0, 4)))
                    {
                        // Only fields on the selected picture reach the counters. Fields on other
                        // pictures are skipped entirely.
                        addToCount(f);
                    }
                }
            }

            // The grid and the label are rebuilt only after the loop, so they show the finished
            // counts and not an intermediate state.
            printResults();
        }

        /// <summary>
        /// Sets every per-type counter and the total back to zero. The selection handler calls this
        /// first, and each count starts from it.
        /// </summary>
        private void resetCount()
        {
            FormFarbSchalter = 0;
            Schalter = 0;
            Dezimal = 0;
            Analog_Balken = 0;
            MeldeText = 0;
            Menü = 0;
            Aufruf = 0;
            Applikation_Ende = 0;
            TextReport = 0;
            Rezept_Speichern = 0;
            Rezept_Laden = 0;
            Rezept_Löschen = 0;
            Zeit = 0;
            Datum = 0;
            Ascii = 0;
            Linien_Animation = 0;
            Taster = 0;
            ProFormat = 0;
            Linien_Diagramm = 0;
            Symbol_animation = 0;
            BildFormat = 0;
            Tastentransfer = 0;
            DBReport = 0;
            ProtokollBlock = 0;
            KreisZeiger = 0;
            Tabelle = 0;
            Bezeichnung = 0;
            MenüSchalter = 0;
            MediaFeld = 0;
            BitSchalter = 0;
            MeldeStatistik = 0;
            Makro = 0;
            Linienschreiber = 0;
            Skala = 0;
            DBSteuerung = 0;
            Systemfeld = 0;
            ReportFeld = 0;
            fContainer = 0;
            // Clearing the total as well keeps the label correct even when no field matches the
            // selection. In that case addToCount never runs to recompute the sum, and the label
            // shows 0.
            fields_total = 0;
        }
    }
}
