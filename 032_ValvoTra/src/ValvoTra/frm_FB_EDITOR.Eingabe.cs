/*
 * Handles keyboard, focus and click events of the parameter text boxes, labels and buttons in
 * SplitContainer1.Panel2 of the function-block editor. Each control's Tag ties it to a parameter:
 * "PV_IN" or "PV_OUT" followed by an index into glbFB.In_Parameter or glbFB.Out_Parameter, so a
 * box and its label share the same tag. Arrow keys move focus through all inputs and then all
 * outputs as one wrap-around sequence. Typing or leaving a box compares its text with the stored
 * parameter, refreshes the partner label from the project's VDF table, and on a difference calls
 * Save_Controls_into_glbFB and then Insert_glbFB_in_FB_LIST. A PV button opens frmVDFGruppe,
 * limited by the parameter's type, and writes the chosen address back into the box and label
 * before saving the same way.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frm_FB_EDITOR : System.Windows.Forms.Form
    {

        /// <summary>
        /// Up and Down give every tagged box a position from its tag. Input suffix n becomes n+1,
        /// and output suffix m becomes anzahlIn+m+1. The result wraps between 1 and the total. For
        /// example, with PV_IN0..PV_IN2 and PV_OUT0..PV_OUT1, Down on PV_OUT1 gives 3+1+1=5 and
        /// then 6, which wraps to 1 and focuses PV_IN0.
        /// </summary>
        private void FB_TextBox_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Any exception, such as a tag suffix that is not a number, is caught at the end and
            // dropped, so the key then moves nothing.
            try
            {
// zur nächsten Zeile springen...
                if (e.KeyCode == Keys.Up | e.KeyCode == Keys.Down)
                {
                    string sTag = "";
                    sTag = Conversions.ToString(((TextBox)sender).Tag);
                    // Only a sender with a non-empty tag takes part, and only tagged text boxes
                    // are counted.
                    if (sTag != null && sTag.Length > 0)
                    {
                        int anzahlIn = 0;
                        int anzahlOut = 0;
                        // The total is only a count of boxes, while positions come from the
                        // suffixes. The wrap bound therefore matches the positions only when the
                        // suffixes run from 0 without gaps.
                        foreach (Control con in SplitContainer1.Panel2.Controls)
                        {
                            if (con is TextBox && (con.Tag is object && con.Tag != null && con.Tag.ToString().Length > 0))
                            {
                                sTag = ((TextBox)con).Tag.ToString();

                                // The "PV_IN" test comes first, but "PV_OUT" does not contain it,
                                // so no tag is counted twice. A tag containing neither is not
                                // counted.
                                if (Strings.InStr(1, sTag, "PV_IN", CompareMethod.Binary) > 0)
                                {
                                    anzahlIn += 1;
                                }

                                else if (Strings.InStr(1, sTag, "PV_OUT", CompareMethod.Binary) > 0)
                                {
                                    anzahlOut += 1;
                                }
                            }
                        }
                        int anzahl = anzahlIn + anzahlOut;
                        // sTag was overwritten by the counting loop, so the sender's own tag is
                        // read again here.
                        sTag = Conversions.ToString(((TextBox)sender).Tag);
                        // A sender tag with neither prefix keeps position 0. Down then leads to 1,
                        // and Up leads to -1, which wraps to the last position.
                        int AktuelleNummer = 0;
                        if (Strings.InStr(1, sTag, "PV_IN", CompareMethod.Binary) > 0)
                        {
                            // Right(sTag, Length-5) takes everything after the first five
                            // characters. For example, "PV_IN2" gives "2", which becomes position
                            // 3. This assumes the tag starts with the prefix.
                            AktuelleNummer = Conversions.ToInteger(Strings.Right(sTag, (sTag.Length - 5))) + 1;
                        }
                        else if (Strings.InStr(1, sTag, "PV_OUT", CompareMethod.Binary) > 0)
                        {
                            AktuelleNummer = Conversions.ToInteger(Strings.Right(sTag, (sTag.Length - 6))) + 1;
                            // Outputs are numbered after all inputs, so the first output follows
                            // the last input.
                            AktuelleNummer += anzahlIn;
                        }
                        int NeueNummer = AktuelleNummer;
                        if (e.KeyCode == Keys.Up)
                            NeueNummer -= 1;
                        if (e.KeyCode == Keys.Down)
                            NeueNummer += 1;
                        // Stepping past either end wraps around: past the last position goes to 1,
                        // and below 1 goes to the last.
                        if (NeueNummer > anzahl)
                            NeueNummer = 1;
                        if (NeueNummer < 1)
                            NeueNummer = anzahl;
                        // The second pass rebuilds each box's position the same way and focuses
                        // the first box whose position equals NeueNummer.
                        foreach (Control con in SplitContainer1.Panel2.Controls)
                        {
                            if (con.Tag is object && con.Tag != null && con.Tag.ToString().Length > 0 && con is TextBox)
                            {
                                sTag = ((TextBox)con).Tag.ToString();
                                int hw = -1;
                                if (Strings.InStr(1, sTag, "PV_IN", CompareMethod.Binary) > 0)
                                {
                                    hw = Conversions.ToInteger(Strings.Right(sTag, (sTag.Length - 5))) + 1;
                                    if (NeueNummer == hw)
                                    {
                                        // The panel is focused before the box, and the caret is
                                        // set to an index equal to the box's current selection
                                        // length. Returning right away means only one box gets
                                        // focus.
                                        SplitContainer1.Panel2.Focus();
                                        ((TextBox)con).Focus();
                                        ((TextBox)con).SelectionStart = ((TextBox)con).SelectionLength;
                                        return;
                                    }
                                }
                                else if (Strings.InStr(1, sTag, "PV_OUT", CompareMethod.Binary) > 0)
                                {
                                    hw = Conversions.ToInteger(Strings.Right(sTag, (sTag.Length - 6))) + 1;
                                    if (NeueNummer == (hw + anzahlIn))
                                    {
                                        SplitContainer1.Panel2.Focus();
                                        ((TextBox)con).Focus();
                                        ((TextBox)con).SelectionStart = ((TextBox)con).SelectionLength;
                                        return;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is kept in a local and dropped, so a failed move stays silent.
                Exception Err = ex;
            }
        }

        /// <summary>
        /// KeyPress fires before the typed character reaches Text, so Change_Description sees the
        /// text without that character. Enter ('\r') then sends focus to the panel.
        /// </summary>
        private void FB_TextBox_Keypress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            Change_Description(sender);
            if (e.KeyChar == '\r')
            SplitContainer1.Panel2.Focus();
        }

        /// <summary>
        /// Runs on every key press. It compares the box text with the stored parameter, refreshes
        /// the partner label, and on a difference sets WurdeGeändertFlag and saves. Unlike
        /// FB_TextBox_LostFocus, it does not fill empty text, rewrite spelling, set SaveChangeflag
        /// or record LastControl.
        /// </summary>
        private void Change_Description(object sender)
        {
            bool WurdeGeändert = false;
// .Name --> Tag auswerten...
            if (sender is TextBox)
            {
                // The Tag must be set. This method has no catch of its own, so any exception here
                // or below goes back to the KeyPress handler.
                string sName = ((TextBox)sender).Tag.ToString();
                // With neither prefix, INNummer stays 0. Neither switch then matches, and the
                // label with the same tag is set to an empty string.
                int Nummer = -1;
                int INNummer = 0;
                if (Strings.InStr(1, sName, "PV_IN", CompareMethod.Binary) > 0)
                {
                    INNummer = 1;
                    // For example, the tag "PV_IN12" gives Right(…, 2) = "12", which is index 12
                    // in In_Parameter.
                    Nummer = Conversions.ToInteger(Strings.Right(sName, (sName.Length - 5)));
                }
                else if (Strings.InStr(1, sName, "PV_OUT", CompareMethod.Binary) > 0)
                {
                    INNummer = 2;
                    Nummer = Conversions.ToInteger(Strings.Right(sName, (sName.Length - 6)));
                }
                string NeuerText = "";
                NeuerText = ((TextBox)sender).Text;
// Feststellen, ob glbPvadr geändert wurde...
                switch (INNummer)
                {
                    case 1:
                        {
                            // Text that parses as an address is compared field by field: GR, PV,
                            // Offset, and the stored Anzahl against BitAnzahl. Other text counts
                            // as a constant and is compared with sVorgabe, case-sensitively.
                            if (IsPVADR(NeuerText))
                            {
                                var hwPV = GlobalFile.MakePVFromString(NeuerText);
                                if (glbFB.In_Parameter[Nummer].GR != hwPV.GR)
                                    WurdeGeändert = true;
                                if (glbFB.In_Parameter[Nummer].PV != hwPV.PV)
                                    WurdeGeändert = true;
                                if (glbFB.In_Parameter[Nummer].Offset != hwPV.Offset)
                                    WurdeGeändert = true;
                                if (glbFB.In_Parameter[Nummer].Anzahl != hwPV.BitAnzahl)
                                    WurdeGeändert = true;
                            }
                            else if (Operators.CompareString(glbFB.In_Parameter[Nummer].sVorgabe, NeuerText, false) != 0)
                                WurdeGeändert = true;
                            break;
                        }
                    case 2:
                        {
                            // Outputs follow the same rule against Out_Parameter[Nummer].
                            if (IsPVADR(NeuerText))
                            {
                                var hwPV = GlobalFile.MakePVFromString(NeuerText);
                                if (glbFB.Out_Parameter[Nummer].GR != hwPV.GR)
                                    WurdeGeändert = true;
                                if (glbFB.Out_Parameter[Nummer].PV != hwPV.PV)
                                    WurdeGeändert = true;
                                if (glbFB.Out_Parameter[Nummer].Offset != hwPV.Offset)
                                    WurdeGeändert = true;
                                if (glbFB.Out_Parameter[Nummer].Anzahl != hwPV.BitAnzahl)
                                    WurdeGeändert = true;
                            }
                            else if (Operators.CompareString(glbFB.Out_Parameter[Nummer].sVorgabe, NeuerText, false) != 0)
                                WurdeGeändert = true;
                            break;
                        }
                }

// zugehöriges Label "aktualisieren"...
                foreach (Control con in SplitContainer1.Panel2.Controls)
                {
                    // The label whose Tag equals the box's tag is its partner. The loop stops
                    // after the first such label.
                    if (con is Label && Operators.ConditionalCompareObjectEqual(con.Tag, sName, false))
                    {
                        string WiederAnzeigename = "";
                        // The text is parsed again for the label, even when it held a constant
                        // rather than an address.
                        var hwPV = GlobalFile.MakePVFromString(NeuerText);
                        switch (INNummer)
                        {
                            case 1:
                                {
                                    // For inputs, the stored sVorgabe decides the label, not the
                                    // new text. If it is exactly empty, the VDF name is used:
                                    // GlobalName when BitAnzahl > 1, or BitNamen[Offset] when it
                                    // is 1. Non-blank text gives "CONST", and null or whitespace
                                    // gives "". A bit count of 0 leaves the label empty.
                                    if (glbFB.In_Parameter[Nummer].sVorgabe != null && glbFB.In_Parameter[Nummer].sVorgabe.Length < 1)
                                    {
                                        if (hwPV.BitAnzahl > 1)
                                            WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].GlobalName;
                                        if (hwPV.BitAnzahl == 1)
                                            WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].BitNamen[hwPV.Offset];
                                    }
                                    else if (glbFB.In_Parameter[Nummer].sVorgabe != null && glbFB.In_Parameter[Nummer].sVorgabe.Trim().Length > 0)
                                        WiederAnzeigename = "CONST";
                                    else
                                        WiederAnzeigename = "";
                                    break;
                                }
                            case 2:
                                {
                                    // Outputs have no constant case, so the label always comes
                                    // from the VDF entry, or is empty when the bit count is 0.
                                    if (hwPV.BitAnzahl > 1)
                                        WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].GlobalName;
                                    if (hwPV.BitAnzahl == 1)
                                        WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].BitNamen[hwPV.Offset];
                                    break;
                                }
                        }

                        ((Label)con).Text = WiederAnzeigename;
                        break;
                    }
                }

                // Save_Controls_into_glbFB runs before Insert_glbFB_in_FB_LIST, so the list
                // receives glbFB with the edited values already copied in.
                if (WurdeGeändert)
                {
                    WurdeGeändertFlag = true;
                    Save_Controls_into_glbFB();
                    Insert_glbFB_in_FB_LIST();
                }

            }
        }

        /// <summary>
        /// The focused box is drawn in bold, and FB_TextBox_LostFocus restores the regular style. A
        /// new Font object is created on each call.
        /// </summary>
        private void FB_TextBox_GotFocus(object sender, System.EventArgs e)
        {
            ((TextBox)sender).Font = new System.Drawing.Font("Times New Roman", 10f, System.Drawing.FontStyle.Bold);
        }

        /// <summary>
        /// Does the same check as Change_Description with these extras: it records the box in
        /// LastControl, replaces blank text with "0/0/0/0", rewrites valid addresses in the
        /// spelling MakeStringFromPV gives, and sets SaveChangeflag when something changed.
        /// </summary>
        private void FB_TextBox_LostFocus(object sender, System.EventArgs e)
        {
            try
            {
                ((TextBox)sender).Font = new System.Drawing.Font("Times New Roman", 10f, System.Drawing.FontStyle.Regular);
                // LastControl is set before any parsing, so it holds this box even when a later
                // step throws.
                LastControl = RuntimeHelpers.GetObjectValue(sender);

                bool WurdeGeändert = false;

                // .Name --> Tag auswerten...
                if (sender is TextBox)
                {
                    string sName = ((TextBox)sender).Tag.ToString();
                    int Nummer = -1;
                    int INNummer = 0;
                    if (Strings.InStr(1, sName, "PV_IN", CompareMethod.Binary) > 0)
                    {
                        INNummer = 1;
                        Nummer = Conversions.ToInteger(Strings.Right(sName, (sName.Length - 5)));
                    }
                    else if (Strings.InStr(1, sName, "PV_OUT", CompareMethod.Binary) > 0)
                    {
                        INNummer = 2;
                        Nummer = Conversions.ToInteger(Strings.Right(sName, (sName.Length - 6)));
                    }
                    string NeuerText = "";
                    NeuerText = ((TextBox)sender).Text;
                    // Text with only whitespace counts as empty. The filled-in text then goes
                    // through the same parse and compare as typed text.
                    if (NeuerText.Trim().Length == 0)
                    {
                        // wenn LEER, dann 0 einsetzen...
                        NeuerText = "0/0/0/0";
                        ((TextBox)sender).Text = NeuerText;
                    }

                    // Feststellen, ob glbPvadr geändert wurde...
                    switch (INNummer)
                    {
                        case 1:
                            {
                                if (IsPVADR(NeuerText))
                                {
                                    var hwPV = GlobalFile.MakePVFromString(NeuerText);
                                    if (glbFB.In_Parameter[Nummer].GR != hwPV.GR)
                                        WurdeGeändert = true;
                                    if (glbFB.In_Parameter[Nummer].PV != hwPV.PV)
                                        WurdeGeändert = true;
                                    if (glbFB.In_Parameter[Nummer].Offset != hwPV.Offset)
                                        WurdeGeändert = true;
                                    if (glbFB.In_Parameter[Nummer].Anzahl != hwPV.BitAnzahl)
                                        WurdeGeändert = true;
                                    // The address is written out again from its parsed form. If
                                    // that spelling differs from what was typed, the box shows the
                                    // rewritten form. The change test above used parsed fields, so
                                    // a difference only in spelling does not count as a change.
                                    var Rechtschreibung = GlobalFile.MakeStringFromPV(hwPV);
                                    if (Operators.CompareString(Rechtschreibung, NeuerText, false) != 0)
                                        ((TextBox)sender).Text = Rechtschreibung;
                                }
                                else if (Operators.CompareString(glbFB.In_Parameter[Nummer].sVorgabe, NeuerText, false) != 0)
                                    WurdeGeändert = true;
                                break;
                            }
                        case 2:
                            {
                                if (IsPVADR(NeuerText))
                                {
                                    var hwPV = GlobalFile.MakePVFromString(NeuerText);
                                    if (glbFB.Out_Parameter[Nummer].GR != hwPV.GR)
                                        WurdeGeändert = true;
                                    if (glbFB.Out_Parameter[Nummer].PV != hwPV.PV)
                                        WurdeGeändert = true;
                                    if (glbFB.Out_Parameter[Nummer].Offset != hwPV.Offset)
                                        WurdeGeändert = true;
                                    if (glbFB.Out_Parameter[Nummer].Anzahl != hwPV.BitAnzahl)
                                        WurdeGeändert = true;
                                    // Output addresses are rewritten in the same way.
                                    var Rechtschreibung = GlobalFile.MakeStringFromPV(hwPV);
                                    if (Operators.CompareString(Rechtschreibung, NeuerText, false) != 0)
                                        ((TextBox)sender).Text = Rechtschreibung;
                                }
                                else if (Operators.CompareString(glbFB.Out_Parameter[Nummer].sVorgabe, NeuerText, false) != 0)
                                    WurdeGeändert = true;
                                break;
                            }
                    }

                    // zugehöriges Label "aktualisieren"...
                    foreach (Control con in SplitContainer1.Panel2.Controls)
                    {
                        if (con is Label && Operators.ConditionalCompareObjectEqual(con.Tag, sName, false))
                        {
                            // The label refresh follows the same rules as in Change_Description,
                            // but uses the text after blank filling.
                            string WiederAnzeigename = "";
                            var hwPV = GlobalFile.MakePVFromString(NeuerText);
                            switch (INNummer)
                            {
                                case 1:
                                    {
                                        if (glbFB.In_Parameter[Nummer].sVorgabe != null && glbFB.In_Parameter[Nummer].sVorgabe.Length < 1)
                                        {
                                            if (hwPV.BitAnzahl > 1)
                                                WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].GlobalName;
                                            if (hwPV.BitAnzahl == 1)
                                                WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].BitNamen[hwPV.Offset];
                                        }
                                        else if (glbFB.In_Parameter[Nummer].sVorgabe != null && glbFB.In_Parameter[Nummer].sVorgabe.Trim().Length > 0)
                                            WiederAnzeigename = "CONST";
                                        else
                                            WiederAnzeigename = "";
                                        break;
                                    }
                                case 2:
                                    {
                                        if (hwPV.BitAnzahl > 1)
                                            WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].GlobalName;
                                        if (hwPV.BitAnzahl == 1)
                                            WiederAnzeigename = GlobalFile.glbProject.VDF[hwPV.GR, hwPV.PV].BitNamen[hwPV.Offset];
                                        break;
                                    }
                            }

                            ((Label)con).Text = WiederAnzeigename;
                            break;
                        }
                    }

                    // Besides WurdeGeändertFlag and the save calls, leaving focus also sets
                    // SaveChangeflag.
                    if (WurdeGeändert)
                    {
                        WurdeGeändertFlag = true;
                        Save_Controls_into_glbFB();
                        Insert_glbFB_in_FB_LIST();
                        SaveChangeflag = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // Exceptions from parsing, indexing or the VDF lookup end the handler silently.
                // The font and LastControl may already have been set by then.
                Exception Err = ex;
            }
        }

        private void FB_Button_DoubleClick(object sender, System.EventArgs e)
        {
            // A double click does the same as a single click. FB_Button_Click never reads its
            // EventArgs, so null is accepted.
            FB_Button_Click(sender, null);
        }

        private void FB_Mittenrein_Click(object sender, System.EventArgs e)
        {
            dgv_FB_List.Focus();
        }

        private void FB_Button_Mousedown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // Only the right button acts. The cursor is turned into form client coordinates,
                // which are then passed as the position relative to SplitContainer1, and
                // FBManagerNEUAnlegenToolStripMenuItem is hidden first.
                var Punkt = PointToClient(Cursor.Position);
                FBManagerNEUAnlegenToolStripMenuItem.Visible = false;
                ContextMenuStrip1.Show(SplitContainer1, Punkt);
            }
        }

        /// <summary>
        /// Dispatches on the button's tag. "SAVE_FB" saves and shows the block's vendor details. A
        /// tag containing "PV_" opens the address dialog for that parameter. A tag can trigger both
        /// branches if it contains both strings.
        /// </summary>
        private void FB_Button_Click(object sender, System.EventArgs e)
        {
            try
            {
                string sTag = "";
                sTag = Conversions.ToString(((Control)sender).Tag);

// Button = Save-Changes
                if (Strings.InStr(sTag, "SAVE_FB", CompareMethod.Binary) > 0)
                {
                    Save_Controls_into_glbFB();
                    Insert_glbFB_in_FB_LIST();
                    Interaction.MsgBox("Vendor: " + glbFB.Vendor + "\r\n" + glbFB.Copyright + "\r\nversion:" + glbFB.Version + "\r\ncreated " + glbFB.DateCreated, MsgBoxStyle.OkOnly, null);
                }

// Button=PV-Button, also abfragen welcher: INPUT, OUTPUT...
                if (Strings.InStr(1, sTag, "PV_", CompareMethod.Binary) > 0)
                {
                    // welche Nummer:
                    int Nummer = -1;
                    // INNummer 1 means input, 2 means output, and 3 means "PV_BEDINGUNG_DATA",
                    // which keeps Nummer at -1 because type lookup uses no index for it.
                    int INNummer = 0;

                    if (Strings.InStr(1, sTag, "PV_IN", CompareMethod.Binary) > 0)
                    {
                        INNummer = 1;
                        Nummer = Conversions.ToInteger(Strings.Right(sTag, (sTag.Length - 5)));
                    }
                    else if (Strings.InStr(1, sTag, "PV_OUT", CompareMethod.Binary) > 0)
                    {
                        INNummer = 2;
                        Nummer = Conversions.ToInteger(Strings.Right(sTag, (sTag.Length - 6)));
                    }
                    // This test comes after the IN/OUT tests and overrides them.
                    // "PV_BEDINGUNG_DATA" contains neither "PV_IN" nor "PV_OUT", so it reaches
                    // this point with INNummer 0.
                    if (Strings.InStr(1, sTag, "PV_BEDINGUNG_DATA", CompareMethod.Binary) > 0)
                        INNummer = 3;
                    // INNummer is only ever 0 to 3 here, so every "PV_" tag enters this block,
                    // including one that matches none of the three patterns.
                    if (INNummer > -1)
                    {
                        string sSuchString = "";
                        // Finds the text box whose tag equals the button's tag: the lengths are
                        // equal and the full-length left part matches. Its text becomes the
                        // starting address. Without such a box, sSuchString stays empty.
                        foreach (Control con in SplitContainer1.Panel2.Controls)
                        {
                            if (con.Tag != null)
                            {
                                if (Strings.Len(con.Tag) == Strings.Len(sTag))
                                {
                                    if (Operators.CompareString(Strings.Left(Conversions.ToString(con.Tag), Strings.Len(sTag)), sTag, false) == 0)
                                    {
                                        if (con is TextBox)
                                        {
                                            sSuchString = ((TextBox)con).Text;
                                            break;
                                        }
                                    }
                                }
                            }
                        }

// Parameter = Uhzeit!
                        if (INNummer == 3 & glbFB.Trigger == 13)
                        {
                            // For a PV_BEDINGUNG_DATA button when glbFB.Trigger is 13, only this
                            // message appears. No dialog opens and nothing is saved.
                            Interaction.MsgBox("uhrzeit", MsgBoxStyle.OkOnly, null);
                        }
                        else
                        {
                            // OPRestrictions, um zu wissen, was die Adressbox auswerten soll oder eher soll...
                            // PVR = nur BIT oder nur Word oder Double-Word ode QUAD...
                            // ==================== zuerst mal BITANZAHL anlegen...
                            var glbPVADR = new PVADR();
                            try
                            {
                                // If the text does not parse, the exception is dropped and
                                // glbPVADR stays the freshly constructed PVADR.
                                glbPVADR = GlobalFile.MakePVFromString(sSuchString);
                            }
                            catch (Exception ex)
                            {
                                Exception Err = ex;
                            }
                            // The declared type comes from In_Parameter_Type or Out_Parameter_Type
                            // at the tag's index. Condition data is always treated as "BIT". With
                            // INNummer 0 the type stays empty and reaches the default case.
                            string hwSpeichertyp = "";
                            if (INNummer == 1)
                                hwSpeichertyp = glbFB.In_Parameter_Type[Nummer];
                            if (INNummer == 2)
                                hwSpeichertyp = glbFB.Out_Parameter_Type[Nummer];
                            if (INNummer == 3)
                                hwSpeichertyp = "BIT";
                            var argSpeicherTyp1 = BitCountMode.PV_Only;
                            // Sets the bit count and dialog mode from the type. "BIT" gives 1 bit
                            // with ZeroAndOneOnly. An unknown, empty or null type gives 16 bits
                            // with WordSelection. Every other listed type ends with PV_Only, since
                            // REAL, DINT and BYTE replace their first assignment. For example,
                            // "DINT" gives 32 bits with PV_Only.
                            switch (hwSpeichertyp ?? "")
                            {
                                case "REAL":
                                    {
                                        glbPVADR.BitAnzahl = 32;
                                        argSpeicherTyp1 = BitCountMode.BitCount32;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                case "DINT":
                                    {
                                        glbPVADR.BitAnzahl = 32;
                                        argSpeicherTyp1 = BitCountMode.BitCount32;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                case "BIT":
                                    {
                                        glbPVADR.BitAnzahl = 1;
                                        argSpeicherTyp1 = BitCountMode.ZeroAndOneOnly;
                                        break;
                                    }
                                case "BYTE":
                                    {
                                        glbPVADR.BitAnzahl = 8;
                                        argSpeicherTyp1 = BitCountMode.ZeroOr16Only;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                case "INT":
                                    {
                                        glbPVADR.BitAnzahl = 16;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                case "ARRAY INT":
                                    {
                                        glbPVADR.BitAnzahl = 16;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                case "DOUBLE":
                                    {
                                        glbPVADR.BitAnzahl = 64;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                case "QUAD":
                                    {
                                        glbPVADR.BitAnzahl = 64;
                                        argSpeicherTyp1 = BitCountMode.PV_Only;
                                        break;
                                    }
                                default:
                                    {
                                        glbPVADR.BitAnzahl = 16;
                                        argSpeicherTyp1 = BitCountMode.WordSelection;
                                        break;
                                    }
                            }

                            // The dialog gets a free offset mode and the chosen bit-count mode,
                            // and starts from the parsed address carrying the type's bit count.
                            var PVR = new PVRestrictions(OffsetMode.free, argSpeicherTyp1);
                            var frmVDFgruppe = new frmVDFGruppe(PVR, (byte)1);
                            frmVDFgruppe.ActualPV = glbPVADR;

                            // speichern...
                            string sAlteAdresse = GlobalFile.MakeStringFromPV(frmVDFgruppe.ActualPV);
                            string sNeueAdresse = "";
                            // sAlteAdresse was taken from ActualPV after the bit count was
                            // overwritten, so a changed bit count alone counts as a new address.
                            // Cancel returns with no control changed and nothing saved.
                            if (frmVDFgruppe.ShowDialog() == DialogResult.OK)
                            {
                                sNeueAdresse = GlobalFile.MakeStringFromPV(frmVDFgruppe.ActualPV);
                                if (Operators.CompareString(sNeueAdresse, sAlteAdresse, false) != 0)
                                    SaveChangeflag = true;
                            }
                            else
                                return;
                            // After OK, the label with the button's exact tag gets the VDF name of
                            // the chosen address, even if the address did not change. The matching
                            // text box gets the new address text.
                            foreach (Control con in SplitContainer1.Panel2.Controls)
                            {
                                if (con is Label)
                                {
                                    if (con.Tag is object && con.Tag != null)
                                    {
                                        if (Strings.Len(con.Tag) == Strings.Len(sTag))
                                        {
                                            if (Operators.CompareString(Strings.Left(Conversions.ToString(con.Tag), Strings.Len(sTag)), sTag, false) == 0)
                                            {
                                                string WiederAnzeigename = "";
                                                // GlobalName is used for more than one bit and
                                                // BitNamen[Offset] for exactly one bit. A bit count
                                                // of 0 leaves the label empty.
                                                if (frmVDFgruppe.ActualPV.BitAnzahl > 1)
                                                    WiederAnzeigename = GlobalFile.glbProject.VDF[frmVDFgruppe.ActualPV.GR, frmVDFgruppe.ActualPV.PV].GlobalName;
                                                if (frmVDFgruppe.ActualPV.BitAnzahl == 1)
                                                    WiederAnzeigename = GlobalFile.glbProject.VDF[frmVDFgruppe.ActualPV.GR, frmVDFgruppe.ActualPV.PV].BitNamen[frmVDFgruppe.ActualPV.Offset];
                                                ((Label)con).Text = WiederAnzeigename;
                                            }
                                        }
                                    }
                                }
                                if (con is TextBox && con.Tag != null)
                                {
                                    try
                                    {
                                        if (Strings.Len(con.Tag) == Strings.Len(sTag))
                                        {
                                            if (Operators.CompareString(Strings.Left(Conversions.ToString(con.Tag), Strings.Len(sTag)), sTag, false) == 0)
                                            {
                                                // The text box is only rewritten, and SaveChangeflag
                                                // set, when its text differs from the new address. A
                                                // difference in spelling alone is enough.
                                                if (Operators.CompareString(((TextBox)con).Text, sNeueAdresse, false) == 0)
                                                {
                                                }
                                                else
                                                {
                                                    ((TextBox)con).Text = sNeueAdresse;
                                                    SaveChangeflag = true;
                                                }
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failure while updating one text box is dropped, and
                                        // the loop moves on to the remaining controls.
                                        Exception Err = ex;
                                    }
                                }
                            }
                            // After OK, the controls are always saved into glbFB and the list is
                            // always updated, even when the address is unchanged.
                            Save_Controls_into_glbFB();
                            Insert_glbFB_in_FB_LIST();
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                // Any other exception, including one from the dialog or the VDF lookup, ends the
                // click without a message.
                Exception Err = ex;
            }
        }
    }
}
