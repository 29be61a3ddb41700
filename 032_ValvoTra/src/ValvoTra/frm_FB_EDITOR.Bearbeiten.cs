/*
 * Editing logic for the function-block editor form: it deletes, cuts, copies, pastes and renumbers
 * entries in the shared list GlobalFile.GLB_FB_LIST. The block on screen is held in glbFB, and
 * FB_ClipBoard is the copy buffer. After each change the code redraws glbFB, refills dgv_FB_List
 * and highlights the affected number. Edits in the controls reach the list in two steps:
 * Save_Controls_into_glbFB first, then Insert_glbFB_in_FB_LIST. SaveChangeflag drives the Save
 * button, and WurdeGeändertFlag decides whether Cancel asks before closing. Grid column widths and
 * the splitter position are stored in VSettings.xml under SysPath.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frm_FB_EDITOR : Form
    {

        /// <summary>
        /// Returns true when the text holds at least three "/" characters. InStr is 1-based,
        /// returns 0 when nothing is found, and each search starts just after the previous hit.
        /// "0/0/0/0" gives true, while "1/2" stops at the second search and gives false.
        /// </summary>
        private bool IsPVADR(string Instring)
        {
            int Position = Strings.InStr(1, Instring, "/", CompareMethod.Binary);
            if (Position > 0)
            {
                Position = Strings.InStr(Position + 1, Instring, "/", CompareMethod.Binary);
                if (Position > 0)
                {
                    Position = Strings.InStr(Position + 1, Instring, "/", CompareMethod.Binary);                  
                    if (Position > 0)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        // Liefert die nächste noch nicht belegte Nummer zurück: Höchste Nummer +1
        public int getNewNumber()
        {
            try
            {
                // Starting at 0 means an empty list yields 1. Numbers 3, 7 and 5 yield 8, and gaps
                // below the maximum are never reused.
                int Level = 0;
                foreach (structFB actFB in GlobalFile.GLB_FB_LIST)
                {
                    if (actFB.NR > Level)
                        Level = actFB.NR;
                }
                Level = Level + 1;
                return Level;
            }
            catch (Exception ex)
            {
                // -1 signals failure to the caller; FB_Paste replaces it with a fixed number.
                return -1;
            }
        }

        /// <summary>
        /// The setter keeps FB_ChangedFlag and the Save toolbar button's Enabled state in step, so
        /// set this property rather than the field.
        /// </summary>
        public bool SaveChangeflag
        {
            get
            {
                return FB_ChangedFlag;
            }
            set
            {
                FB_ChangedFlag = value;
                SAVEToolStripButton.Enabled = value;
            }
        }

        public void FB_Delete()
        {
            // An NR below 1 means no real block is shown, for example the NR 0 placeholder left
            // after the last block is deleted, so there is nothing to remove.
            if (glbFB.NR < 1)
                return;
            
            string msg;
            msg = "";
            // The confirmation text shows the description, the private description in quotes, then
            // the number and type.
            msg = glbFB.Description + "\r\n\r\n\"" + glbFB.Description_Private + "\"\r\n\r\nNr. " + glbFB.NR.ToString() + " , " + glbFB.Typ;
            if (Interaction.MsgBox(msg, MsgBoxStyle.YesNo | MsgBoxStyle.Information, GlobalFile.Language.GetString("*FB_Manager_Delete")) == MsgBoxResult.Yes)
            {
                int neuefbnr = 0;
                structFB Dmyfb = new structFB();
                if (GlobalFile.GLB_FB_LIST.Count > 0)
                {
                    foreach (structFB actFB in GlobalFile.GLB_FB_LIST)
                    {
                        if (actFB.NR == glbFB.NR)
                        {
                            // The deleted block is first copied into FB_ClipBoard, so a later
                            // paste brings it back under a new number. This gives the cut button
                            // its meaning.
                            FB_Copy(ref glbFB, ref FB_ClipBoard);
                            // Removing inside the foreach is only safe because the loop breaks at
                            // once, before the enumerator moves on.
                            GlobalFile.GLB_FB_LIST.Remove( actFB);
                            break;
                        }
                        else
                            neuefbnr = actFB.NR;
                    }
                }
                if ( GlobalFile.GLB_FB_LIST.Count > 0)
                {
                    // After the removal the first entry in the list becomes the current block,
                    // found again by its NR.
                    Dmyfb.NR = ((structFB) GlobalFile.GLB_FB_LIST[0]).NR;
                    foreach (structFB actFB in GlobalFile.GLB_FB_LIST)
                    {
                        if (actFB.NR == Dmyfb.NR)
                        {
                            glbFB = actFB;
                            FB_Draw(glbFB);
                            Fill_dgv_FB_List("");
                            neuefbnr = actFB.NR;
                            break;
                        }
                    }
                }
                else
                {
                    // With the list empty, an empty structFB with NR 0 becomes glbFB, so the
                    // editor shows no block and further deletes return early.
                    Dmyfb.NR = 0;
                    glbFB = Dmyfb;
                    Fill_dgv_FB_List("");
                    FB_Draw(glbFB);
                }
                // The number is formatted with two digits, so 3 is highlighted as "03" and 12 as
                // "12".
                HighLightListView(Strings.Format(neuefbnr, "00"));
                dgv_FB_List.Focus();
                // Marks the editor as changed and enables the Save button.
                SaveChangeflag = true;
            }
        }

        private void NeuAnlegenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Creating a block is handled entirely by FB_Neu.
            FB_Neu();
        }

        private void LöschenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Same path as the cut button: the block goes to FB_ClipBoard before it is removed.
            FB_Delete();
        }

        private void SpeichernToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Writes the function-block list to the project through GlobalFile, independent of the
            // change flag.
            GlobalFile.Save_FB_XML_to_Project();
        }


        public frm_FB_EDITOR()
        {

            // Event handlers are attached before InitializeComponent, so they are in place when
            // the form loads.
            ResizeEnd += new System.EventHandler(frm_FB_EDITOR_ResizeEnd);
            FormClosed += new System.Windows.Forms.FormClosedEventHandler(frm_FB_EDITOR_FormClosed);
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(frm_FB_EDITOR_FormClosing);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(frm_FB_EDITOR_HelpRequested);
            Load += new System.EventHandler(frm_FB_EDITOR_Load);
            FB_ChangedFlag = false;
            // -1 in Temp_FBNR, NewRowIndex and nRowIndex means no block or row is chosen yet, and
            // "ALL" is the starting category.
            Temp_FBNR = -1;
            LastKategorie = "ALL";
            DoNoActualizeTreeview = false;
            NewRowIndex = -1;
            nRowIndex = -1;
            DragDropDran = 0;
            InitializeComponent();
        }

        private void FB_PrivateDescription_GotFocus(System.Object sender, EventArgs e)
        {
            // Remembers the control so a later click on the already shown block can return focus
            // to it.
            LastControl = sender;
        }
        private void FB_PrivateDescription_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            LastControl = sender;
            // Each keystroke pushes glbFB into the list and marks the window as changed for the
            // Cancel prompt.
            Insert_glbFB_in_FB_LIST();
            WurdeGeändertFlag = true;
            // Enter, compared as a carriage return, ends the edit. Focus moves to the drawing
            // panel and the project tree is asked to refresh its names.
            if (Operators.CompareString(Conversions.ToString(e.KeyChar), "\r", false) == 0)
            {
                SplitContainer1.Panel2.Focus();

                if (GlobalFile.frm_ProjectTreeview0 !=null)
                {
                    GlobalFile.frm_ProjectTreeview0.ChangeName_in_Structure("", "");
                    GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
                }
            }
        }

        private void FB_PrivateDescription_LostFocus(System.Object sender, EventArgs e)
        {
            try
            {
                LastControl = sender;
                // Controls are copied into glbFB before glbFB is stored in the list. Reversing
                // these calls would store the old values. Any exception is ignored, so losing
                // focus never shows an error.
                Save_Controls_into_glbFB();
                Insert_glbFB_in_FB_LIST();
            }
            catch (Exception ex)
            {
            }
        }

        private void AusschneidenToolStripButton_Click(object sender, EventArgs e)
        {
            // Cut: FB_Delete copies the block into FB_ClipBoard, then removes it.
            FB_Delete();
        }

        private void ToolStripTextBox_VDF_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            // Only marks the change. The text itself is stored when the box loses focus.
            WurdeGeändertFlag = true;
        }
        private void ToolStripTextBox_VDF_LostFocus(object sender, EventArgs e)
        {
            // Same two-step store as the private description: controls into glbFB, then glbFB into
            // the list.
            Save_Controls_into_glbFB();
            Insert_glbFB_in_FB_LIST();
        }

        private void ToolStripButton_VDF_Click(object sender, System.EventArgs e)
        {
            try
            {
                PVADR myPV = new PVADR();
                try
                {
                    // If the text does not parse, the freshly created default PVADR is kept and
                    // offered in the dialog.
                    myPV = GlobalFile.MakePVFromString(ToolStripTextBox_VDF.Text);
                }
                catch (Exception ex)
                {
                }
                // The trigger variable is always a single bit, and the restrictions allow any
                // offset notation but only bit counts of 0 or 1.
                myPV.BitAnzahl = 1;     // BitAnzahl auf 1 setzen
                BitCountMode bcm = BitCountMode.ZeroAndOneOnly;
                PVRestrictions PVR = new PVRestrictions(OffsetMode.free, bcm); //PVR = Alle Schreibweisen sind zul. 
                frmVDFGruppe myFrm = new frmVDFGruppe(PVR, 1);
                myFrm.ActualPV = myPV; // Vorbelegung mit dem aktuellen Wert initalisieren
                string VDFVerlinkung = "";
                // Cancelling the dialog leaves the text box and glbFB unchanged. On OK the chosen
                // address is turned back into a string and stored.
                if (myFrm.ShowDialog() == DialogResult.OK)
                {
                    WurdeGeändertFlag = true;
                    VDFVerlinkung = GlobalFile.MakeStringFromPV(myFrm.ActualPV);
                    ToolStripTextBox_VDF.Text = VDFVerlinkung;
                    Save_Controls_into_glbFB();
                    Insert_glbFB_in_FB_LIST();
                }
            }
            catch (Exception ex)
            {
            }
        }
               private void BedingungToolStripCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (BedingungToolStripCombo.SelectedIndex >= 0)
                {
                    string strBedingung = "";
                    strBedingung = Conversions.ToString(BedingungToolStripCombo.Items[BedingungToolStripCombo.SelectedIndex]);
                    // The selected text is mapped to a trigger index. Indices 2, 15, 36 and 37
                    // need a process-variable address, so only they show the address box, button
                    // and label.
                    int Tri = GetTriggerIndexforString(strBedingung);
                    switch (Tri)
                    {
                        case 2:
                        case 15:
                        case 36:
                        case 37:
                            {
                                // A null or empty condition is set to "0/0/0/0", so the box never
                                // shows an empty address.
                                if (glbFB.Trigger_Bedingung == null)
                                {
                                    glbFB.Trigger_Bedingung = "";
                                }
                                if (Strings.Len(glbFB.Trigger_Bedingung) < 1)
                                {
                                    glbFB.Trigger_Bedingung = "0/0/0/0";
                                }

                                ToolStripTextBox_VDF.Text = glbFB.Trigger_Bedingung;
                                ToolStripTextBox_VDF.Visible = true;
                        ToolStripButton_VDF.Visible = true;
                        ToolStrip_VDF_gleich_eins.Visible = true;
                                // The label shows " = 1" for index 2, "0 -> 1" for 36 and "1 -> 0"
                                // for 37. Index 15 has no case, so the label keeps its previous
                                // text.
                                switch (Tri)
                                {
                                    case 2:
                                        {
                                            ToolStrip_VDF_gleich_eins.Text = " = 1";
                                            break;
                                        }

                                    case 36:
                                        {
                                            ToolStrip_VDF_gleich_eins.Text = "0 -> 1";
                                            break;
                                        }

                                    case 37:
                                        {
                                            ToolStrip_VDF_gleich_eins.Text = "1 -> 0";
                                            break;
                                        }
                                }

                                break;
                            }

                        default:
                            {

                                // All other triggers hide the address controls. The stored
                                // Trigger_Bedingung is left untouched.
                                ToolStripTextBox_VDF.Visible = false;
                                ToolStripButton_VDF.Visible = false;
                                ToolStrip_VDF_gleich_eins.Visible = false;
                                break;
                            }
                    }

                    // Every selection, shown or hidden address, is written into glbFB and the
                    // list.
                    Save_Controls_into_glbFB();
                    Insert_glbFB_in_FB_LIST();
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void KopierenToolStripButton_Click(object sender, EventArgs e)
        {
            // Copy duplicates the current block at once: it fills FB_ClipBoard, then pastes under
            // the next free number. The clipboard keeps this copy afterwards.
            FB_Copy(ref glbFB, ref FB_ClipBoard);
            FB_Paste();
        }

        private void EinfügenToolStripButton_Click(object sender, EventArgs e)
        {
            FB_Paste();
        }

        private void ZuordnenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FB_Neu();
        }

        private void ZuordnungAufhebenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FB_Delete();
        }

        private void FBHelpMainToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 7530 is the help topic shared by the main help menu entry and the help toolbar
            // button.
            GlobalFile.CallHelp(this.ParentForm, 7530);
        }

        private void SplitContainer1_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            string PDFFile = "";
            // A null type opens the help file with an empty topic.
            if (glbFB.Typ == null)
            {
            }
            else
            {
                PDFFile = glbFB.Typ;
                if (PDFFile == null)
                    PDFFile = "";
                string Stri = ".FB";
                // The topic is the type without ".FB", so a type of "Mix.FB" opens topic "Mix".
                PDFFile = PDFFile.Replace(Stri, "");
            }
            GlobalFile.ShowPDF(GlobalFile.GetHelpFile(), PDFFile);
        }

        private void FBHelpFBDetailToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Opens the help file without a topic.
            GlobalFile.ShowPDF(GlobalFile.GetHelpFile(), "");
        }

        private void FBClosewindowToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Close();
        }


        /// <summary>
        /// Selects the block of the grid's current row. OhneHighlighten set to true skips
        /// re-highlighting after the switch. Rows in edit mode are ignored.
        /// </summary>
        private void dgv_FB_List_CLICK(bool OhneHighlighten=false)
        {
            DataGridView listView1 = dgv_FB_List;
            try
            {
                if (listView1.CurrentCell != null)
                {
                    if (listView1.CurrentCell.IsInEditMode == false)
                    {

                        // Zeile holds the column index of FB_Nr1, which is used to read the number
                        // from the current row.
                        int Zeile = listView1.Columns["FB_Nr1"].Index;

                        // Val reads the leading number, giving 0 for non-numeric text, so such
                        // rows are skipped. The checked cast throws on values beyond int, and the
                        // outer catch reports it in a message box.
                        int i = checked((int)Math.Round(Conversion.Val(listView1[Zeile, listView1.CurrentRow.Index].Value)));
                        if (i > 0)
                        {
                            // Clicking the block already shown does not redraw it. Focus goes back
                            // to the last edited control, the tree marks the block unless
                            // DoNoActualizeTreeview is set, and the method returns before
                            // Activate.
                            if (glbFB.NR == i)
                            {
                                try
                                {
                                    if (LastControl != null)
                                    {
                                        if (LastControl is Control)
                                        {
                                            ((Control)LastControl).Focus();
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                }
                                if (DoNoActualizeTreeview==false && GlobalFile.frm_ProjectTreeview0 != null)
                                {
                                    GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry_FB(i);
                                }
                                return;
                            }
                            else if (GlobalFile.fb_Types_List.Count > 0)
                            {
                                // The list is searched only when GlobalFile.fb_Types_List has
                                // entries. Otherwise the click changes nothing but activates the
                                // form.
                                foreach (structFB actFB in GlobalFile.GLB_FB_LIST)
                                {
                                    if (actFB.NR == i)
                                    {
                                        glbFB = actFB;
                                        FB_Draw(glbFB);
                                        if (OhneHighlighten == false)
                                            HighLightListView(Strings.Format(i, "00"));
                                        break;
                                    }
                                }
                            }
                        }
                        // Brings the editor to the front after a switch or an ignored click.
                        Activate();
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("ERROR dgv_FB_list_CLICK:\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        private void NeuToolStripButton_Click(object sender, EventArgs e)
        {
            FB_Neu();
        }

        private void SaveCellWidths()
        {
            string configPath;
            // SysPath may or may not end in a separator, so a backslash is added only when it is
            // missing. LoadCellWidths reaches the same file through Path.Combine.
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                configPath = GlobalFile.SysPath + "VSettings.xml";
            }
            else
            {
                configPath = GlobalFile.SysPath + @"\VSettings.xml";
            }
            XmlDocument xDoc = new XmlDocument();
            // With no resolver, external DTDs and entities referenced in the file are not fetched
            // during Load.
            xDoc.XmlResolver = null;
            XmlNode xNod = null;
            XmlNode xNod1 = null;
            try
            {
                if (File.Exists(configPath))
                {
                    xDoc.Load(configPath);
                    XmlNode root = xDoc["ValvoTra_Settings"];
                    if (root != null)
                    {
                        xNod = root["FB_Settings"];
                        if (xNod == null)
                        {
                            xNod = root.AppendChild(xDoc.CreateElement("FB_Settings"));
                        }
                    }
                }
                else
                {
                    XmlNode root = xDoc.AppendChild(xDoc.CreateElement("ValvoTra_Settings"));
                    xNod = root.AppendChild(xDoc.CreateElement("FB_Settings"));
                }
                // One child element per grid column, named after the column, holds its width in
                // pixels. A further element named after SplitContainer1 holds the splitter
                // distance.
                foreach (DataGridViewColumn Spalte in dgv_FB_List.Columns)
                {
                    xNod1 = xNod[Spalte.Name];
                    if (xNod1 == null)
                    {
                        xNod1 = xNod.AppendChild(xDoc.CreateElement(Spalte.Name));
                    }
                    xNod1.InnerText = Spalte.Width.ToString();
                }
                xNod1 = xNod[SplitContainer1.Name];
                if (xNod1 == null)
                {
                    xNod1 = xNod.AppendChild(xDoc.CreateElement(SplitContainer1.Name));
                }
                xNod1.InnerText = SplitContainer1.SplitterDistance.ToString();


                // An existing file is loaded and changed in place, so other settings under
                // ValvoTra_Settings are kept. A missing file is created with both elements.
                xDoc.Save(configPath);
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        private void LoadCellWidths()
        {
            // The file and its elements are optional. Anything missing leaves the designer
            // defaults in place.
            string configPath = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
            try
            {
                if (File.Exists(configPath))
                {
                    XmlDocument xDoc = new XmlDocument();
                    xDoc.XmlResolver = null;
                    xDoc.Load(configPath);
                    XmlNode root = xDoc["ValvoTra_Settings"];
                    if (root != null)
                    {
                        if (root["FB_Settings"] != null)
                        {
                            XmlNode xNod1 = root["FB_Settings"];
                            foreach (DataGridViewColumn Spalte in dgv_FB_List.Columns)
                            {
                                if (xNod1[Spalte.Name] != null)
                                {
                                    // Val turns unreadable text into 0, so a corrupted entry
                                    // yields a zero-width column rather than an exception.
                                    dgv_FB_List.Columns[Spalte.Name].Width = (int)Math.Round(Conversion.Val(xNod1[Spalte.Name].InnerText));

                                }
                            }
                            if (xNod1[SplitContainer1.Name] != null)
                            {
                                int v;
                                // The stored distance is used only if it parses and leaves both
                                // panels at least their minimum size. With Width 800 and
                                // Panel2MinSize 25, values from Panel1MinSize up to 775 are
                                // accepted.
                                if (int.TryParse(xNod1[SplitContainer1.Name].InnerText, out v) && v >= SplitContainer1.Panel1MinSize && v <= (SplitContainer1.Width-SplitContainer1.Panel2MinSize))
                                {
                                    SplitContainer1.SplitterDistance = v;

                                }
                            }
                        }
                        

                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                // Load errors are only logged, with no message box, so a bad settings file never
                // blocks opening the editor.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }



        private void FBManagerCopyToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            FB_Copy(ref glbFB, ref FB_ClipBoard);
            FB_Paste();
        }

        /// <summary>
        /// Copies a block field by field. The parameter arrays are newly allocated with the lengths
        /// from In_ParameterLength and Out_ParameterLength, then filled element by element, so the
        /// destination never shares array objects with the source. A length larger than a source
        /// array raises an exception, which is reported in a message box.
        /// </summary>
        private void FB_Copy(ref structFB SourceFB, ref structFB DestinationFB)
        {
            try
            {
                DestinationFB.Copyright = SourceFB.Copyright;
                DestinationFB.DateCreated = SourceFB.DateCreated;
                DestinationFB.Description = SourceFB.Description;
                DestinationFB.Description_Private = SourceFB.Description_Private;
                DestinationFB.Enabled = SourceFB.Enabled;
                DestinationFB.Filename = SourceFB.Filename;
                DestinationFB.In_ParameterLength = SourceFB.In_ParameterLength;
                DestinationFB.In_Parameter = new PV_Struct[SourceFB.In_ParameterLength];
                DestinationFB.In_Parameter_Description = new string[SourceFB.In_ParameterLength];
                DestinationFB.In_Parameter_Optional = new int[SourceFB.In_ParameterLength];
                DestinationFB.In_Parameter_Type = new string[SourceFB.In_ParameterLength];

                int i = 0;
                int endi = SourceFB.In_ParameterLength - 1;
                for (i = 0; i <= endi; i++)
                {
                    DestinationFB.In_Parameter[i] = SourceFB.In_Parameter[i];
                    DestinationFB.In_Parameter_Description[i] = SourceFB.In_Parameter_Description[i];
                    DestinationFB.In_Parameter_Optional[i] = SourceFB.In_Parameter_Optional[i];
                    DestinationFB.In_Parameter_Type[i] = SourceFB.In_Parameter_Type[i];
                }


                DestinationFB.Out_ParameterLength = SourceFB.Out_ParameterLength;
                DestinationFB.Out_Parameter = new PV_Struct[SourceFB.Out_ParameterLength];
                DestinationFB.Out_Parameter_Description = new string[SourceFB.Out_ParameterLength];
                DestinationFB.Out_Parameter_Optional = new int[SourceFB.Out_ParameterLength];
                DestinationFB.Out_Parameter_Type = new string[SourceFB.Out_ParameterLength];

                i = 0;
                endi = SourceFB.Out_ParameterLength - 1;
                for (i = 0; i <= endi; i++)
                {
                    DestinationFB.Out_Parameter[i] = SourceFB.Out_Parameter[i];
                    DestinationFB.Out_Parameter_Description[i] = SourceFB.Out_Parameter_Description[i];
                    DestinationFB.Out_Parameter_Optional[i] = SourceFB.Out_Parameter_Optional[i];
                    DestinationFB.Out_Parameter_Type[i] = SourceFB.Out_Parameter_Type[i];
                }

                DestinationFB.IsLicenced = SourceFB.IsLicenced;
                DestinationFB.Name = SourceFB.Name;
                // NR is not taken from the source, so the destination keeps its own number.
                // FB_Paste then assigns a fresh one.
                DestinationFB.NR = DestinationFB.NR;
                DestinationFB.Timeout = SourceFB.Timeout;
                DestinationFB.Trigger = SourceFB.Trigger;
                DestinationFB.Trigger_Bedingung = SourceFB.Trigger_Bedingung;
                DestinationFB.Trigger_MUST = SourceFB.Trigger_MUST;
                DestinationFB.Typ = SourceFB.Typ;
                DestinationFB.Vendor = SourceFB.Vendor;
                DestinationFB.Version = SourceFB.Version;
                DestinationFB.Deaktiviert = SourceFB.Deaktiviert;
                // A null private description becomes "", so later string handling of the copy does
                // not meet null.
                if (DestinationFB.Description_Private == null)
                    DestinationFB.Description_Private = "";
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("error FB_Copy \r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }
        private void FB_Paste()
        {
            structFB NewFB = new structFB();
            // Pasting needs a clipboard block with a non-empty Typ. Before any copy or cut, the
            // clipboard's Typ is null and nothing happens.
            if (FB_ClipBoard.Typ != null)
            {
                if (FB_ClipBoard.Typ.Length >= 1)
                {
                    FB_Copy(ref FB_ClipBoard, ref NewFB); //in neue Variable kopieren
                    // The pasted block gets the highest existing number plus 1. If that lookup
                    // fails, 6789 is used.
                    int neueSeriennummer = getNewNumber();

                    if (neueSeriennummer == -1)
                        neueSeriennummer = 6789;
                    NewFB.NR = neueSeriennummer;
                    // The copy is appended at the end of the list, becomes the shown block and is
                    // highlighted by its two-digit number.
                    GlobalFile.GLB_FB_LIST.Add(NewFB);
                    glbFB = NewFB;
                    FB_Draw(glbFB);
                    Fill_dgv_FB_List("");
                    HighLightListView(Strings.Format(neueSeriennummer, "00"));
                    SaveChangeflag = true;
                }
            }
        }

        private void FBManagerPasteToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            FB_Paste();
        }

        private void FBNummerierenToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            Neu_Nummerieren();
            // After renumbering, the first block is always number 1, so "01" is highlighted.
            HighLightListView("01");
        }
        public void Neu_Nummerieren()
        {
            int level = 1;
            structFB actFB;
            if (GlobalFile.GLB_FB_LIST.Count > 0)
            {
                FB_Sortierer myclass = new FB_Sortierer();
                // The list is first sorted with FB_Sortierer, then numbered 1 to n in that order.
                // Numbers 4, 9 and 12 become 1, 2 and 3.
                GlobalFile.GLB_FB_LIST.Sort(myclass);
                int i;
                int endi;

                i = 0;
                endi = GlobalFile.GLB_FB_LIST.Count - 1;
                for (i = 0; i <= endi; i++)
                {
                    // Each entry is read, given its new NR and written back at index i, so the new
                    // number is stored in the list itself.
                    actFB = (structFB) GlobalFile.GLB_FB_LIST[i];
                    actFB.NR = level;
                    GlobalFile.GLB_FB_LIST[i] = actFB;
                    level = level + 1;
                }
            }
            // The grid is refilled even when the list is empty.
            Fill_dgv_FB_List("");
        }


        private void FBManagerPrintToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }



        private void FBManagerCopyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FB_Copy(ref glbFB, ref FB_ClipBoard);
            FB_Paste();
        }

        private void FBManagerDeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FB_Delete();
        }

        private void FBManagerPasteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FB_Paste();
        }

        private void dgv_FB_List_DragOver(object sender, DragEventArgs e)
        {
            // Auto-scrolls while dragging. Within 20 pixels of the bottom edge the grid scrolls
            // down one row, stopping at the last row, and near the top it scrolls up one row,
            // stopping at row 0.
            System.Drawing.Point pt = dgv_FB_List.PointToClient(Cursor.Position);
            if ((pt.Y + 20) > dgv_FB_List.Height)
            {
                int a = dgv_FB_List.FirstDisplayedScrollingRowIndex;
                a += 1;
                if (a >= dgv_FB_List.Rows.Count)
                {
                    a = dgv_FB_List.Rows.Count - 1;
                }
                dgv_FB_List.FirstDisplayedScrollingRowIndex = a;
            }
            else if (pt.Y < (dgv_FB_List.Top + 20))
            { int a = dgv_FB_List.FirstDisplayedScrollingRowIndex;
                a -= 1;
                if (a < 0)
                    a = 0;
                dgv_FB_List.FirstDisplayedScrollingRowIndex = a;
             }

        }

        private void dgv_FB_List_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                // The cursor is taken in form coordinates and shifted up by SplitContainer1.Top
                // before the hit test, so the point matches the grid inside the container.
                System.Drawing.Point pt1 = this.PointToClient(Cursor.Position);
                pt1.Y -= (SplitContainer1.Top); // so ist der Offset richtig bei "kompliziertem" Aufbau des Fensters
                DataGridView.HitTestInfo hti = this.dgv_FB_List.HitTest(pt1.X,pt1.Y);
                if (hti.RowIndex > -1)
                {
                    // The row index is kept in nRowIndex, and the row itself is the drag data for
                    // a copy operation.
                    nRowIndex = hti.RowIndex;
                    dgv_FB_List.DoDragDrop(this.dgv_FB_List.Rows[hti.RowIndex], DragDropEffects.Copy);
                }
            }
        }

        private void HilfeToolStripButton_Click(object sender, EventArgs e)
        {
            GlobalFile.CallHelp(this.ParentForm, 7530);
        }

        private void SplitContainer1_Panel2_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                System.Drawing.Point pt = this.PointToClient(Cursor.Position);

                FBManagerNEUAnlegenToolStripMenuItem.Visible = false;
                ContextMenuStrip1.Show(SplitContainer1, pt);
            }
            else
                dgv_FB_List.Focus();
        }

        /// <summary>
        /// No file is written here (Projekt -> Speichern writes FB.XML). When blocks exist but the project flag is 0, the user is
        /// offered to enable them. The change flag is cleared whatever the answer.
        /// </summary>
        private void SAVE_FBs()
        {
            if (GlobalFile.GLB_FB_LIST.Count > 0 && GlobalFile.glbProject.FB == 0)
            {

                MsgBoxResult y = Interaction.MsgBox(GlobalFile.Language.GetString("*FB_not_activated") + "\r\n\r\n" + GlobalFile.Language.GetString("*FB_activate_now"), MsgBoxStyle.YesNo | MsgBoxStyle.Information);
                if (y == MsgBoxResult.Yes)
                {
                    // Answering Yes switches the project's function-block flag to 1. No leaves the
                    // flag at 0.
                    GlobalFile.glbProject.FB = 1;
                }
            }
            SaveChangeflag = false;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // OK runs the activation check and clears the change flag before closing.
            SAVE_FBs();
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Cancel asks for confirmation only if WurdeGeändertFlag is set. No keeps the window
            // open, and SAVE_FBs is not called on this path.
            if (WurdeGeändertFlag)
            {
                MsgBoxResult y = Interaction.MsgBox(GlobalFile.Language.GetString("*FB_Close_window_changed"), MsgBoxStyle.YesNo | MsgBoxStyle.Information, GlobalFile.Language.GetString("*FB_Manager"));

                if (y == MsgBoxResult.Yes)
                {
                    Close();
                }
            }
            else
                Close();
        }

        private void FBManagerNEUAnlegenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Opens FB_Neu from the context menu.
            FB_Neu();
        }
    }

}
