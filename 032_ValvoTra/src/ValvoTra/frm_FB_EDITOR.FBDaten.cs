/*
 * Holds the function-block editor form's loading, saving and lookup logic, all working on the
 * shared current block `glbFB` and the global block list `GlobalFile.GLB_FB_LIST`. On load, the
 * form restores its saved state, translates its controls, menus and tooltips through
 * `GlobalFile.Language`, and then fills the block list and opens the first entry. Edits reach the
 * list in two steps. `Save_Controls_into_glbFB` copies the tagged text boxes, the trigger and the
 * descriptions into `glbFB`, and `Insert_glbFB_in_FB_LIST` then writes `glbFB` back over the list
 * entry with the same NR. `FB_ShowFB` loads a block by number. `FB_Neu` builds a new block from a
 * type template and may seed its first input with an address stored by its overload. The trigger
 * helpers convert between trigger numbers and their translated labels, and `IsGlobalName` resolves
 * a `##name##` reference to an address string.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frm_FB_EDITOR : Form
    {

        /// <summary>
        /// Restores the saved form state and column widths before any translation, then translates
        /// control, menu, column and tooltip texts. The list is filled and the first block selected
        /// only after that, so whatever the selection shows already uses the translated texts.
        /// </summary>
        private void frm_FB_EDITOR_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);
            LoadCellWidths();
            // Only the form's direct child controls are covered here; controls nested inside
            // containers keep their designer text unless translated elsewhere.
            foreach (Control cc in Controls)
                cc.Text = GlobalFile.Language.GetString(cc.Text);
            Text = GlobalFile.Language.GetString(Text);
            foreach (ToolStripMenuItem m in MenuStrip1.Items)
            {
                // The leading "&" makes the first character of the translated top-level menu text
                // its Alt access key.
                m.Text = "&" + GlobalFile.Language.GetString(m.Text);
                foreach (ToolStripItem m2 in m.DropDownItems)
                {
                    // The second level accepts any `ToolStripDropDownItem`, so it handles
                    // drop-down buttons as well as menu items. Separators and other plain items
                    // are skipped, as they are at the deeper levels.
                    if (m2 is ToolStripDropDownItem)
                    {
                        var m2x = m2 as ToolStripDropDownItem;
                        m2x.Text = GlobalFile.Language.GetString(m2.Text);
                        foreach (ToolStripItem m3 in m2x.DropDownItems)
                        {
                            if (m3 is ToolStripMenuItem)
                            {
                                var m3x = m3 as ToolStripMenuItem;
                                m3x.Text = GlobalFile.Language.GetString(m3.Text);
                                foreach (ToolStripItem m4 in m3x.DropDownItems)
                                {
                                    if (m4 is ToolStripMenuItem)
                                        m4.Text = GlobalFile.Language.GetString(m4.Text);
                                }
                            }
                        }
                    }
                }
            }

            // The context menu is translated to three levels. Its top level is type-checked, so
            // non-menu entries such as separators are skipped.
            foreach (ToolStripItem m in ContextMenuStrip1.Items)
            {
                if (m is ToolStripMenuItem)
                {
                    var ms = m as ToolStripMenuItem;
                    ms.Text = GlobalFile.Language.GetString(ms.Text);
                    foreach (ToolStripItem m3 in ms.DropDownItems)
                    {
                        if (m3 is ToolStripMenuItem)
                        {
                            var m3x = m3 as ToolStripMenuItem;
                            m3x.Text = GlobalFile.Language.GetString(m3.Text);
                            foreach (ToolStripItem m4 in m3x.DropDownItems)
                            {
                                if (m4 is ToolStripMenuItem)
                                    m4.Text = GlobalFile.Language.GetString(m4.Text);
                            }
                        }
                    }
                }
            }
            // Column headers are translated by looking up their current header text.
            foreach (DataGridViewColumn dgvC in dgv_FB_List.Columns)
                dgvC.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvC.HeaderCell.Value));
            // The flag stays true only while the list is filled and the first row is selected, and
            // is reset right after. `FB_ShowFB` uses the same bracket around its refill and
            // selection.
            DoNoActualizeTreeview = true;
            Fill_dgv_FB_List("");
            // Selecting cell [0,0] needs at least one row. The guard checks the block list count
            // rather than the grid row count.
            if (GlobalFile.GLB_FB_LIST.Count > 0)
            {
                dgv_FB_List[0, 0].Selected = true;
                dgv_FB_List_CLICK(false);
            }
            DoNoActualizeTreeview = false;
            SplitContainer1.Panel2.AutoScroll = true;
            SplitContainer1.Panel2.VerticalScroll.Visible = true;
            SplitContainer1.Panel2.HorizontalScroll.Visible = true;

            // Most tooltips come from fixed language keys. The help button instead translates the
            // tooltip text it already has.
            FB_PrivateDescription.ToolTipText = GlobalFile.Language.GetString("*FB_Description_Private");
            ToolStripTextBox_VDF.ToolTipText = GlobalFile.Language.GetString("*FB_VDF_Bedingung");
            ToolStripButton_VDF.ToolTipText = GlobalFile.Language.GetString("*FB_VDF_Bedingung");
            BedingungToolStripCombo.ToolTipText = GlobalFile.Language.GetString("*FB_TRIGGER");
            NeuToolStripButton.ToolTipText = GlobalFile.Language.GetString("*FB_Manager_NEU_Anlegen");
            DruckenToolStripButton.ToolTipText = GlobalFile.Language.GetString("*FB_Manager_Print");
            AusschneidenToolStripButton.ToolTipText = GlobalFile.Language.GetString("*FB_Manager_Delete");
            KopierenToolStripButton.ToolTipText = GlobalFile.Language.GetString("*FB_Manager_Copy");
            EinfügenToolStripButton.ToolTipText = GlobalFile.Language.GetString("*FB_Manager_Paste");
            HilfeToolStripButton.ToolTipText = GlobalFile.Language.GetString(HilfeToolStripButton.ToolTipText);
            SAVEToolStripButton.ToolTipText = GlobalFile.Language.GetString("*Project_Save");

            // Places the text box and picture box one pixel below the split container's current
            // bottom edge.
            TextBox1.Top = SplitContainer1.Bottom + 1;
            PictureBox1.Top = SplitContainer1.Bottom + 1;

            // Sets up a balloon tooltip for the block list, shown after 1000 ms and kept visible
            // for 10000 ms (10 s). `ShowAlways` also shows it while the form is inactive.
            var toolTip1 = new ToolTip();
            toolTip1.AutoPopDelay = 10000;
            toolTip1.InitialDelay = 1000;
            toolTip1.BackColor = Color.FromArgb(255, 255, 200);
            toolTip1.ForeColor = Color.Black;
            toolTip1.IsBalloon = true;
            toolTip1.ToolTipTitle = GlobalFile.Language.GetString("*FB_toolTip_Title");
            toolTip1.ShowAlways = true;
            toolTip1.SetToolTip(dgv_FB_List, GlobalFile.Language.GetString("*FB_toolTip_f1"));
            // The save button starts disabled, even after the first block has been loaded above.
            SAVEToolStripButton.Enabled = false;
        }

        /// <summary>
        /// Builds a rounded outline whose straight edges run from X+10 to X+Width and from Y+10 to
        /// Y+Height, with 10-pixel corner curves. The shape therefore spans Width+10 by Height+10.
        /// For X=0, Y=0, Width=100, Height=50, the top runs (10,0)-(100,0), the right corner ends
        /// at (110,10), the lower right corner runs (110,50)-(100,60), the lower left runs
        /// (10,60)-(0,50), and the last curve returns to (10,0). GraphicsPath joins each new curve
        /// to the previous end point with a straight line, which forms the side edges. The caller
        /// receives a new GraphicsPath, which is IDisposable.
        /// </summary>
        private GraphicsPath RoundedRec(int X, int Y, int Width, int Height)
        {
            var GroupPath = new GraphicsPath();
            // The `checked` block makes the coordinate sums throw `OverflowException` instead of
            // wrapping when X or Y is near `int.MaxValue`.
            checked
            {
                GroupPath.AddLine(X + 10, Y, X + Width, Y);
                Point[] endPointsR = new Point[] { new Point(X + Width, Y), new Point(X + Width + 4, Y + 2), new Point(X + Width + 8, Y + 6), new Point(X + Width + 10, Y + 10) };
                GroupPath.AddCurve(endPointsR);
                Point[] endPointsR2 = new Point[] { new Point(X + Width + 10, Y + Height), new Point(X + Width + 8, Y + Height + 4), new Point(X + Width + 4, Y + Height + 8), new Point(X + Width, Y + Height + 10) };
                GroupPath.AddCurve(endPointsR2);
                Point[] endPointsL = new Point[] { new Point(X + 10, Y + Height + 10), new Point(X + 6, Y + Height + 8), new Point(X + 2, Y + Height + 4), new Point(X, Y + Height) };
                GroupPath.AddCurve(endPointsL);
                Point[] endPointsL2 = new Point[] { new Point(X, Y + 10), new Point(X + 2, Y + 6), new Point(X + 6, Y + 2), new Point(X + 10, Y) };
                GroupPath.AddCurve(endPointsL2);
            }
            return GroupPath;
        }

        /// <summary>
        /// Copies the editor controls back into glbFB. Any exception ends the save and shows its message.
        /// Whatever follows the failing step, including trigger, condition and private description,
        /// keeps its previous value.
        /// </summary>
        public void Save_Controls_into_glbFB()
        {
            try
            {
                string txt = "";
                // Only direct children of the right panel that carry a non-empty Tag are examined.
                // The Tag names which parameter slot a text box edits.
                foreach (Control tContentPage in SplitContainer1.Panel2.Controls)
                {
                    if (tContentPage.Tag != null && tContentPage.Tag.ToString().Length > 0)
                    {
                        string nam = tContentPage.Tag.ToString();
                        if (tContentPage is TextBox) // def  PV Bereich
                        {
                            txt = ((TextBox)tContentPage).Text;
                            string name = ((TextBox)tContentPage).Tag.ToString();
                            int schluss = -1;
                            int typ = 0;
                            // The tag's fixed prefix is followed by the slot index, and the index
                            // is taken from the last Length-5 (or Length-6) characters. For
                            // example, "PV_IN12" has 7 characters, so `Right(name, 2)` gives "12"
                            // and slot 12. "PV_OUT" does not contain "PV_IN", so the two tests
                            // cannot both match. A non-numeric suffix makes `ToInteger` throw,
                            // which ends the whole save in the catch block.
                            if (Strings.InStr(1, name, "PV_IN", Constants.vbBinaryCompare) > 0)
                            {
                                typ = 1;
                                schluss = Conversions.ToInteger(Strings.Right(name, checked(name.Length - 5)));
                            }
                            else if (Strings.InStr(1, name, "PV_OUT", Constants.vbBinaryCompare) > 0)
                            {
                                typ = 2;
                                schluss = Conversions.ToInteger(Strings.Right(name, checked(name.Length - 6)));
                            }
                            // -1 means the TextBox tag matched neither prefix, so the box is
                            // ignored. An index beyond the parameter array throws and ends the
                            // save.
                            if (schluss > -1)
                            {
                                switch (typ)
                                {
                                    case 1:
                                        {
                                            // An empty input box clears the address and the
                                            // default value, which unbinds the parameter.
                                            if (txt.Length == 0)
                                            {
                                                glbFB.In_Parameter[schluss].GR = 0;
                                                glbFB.In_Parameter[schluss].PV = 0;
                                                glbFB.In_Parameter[schluss].Offset = 0;
                                                glbFB.In_Parameter[schluss].Anzahl = 0;
                                                glbFB.In_Parameter[schluss].sVorgabe = "";
                                            }
                                            else if (IsPVADR(txt))
                                            {
                                                var tPV = GlobalFile.MakePVFromString(txt);
                                                glbFB.In_Parameter[schluss].GR = checked((byte)tPV.GR);
                                                glbFB.In_Parameter[schluss].PV = checked((byte)tPV.PV);
                                                glbFB.In_Parameter[schluss].Offset = tPV.Offset;
                                                glbFB.In_Parameter[schluss].Anzahl = tPV.BitAnzahl;
                                                glbFB.In_Parameter[schluss].sVorgabe = "";
                                            }
                                            else
                                            {
                                                glbFB.In_Parameter[schluss].sVorgabe = txt;
                                            }

                                            break;
                                        }

                                    case 2:
                                        {
                                            // Unlike the input branch, an empty output box clears
                                            // the address fields but leaves `sVorgabe` untouched.
                                            if (txt.Length == 0)
                                            {
                                                glbFB.Out_Parameter[schluss].GR = 0;
                                                glbFB.Out_Parameter[schluss].PV = 0;
                                                glbFB.Out_Parameter[schluss].Offset = 0;
                                                glbFB.Out_Parameter[schluss].Anzahl = 0;
                                            }
                                            else if (IsPVADR(txt))
                                            {
                                                var tPV = GlobalFile.MakePVFromString(txt);
                                                glbFB.Out_Parameter[schluss].GR = checked((byte)tPV.GR);
                                                glbFB.Out_Parameter[schluss].PV = checked((byte)tPV.PV);
                                                glbFB.Out_Parameter[schluss].Offset = tPV.Offset;
                                                glbFB.Out_Parameter[schluss].Anzahl = tPV.BitAnzahl;
                                                glbFB.Out_Parameter[schluss].sVorgabe = "";
                                            }

                                            break;
                                        }
                                }
                            }
                        }
                    }
                }
                string k = "";
                // The combo's selected label is mapped back to its trigger number. A
                // `SelectedIndex` of -1 throws here, so trigger, condition and private description
                // are then not saved.
                k = Conversions.ToString(BedingungToolStripCombo.Items[BedingungToolStripCombo.SelectedIndex]);
                glbFB.Trigger = GetTriggerIndexforString(k);
                glbFB.Trigger_Bedingung = ToolStripTextBox_VDF.Text;
                glbFB.Description_Private = FB_PrivateDescription.Text;
            }
            catch (Exception ex)
            {
                // Without a block (NR 0) there is nothing to save, and so nothing to tell.
                if (glbFB.NR > 0)
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Maps a trigger number to its label in the current language, as the inverse of
        /// `GetTriggerIndexforString`. Numbers 16 to 29 and any number outside 1 to 37, such as 0
        /// or negatives, yield an empty string.
        /// </summary>
        internal static string GetTriggerStringforIndex(int Index)
        {
            switch (Index)
            {
                case 1:
                    {
                        return GlobalFile.Language.GetString("*FB_Zyklisch");
                    }

                case 2:
                    {
                        return GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG");
                    }

                case 3:
                    {
                        return GlobalFile.Language.GetString("*FB_Sekuendlich");
                    }

                case 4:
                    {
                        return GlobalFile.Language.GetString("*FB_Sekuendlich_10");
                    }

                case 5:
                    {
                        return GlobalFile.Language.GetString("*FB_Minütlich");
                    }

                case 6:
                    {
                        return GlobalFile.Language.GetString("*FB_Minütlich_5");
                    }

                case 7:
                    {
                        return GlobalFile.Language.GetString("*FB_Minütlich_10");
                    }

                case 8:
                    {
                        return GlobalFile.Language.GetString("*FB_Minütlich_15");
                    }

                case 9:
                    {
                        return GlobalFile.Language.GetString("*FB_Stündlich");
                    }

                case 10:
                    {
                        return GlobalFile.Language.GetString("*FB_Tageswechsel");
                    }

                case 11:
                    {
                        return GlobalFile.Language.GetString("*FB_TagesAbschluss");
                    }

                case 12:
                    {
                        return GlobalFile.Language.GetString("*FB_Wochenwechsel");
                    }

                case 13:
                    {
                        return GlobalFile.Language.GetString("*FB_Monatswechsel");
                    }

                case 14:
                    {
                        return GlobalFile.Language.GetString("*FB_Jahreswechsel");
                    }

                case 15:
                    {
                        return GlobalFile.Language.GetString("*FB_Uhrzeit");
                    }

                // These numbers have no label; `break` falls through to the empty-string return
                // below.
                case 16:
                case 17:
                case 18:
                case 19:
                case 20:
                case 21:
                case 22:
                case 23:
                case 24:
                case 25:
                case 26:
                case 27:
                case 28:
                case 29:
                    {
                        break;
                    }

                case 30:
                    {
                        return GlobalFile.Language.GetString("*FB_Bildwechsel");
                    }

                case 31:
                    {
                        return GlobalFile.Language.GetString("*FB_Startabgeschlossen");
                    }

                case 32:
                    {
                        return GlobalFile.Language.GetString("*FB_Beenden");
                    }

                case 33:
                    {
                        return GlobalFile.Language.GetString("*FB_FehlerCALROZO");
                    }

                case 34:
                    {
                        return GlobalFile.Language.GetString("*FB_Feldeingabe");
                    }

                case 35:
                    {
                        return GlobalFile.Language.GetString("*FB_LayerÄnderung");
                    }

                case 36:
                    {
                        return GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Steigend");
                    }

                case 37:
                    {
                        return GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Fallend");
                    }
            }

            return "";
        }

        /// <summary>
        /// Maps a displayed trigger label back to its number by comparing it with each label in the
        /// current language. `CompareString` with `false` compares binary, so case and every
        /// character must match exactly. A label produced under a different language, or unknown
        /// text, returns 0. If two keys translate to the same text, the first case listed wins;
        /// number 11 is tested before 10.
        /// </summary>
        private int GetTriggerIndexforString(string InString)
        {
            switch (InString ?? "")
            {
                case var @case when Operators.CompareString(@case, GlobalFile.Language.GetString("*FB_Zyklisch"), false) == 0:
                    {
                        return 1;
                    }

                case var case1 when Operators.CompareString(case1, GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG"), false) == 0:
                    {
                        return 2;
                    }

                case var case2 when Operators.CompareString(case2, GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Steigend"), false) == 0:
                    {
                        return 36;
                    }

                case var case3 when Operators.CompareString(case3, GlobalFile.Language.GetString("*FB_VDF_BEDINGUNG_Fallend"), false) == 0:
                    {
                        return 37;
                    }

                case var case4 when Operators.CompareString(case4, GlobalFile.Language.GetString("*FB_Sekuendlich"), false) == 0:
                    {
                        return 3;
                    }

                case var case5 when Operators.CompareString(case5, GlobalFile.Language.GetString("*FB_Sekuendlich_10"), false) == 0:
                    {
                        return 4;
                    }

                case var case6 when Operators.CompareString(case6, GlobalFile.Language.GetString("*FB_Minütlich"), false) == 0:
                    {
                        return 5;
                    }

                case var case7 when Operators.CompareString(case7, GlobalFile.Language.GetString("*FB_Minütlich_5"), false) == 0:
                    {
                        return 6;
                    }

                case var case8 when Operators.CompareString(case8, GlobalFile.Language.GetString("*FB_Minütlich_10"), false) == 0:
                    {
                        return 7;
                    }

                case var case9 when Operators.CompareString(case9, GlobalFile.Language.GetString("*FB_Minütlich_15"), false) == 0:
                    {
                        return 8;
                    }

                case var case10 when Operators.CompareString(case10, GlobalFile.Language.GetString("*FB_Stündlich"), false) == 0:
                    {
                        return 9;
                    }

                // Number 11 is checked before 10 here, reversed from their numeric order. This
                // only matters if both keys translate to the same text.
                case var case11 when Operators.CompareString(case11, GlobalFile.Language.GetString("*FB_TagesAbschluss"), false) == 0:
                    {
                        return 11;
                    }

                case var case12 when Operators.CompareString(case12, GlobalFile.Language.GetString("*FB_Tageswechsel"), false) == 0:
                    {
                        return 10;
                    }

                case var case13 when Operators.CompareString(case13, GlobalFile.Language.GetString("*FB_Wochenwechsel"), false) == 0:
                    {
                        return 12;
                    }

                case var case14 when Operators.CompareString(case14, GlobalFile.Language.GetString("*FB_Monatswechsel"), false) == 0:
                    {
                        return 13;
                    }

                case var case15 when Operators.CompareString(case15, GlobalFile.Language.GetString("*FB_Jahreswechsel"), false) == 0:
                    {
                        return 14;
                    }

                case var case16 when Operators.CompareString(case16, GlobalFile.Language.GetString("*FB_Uhrzeit"), false) == 0:
                    {
                        return 15;
                    }

                case var case17 when Operators.CompareString(case17, GlobalFile.Language.GetString("*FB_Bildwechsel"), false) == 0:
                    {
                        return 30;
                    }

                case var case18 when Operators.CompareString(case18, GlobalFile.Language.GetString("*FB_Startabgeschlossen"), false) == 0:
                    {
                        return 31;
                    }

                case var case19 when Operators.CompareString(case19, GlobalFile.Language.GetString("*FB_Beenden"), false) == 0:
                    {
                        return 32;
                    }

                case var case20 when Operators.CompareString(case20, GlobalFile.Language.GetString("*FB_FehlerCALROZO"), false) == 0:
                    {
                        return 33;
                    }

                case var case21 when Operators.CompareString(case21, GlobalFile.Language.GetString("*FB_Feldeingabe"), false) == 0:
                    {
                        return 34;
                    }

                case var case22 when Operators.CompareString(case22, GlobalFile.Language.GetString("*FB_LayerÄnderung"), false) == 0:
                    {
                        return 35;
                    }
            }

            return 0;
        }

        /// <summary>
        /// Overwrites the first list entry whose NR equals `glbFB.NR` with `glbFB`, then updates
        /// its grid row and highlights it. If no entry has that NR, nothing is added and the list
        /// stays unchanged. Usually called after `Save_Controls_into_glbFB`, so the list receives
        /// the edited values.
        /// </summary>
        public void Insert_glbFB_in_FB_LIST()
        {
            if (GlobalFile.GLB_FB_LIST.Count > 0)
            {
                int cc = checked(GlobalFile.GLB_FB_LIST.Count - 1);
                for (int ff = 0; ff <= cc; ff = checked(ff + 1))
                {
                    object entry = GlobalFile.GLB_FB_LIST[ff];
                    // A null list entry reads as a default `structFB`, whose NR is 0. So a `glbFB`
                    // with NR 0 would match the first null slot.
                    structFB fb = entry == null ? default(structFB) : (structFB)entry;
                    if (fb.NR == glbFB.NR)
                    {
                        GlobalFile.GLB_FB_LIST[ff] = glbFB;
                        Update_FB_in_DGV(ref glbFB);
                        HighLightListView(Strings.Format("00", Conversions.ToString(glbFB.NR)));
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Opens block `Nr` in the editor. It refills the list, takes the first entry with that NR
        /// as `glbFB`, draws it and highlights its row. `Nr` of 0 or less does nothing beyond
        /// toggling the tree-view flag.
        /// </summary>
        public void FB_ShowFB(int Nr)
        {
            DoNoActualizeTreeview = true;
            bool found = false;
            if (Nr > 0)
            {
                // With no block types loaded, the search is skipped entirely, so `found` stays
                // false and the not-found path runs.
                if (GlobalFile.fb_Types_List.Count > 0)
                {
                    Fill_dgv_FB_List("");
                    foreach (object ft in GlobalFile.GLB_FB_LIST)
                    {
                        structFB fb = ft == null ? default(structFB) : (structFB)ft;
                        if (fb.NR == Nr)
                        {
                            glbFB = fb;
                            found = true;
                            FB_Draw(glbFB);
                            HighLightListView(Strings.Format("00", Conversions.ToString(Nr)));
                            break;
                        }
                    }
                }
                // The not-found message is a fixed German text, not a language key. After it, the
                // new-block dialog opens, so the user can create a block instead.
                if (!found)
                {
                    Interaction.MsgBox(Nr.ToString() + " wurde nicht gefunden !!!");
                    FB_Neu();
                }
            }
            DoNoActualizeTreeview = false;
        }

        /// <summary>
        /// Stores a preset address for the parameterless overload to consult. It is used as the new
        /// block's first input only while `Temp_FBNR` is -1.
        /// </summary>
        public void FB_Neu(PV_Struct tPVADR)
        {
            tFB_PVadr = tPVADR;
            FB_Neu();
        }

        /// <summary>
        /// Creates a new block from a type template after the creation dialog returns
        /// `DialogResult.Yes`. The first template whose Filename equals the entered name plus
        /// ".FB", ignoring case, is used. For example, "Timer" matches "timer.fb". Any other dialog
        /// result, or no matching template, leaves everything unchanged.
        /// </summary>
        public void FB_Neu()
        {
            var nfb = new frm_FB_EDITOR_NEU_Anlegen();
            if (nfb.ShowDialog() == DialogResult.Yes)
            {
                foreach (object ft in GlobalFile.fb_Types_List)
                {
                    structFB fb = ft == null ? default(structFB) : (structFB)ft;
                    if (Operators.CompareString((nfb.FBName + ".FB").ToUpper(), fb.Filename.ToUpper(), false) == 0)
                    {
                        // If `getNewNumber` reports -1, the fixed number 6789 is used instead.
                        int neuNR = getNewNumber();
                        if (neuNR == -1)
                            neuNR = 6789;
                        // Starts from the template, then sets each descriptive field, the number
                        // and the trigger explicitly. The parameter arrays are rebuilt below
                        // rather than taken from the template.
                        structFB NEUFB = fb;
                        NEUFB.Typ = fb.Filename;
                        NEUFB.Name = fb.Name;
                        NEUFB.Description_Private = GlobalFile.Language.GetString("*FB_Description_Private");
                        NEUFB.Vendor = fb.Vendor;
                        NEUFB.Copyright = fb.Copyright;
                        NEUFB.Version = fb.Version;
                        NEUFB.DateCreated = fb.DateCreated;
                        NEUFB.NR = neuNR;
                        NEUFB.Trigger_Bedingung = fb.Trigger_Bedingung;
                        // A `Trigger_MUST` of -1 means the type prescribes no trigger, so the
                        // block defaults to trigger 1, which `GetTriggerStringforIndex` labels
                        // "*FB_Zyklisch". Any other value is taken as the fixed trigger.
                        if (fb.Trigger_MUST == -1)
                        {
                            NEUFB.Trigger = 1;
                        }
                        else
                        {
                            NEUFB.Trigger = fb.Trigger_MUST;
                        }

                        // `len - 1 + 1` is just `len`. The type, optional and description arrays
                        // are copied element by element from the template. The address arrays
                        // (`In_Parameter`, `Out_Parameter`) are freshly allocated, so a new block
                        // starts with no bound addresses. With `len` 0, the arrays are empty and
                        // the loop is skipped.
                        int len = fb.In_ParameterLength;
                        NEUFB.In_Parameter_Type = new string[checked(len - 1 + 1)];
                        NEUFB.In_Parameter_Optional = new int[checked(len - 1 + 1)];
                        NEUFB.In_Parameter_Description = new string[checked(len - 1 + 1)];
                        NEUFB.In_Parameter = new PV_Struct[checked(len - 1 + 1)];
                        NEUFB.In_ParameterLength = len;
                        int loopTo = checked(len - 1);
                        for (int i = 0; i <= loopTo; i = checked(i + 1))
                        {
                            NEUFB.In_Parameter_Type[i] = fb.In_Parameter_Type[i];
                            NEUFB.In_Parameter_Optional[i] = fb.In_Parameter_Optional[i];
                            NEUFB.In_Parameter_Description[i] = fb.In_Parameter_Description[i];
                        }

                        len = fb.Out_ParameterLength;
                        NEUFB.Out_Parameter_Type = new string[checked(len - 1 + 1)];
                        NEUFB.Out_Parameter_Optional = new int[checked(len - 1 + 1)];
                        NEUFB.Out_Parameter_Description = new string[checked(len - 1 + 1)];
                        NEUFB.Out_Parameter = new PV_Struct[checked(len - 1 + 1)];
                        NEUFB.Out_ParameterLength = len;
                        int loopTo1 = checked(len - 1);
                        for (int i = 0; i <= loopTo1; i = checked(i + 1))
                        {
                            NEUFB.Out_Parameter_Type[i] = fb.Out_Parameter_Type[i];
                            NEUFB.Out_Parameter_Optional[i] = fb.Out_Parameter_Optional[i];
                            NEUFB.Out_Parameter_Description[i] = fb.Out_Parameter_Description[i];
                        }

                        // A `Temp_FBNR` of -1 lets the preset address from `FB_Neu(PV_Struct)`
                        // seed the first input. Setting it to -2 afterwards, even when the preset
                        // had no bits, keeps later calls from reusing that address.
                        if (Temp_FBNR == -1)
                        {
                            if (tFB_PVadr.Anzahl > 0)
                            {
                                NEUFB.In_Parameter[0] = tFB_PVadr;
                                NEUFB.In_Parameter[0].sVorgabe = "";
                                // The bit count follows the first input's declared type: REAL and
                                // DINT give 32, BIT gives 1, BYTE gives 8, INT and any other type
                                // give 16. For example, a 16-bit preset placed on a BYTE input
                                // ends up with `Anzahl` 8.
                                switch (NEUFB.In_Parameter_Type[0] ?? "")
                                {
                                    case var @case when Operators.CompareString(@case, "REAL", false) == 0:
                                    case var case1 when Operators.CompareString(case1, "DINT", false) == 0:
                                        {
                                            NEUFB.In_Parameter[0].Anzahl = 32;
                                            break;
                                        }

                                    case var case2 when Operators.CompareString(case2, "BIT", false) == 0:
                                        {
                                            NEUFB.In_Parameter[0].Anzahl = 1;
                                            break;
                                        }

                                    case var case3 when Operators.CompareString(case3, "BYTE", false) == 0:
                                        {
                                            NEUFB.In_Parameter[0].Anzahl = 8;
                                            break;
                                        }

                                    case var case4 when Operators.CompareString(case4, "INT", false) == 0:
                                        {
                                            NEUFB.In_Parameter[0].Anzahl = 16;
                                            break;
                                        }

                                    default:
                                        {
                                            NEUFB.In_Parameter[0].Anzahl = 16;
                                            break;
                                        }
                                }
                            }
                            Temp_FBNR = -2;
                        }
                        // The block is enabled, appended to the global list, made current and
                        // drawn. The grid is then refilled so it contains the new row before that
                        // row is highlighted.
                        NEUFB.Deaktiviert = false;
                        NEUFB.Kategorie = fb.Kategorie;
                        GlobalFile.GLB_FB_LIST.Add(NEUFB);
                        glbFB = NEUFB;
                        FB_Draw(glbFB);
                        Fill_dgv_FB_List("");
                        HighLightListView(Strings.Format("00", Conversions.ToString(neuNR)));
                        // Marks the project as changed. The new block is in memory only until the
                        // project is saved.
                        SaveChangeflag = true;
                        // Only the first matching template is used.
                        break;
                    }
                }
            }
            nfb = null;
        }

        /// <summary>
        /// Resolves a `##name##` reference to an address string while global names are enabled.
        /// Status strings are returned instead: "-0" when global names are off or the text has no
        /// "##", "-3" when no closing "##" follows, and "-2" when the name is unknown. The
        /// lowercased name is the lookup key.
        /// </summary>
        private string IsGlobalName(string Instring)
        {
            if (GlobalFile.Script_use_GlobalNames)
            {
                int LL = Strings.InStr(1, Instring, "##", Constants.vbBinaryCompare);
                if (LL > 0)
                {
                    // `InStr` positions are 1-based, and the closing search starts at `LL+3`, one
                    // character after the opening marker. So the name needs at least one
                    // character, and "####" returns "-3". For "##abc##", LL is 1 and LL2 is 6, so
                    // `Substring(2, 3)` gives "abc".
                    int LL2 = Strings.InStr(checked(LL + 3), Instring, "##", Constants.vbBinaryCompare);
                    if (LL2 > 0)
                    {
                        string t = "";
                        t = Conversions.ToString(Strings.LCase(Instring.Substring(LL + 1, checked(LL2 - LL - 2))));
                        Form f = null;
                        // The global-name table is generated through `GlobalFile` before each
                        // lookup, and a null form is passed.
                        GlobalFile.GenerateGlobalNameHastable(ref f);
                        if (GlobalFile.h_GlobalNames.ContainsKey(t))
                        {
                            var gn = new GlobalFile.h_GlobalNames_Entry();
                            gn.Name = "";
                            object entry = GlobalFile.h_GlobalNames[t];
                            // The entry read from the table replaces the placeholder created
                            // above. A null entry yields a default entry.
                            gn = entry == null ? default(GlobalFile.h_GlobalNames_Entry) : (GlobalFile.h_GlobalNames_Entry)entry;
                            // The entry's group, PV, offset and bit count are turned into the same
                            // address text format that the parameter boxes accept.
                            return GlobalFile.MakeStringFromPV(new PVADR(gn.GR, gn.PV, gn.Offset, gn.Bitanzahl));
                        }
                        return "-2";
                    }
                    else
                    {
                        return "-3";
                    }
                }
                else
                {
                    return "-0";
                }
            }
            else
            {
                return "-0";
            }
        }
    }
}
