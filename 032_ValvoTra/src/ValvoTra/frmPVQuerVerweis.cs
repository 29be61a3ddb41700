/*
 * Builds a cross-reference of every process-variable address the loaded project uses and shows it
 * in the grid dgvEinträge. Each use gets one row with group, PV, offset, bit count, picture,
 * field, field type, usage text and name. createPVCrossReference reads the PVADR-typed properties
 * of each field and, unless a picture filter is set, also the recipe segments, a fixed list of
 * project-level addresses and the function-block parameters. It keeps only groups inside the two
 * spin boxes' range and, when m_PV or m_BildNR is set, only matching rows; after sorting it can
 * colour blocks of equal group/PV and drop addresses used once. The finished grid feeds the
 * text/CSV export, the printout driven by the PrintDocument events that share CurrentPage,
 * MaximalSeiten and StartEintrag across pages, and navigation back to a picture field or an
 * options dialog.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmPVQuerVerweis
    {
        /// <summary>
        /// Number of the page being drawn; BeginPrint sets it to 0, and each PrintPage call raises
        /// it by one before it is printed in the footer as CurrentPage/MaximalSeiten.
        /// </summary>
        private int CurrentPage;
        /// <summary>
        /// Total page count shown in the footer, computed once per print job in BeginPrint by
        /// dividing the row count by ZeilenJeSeite and rounding up.
        /// </summary>
        private int MaximalSeiten;
        private string printer;
        private System.Drawing.Printing.PrintDocument pd;
        /// <summary>
        /// Row budget per printed page, set to 52 by every constructor; BeginPrint divides by it,
        /// and PrintPage stops filling a page once its row counter reaches it.
        /// </summary>
        private int ZeilenJeSeite;
        /// <summary>
        /// Group filter from the (Gr, PV) constructor; -1 means none, and any other value makes
        /// Load pin both spin boxes to this one group.
        /// </summary>
        private int m_GR;
        /// <summary>
        /// PV filter from the (Gr, PV) constructor; -1 lists every PV in the group range, otherwise
        /// field, recipe and project rows must carry exactly this PV number.
        /// </summary>
        private int m_PV;
        /// <summary>
        /// Picture filter from the (BildNR) constructor; -1 means none, otherwise only field rows
        /// whose BildNr equals it are listed and all project-wide sources are skipped.
        /// </summary>
        private int m_BildNR;
        /// <summary>
        /// Index of the first grid row still to be printed; PrintPage moves it forward row by row
        /// so the next page resumes there, and EndPrint sets it back to 0 for the next job.
        /// </summary>
        private int StartEintrag;
        /// <summary>
        /// Column last sorted ascending by the header handler's default branch, or -1; a second
        /// click on that column sorts it descending and resets this to -1.
        /// </summary>
        private int sortColumn = -1;

        /// <summary>
        /// Unfiltered constructor: all three filters stay -1, so Load only translates and restores
        /// state, and the user starts the search with btnQuerVerweis.
        /// </summary>
        public frmPVQuerVerweis() : base()
        {
            // Form-level handlers are attached here; the designer's property setters wire only the
            // events of the child controls.
            Click += frmPVQuerVerweis_Click;
            FormClosing += frmPVQuerVerweis_FormClosing;
            HelpRequested += frmPVQuerVerweis_HelpRequested;
            KeyUp += frmPVQuerVerweis_KeyUp;
            Load += frmPVQuerVerweis_Load;
            // These defaults are set before InitializeComponent, so the filter fields already hold
            // -1 while the designer code runs.
            this.ZeilenJeSeite = 52;
            this.m_GR = -1;
            this.m_PV = -1;
            this.m_BildNR = -1;
            this.InitializeComponent();
        }

        /// <summary>
        /// Constructor for one group and PV; the arguments are stored after InitializeComponent,
        /// overriding the -1 defaults, and Load turns them into a fixed one-group search that
        /// starts at once.
        /// </summary>
        public frmPVQuerVerweis(int Gr, int PV) : base()
        {
            Click += frmPVQuerVerweis_Click;
            FormClosing += frmPVQuerVerweis_FormClosing;
            HelpRequested += frmPVQuerVerweis_HelpRequested;
            KeyUp += frmPVQuerVerweis_KeyUp;
            Load += frmPVQuerVerweis_Load;
            this.ZeilenJeSeite = 52;
            this.m_GR = -1;
            this.m_PV = -1;
            this.m_BildNR = -1;
            this.InitializeComponent();
            // Overwrites the -1 default; Load tests m_GR first, so this branch takes precedence
            // there.
            this.m_GR = Gr;
            this.m_PV = PV;
        }

        /// <summary>
        /// Constructor for one picture; Load uses the number to extend the window title and to list
        /// only the fields placed on that picture.
        /// </summary>
        public frmPVQuerVerweis(int BildNR) : base()
        {
            Click += frmPVQuerVerweis_Click;
            FormClosing += frmPVQuerVerweis_FormClosing;
            HelpRequested += frmPVQuerVerweis_HelpRequested;
            KeyUp += frmPVQuerVerweis_KeyUp;
            Load += frmPVQuerVerweis_Load;
            this.ZeilenJeSeite = 52;
            this.m_GR = -1;
            this.m_PV = -1;
            this.m_BildNR = -1;
            this.InitializeComponent();
            this.m_BildNR = BildNR;
        }

        /// <summary>
        /// Restores full opacity after gotoPVSource has dimmed the form to half opacity.
        /// </summary>
        private void frmPVQuerVerweis_Click(object sender, System.EventArgs e)
        {
            this.Opacity = 1d;
        }

        /// <summary>
        /// Runs on every close path, including Escape and btnClose, since both go through Close;
        /// the filters are reset to -1 before the state is handed to GlobalFile.SaveFormState.
        /// </summary>
        private void frmPVQuerVerweis_FormClosing(object sender, FormClosingEventArgs e)
        {
            this.m_BildNR = -1;
            this.m_PV = -1;
            this.m_GR = -1;
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// Answers the Help request with the same topic number the F1 branch of KeyUp uses, so both
        /// routes lead to the same help page.
        /// </summary>
        private void frmPVQuerVerweis_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 1030);
        }

        private void frmPVQuerVerweis_KeyUp(object sender, KeyEventArgs e)
        {
            // F1 and Escape reach this handler even while a child control has focus, because the
            // designer sets KeyPreview on the form.
            if (e.KeyCode == Keys.F1)
            {
                GlobalFile.CallHelp(this, 1030);
            }

            if (e.KeyCode == Keys.Escape)
            {
                // Escape closes through the same path as btnClose, so FormClosing still resets the
                // filters and saves the state.
                this.Close();
            }
        }

        /// <summary>
        /// Translates the form, restores saved state, then applies whichever filter the constructor
        /// stored; the m_GR branch is checked first, so it wins if both a group and a picture were
        /// set.
        /// </summary>
        private void frmPVQuerVerweis_Load(object sender, System.EventArgs e)
        {
            try
            {
                // Designer texts serve as lookup keys here; each is passed to
                // GlobalFile.Language.GetString and replaced by what it returns.
                this.Text = GlobalFile.Language.GetString(this.Text);
                // Only two levels are visited: the form's own controls and their direct children,
                // which reaches the check boxes inside GroupBox1 but no control nested deeper.
                foreach (Control C in this.Controls)
                {
                    C.Text = GlobalFile.Language.GetString(C.Text);
                    foreach (Control c in C.Controls)
                        c.Text = GlobalFile.Language.GetString(c.Text);
                }

                // Grid column headers are not controls, so the loop above misses them; only these
                // five headers are translated, while GR, PV, Offset and #Bits keep their designer
                // text.
                this.dgvEinträge.Columns["clmBild"].HeaderText = GlobalFile.Language.GetString("*frmPVQuerverweis_colBild");
                this.dgvEinträge.Columns["clmFeld"].HeaderText = GlobalFile.Language.GetString("*frmPVQuerverweis_colFeld");
                this.dgvEinträge.Columns["clmTyp"].HeaderText = GlobalFile.Language.GetString("*frmPVQuerverweis_colTyp");
                this.dgvEinträge.Columns["clmVerwendung"].HeaderText = GlobalFile.Language.GetString("*frmPVQuerverweis_colVerwendung");
                this.dgvEinträge.Columns["clmName"].HeaderText = GlobalFile.Language.GetString("*frmPVQuerverweis_colName");
                // Saved form state is restored after translation, inside the same try block, so a
                // failure in translation skips it.
                GlobalFile.LoadFormState(this, "");
            }
            catch (Exception ex)
            {
                // Any failure in translation or state loading is recorded and cleared immediately,
                // so the filter setup below still runs.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            // Group mode: both spin boxes get the same value, making the range exactly one group,
            // e.g. m_GR 12 gives 12..12; range and duplicates option are locked and the search
            // runs immediately.
            if (this.m_GR > -1)
            {
                this.nudVonGruppe.Value = new decimal(this.m_GR);
                this.nudBisGruppe.Value = new decimal(this.m_GR);
                this.lblVonGruppe.Enabled = false;
                this.lblBisGruppe.Enabled = false;
                this.nudVonGruppe.Enabled = false;
                this.nudBisGruppe.Enabled = false;
                this.chkMehrfach.Enabled = false;
                // The click handler is called directly with null sender and arguments; it reads
                // neither, so this is equivalent to pressing the button.
                this.btnQuerVerweis_Click(null, null);
            }
            else if (this.m_BildNR > -1)
            {
                // Picture numbers count from 1 while BildNamen is indexed from 0, hence m_BildNR -
                // 1; for picture 3 the title gets BildNamen[2] followed by "[3]".
                this.Text = this.Text + " " + GlobalFile.Language.GetString("*Picture_Generell") + ": " + GlobalFile.glbProject.BildNamen[checked(this.m_BildNR - 1)] + "[" + this.m_BildNR.ToString() + "]";
                // The spin boxes are locked but not set in this branch, so the search uses
                // whatever group range they currently hold.
                this.lblVonGruppe.Enabled = false;
                this.lblBisGruppe.Enabled = false;
                this.nudVonGruppe.Enabled = false;
                this.nudBisGruppe.Enabled = false;
                this.chkMehrfach.Enabled = false;
                this.btnQuerVerweis_Click(null, null);
            }
        }

        /// <summary>
        /// Closes through the normal path, so FormClosing runs as for Escape.
        /// </summary>
        private void btnClose_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Rebuilds the grid from scratch; every row source applies the same inclusive group test
        /// against nudVonGruppe and nudBisGruppe and writes each new row cell by cell at index
        /// _row. Any exception ends the build, shows its text, and leaves the rows added so far in
        /// place.
        /// </summary>
        private void createPVCrossReference()
        {
            try
            {
                // Index of the next row to fill; it equals the row count because Rows.Add appends
                // at the end and sorting happens only after all rows are in.
                int _row = 0;
                this.dgvEinträge.Rows.Clear();
                // Setting RowCount to 0 after Clear leaves the grid without rows before the first
                // Add, so _row starting at 0 addresses the first new row.
                this.dgvEinträge.RowCount = 0;
                // Each item of fieldProperties is treated as a Feld; its address properties are
                // found at run time rather than named here.
                foreach (Feld FELD in GlobalFile.glbProject.fieldProperties)
                {
                    // TypeDescriptor lists the properties of the field object, so a PVADR-typed
                    // property added to a field class shows up in the cross-reference without
                    // changes here.
                    foreach (System.ComponentModel.PropertyDescriptor prop in System.ComponentModel.TypeDescriptor.GetProperties(FELD))
                    {
                        // A property is taken when its type name contains "PVADR", its address
                        // text is not "0/0/0/0", and its group lies in the spin-box range with
                        // both bounds included; with 10..20, a group of 15 passes and 21 does not.
                        if (prop.PropertyType.ToString().Contains("PVADR") && Operators.CompareString(GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD)), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GetGroup((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD))))), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GetGroup((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD))))), this.nudBisGruppe.Value) <= 0)
                        {
                            // display_ok is first decided by the PV filter; the picture test below
                            // then replaces that result completely when a picture filter is
                            // active. No constructor sets both filters.
                            bool display_ok = false;
                            if (this.m_PV > -1)
                            {
                                if (GetPV((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD)))) == this.m_PV)
                                    display_ok = true;
                            }
                            else
                                display_ok = true;
                            // In picture mode a row is kept only when the field's BildNr equals
                            // m_BildNR, whatever the PV test gave.
                            if (this.m_BildNR >-1)
                            {
                                if (FELD.BildNr == this.m_BildNR) display_ok = true; else display_ok = false;
                            }

                            if (display_ok == true)
                            {
                                // Column order follows the designer: group, PV, offset, bit count,
                                // picture, field number, field type, usage, name. The first four
                                // cells get int values here, while every other source stores
                                // strings.
                                this.dgvEinträge.Rows.Add();
                                this.dgvEinträge[0, _row].Value = GetGroup((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD))));
                                this.dgvEinträge[1, _row].Value = GetPV((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD))));
                                this.dgvEinträge[2, _row].Value = GetOffset((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD))));
                                this.dgvEinträge[3, _row].Value = GetBitCount((GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD))));
                                this.dgvEinträge[4, _row].Value = FELD.BildNr.ToString();
                                this.dgvEinträge[5, _row].Value = FELD.FeldNummer.ToString();
                                // Field rows carry the field's ToString text in this column; every
                                // other source writes "-", and gotoPVSource uses exactly that
                                // difference to choose a picture jump over a dialog.
                                this.dgvEinträge[6, _row].Value = FELD.ToString();
                                // Usage text joins the property's display name with the address
                                // string, so a field with several PVADR properties yields one row
                                // per used property.
                                this.dgvEinträge[7, _row].Value = prop.DisplayName + " " + GlobalFile.MakeStringFromPV((PVADR)prop.GetValue(FELD));
                                // The name column takes the Name of the same PVADR value the
                                // address was read from.
                                this.dgvEinträge[8, _row].Value = ((PVADR)prop.GetValue(FELD)).Name;
                                _row = checked(_row + 1);
                            }
                        }
                    }
                }
                // Project-wide sources belong to no picture, so in picture mode the grid holds
                // field rows only.
                if (this.m_BildNR <= -1)
                {
                    // Recipe rows appear only when the project's Rezept setting is 1; the loop
                    // then visits indexes 0 to 15, sixteen segments in all.
                    if (GlobalFile.glbProject.Rezept == 1)
                    {
                        int Rezeptloop = 0;
                        do
                        {
                            // A segment counts as set when any of its four values is nonzero;
                            // Rezept1 serves as its group for the range test and Rezept2 as its PV
                            // for the PV filter.
                            if ((GlobalFile.glbProject.Rezept1[Rezeptloop] != 0  | GlobalFile.glbProject.Rezept2[Rezeptloop] != 0 | GlobalFile.glbProject.Rezept3[Rezeptloop] != 0 | GlobalFile.glbProject.Rezept4[Rezeptloop] != 0) && decimal.Compare(new decimal(GlobalFile.glbProject.Rezept1[Rezeptloop]), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.Rezept1[Rezeptloop]), this.nudBisGruppe.Value) <= 0)
                            {
                                bool display_ok = false;
                                if (this.m_PV > -1)
                                {
                                    if (GlobalFile.glbProject.Rezept2[Rezeptloop] == this.m_PV)
                                        display_ok = true;
                                }
                                else
                                    display_ok = true;
                                if (display_ok == true)
                                {
                                    // Recipe rows leave the name column unset, so it stays empty
                                    // in the grid and becomes empty text in the exports.
                                    this.dgvEinträge.Rows.Add();
                                    this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.Rezept1[Rezeptloop].ToString();
                                    this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.Rezept2[Rezeptloop].ToString();
                                    this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.Rezept3[Rezeptloop].ToString();
                                    this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.Rezept4[Rezeptloop].ToString();
                                    this.dgvEinträge[4, _row].Value = "-";
                                    this.dgvEinträge[5, _row].Value = "-";
                                    this.dgvEinträge[6, _row].Value = "-";
                                    // Segment labels count from 1, so loop index 0 is shown as
                                    // segment 1 and index 15 as segment 16.
                                    this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*RezeptSegment") + " " + Conversions.ToString(checked(Rezeptloop + 1));
                                    _row = checked(_row + 1);
                                }

                            }

                            Rezeptloop = checked(Rezeptloop + 1);
                        }
                        while (Rezeptloop <= 15);
                    }


                    // Project-level addresses share one pattern: a row when the address text is
                    // not "0/0/0/0" and its GR lies in range, and with a PV filter only when PV
                    // matches. Unlike field rows, the parts come from the GR, PV, Offset and
                    // BitAnzahl members rather than from parsing the address text.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.ProtokollPV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.ProtokollPV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.ProtokollPV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.ProtokollPV.PV == this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.ProtokollPV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.ProtokollPV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.ProtokollPV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.ProtokollPV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            // Usage text comes from the language table; gotoPVSource picks a
                            // dialog by the start of this column, so a translation that starts
                            // with none of its prefixes leaves the row without a jump target.
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Option_Protocoll");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.ProtokollPV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // Message bits use the same test and row layout, labelled with a text key of
                    // the message-system options form.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeBits_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeBits_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeBits_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeBits_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeBits_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeBits_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeBits_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeBits_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblMeldeBits");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeBits_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // MeldeQuittierung_PV follows the same pattern; its label key also belongs to
                    // the message-system options form.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeQuittierung_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeQuittierung_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeQuittierung_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeQuittierung_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeQuittierung_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeQuittierung_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeQuittierung_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeQuittierung_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblQuittBits");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeQuittierung_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // MeldeRückmeldung_PV gets its own row; if two settings share one address, the
                    // grid holds two rows with the same group and PV, and the duplicates filter
                    // keeps both.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeRückmeldung_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeRückmeldung_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeRückmeldung_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeRückmeldung_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeRückmeldung_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeRückmeldung_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeRückmeldung_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeRückmeldung_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblRückBits");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeRückmeldung_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // Each block computes its own display_ok, so the PV filter is evaluated
                    // independently for every setting.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeSammelMeldung_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeSammelMeldung_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeSammelMeldung_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeSammelMeldung_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeSammelMeldung_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeSammelMeldung_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeSammelMeldung_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeSammelMeldung_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblSammelAddrVon");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeSammelMeldung_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // MeldeFernSammelquittierung_PV: GR is converted to decimal because
                    // NumericUpDown.Value is a decimal and decimal.Compare needs two decimals.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeFernSammelquittierung_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeFernSammelquittierung_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeFernSammelquittierung_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeFernSammelquittierung_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeFernSammelquittierung_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblFernSammel");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeFernSammelquittierung_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }
                    // MeldeBildMeldung_PV is listed without regard to any picture, since this
                    // whole section runs only when no picture filter is set.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeBildMeldung_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeBildMeldung_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeBildMeldung_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeBildMeldung_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeBildMeldung_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeBildMeldung_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeBildMeldung_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeBildMeldung_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblBildMeld");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeBildMeldung_PV.Name;
                            _row = checked(_row + 1);
                        }
                    }
                    // MeldeAkustikMeldung_PV is the last address labelled with a key of the
                    // message-system options form.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.MeldeAkustikMeldung_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.MeldeAkustikMeldung_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.MeldeAkustikMeldung_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.MeldeAkustikMeldung_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.MeldeAkustikMeldung_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblAkMeld");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.MeldeAkustikMeldung_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // From here on the usage text joins the properties-dialog title and the
                    // setting's own label with a space; gotoPVSource matches the start of that
                    // text, which is the title part.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.Sprache_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.Sprache_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.Sprache_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.Sprache_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.Sprache_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.Sprache_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.Sprache_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.Sprache_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Sprachsteuerung");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.Sprache_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // TagMon is listed like the others; its Name member fills the name column.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.TagMon), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.TagMon.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.TagMon.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.TagMon.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.TagMon.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.TagMon.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.TagMon.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.TagMon.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Tag_Monat");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.TagMon.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // StdMin: the range test includes both bounds, so a GR equal to nudBisGruppe
                    // still passes.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.StdMin), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.StdMin.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.StdMin.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.StdMin.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.StdMin.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.StdMin.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.StdMin.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.StdMin.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Stunde_Minute");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.StdMin.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // BildNr_PV is a project setting and has nothing to do with the m_BildNR
                    // filter, which excludes this section entirely.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.BildNr_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.BildNr_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.BildNr_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.BildNr_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.BildNr_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.BildNr_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.BildNr_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.BildNr_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_BildNR");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.BildNr_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // RemoteBildNr_PV: without a PV filter, display_ok is set true directly and
                    // only the group range decides.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.RemoteBildNr_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.RemoteBildNr_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.RemoteBildNr_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.RemoteBildNr_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.RemoteBildNr_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.RemoteBildNr_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.RemoteBildNr_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.RemoteBildNr_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_RemoteBild");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.RemoteBildNr_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // FeldNR_PV: rows from this section hold "-" in columns 4 to 6, so
                    // double-clicking them never opens a picture.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.FeldNR_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.FeldNR_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.FeldNR_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.FeldNR_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.FeldNR_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.FeldNR_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.FeldNR_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.FeldNR_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_FeldNR");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.FeldNR_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // SystemTimer_PV: an address text of "0/0/0/0" marks the setting as unused and
                    // yields no row.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.SystemTimer_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.SystemTimer_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.SystemTimer_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.SystemTimer_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.SystemTimer_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.SystemTimer_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.SystemTimer_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.SystemTimer_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemTimer");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.SystemTimer_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // VDF_Auffrischen_PV: the address comparison is a binary one, as the false
                    // argument to Operators.CompareString selects.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.VDF_Auffrischen_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.VDF_Auffrischen_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.VDF_Auffrischen_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.VDF_Auffrischen_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.VDF_Auffrischen_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.VDF_Auffrischen_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.VDF_Auffrischen_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.VDF_Auffrischen_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_VDFRefresh");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.VDF_Auffrischen_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // Systemereignisse_PV: the two bound checks are joined by a non-short-circuit
                    // &, so both are evaluated, with the same result as a logical and.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.Systemereignisse_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.Systemereignisse_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.Systemereignisse_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.Systemereignisse_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.Systemereignisse_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.Systemereignisse_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.Systemereignisse_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.Systemereignisse_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemEreignisse");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.Systemereignisse_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // Layer_PV is the last project setting checked before the function blocks.
                    if (Operators.CompareString(GlobalFile.MakeStringFromPV(GlobalFile.glbProject.Layer_PV), "0/0/0/0", false) != 0 && decimal.Compare(new decimal(GlobalFile.glbProject.Layer_PV.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(GlobalFile.glbProject.Layer_PV.GR), this.nudBisGruppe.Value) <= 0)
                    {
                        bool display_ok = false;
                        if (this.m_PV > -1)
                        {
                            if (GlobalFile.glbProject.Layer_PV.PV ==this.m_PV) display_ok = true;
                        }
                        else
                            display_ok = true;
                        if (display_ok == true)
                        {
                            this.dgvEinträge.Rows.Add();
                            this.dgvEinträge[0, _row].Value = GlobalFile.glbProject.Layer_PV.GR.ToString();
                            this.dgvEinträge[1, _row].Value = GlobalFile.glbProject.Layer_PV.PV.ToString();
                            this.dgvEinträge[2, _row].Value = GlobalFile.glbProject.Layer_PV.Offset.ToString();
                            this.dgvEinträge[3, _row].Value = GlobalFile.glbProject.Layer_PV.BitAnzahl.ToString();
                            this.dgvEinträge[4, _row].Value = "-";
                            this.dgvEinträge[5, _row].Value = "-";
                            this.dgvEinträge[6, _row].Value = "-";
                            this.dgvEinträge[7, _row].Value = GlobalFile.Language.GetString("*Project_Properties_Dialog") + " " + GlobalFile.Language.GetString("*Project_Properties_Steuerwort_Layer");
                            this.dgvEinträge[8, _row].Value = GlobalFile.glbProject.Layer_PV.Name;
                            _row = checked(_row + 1);
                        }
                        
                    }

                    // Function-block parameters are listed when the project's FB setting is
                    // nonzero and the global list has entries; each item is cast to structFB
                    // inside the per-block try.
                    if (GlobalFile.glbProject.FB != 0 && GlobalFile.GLB_FB_LIST.Count > 0)
                    {
                        var _loopTo2 = checked(GlobalFile.GLB_FB_LIST.Count - 1);
                        for (int _loopFB = 0; _loopFB <= _loopTo2; _loopFB = checked(_loopFB + 1))
                        {
                            try
                            {
                                // Shared usage text for every parameter of one block, e.g. NR 4
                                // with Typ "Motor.fb" gives "FB 4 Motor".
                                string _descriptionFB = "FB " + ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).NR.ToString() + " " + System.IO.Path.GetFileNameWithoutExtension(((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Typ);
                                // In_ParameterLength bounds the loop; a length of 0 gives an upper
                                // bound of -1, so the body never runs.
                                var _loopTo3 = checked(((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).In_ParameterLength - 1);
                                for (var _loopPV = 0; _loopPV <= _loopTo3; _loopPV = checked(_loopPV + 1))
                                {
                                    PV_Struct _pv = ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).In_Parameter[_loopPV];
                                    // An input counts as used when Anzahl is positive and its
                                    // group is in range; m_PV is not applied to block parameters,
                                    // and Anzahl fills the bit-count column.
                                    if (_pv.Anzahl > 0 && decimal.Compare(new decimal(_pv.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(_pv.GR), this.nudBisGruppe.Value) <= 0)
                                    {
                                        this.dgvEinträge.Rows.Add();
                                        this.dgvEinträge[0, _row].Value = _pv.GR.ToString();
                                        this.dgvEinträge[1, _row].Value = _pv.PV.ToString();
                                        this.dgvEinträge[2, _row].Value = _pv.Offset.ToString();
                                        this.dgvEinträge[3, _row].Value = _pv.Anzahl.ToString();
                                        this.dgvEinträge[4, _row].Value = "-";
                                        this.dgvEinträge[5, _row].Value = "-";
                                        this.dgvEinträge[6, _row].Value = "-";
                                        this.dgvEinträge[7, _row].Value = _descriptionFB;
                                        // Name column: direction tag, the parameter's description,
                                        // then "   :" and the block's Description_Private.
                                        this.dgvEinträge[8, _row].Value = "IN: " + ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).In_Parameter_Description[_loopPV] + "   :" + ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Description_Private;
                                        _row = checked(_row + 1);
                                    }
                                }
                                // Outputs are handled like inputs, with "OUT: " as the tag in the
                                // name column.
                                var _loopTo4 = checked(((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Out_ParameterLength - 1);
                                for (var _loopPV = 0; _loopPV <= _loopTo4; _loopPV = checked(_loopPV + 1))
                                {
                                    PV_Struct _pv = ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Out_Parameter[_loopPV];
                                    string _name = ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Out_Parameter_Description[_loopPV];
                                    if (_pv.Anzahl > 0 && decimal.Compare(new decimal(_pv.GR), this.nudVonGruppe.Value) >= 0 & decimal.Compare(new decimal(_pv.GR), this.nudBisGruppe.Value) <= 0)
                                    {
                                        this.dgvEinträge.Rows.Add();
                                        this.dgvEinträge[0, _row].Value = _pv.GR.ToString();
                                        this.dgvEinträge[1, _row].Value = _pv.PV.ToString();
                                        this.dgvEinträge[2, _row].Value = _pv.Offset.ToString();
                                        this.dgvEinträge[3, _row].Value = _pv.Anzahl.ToString();
                                        this.dgvEinträge[4, _row].Value = "-";
                                        this.dgvEinträge[5, _row].Value = "-";
                                        this.dgvEinträge[6, _row].Value = "-";
                                        this.dgvEinträge[7, _row].Value = _descriptionFB;
                                        this.dgvEinträge[8, _row].Value = "OUT: " + ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Out_Parameter_Description[_loopPV] + "   :" + ((structFB)GlobalFile.GLB_FB_LIST[_loopFB]).Description_Private;
                                        _row = checked(_row + 1);
                                    }
                                }
                            }
                            catch (Exception _Ex)
                            {
                                // A failing block is skipped without a message; rows it added
                                // before the failure remain, and the loop continues with the next
                                // block.
                                ProjectData.SetProjectError(_Ex);
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                }

                // The count is taken before deleteSingles, which rewrites this label after
                // removing rows.
                this.lblEinträge.Text = Conversions.ToString(this.dgvEinträge.Rows.Count) + " " + GlobalFile.Language.GetString("*Einträge");
                // Rows are ordered by cDataGridViewRowComparer before colouring and duplicate
                // filtering, because both compare each row only with its direct neighbours.
                this.dgvEinträge.Sort(new cDataGridViewRowComparer());
                if (this.chkFarbe.Checked)
                    this.colorizeDGV();
                if (this.chkMehrfach.Checked)
                    this.deleteSingles();
            }
            catch (Exception _Ex)
            {
                ProjectData.SetProjectError(_Ex);
                Exception ex = _Ex;
                // Any other failure ends the build and shows the full exception text in a message
                // box.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Returns the first '/'-separated part as a number; Conversion.Val reads leading numeric
        /// text, so "12/5/0/16" gives 12 and non-numeric text gives 0. The preset array is replaced
        /// by Split's result, so a string with fewer parts throws on the missing index.
        /// </summary>
        private int GetGroup(string pv)
        {
            string[] PVs = new string[4];
            PVs = pv.Split('/');
            return checked((int)Math.Round(Conversion.Val(PVs[0])));
        }

        /// <summary>
        /// Second part of the address text; for "12/5/0/16" this is 5, the value compared with
        /// m_PV.
        /// </summary>
        private int GetPV(string pv)
        {
            string[] PVs = new string[4];
            PVs = pv.Split('/');
            return checked((int)Math.Round(Conversion.Val(PVs[1])));
        }

        /// <summary>
        /// Third part of the address text; for "12/5/0/16" this is 0.
        /// </summary>
        private int GetOffset(string pv)
        {
            string[] PVs = new string[4];
            PVs = pv.Split('/');
            return checked((int)Math.Round(Conversion.Val(PVs[2])));
        }

        /// <summary>
        /// Fourth part of the address text; for "12/5/0/16" this is 16.
        /// </summary>
        private int GetBitCount(string pv)
        {
            string[] PVs = new string[4];
            PVs = pv.Split('/');
            return checked((int)Math.Round(Conversion.Val(PVs[3])));
        }

        /// <summary>
        /// Print and export start disabled in the designer and are enabled after the first build,
        /// also when the build ended in an exception.
        /// </summary>
        private void btnQuerVerweis_Click(object sender, EventArgs e)
        {
            this.createPVCrossReference();
            this.btnPrint.Enabled = true;
            this.btnSaveASCII.Enabled = true;
        }

        private void btnSearch_Click(object sender, EventArgs e)
        {
            var grid = this.dgvEinträge;
            // frmSearch receives the grid by reference; writing it back goes through the
            // dgvEinträge setter, which detaches and reattaches the five grid handlers, so even
            // the same grid ends with each handler attached once.
            var searchForm = new frmSearch(ref grid, false);
            this.dgvEinträge = grid;
            var frmIO = searchForm;
            // Shown modeless, so the search window and this form can be used side by side.
            frmIO.Show();
        }

        /// <summary>
        /// Gives each run of rows with the same group and PV one background, switching between
        /// LightBlue and LightGreen at every change. The previous pair starts as 0/0: rows 3/1,
        /// 3/1, 4/2 become green, green, blue, while a first row of 0/0 keeps LightBlue.
        /// </summary>
        private void colorizeDGV()
        {
            byte ein = 0;
            byte pvByte = 0;
            Color farbe = Color.LightBlue;

            foreach (DataGridViewRow row in this.dgvEinträge.Rows)
            {
                // Late-bound comparison lets int cells from field rows and string cells from the
                // other sources both compare against the stored byte values.
                if (Conversions.ToBoolean(Operators.AndObject(Operators.CompareObjectEqual(row.Cells[0].Value, ein, false), Operators.CompareObjectEqual(row.Cells[1].Value, pvByte, false))))
                    row.DefaultCellStyle.BackColor = farbe;
                else
                {
                    if (farbe == Color.LightBlue)
                    {
                        farbe = Color.LightGreen;
                    }
                    else
                    {
                        farbe = Color.LightBlue;
                    }

                    row.DefaultCellStyle.BackColor = farbe;
                }

                // Remembers this row as the previous pair; Conversions.ToByte accepts only values
                // from 0 to 255.
                ein = Conversions.ToByte(row.Cells[0].Value);
                pvByte = Conversions.ToByte(row.Cells[1].Value);
            }
        }

        /// <summary>
        /// Removes every row whose group/PV pair differs from both neighbours, leaving only
        /// addresses used more than once. Rows are marked first and removed after the loop, so
        /// indexes stay valid while neighbours are read. Example: 1/1, 1/1, 2/5, 3/0, 3/0 loses
        /// only 2/5.
        /// </summary>
        private void deleteSingles()
        {
            try
            {
                var checkedRows = new List<DataGridViewRow>();
                foreach (DataGridViewRow row in this.dgvEinträge.Rows)
                {
                    // The first row has only a next neighbour and is marked when its pair differs
                    // from that row.
                    if (row.Index == 0)
                    {
                        // With a single row nothing can repeat, so the grid is cleared at once; an
                        // empty grid never enters the loop.
                        if (this.dgvEinträge.Rows.Count > 1)
                        {
                            int next_row_gruppe = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index + 1)].Cells[0].Value);
                            int next_row_pv = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index + 1)].Cells[1].Value);
                            if (Operators.ConditionalCompareObjectNotEqual(row.Cells[0].Value, next_row_gruppe, false) || Operators.ConditionalCompareObjectNotEqual(row.Cells[1].Value, next_row_pv, false))
                                checkedRows.Add(row);
                        }
                        else
                            this.dgvEinträge.Rows.Clear();
                    }
                    else if (row.Index == checked(this.dgvEinträge.Rows.Count - 1))
                    {
                        // The last row has only a previous neighbour and is marked when its pair
                        // differs from that row.
                        int previous_row_gruppe = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index - 1)].Cells[0].Value);
                        int previous_row_pv = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index - 1)].Cells[1].Value);
                        if (Operators.ConditionalCompareObjectNotEqual(row.Cells[0].Value, previous_row_gruppe, false) || Operators.ConditionalCompareObjectNotEqual(row.Cells[1].Value, previous_row_pv, false))
                            checkedRows.Add(row);
                    }
                    else
                    {
                        // A middle row is marked only when it differs from both the row before and
                        // the row after.
                        int previous_row_gruppe = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index - 1)].Cells[0].Value);
                        int previous_row_pv = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index - 1)].Cells[1].Value);
                        int next_row_gruppe = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index + 1)].Cells[0].Value);
                        int next_row_pv = Conversions.ToInteger(this.dgvEinträge.Rows[checked(row.Index + 1)].Cells[1].Value);
                        if (Operators.ConditionalCompareObjectNotEqual(row.Cells[0].Value, previous_row_gruppe, false) || Operators.ConditionalCompareObjectNotEqual(row.Cells[1].Value, previous_row_pv, false))
                        {
                            if (Operators.ConditionalCompareObjectNotEqual(row.Cells[0].Value, next_row_gruppe, false) || Operators.ConditionalCompareObjectNotEqual(row.Cells[1].Value, next_row_pv, false))
                                checkedRows.Add(row);
                        }
                    }
                }

                // Now do delete.
                if (checkedRows != null)
                {
                    if (checkedRows.Count > 0)
                    {
                        foreach (var deleteRow in checkedRows)
                        {
                            try
                            {
                                // Removal failures are ignored per row, so the remaining marked
                                // rows are still removed.
                                this.dgvEinträge.Rows.Remove(deleteRow);
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                        }

                        checkedRows.Clear();
                    }
                }
                checkedRows = null;
            }
            catch (Exception ex)
            {
                // A failure during the scan is logged and shown; no row is removed then, because
                // removal runs only after the scan completes.
                ProjectData.SetProjectError(ex);
                Exception _exception = ex;
                GlobalFile.WriteToErrorLog(_exception.ToString());
                Interaction.MsgBox(_exception.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }

            // Refreshes the count after removal, also after a failure.
            this.lblEinträge.Text = Conversions.ToString(this.dgvEinträge.Rows.Count) + " " + GlobalFile.Language.GetString("*Einträge");
        }

        /// <summary>
        /// Writes the grid twice: a text file with a header block and nine-space separators, then a
        /// CSV file with the same base name in the same folder, separated by semicolons.
        /// </summary>
        private void btnSaveASCII_Click(object sender, EventArgs e)
        {
            // The dialog proposes the project name with .txt; DefaultExt and Filter come from the
            // designer.
            this.sfdSaveASCII.FileName = GlobalFile.glbProject.Projectname + ".txt";
            if (this.sfdSaveASCII.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    string sep = "         ";
                    // A StreamWriter opened with only a path writes UTF-8 and overwrites an
                    // existing file.
                    var objWriter = new StreamWriter(this.sfdSaveASCII.FileName);
                    objWriter.WriteLine(DateTime.Now.ToString());
                    objWriter.WriteLine(GlobalFile.Language.GetString("*Project_Generell") + ": " + GlobalFile.glbProject.Projectname);
                    objWriter.WriteLine();
                    objWriter.WriteLine();
                    // Header line built from every column's HeaderText, so the translated headers
                    // appear in the file.
                    string ueber = "";
                    var _loopTo = checked(this.dgvEinträge.ColumnCount - 1);
                    for (int _col = 0; _col <= _loopTo; _col = checked(_col + 1))
                        ueber += this.dgvEinträge.Columns[_col].HeaderText + sep;
                    // Trim removes the separator spaces left after the last header.
                    objWriter.WriteLine(ueber.Trim());
                    objWriter.WriteLine();
                    var _loopTo1 = checked(this.dgvEinträge.Rows.Count - 1);
                    // Each data line concatenates the nine cells; unset cells, such as the recipe
                    // rows' name, become empty text.
                    for (int _row = 0; _row <= _loopTo1; _row = checked(_row + 1))
                        objWriter.WriteLine(this.dgvEinträge[0, _row].Value + sep + this.dgvEinträge[1, _row].Value + sep + this.dgvEinträge[2, _row].Value + sep + this.dgvEinträge[3, _row].Value + sep + this.dgvEinträge[4, _row].Value + sep + this.dgvEinträge[5, _row].Value + sep + this.dgvEinträge[6, _row].Value + sep + this.dgvEinträge[7, _row].Value + sep + this.dgvEinträge[8, _row].Value);
                    objWriter.Close();
                    objWriter = null;
                    // CSV path: same folder and base name as the chosen file with the extension
                    // changed, so a chosen "Anlage.txt" also produces "Anlage.csv", overwriting
                    // any file of that name.
                    this.sfdSaveASCII.FileName = System.IO.Path.GetDirectoryName(this.sfdSaveASCII.FileName) + @"\" + System.IO.Path.GetFileNameWithoutExtension(this.sfdSaveASCII.FileName) + ".csv";
                    objWriter = new StreamWriter(this.sfdSaveASCII.FileName);
                    ueber = "";
                    sep = ";";
                    var _loopTo2 = checked(this.dgvEinträge.ColumnCount - 1);
                    for (int _col = 0; _col <= _loopTo2; _col = checked(_col + 1))
                        ueber += this.dgvEinträge.Columns[_col].HeaderText + sep;
                    // Trim strips only whitespace, so the CSV header keeps a semicolon after its
                    // last column name; no timestamp or project line precedes it.
                    objWriter.WriteLine(ueber.Trim());
                    var _loopTo3 = checked(this.dgvEinträge.Rows.Count - 1);
                    for (int _row = 0; _row <= _loopTo3; _row = checked(_row + 1))
                        objWriter.WriteLine(this.dgvEinträge[0, _row].Value + sep + this.dgvEinträge[1, _row].Value + sep + this.dgvEinträge[2, _row].Value + sep + this.dgvEinträge[3, _row].Value + sep + this.dgvEinträge[4, _row].Value + sep + this.dgvEinträge[5, _row].Value + sep + this.dgvEinträge[6, _row].Value + sep + this.dgvEinträge[7, _row].Value + sep + this.dgvEinträge[8, _row].Value);
                    objWriter.Close();
                }
                catch (Exception ex)
                {
                    // Write failures show the exception text; a file already completed stays on
                    // disk.
                    ProjectData.SetProjectError(ex);
                    Exception _exception = ex;
                    Interaction.MsgBox(_exception.ToString(), MsgBoxStyle.OkOnly);
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// The CheckBox has already toggled when Click fires, so Checked holds the new state;
        /// unchecking sets every row's background to White.
        /// </summary>
        private void chkFarbe_Click(object sender, EventArgs e)
        {
            if (this.chkFarbe.Checked)
                this.colorizeDGV();
            else
            {
                foreach (DataGridViewRow row in this.dgvEinträge.Rows)
                    row.DefaultCellStyle.BackColor = Color.White;
            }
        }

        /// <summary>
        /// Only checking filters the grid; unchecking does not bring removed rows back, which takes
        /// a new build through btnQuerVerweis.
        /// </summary>
        private void chkMehrfach_Click(object sender, EventArgs e)
        {
            if (this.chkMehrfach.Checked)
                this.deleteSingles();
        }

        /// <summary>
        /// CurrentRow may be null when the grid is empty; gotoPVSource checks for that.
        /// </summary>
        private void btnGoTo_Click(object sender, EventArgs e)
        {
            var currentRow = this.dgvEinträge.CurrentRow;
            gotoPVSource(ref currentRow);
        }

        private void dgvEinträge_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Only a left double-click on an existing row navigates.
            if (e.Button == MouseButtons.Left && this.dgvEinträge.CurrentRow != null && this.dgvEinträge.CurrentRow.Index >= 0)
            {
                var currentRow = this.dgvEinträge.CurrentRow;
                gotoPVSource(ref currentRow);
            }
        }


        private void dgvEinträge_Click(object sender, System.EventArgs e)
        {
            // Selects the whole row of the current cell; with MultiSelect off, the selection moves
            // to that row.
            if (this.dgvEinträge.CurrentRow != null && this.dgvEinträge.CurrentRow.Index >= 0)
                this.dgvEinträge.Rows[this.dgvEinträge.CurrentCell.RowIndex].Selected = true;
        }

        private void dgvEinträge_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Jumps to where an address is used: rows with a field type open the picture from column 4
        /// and select the field from column 5, other rows open the options dialog chosen by the
        /// start of column 7. The form is then dimmed until it is clicked or the grid or btnGoTo
        /// loses focus. Errors are swallowed.
        /// </summary>
        private void gotoPVSource(ref DataGridViewRow row)
        {
            try
            {
                if (row != null)
                {
                    if (Operators.ConditionalCompareObjectNotEqual(row.Cells[6].Value, "-", false))
                    {
                        // Cells 4 and 5 hold strings such as "3"; Conversions.ToInteger turns them
                        // into picture and field numbers, and the project file name is passed
                        // along with the picture number.
                        FrmBild _frmBild = GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, Conversions.ToInteger(row.Cells[4].Value));
                        // SetFeld is called only when a picture form came back; a null result is
                        // skipped silently.
                        if (_frmBild != null)
                            _frmBild.SetFeld(Conversions.ToInteger(row.Cells[5].Value), true);
                    }

                    else
                    {
                        // Prefix match on the usage text; function-block rows and texts starting
                        // with none of the four prefixes match no case and open nothing.
                        switch (row.Cells[7].Value.ToString() ?? "")
                        {
                            case string s when s.StartsWith("Meldesystem"):
                                {

                                    // Message-system and project-properties dialogs are the
                                    // project's default form instances, while the recipe and
                                    // protocol dialogs are created here and disposed once closed.
                                    My.MyProject.Forms.frmOption_MeldeSystem.ShowDialog();
                                    break;
                                }

                            case string s when s.StartsWith("Rezeptur"):
                                {
                                    var _frmMeldSystem = new frmOption_Recipe();
                                    _frmMeldSystem.ShowDialog();
                                    _frmMeldSystem.Dispose();
                                    break;
                                }

                            case string s when s.StartsWith("Protokollierung"):
                                {
                                    var _frmMeldSystem = new frmOption_Protokoll();
                                    _frmMeldSystem.ShowDialog();
                                    _frmMeldSystem.Dispose();
                                    break;
                                }

                            case string s when s.StartsWith("Projekteigenschaften"):
                                {
                                    My.MyProject.Forms.frmProjektEigenschaften.ShowDialog();
                                    break;
                                }
                        }
                    }

                    // Dimming happens for every non-null row, also when no dialog matched.
                    this.Opacity = 0.5d;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        // Handles dgvEinträge.ColumnHeaderMouseClick
        private void dgvEinträge_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // All columns are declared NotSortable in the designer, so every sort comes from this
            // handler.
            try
            {
                switch (e.ColumnIndex)
                {
                    // Group and PV headers restore the order of the build, using the same
                    // cDataGridViewRowComparer.
                    case 0:
                    case 1:
                        {
                            this.dgvEinträge.Sort(new cDataGridViewRowComparer());
                            break;
                        }

                    // Offset and bit-count headers leave the order unchanged.
                    case 2:
                    case 3:
                        {
                            break;
                        }

                    // Picture and field headers sort with cDataGridViewRowComparer_String, which
                    // receives the clicked column index.
                    case 4:
                    case 5:
                        {
                            this.dgvEinträge.Sort(new cDataGridViewRowComparer_String(e.ColumnIndex));
                            break;
                        }

                    default:
                        {
                            // Other columns toggle: the first click sorts ascending and remembers
                            // the column, a second click on it sorts descending and forgets it, so
                            // a third is ascending again; another column always starts ascending.
                            // Row colours travel with their rows.
                            if (this.sortColumn == e.ColumnIndex)
                            {
                                this.dgvEinträge.Sort(this.dgvEinträge.Columns[e.ColumnIndex], System.ComponentModel.ListSortDirection.Descending);
                                this.sortColumn = -1;
                            }
                            else
                            {
                                this.dgvEinträge.Sort(this.dgvEinträge.Columns[e.ColumnIndex], System.ComponentModel.ListSortDirection.Ascending);
                                this.sortColumn = e.ColumnIndex;
                            }

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Leaving the grid undoes the dimming set by gotoPVSource.
        /// </summary>
        private void dgvEinträge_LostFocus(object sender, System.EventArgs e)
        {
            this.Opacity = 1d;
        }

        /// <summary>
        /// Leaving btnGoTo also undoes the dimming, covering navigation started by the button.
        /// </summary>
        private void btnGoTo_LostFocus(object sender, System.EventArgs e)
        {
            this.Opacity = 1d;
        }

        /// <summary>
        /// Asks for a printer first; on OK its settings go to Document and Print runs BeginPrint,
        /// the PrintPage calls and EndPrint in turn; cancelling returns without printing.
        /// </summary>
        private void btnPrint_Click(object sender, System.EventArgs e)
        {
            try
            {
                // This PrinterSettings is replaced by the dialog's settings before it is used.
                var ps = new PrinterSettings();
                var objPrintDialog = new PrintDialog();
                if (objPrintDialog.ShowDialog() != DialogResult.OK)
                {
                    objPrintDialog.Dispose();
                    return;
                }
                // The dialog's settings are taken before it is disposed.
                ps = objPrintDialog.PrinterSettings;
                objPrintDialog.Dispose();
                objPrintDialog = null;
                this.Document.PrinterSettings = ps;
                this.Document.Print();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception _exception = ex;
                GlobalFile.WriteToErrorLog(_exception.ToString());
                Interaction.MsgBox(_exception.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Page count rounded up: 105 rows with 52 per page give 105 / 52 = 2 with remainder 1, so
        /// 3 pages. StartEintrag is not touched here; EndPrint resets it.
        /// </summary>
        private void Document_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            this.CurrentPage = 0;
            this.MaximalSeiten = 0;
            this.MaximalSeiten = this.dgvEinträge.Rows.Count / this.ZeilenJeSeite;
            if (this.dgvEinträge.Rows.Count % this.ZeilenJeSeite != 0)
                this.MaximalSeiten = checked(this.MaximalSeiten + 1);
        }

        private void Document_EndPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            // Resets the resume index so the next print job starts again at row 0.
            this.StartEintrag = 0;
        }

        /// <summary>
        /// Draws one page: header and footer lines, column headings, then grid rows from
        /// StartEintrag until the page's row counter reaches ZeilenJeSeite, in which case
        /// HasMorePages requests another call. Failures are logged and shown.
        /// </summary>
        private void Document_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            try
            {
                this.CurrentPage = checked(this.CurrentPage + 1);
                // HasMorePages stays false unless the row loop stops early.
                e.HasMorePages = false;
                int Zeile = 0;
                int Gruppe = 0;
                int PV_Print = 0;
                // Pixel-sized fonts: 10 for all printed text, 12 only to derive the line height
                // Kopf_Höhe.
                var Schrift = new Font(FontFamily.GenericSansSerif, 10f, FontStyle.Regular, GraphicsUnit.Pixel);
                var Schrift2 = new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel);

                // All positions below are relative to the page's margin rectangle.
                float Seitenanfang_x = e.MarginBounds.Left;
                float Seitenanfang_y = e.MarginBounds.Top;
                float Seitenende_x = e.MarginBounds.Right;
                float Seitenende_y = e.MarginBounds.Bottom;
                float Seitenbreite = e.MarginBounds.Width;
                float SeitenHöhe = e.MarginBounds.Height;
                float y_Print = 0;
                // Zum Zeichnen des Kopfes
                var Kopf_Höhe = (int)Math.Round(Schrift2.GetHeight(e.Graphics));

                // Zeichnet Kopf des Ausdrucks
                var brush = Brushes.Black;
                var Kopfstift = new Pen(Color.Black);
                Kopfstift.DashStyle = DashStyle.Dot;
                Kopfstift.Width = 1;

                // Top line: project name and form title at the left, a fixed label right-aligned,
                // and a dotted rule 13 units below the top margin.
                e.Graphics.DrawString(GlobalFile.Language.GetString("*Project_Generell") + ":  " + GlobalFile.glbProject.Projectname + " - " + this.Text, Schrift, Brushes.Black, Seitenanfang_x, Seitenanfang_y, new StringFormat());
                ModPrintHelper.rightText(e.Graphics, "LanneTec Win32", Schrift, brush, new Rectangle((int)Math.Round((double)Seitenanfang_x), (int)Math.Round((double)Seitenanfang_y), (int)Math.Round((double)Seitenbreite), 11));
                e.Graphics.DrawLine(Kopfstift, Seitenanfang_x, Seitenanfang_y + 13f, Seitenende_x, Seitenanfang_y + 13f);
                // Bottom line: date at the left, page number as CurrentPage/MaximalSeiten at the
                // right, with a dotted rule 13 units above the bottom margin.
                e.Graphics.DrawString(DateTime.Now.ToShortDateString(), Schrift, Brushes.Black, Seitenanfang_x, Seitenende_y - 10f, new StringFormat());  // aktuelles Datum / aktuelle Zeit
                ModPrintHelper.rightText(e.Graphics, CurrentPage.ToString() + "/" + this.MaximalSeiten.ToString(), Schrift, brush, new Rectangle((int)Math.Round((double)Seitenanfang_x), (int)Math.Round((double)Seitenende_y - 11d), (int)Math.Round((double)Seitenbreite), 11)); // Seitennummer
                e.Graphics.DrawLine(Kopfstift, Seitenanfang_x, Seitenende_y - 13f, Seitenende_x, Seitenende_y - 13f);

                // Zeichnet Überschriften
                y_Print = (float)(Seitenanfang_y + checked(3 * Kopf_Höhe) * 1.2d);
                // X offsets of the nine printed columns from the left margin, one per grid column,
                // the last starting at 470; headings sit 3 * Kopf_Höhe * 1.2 below the top margin,
                // e.g. 50.4 for a line height of 14.
                int[] Spaltenstart = new int[] { 0, 30, 60, 100, 130, 165, 205, 320, 470 };
                var gray_cell = new SolidBrush(Color.FromArgb(200, 200, 200));
                var gray_cell_2 = new SolidBrush(Color.LightGray);
                int i = 0;
                do
                {
                    if (this.chkFarbe.Checked)
                    {
                        // Each fill runs from the column start to the right margin and the next
                        // column's fill covers the rest, so the alternating shades appear as
                        // column stripes.
                        if (i % 2 == 0 )
                            e.Graphics.FillRectangle(gray_cell, Seitenanfang_x + Spaltenstart[i], y_Print, Seitenbreite - Spaltenstart[i], Kopf_Höhe);
                        else
                            e.Graphics.FillRectangle(gray_cell_2, Seitenanfang_x + Spaltenstart[i], y_Print, Seitenbreite - Spaltenstart[i], Kopf_Höhe);
                    }

                    // Columns 0 to 7 are as wide as the gap to the next start, e.g. column 7 gets
                    // 470 - 320 = 150; column 8 takes the remaining width.
                    if (i < 8)
                        ModPrintHelper.centerText(e.Graphics, this.dgvEinträge.Columns[i].HeaderText, Schrift, brush, new Rectangle((int)Math.Round((double)(Seitenanfang_x + Spaltenstart[i])), (int)Math.Round((double)y_Print), Spaltenstart[checked(i + 1)] - Spaltenstart[i], Kopf_Höhe));
                    else
                        ModPrintHelper.centerText(e.Graphics, this.dgvEinträge.Columns[i].HeaderText, Schrift, brush, new Rectangle((int)Math.Round((double)(Seitenanfang_x + Spaltenstart[i])), (int)Math.Round((double)y_Print), (int)Math.Round((double)(Seitenbreite - Spaltenstart[i])), Kopf_Höhe));
                    i = checked(i + 1);
                }
                while (i <= 8);
                gray_cell.Dispose();
                gray_cell_2.Dispose();
                gray_cell = null;
                gray_cell_2 = null;

                // Zeichnet Körper
                var light_blue = new SolidBrush(Color.LightBlue);
                var light_blue2 = new SolidBrush(Color.FromArgb(183, 226, 240));
                var light_green = new SolidBrush(Color.LightGreen);
                var light_green2 = new SolidBrush(Color.FromArgb(164, 255, 164));
                // Starts at StartEintrag, so each page continues where the previous one stopped.
                for (int _row = this.StartEintrag; _row <= checked(this.dgvEinträge.Rows.Count - 1); _row = checked(_row + 1))
                {
                    // Zeile is raised before the check; the row that makes it reach ZeilenJeSeite
                    // is not drawn and waits for the next page.
                    Zeile = checked(Zeile + 1);
                    if (Zeile >= this.ZeilenJeSeite)
                    {
                        e.HasMorePages = true;
                        break;
                    }

                    // Row y is (3 + Zeile) line heights times 1.2 below the top, so the first row,
                    // Zeile 1, sits one line below the headings.
                    y_Print = (float)(Seitenanfang_y + checked((3 + Zeile) * Kopf_Höhe) * 1.2d);
                    if (!this.chkFarbe.Checked)
                    {
                        // Without colour, a dotted rule is drawn above each row whose group/PV
                        // differs from the last printed one; Gruppe and PV_Print start at 0 on
                        // each page, so a page's first row gets a rule unless it is 0/0.
                        if (Operators.ConditionalCompareObjectNotEqual(this.dgvEinträge[0, _row].Value, Gruppe, false) || Operators.ConditionalCompareObjectNotEqual(this.dgvEinträge[1, _row].Value, PV_Print, false))
                        {
                            Gruppe = Conversions.ToInteger(this.dgvEinträge[0, _row].Value);
                            PV_Print = Conversions.ToInteger(this.dgvEinträge[1, _row].Value);
                            e.Graphics.DrawLine(Kopfstift, Seitenanfang_x, y_Print - 1f, Seitenende_x, y_Print - 1f);
                        }
                    }

                    int i2 = 0;
                    do
                    {
                        if (this.chkFarbe.Checked)
                        {
                            // Zeichnet Hintergrund
                            var dgv_color = this.dgvEinträge.Rows[_row].DefaultCellStyle.BackColor;
                            // Background follows the colour colorizeDGV gave the grid row, in two
                            // shades alternating by column; rows of any other colour get no fill.
                            if (dgv_color == Color.LightBlue) 
                            {
                                if (i2 % 2 == 0 )
                                    e.Graphics.FillRectangle(light_blue, Seitenanfang_x + Spaltenstart[i2], y_Print, Seitenbreite - Spaltenstart[i2], Kopf_Höhe);
                                else
                                    e.Graphics.FillRectangle(light_blue2, Seitenanfang_x + Spaltenstart[i2], y_Print, Seitenbreite - Spaltenstart[i2], Kopf_Höhe);
                            }
                            else if (dgv_color == Color.LightGreen)
                            {
                                if (i2 % 2 == 0 )
                                    e.Graphics.FillRectangle(light_green, Seitenanfang_x + Spaltenstart[i2], y_Print, Seitenbreite - Spaltenstart[i2], Kopf_Höhe);
                                else
                                    e.Graphics.FillRectangle(light_green2, Seitenanfang_x + Spaltenstart[i2], y_Print, Seitenbreite - Spaltenstart[i2], Kopf_Höhe);
                            }
                        }

                        // Cell widths follow the same rule as the headings.
                        if (i2 < 8)
                        {
                            ModPrintHelper.rightText(e.Graphics, Conversions.ToString(this.dgvEinträge[i2, _row].Value), Schrift, brush, new Rectangle((int)Math.Round((double)(Seitenanfang_x + Spaltenstart[i2])), (int)Math.Round((double)y_Print), Spaltenstart[checked(i2 + 1)] - Spaltenstart[i2], Kopf_Höhe));
                        }
                        else
                        {
                            ModPrintHelper.rightText(e.Graphics, Conversions.ToString(this.dgvEinträge[i2, _row].Value), Schrift, brush, new Rectangle((int)Math.Round((double)(Seitenanfang_x + Spaltenstart[i2])), (int)Math.Round((double)y_Print), (int)Math.Round((double)(Seitenbreite - Spaltenstart[i2])), Kopf_Höhe));
                        }

                        i2 = checked(i2 + 1);
                    }
                    while (i2 <= 8);
                    // Advanced after each drawn row, so when the loop breaks it already points at
                    // the first row not yet printed.
                    this.StartEintrag = checked(_row + 1);
                }
                // Brushes are created and disposed on every page.
                light_blue.Dispose();
                light_blue2.Dispose();
                light_green.Dispose();
                light_green2.Dispose();
                light_blue = null;
                light_blue2 = null;
                light_green = null;
                light_green2 = null;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception _exception = ex;
                GlobalFile.WriteToErrorLog(_exception.ToString());
                Interaction.MsgBox(_exception.ToString(), MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Selects the first three characters of the spin box text when it gains focus, enough for
        /// the three-digit maximum of 255, so typing replaces the value.
        /// </summary>
        private void NumericUpDown_GotFocus(object sender, System.EventArgs e)
        {
            if (sender is NumericUpDown)
            {
                var objNum = (NumericUpDown)sender;
                try
                {
                    objNum.Select(0, 3);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }

                objNum = null;
            }
        }
    }
}
