/*
 * Handles key presses in the script editor's rich text box, RTF. It sets the change and edit flags
 * that the rest of the control reads, lets a visible completion list take navigation keys, and
 * saves an undo snapshot before caret-moving and deleting keys. It also repaints the line-number
 * panel when lines may change, and then raises the control's own KeyDown. F1 passes the word at
 * the caret to DirektHilfe_zu_Keywords, which picks a help topic. F11 and F12 open a frmVDFGruppe
 * address dialog and write its result into the script. F11 either rewrites the argument list
 * between the parentheses of the current line or types the text through sSendkeys, which escapes
 * SendKeys control characters.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class SCRIPT_CodeBox : UserControl
    {

        /// <summary>
        /// Runs before the box applies the key, so any state read here, such as RTF.Rtf for the
        /// undo snapshot, is still the state before this keystroke. PasteFlag and UndoFlag are
        /// cleared on every key down, so each stays true only until the next key. Several paths
        /// return early: list navigation, F11 on a global name, F11 with no word, and F11 on an
        /// unknown word. Those returns skip the undo snapshot, the line-number repaint and
        /// OnKeyDown.
        /// </summary>
        private void RTF_KeyDown(object sender, KeyEventArgs e)
        {
            GlobalFile.h_GlobalNames_Entry G;
            int GR, PV, Offset;
            int BitAnzahl = default;
            // Set for Ctrl+V, Ctrl+X and Ctrl+Z so that the line-number panel is repainted for
            // these edits as well as for Delete, Back and Return.
            bool PasteIgnoreFlag = false;

            PasteFlag = false;
            UndoFlag = false;

            // Turns the key code into a character so the list boxes' KeyPress handlers can be
            // reused for navigation. For example, Keys.Return is 13, so c.KeyChar becomes a
            // carriage return.
            var c = new KeyPressEventArgs(Strings.ChrW((int)e.KeyCode));

            if (e.Control & e.KeyCode == Keys.C)
            {
                e.Handled = true;
                Copy();
            }

            // With Control held, only V, X and Z change any flags. Every Ctrl combination, F keys
            // included, bypasses the undo snapshot, which sits in the else branch, and goes
            // straight to the line-number check and OnKeyDown.
            if (e.Control)
            {
                switch (e.KeyCode)
                {
                    case Keys.A:
                        {
                            RTF.Modified = RTF.Modified;
                            break;
                        }

                    case Keys.C:
                        {
                            Copy();
                            break;
                        }

                    // The box has not pasted yet when KeyDown runs. RTF.Modified and HasChanged
                    // are therefore set ahead of the actual edit.
                    case Keys.V:
                        {
                            PasteFlag = true;
                            RTF.Modified = true;
                            HasChanged = true;
                            PasteIgnoreFlag = true;
                            break;
                        }

                    case Keys.X:
                        {
                            RTF.Modified = true;
                            HasChanged = true;
                            PasteIgnoreFlag = true;
                            break;
                        }

                    // Undo is left to the box itself. This only records that the keystroke was an
                    // undo and marks the script changed.
                    case Keys.Z:
                        {
                            UndoFlag = true;
                            RTF.Modified = true;
                            HasChanged = true;
                            PasteIgnoreFlag = true;
                            break;
                        }
                }
            }
            else
            {
                switch (e.KeyCode)
                {
                    // While a completion list is visible, these keys drive the list and return
                    // early. That also skips the undo snapshot, the line-number repaint and
                    // OnKeyDown. ListBox1 takes the key when both lists are visible. Without a
                    // visible list, only the snapshot below applies to these keys, and Return
                    // also marks the script as changed.
                    case Keys.Down:
                    case Keys.Up:
                    case Keys.Return:
                    case Keys.Next:
                    case Keys.Prior:
                        {
                            if (ListBox1.Visible)
                            {
                                ListBox1_KeyPress(null, c);
                                e.Handled = true;
                                return;
                            }
                            else if (ListBox2.Visible)
                            {
                                ListBox2_KeyPress(null, c);
                                e.Handled = true;
                                return;
                            }

                            if (e.KeyCode == Keys.Return)
                                HasChanged = true;

                            break;
                        }

                    // Keys not handled by the case above end up here. The inner switch splits them
                    // into keys that leave the text alone, F1 help, the F11 and F12 dialogs, and
                    // all other keys, which mark the script changed.
                    default:
                        {
                            switch (e.KeyCode)
                            {
                                // Navigation, modifier, function, browser, media and IME keys do
                                // not alter the text, so HasChanged stays as it was. Delete and
                                // Back are not in this list, so they fall to the default case.
                                case Keys.Up:
                                case Keys.Down:
                                case Keys.Left:
                                case Keys.Right:
                                case Keys.Cancel:
                                case Keys.Alt:
                                case Keys.Apps:
                                case Keys.Attn:
                                case Keys.BrowserBack:
                                case Keys.BrowserFavorites:
                                case Keys.BrowserForward:
                                case Keys.BrowserHome:
                                case Keys.BrowserRefresh:
                                case Keys.BrowserSearch:
                                case Keys.BrowserStop:
                                case Keys.Capital:
                                case Keys.Clear:
                                case Keys.Control:
                                case Keys.ControlKey:
                                case Keys.Crsel:
                                case Keys.Enter:
                                case Keys.End:
                                case Keys.EraseEof:
                                case Keys.Escape:
                                case Keys.Execute:
                                case Keys.Exsel:
                                case Keys.F10:
                                case Keys.F13:
                                case Keys.F14:
                                case Keys.F15:
                                case Keys.F16:
                                case Keys.F17:
                                case Keys.F18:
                                case Keys.F19:
                                case Keys.F2:
                                case Keys.F20:
                                case Keys.F21:
                                case Keys.F22:
                                case Keys.F23:
                                case Keys.F24:
                                case Keys.F3:
                                case Keys.F4:
                                case Keys.F5:
                                case Keys.F6:
                                case Keys.F7:
                                case Keys.F8:
                                case Keys.F9:
                                case Keys.FinalMode:
                                case Keys.HanjaMode:
                                case Keys.Help:
                                case Keys.Home:
                                case Keys.IMEAccept:
                                case Keys.IMEConvert:
                                case Keys.IMEModeChange:
                                case Keys.IMENonconvert:
                                case Keys.Insert:
                                case Keys.JunjaMode:
                                case Keys.KanaMode:
                                case Keys.KeyCode:
                                case Keys.LaunchApplication1:
                                case Keys.LaunchApplication2:
                                case Keys.LaunchMail:
                                case Keys.LButton:
                                case Keys.LControlKey:
                                case Keys.LMenu:
                                case Keys.LShiftKey:
                                case Keys.LWin:
                                case Keys.MButton:
                                case Keys.MediaNextTrack:
                                case Keys.MediaPlayPause:
                                case Keys.MediaPreviousTrack:
                                case Keys.MediaStop:
                                case Keys.Menu:
                                case Keys.Modifiers:
                                case Keys.Next:
                                case Keys.NoName:
                                case Keys.None:
                                case Keys.NumLock:
                                case Keys.Pa1:
                                case Keys.Pause:
                                case Keys.Play:
                                case Keys.Print:
                                case Keys.Prior:
                                case Keys.ProcessKey:
                                case Keys.RButton:
                                case Keys.RControlKey:
                                case Keys.RMenu:
                                case Keys.RShiftKey:
                                case Keys.RWin:
                                case Keys.Scroll:
                                case Keys.Select:
                                case Keys.SelectMedia:
                                case Keys.Shift:
                                case Keys.ShiftKey:
                                case Keys.Snapshot:
                                case Keys.VolumeDown:
                                case Keys.VolumeMute:
                                case Keys.VolumeUp:
                                case Keys.XButton1:
                                case Keys.XButton2:
                                case Keys.Zoom:
                                    {
                                        break;
                                    }

                                case Keys.F1:
                                    {
                                        // Shows help for the word under the caret. Exceptions are
                                        // handled inside that method.
                                        DirektHilfe_zu_Keywords();
                                        break;
                                    }

                                // F11 reads the vdf. call under the caret, preloads the dialog
                                // with the arguments already written on the line, and writes the
                                // address the user picks back into the line.
                                case Keys.F11:
                                    {
                                        int LineNo, LineStart, WordStart;
                                        string Zeile;
                                        string WortAtCursor;
                                        int bitCount = 0;
                                        int gr = 0;
                                        int pv = 0;
                                        int offs = 0;
                                        int anz = 1;

                                        // RTF.Lines is empty when the box has no text, so the
                                        // check below stops the line index from being used on an
                                        // empty array.
                                        LineNo = RTF.GetLineFromCharIndex(RTF.SelectionStart);
                                        if (RTF.Lines.Length == 0)
                                            break;
                                        // Zeile is lowercased and trimmed. Every position later
                                        // found in it (pos, posClose, posComma) is 1-based and
                                        // counted from the first non-blank character. The
                                        // write-back adds the line's indent to map these positions
                                        // back onto the raw line.
                                        Zeile = RTF.Lines.GetValue(LineNo).ToString().ToLower().Trim(); // Eingegebene Zeile
                                        WordStart = RTF.SelectionStart; // Cursorposition
                                        LineStart = modRTF_Net.get_LineStartPosition(RTF, LineNo); // Position des Zeilenbeginns

                                        // Nachsehen, ob Wort unter Cursor with VDF übereinstimmt
                                        WortAtCursor = GetWordAtPosition(WordStart).ToLower();

                                        // Without a word under the caret there is nothing to edit.
                                        // The return also skips OnKeyDown.
                                        if (WortAtCursor.Length == 0)
                                        {
                                            return;
                                        }

                                        // Nachsehen, ob Global Name at Textposition
                                        if (GlobalFile.Script_use_GlobalNames)
                                        {
                                            // The name between the global-name prefix and suffix
                                            // is looked up first. A global name shows the
                                            // completion list instead of the address dialog.
                                            int idxStart = Strings.InStr(1, WortAtCursor, GlobalFile.glb_Script_GlobalNamen_Prefix, CompareMethod.Binary);
                                            if (idxStart > 0)
                                            {
                                                int idxEnd = Strings.InStr(idxStart + 1, WortAtCursor, GlobalFile.glb_Script_GlobalNamen_Suffix, CompareMethod.Binary);
                                                if (idxEnd > idxStart)
                                                {
                                                    // Example: with a one-character prefix at position 1
                                                    // and the suffix at position 6, Mid starts at 2 and
                                                    // takes 6 - 1 - 1 = 4 characters, which are the
                                                    // characters between prefix and suffix.
                                                    string name = Strings.Mid(WortAtCursor, idxStart + GlobalFile.glb_Script_GlobalNamen_Prefix.Length,
                                                        idxEnd - 1 - GlobalFile.glb_Script_GlobalNamen_Prefix.Length).ToLower();
                                                    // The extracted name is lowercased, so the lookup
                                                    // matches only keys stored in lowercase.
                                                    if (GlobalFile.h_GlobalNames.ContainsKey(name))
                                                    {
                                                        G = (GlobalFile.h_GlobalNames_Entry)GlobalFile.h_GlobalNames[name];
                                                        GR = G.GR;
                                                        PV = G.PV;
                                                        Offset = G.Offset;
                                                        BitAnzahl = G.Bitanzahl;

                                                        ListboxLabel.Text = "";
                                                        // ÜberF11_Flag is set before ShowIntellisense so the
                                                        // list is known to have been opened from F11. The
                                                        // return then skips the address dialog.
                                                        ÜberF11_Flag = true;
                                                        ShowIntellisense("var", name, 4);

                                                        return;
                                                    }
                                                }
                                            }
                                        }

                                        string wortAtCursor = WortAtCursor.ToLower();
                                        PVRestrictions pRest;

                                        // The word must equal a full function name, "vdf."
                                        // included. The comparison is binary, but the word is
                                        // already lowercase. Each matching group sets the dialog
                                        // restrictions, the bitCount passed to frmVDFGruppe, and
                                        // anz, the default bit count used when the line gives
                                        // none.
                                        if (Operators.CompareString(wortAtCursor, "vdf.readbitb", false) == 0 |
                                            Operators.CompareString(wortAtCursor, "vdf.writebitb", false) == 0)
                                        {
                                            // Bit access allows any offset and a single bit, so
                                            // anz keeps its initial 1.
                                            pRest = new PVRestrictions(OffsetMode.free, BitCountMode.ZeroAndOneOnly);
                                            bitCount = 1;
                                        }
                                        else if (Operators.CompareString(wortAtCursor, "vdf.readint", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.readword", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writeint", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writeword", false) == 0)
                                        {
                                            // 16-bit access needs offset zero. anz defaults to 16
                                            // unless the line's argument list supplies a fourth
                                            // field.
                                            pRest = new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.BitCount16);
                                            bitCount = 2;
                                            anz = 16;
                                        }
                                        else if (Operators.CompareString(wortAtCursor, "vdf.readreal", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writereal", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writedint", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.readdint", false) == 0)
                                        {
                                            // 32-bit access follows the same pattern, with a
                                            // default of 32.
                                            pRest = new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.BitCount32);
                                            bitCount = 2;
                                            anz = 32;
                                        }
                                        else if (Operators.CompareString(wortAtCursor, "vdf.readdouble", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writedouble", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writequad", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.readquad", false) == 0)
                                        {
                                            // 64-bit access follows the same pattern, with a
                                            // default of 64.
                                            pRest = new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.BitCount64);
                                            bitCount = 2;
                                            anz = 64;
                                        }
                                        else if (Operators.CompareString(wortAtCursor, "vdf.readascii", false) == 0 |
                                                 Operators.CompareString(wortAtCursor, "vdf.writeascii", false) == 0)
                                        {
                                            // ASCII access selects words rather than bits.
                                            // bitCount stays 0 and anz stays 1.
                                            pRest = new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.WordSelection);
                                        }
                                        else
                                        {
                                            // Any other word leaves F11 without effect, and
                                            // OnKeyDown is skipped.
                                            return;
                                        }

                                        // The dialog is built now and receives the parsed address
                                        // after the line has been read.
                                        var pvd = new frmVDFGruppe(pRest, (byte)bitCount);
                                        int posClose = 0, posComma = 0;
                                        string[] subs = null;
                                        try
                                        {
                                            // Both Zeile and WortAtCursor are lowercase, so a
                                            // binary search finds the word. pos is 1-based, and 0
                                            // means the word is not on the line.
                                            int pos = Strings.InStr(1, Zeile, WortAtCursor, CompareMethod.Binary);
                                            if (pos > 0)
                                            {
                                                // Despite its name, posClose holds the position of
                                                // the first "(" after the word's first character,
                                                // and it is 0 if there is none.
                                                posClose = Strings.InStr(pos + 1, Zeile, "(", CompareMethod.Text);
                                                if (posClose == 0)
                                                {
                                                    // Without parentheses, the text after the word is
                                                    // read as comma-separated arguments. Example: for
                                                    // "vdf.readint 3,7" (length 15, pos 1, word length
                                                    // 11), Right takes 15 - 1 - 11 = 3 characters,
                                                    // "3,7". The single character right after the word
                                                    // is skipped.
                                                    Zeile = Strings.Right(Zeile, Zeile.Length - pos - WortAtCursor.Length).Trim();
                                                    subs = Strings.Split(Zeile, ",");
                                                    if (subs.Length > 0)
                                                    {
                                                        // Conversions.ToInteger throws on non-numeric text.
                                                        // The catch below then ends parsing and keeps the
                                                        // values read so far. posComma stays 0 on this path,
                                                        // so the result is typed in rather than written into
                                                        // the line.
                                                        gr = Conversions.ToInteger(subs[0]);
                                                        if (subs.Length > 1)
                                                        {
                                                            pv = Conversions.ToInteger(subs[1]);
                                                        }
                                                    }
                                                }
                                                else if (posClose > 0)
                                                {
                                                    // posComma holds the position of the first ")" after
                                                    // "(". Only a ")" that follows "(" counts as an
                                                    // argument list.
                                                    posComma = Strings.InStr(posClose + 1, Zeile, ")", CompareMethod.Binary);
                                                    if (posClose > 0 & posComma > posClose)
                                                    {
                                                        // Example: "vdf.readint(3, 7)" has "(" at 12 and ")"
                                                        // at 17. Mid(Zeile, 13, 4) gives "3, 7", which
                                                        // splits into "3" and " 7".
                                                        subs = Strings.Split(Strings.Mid(Zeile, posClose + 1, posComma - posClose - 1), ",");
                                                        if (subs.Length > 0)
                                                        {
                                                            // int.TryParse allows surrounding spaces but sets
                                                            // its target to 0 on failure. A non-numeric field
                                                            // therefore becomes 0, and a non-numeric fourth
                                                            // field replaces the default anz with 0.
                                                            int.TryParse(subs[0], out gr);
                                                            if (subs.Length > 1)
                                                            {
                                                                int.TryParse(subs[1], out pv);
                                                                if (subs.Length > 2)
                                                                {
                                                                    int.TryParse(subs[2], out offs);
                                                                    if (subs.Length > 3)
                                                                    {
                                                                        int.TryParse(subs[3], out anz);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // A parse failure is discarded. The dialog still opens
                                            // with whatever gr, pv, offs and anz held at that
                                            // point.
                                            ProjectData.SetProjectError(ex);
                                            var e1 = ex;
                                            ProjectData.ClearProjectError();
                                        }

                                        // alten Wert übergeben
                                        if (gr > 255)
                                        {
                                            // Only an upper limit of 255 is applied to gr and pv.
                                            // Smaller values, negative ones included, pass through
                                            // unchanged.
                                            gr = 255;
                                        }

                                        if (pv > 255)
                                        {
                                            pv = 255;
                                        }

                                        // The dialog opens on the address parsed from the line, or
                                        // on 0,0 with the function's default bit count.
                                        pvd.ActualPV = new PVADR(gr, pv, offs, anz, 0);
                                        if (pvd.ShowDialog() == DialogResult.OK)
                                        {
                                            // Focus goes back to the box before any edit, because
                                            // sSendkeys types into whichever control has focus.
                                            RTF.Focus();

                                            string sNewInput = "";

                                            // A complete "(...)" pair exists, so the arguments are
                                            // replaced inside the line itself.
                                            if (posClose > 0 & posComma > posClose)
                                            {
                                                // Below 16 bits, all four fields are written. Any
                                                // old fields from the fifth on are appended
                                                // unchanged. Example: the old list "1,2,3,4,x" has 5
                                                // fields, so the loop runs once for i = 5 and
                                                // appends subs[4], "x".
                                                if (pvd.ActualPV.BitAnzahl < 16)
                                                {
                                                    sNewInput = pvd.ActualPV.GR + "," + pvd.ActualPV.PV + "," + pvd.ActualPV.Offset + "," + pvd.ActualPV.BitAnzahl;
                                                    if (subs.Length > 4)
                                                    {
                                                        int stop = subs.Length;
                                                        for (int i = 5, loopTo1 = stop; i <= loopTo1; i++)
                                                        {
                                                            sNewInput = sNewInput + "," + subs[i - 1];
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    // At 16 bits or more, only GR and PV are written,
                                                    // and every old field from the third on is appended
                                                    // unchanged. Example: the old list "3, 7" has 2
                                                    // fields, so the loop does not run and the result is
                                                    // just "GR,PV".
                                                    sNewInput = pvd.ActualPV.GR + "," + pvd.ActualPV.PV;
                                                    if (subs.Length > 2)
                                                    {
                                                        int stop = subs.Length;
                                                        for (int i = 3, loopTo2 = stop; i <= loopTo2; i++)
                                                        {
                                                            sNewInput = sNewInput + "," + subs[i - 1];
                                                        }
                                                    }
                                                }

                                                // The raw line is read again because Zeile is
                                                // lowercased and trimmed. indent is the number of
                                                // leading blanks that the trimmed positions leave
                                                // out.
                                                string zeile = RTF.Lines.GetValue(RTF.GetLineFromCharIndex(RTF.SelectionStart)).ToString();
                                                int indent = zeile.Length - zeile.TrimStart().Length;

                                                // Example: the raw line "  vdf.readint(3, 7)" has
                                                // length 19 and indent 2. Left keeps 12 + 2 = 14
                                                // characters, up to and including "(". Right keeps
                                                // 19 - 17 - 2 + 1 = 1 character, the ")".
                                                zeile = Strings.Left(zeile, posClose + indent) + sNewInput + Strings.Right(zeile, zeile.Length - posComma - indent + 1);

                                                // Array wiederherstellen
                                                string[] lines = RTF.Lines;
                                                // Assigning Lines replaces the whole text.
                                                // RecolorCode then restores the syntax colouring,
                                                // and the caret is put back where F11 was pressed.
                                                lines[LineNo] = zeile;
                                                RTF.Lines = lines;
                                                RecolorCode();
                                                RTF.SelectionStart = WordStart;
                                            }
                                            else
                                            {
                                                // Umweg über Tastatureingabe
                                                if (pvd.ActualPV.BitAnzahl < 16)
                                                {
                                                    // Without an argument list, the same text is
                                                    // inserted at the caret and does not replace
                                                    // anything. For example, GR 3 and PV 7 at 16 bits
                                                    // type "3,7".
                                                    sNewInput = pvd.ActualPV.GR + "," + pvd.ActualPV.PV + "," + pvd.ActualPV.Offset + "," + pvd.ActualPV.BitAnzahl;
                                                }
                                                else
                                                {
                                                    sNewInput = pvd.ActualPV.GR + "," + pvd.ActualPV.PV;
                                                }

                                                sSendkeys(sNewInput);
                                            }
                                            // Repaints the control after either write path.
                                            Refresh();
                                        }

                                        break;
                                    }

                                case Keys.F12:
                                    {
                                        // F12 inserts a new address at the caret without reading
                                        // the line. The dialog allows any offset, and its bitCount
                                        // is 1.
                                        var pRest = new PVRestrictions(OffsetMode.free, BitCountMode.BitCount16);
                                        int bitCount = 1;

                                        var pvd = new frmVDFGruppe(pRest, (byte)bitCount);

                                        // alten Wert übergeben
                                        pvd.ActualPV = new PVADR(0, 0, 0, 16, 0);
                                        if (pvd.ShowDialog() == DialogResult.OK)
                                        {
                                            string newInput;

                                            // Uses the same format as F11: four fields below 16
                                            // bits, otherwise only GR and PV.
                                            if (pvd.ActualPV.BitAnzahl < 16)
                                            {
                                                newInput = pvd.ActualPV.GR + "," + pvd.ActualPV.PV + "," + pvd.ActualPV.Offset + "," + pvd.ActualPV.BitAnzahl;
                                            }
                                            else
                                            {
                                                newInput = pvd.ActualPV.GR + "," + pvd.ActualPV.PV;
                                            }

                                            sSendkeys(newInput);
                                        }

                                        break;
                                    }

                                case Keys.D0:
                                case Keys.D1:
                                case Keys.D2:
                                case Keys.D3:
                                case Keys.D4:
                                case Keys.D5:
                                case Keys.D6:
                                case Keys.D7:
                                case Keys.D8:
                                case Keys.D9:
                                default:
                                    {
                                        // Letters, digits, Delete, Back and every key not listed
                                        // above are treated as edits and mark the script changed.
                                        HasChanged = true;
                                        break;
                                    }
                            }

                            break;
                        }
                }

                // Saves the text and caret before the key takes effect. For example, pressing
                // Delete stores the text as it was before the deletion. Typed characters do not
                // take a snapshot, and neither do Control combinations, which never reach this
                // branch.
                if (e.KeyCode == Keys.Return || (e.KeyCode == Keys.ShiftKey || e.KeyCode == Keys.Back || e.KeyCode == Keys.ControlKey || e.KeyCode == Keys.Menu || e.KeyCode == Keys.Delete || e.KeyCode == Keys.Left || e.KeyCode == Keys.Up || e.KeyCode == Keys.Right || e.KeyCode == Keys.Down || e.KeyCode == Keys.End || e.KeyCode == Keys.Home || e.KeyCode == Keys.PageUp || e.KeyCode == Keys.PageDown))
                {
                    UndoHistory = RTF.Rtf;
                    UndoHistoryPosition = RTF.SelectionStart;
                }
            }


            // Delete, Back, Return, paste, cut and undo can change the number of lines, so the
            // line-number panel is repainted for them.
            if (m_Sidebar_ShowLineNumbers)
            {
                if ((e.KeyCode == Keys.Delete | e.KeyCode == Keys.Back | e.KeyCode == Keys.Return | PasteIgnoreFlag))
                {
                    // LockUpdate is passed the box's window handle as an int and wraps the
                    // invalidation of the panel.
                    modRTF_Net.LockUpdate(true, (int)RTF.Handle);
                    Panel_LineNumbers.Invalidate();
                    modRTF_Net.LockUpdate(false, (int)RTF.Handle);
                }

            }

            // Raises this control's KeyDown for outside subscribers. It is reached only when no
            // branch above returned early.
            OnKeyDown(e);
        }

        /// <summary>
        /// Opens help for the word at the caret. Words of two characters or fewer open nothing.
        /// vdf. and calrozo. names are looked up in the matching keyword table, whose index also picks
        /// the entry in the HelpTopic array, so both arrays must stay in the same order. A match
        /// with topic 0 or less opens nothing. An unmatched name after vdf. or calrozo., and any debug.
        /// word, opens topic 15000. Every other word opens 7400.
        /// </summary>
        public void DirektHilfe_zu_Keywords()
        {
            try
            {

                // Any exception in the lookup or in CallHelp is caught below, so F1 never throws
                // out of the key handler.
                string wordString = GetWordAtPosition(RTF.SelectionStart).ToLower();

                // The length check runs before the parentheses are removed. Example: "(a)" passes
                // with 3 characters but becomes "a", fails the next check and opens topic 7400.
                if (wordString.Length > 2)
                {
                    // Klammern löschen
                    wordString = wordString.Replace("(", "");
                    wordString = wordString.Replace(")", "");
                    wordString = wordString.Trim();

                    if (wordString.Length > 3)
                    {
                        // Example: "vdf.readint(" becomes "vdf.readint", and then "readint" is
                        // searched in VDF_KeyWords. Strings.Left returns the whole string when it
                        // is shorter than the requested length, so a word of 4 to 7 characters
                        // just fails the "calrozo." test.
                        if (Operators.CompareString(Strings.Left(wordString, 4), "vdf.", false) == 0)
                        {
                            // hinteren Teil des Wortes von vdf. isoliert
                            wordString = Strings.Right(wordString, wordString.Length - 4);

                            // nachsehen, ob das Wort in Kyewords ist
                            int s1 = VDF_KeyWords.Length;
                            // A linear search where the first case-insensitive match wins. The
                            // match's index is reused for VDF_HelpTopic.
                            for (int i = 0, loopTo = checked(s1 - 1); i <= loopTo; i++)
                            {
                                if (Operators.CompareString(wordString, VDF_KeyWords[i].ToLower(), false) == 0)
                                {
                                    // A found keyword always stops the search, even when its topic
                                    // is 0 or less and no help opens.
                                    if (VDF_HelpTopic[i] > 0)
                                        GlobalFile.CallHelp(ParentForm, VDF_HelpTopic[i]);
                                    return;
                                }
                            }

                            // falls die (...) direkt anschließen, dann weiterhin die VDF-Seite aufrufen
                            GlobalFile.CallHelp(ParentForm, 15000);
                            return;
                        }

                        // ------------------------------
                        // CALROZO-Funktionen auf
                        else if (Operators.CompareString(Strings.Left(wordString, 8), "calrozo.", false) == 0)
                        {
                            // hinteren Teil des Wortes von calrozo. isoliert
                            wordString = Strings.Right(wordString, wordString.Length - 8);

                            // nachsehen, ob das Wort in Kyewords ist
                            int s1 = CALROZO_KeyWords.Length;
                            // The same lookup as for vdf., using the CALROZO keyword and topic
                            // arrays.
                            for (int i = 0, loopTo1 = checked(s1 - 1); i <= loopTo1; i++)
                            {
                                if (Operators.CompareString(wordString, CALROZO_KeyWords[i].ToLower(), false) == 0)
                                {
                                    if (CALROZO_HelpTopic[i] > 0)
                                        GlobalFile.CallHelp(ParentForm, CALROZO_HelpTopic[i]);
                                    return;
                                }
                            }

                            // A calrozo. name that is not in the table falls back to the same
                            // topic as an unknown vdf. name.
                            GlobalFile.CallHelp(ParentForm, 15000);
                            return;
                        }

                        // ------------------------------
                        // Debug-Funktionen auf
                        else if (Operators.CompareString(Strings.Left(wordString, 6), "debug.", false) == 0)
                        {
                            // nicht im Help enthalten
                            GlobalFile.CallHelp(ParentForm, 15000);
                            return;
                        }
                    }

                    // Reached by words longer than two characters that do not start with vdf.,
                    // calrozo. or debug. after the parentheses are removed, and by words with
                    // three or fewer characters left after stripping.
                    GlobalFile.CallHelp(ParentForm, 7400);
                }
            }
            catch (Exception ex)
            {
                // The exception is cleared and dropped. Pressing F1 then simply shows nothing.
                ProjectData.SetProjectError(ex);
                var e = ex;
                ProjectData.ClearProjectError();
            }
        }



        // Objekte in semikolonischer Notation erstellt Sendkeys geht nicht so richtig
        // Workaround: Zeichen für Sendkeys ersetzen 
        private void sSendkeys(string sdummy)
        {
            // SendKeys treats + ^ % ~ ( ) [ ] and braces as control syntax. Each such character is
            // wrapped in braces so it is typed literally; for example, "1+2" becomes "1{+}2".
            // Digits and commas from the address dialog pass through unchanged.
            if (Strings.InStr(sdummy, "{", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "{", "{{}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "}", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "}", "{}}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "%", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "%", "{%}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "+", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "+", "{+}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "^", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "^", "{^}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "~", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "~", "{~}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "(", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "(", "{(}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, ")", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, ")", "{)}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "[", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "[", "{[}", 1, -1, CompareMethod.Binary);
            }

            if (Strings.InStr(sdummy, "]", CompareMethod.Binary) != 0)
            {
                sdummy = Strings.Replace(sdummy, "]", "{]}", 1, -1, CompareMethod.Binary);
            }

            // SendKeys delivers to the control that has focus, so RTF is focused first. Send
            // returns without waiting for the keys to be processed.
            RTF.Focus();
            SendKeys.Send(sdummy);
            // HasChanged is set right away, before the sent keys reach the box.
            HasChanged = true;
        }
    }
}
