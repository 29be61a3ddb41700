/*
 * Handles typing in a script editor built around the RichTextBox RTF and exposes the control's
 * settings as properties. RTF_KeyPress keeps two lower-cased buffers: LetzerBefehl holds the
 * current word and getippterBefehl holds the typed line. On Enter it can type the closing line of
 * a For, While, If or Select Case block through SendKeys, or copy the previous line's indentation.
 * On '.' or a global-name prefix it opens ShowIntellisense lists, and several keys recolour the
 * current line through m_ColorRTB. Auto_Flag is set while keys queued by SendKeys are pending, and
 * the mouse, key and text events of the inner controls are raised again as the control's own
 * events.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using ValvoTra.ColorRichTextBox;
using ValvoTra;

namespace ValvoTra
{
    public partial class SCRIPT_CodeBox : UserControl
    {
        // Statische lokale Variablen: bisher getippter Befehl, letzter Zoom des Textfelds.
        private string getippterBefehl = "";
        private float letzterZoom;
        private void RTF_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Counts how often the global-name prefix occurs in the current line; it is used only
            // in the block after the switch.
            int cc = 0;
            string aa = e.KeyChar.ToString();
            switch ((int)e.KeyChar)
            {
                // Backspace takes one character off each buffer and then recolours the current
                // line.
                case 8: // Backspace
                    {
                        // The length check keeps Strings.Left from being asked for a negative
                        // length, which would throw when the buffer is already empty.
                        if (LetzerBefehl.Length > 0)
                            LetzerBefehl = Strings.Left(LetzerBefehl, LetzerBefehl.Length - 1);
                        if (getippterBefehl.Length > 0)
                            getippterBefehl = Strings.Left(getippterBefehl, getippterBefehl.Length - 1);
                        // Recolouring pattern used by several cases: the caret position is saved,
                        // the line at the caret is passed to m_ColorRTB.ProcessString, and then
                        // the caret is restored with an empty selection while RTF is disabled and
                        // re-enabled.
                        RTF.Enabled = false;
                        var a = RTF.SelectionStart;
                        m_ColorRTB.ProcessString(m_ColorRTB.GetCurrentLineString());
                        RTF.SelectionStart = a;
                        RTF.SelectionLength = 0;
                        RTF.Enabled = true;
                        RTF.Focus();
                        break;
                    }

                // Enter: the line above the caret's line is examined to close a block or to carry
                // its indentation onto the new line.
                case 13:
                    {
                        // An Enter that comes within two seconds after _Lastdate is swallowed. The
                        // early return also skips recolouring and the OnKeyPress call at the end
                        // of the method.
                        if (System.DateTime.Compare(_Lastdate.Add(new TimeSpan(0, 0, 2)), DateAndTime.Now) > 0)
                        {
                            e.Handled = true;
                            return;
                        }

                        LetzerBefehl = "";
                        string oldline = "";
                        // oldline stays empty when the caret is on the first line, so nothing is
                        // completed or indented there.
                        int newline = RTF.GetLineFromCharIndex(RTF.SelectionStart);
                        if (newline > 0)
                            oldline = Conversions.ToString(RTF.Lines.GetValue(newline - 1));

                        getippterBefehl = "";
                        var intializeFlag = true;
                        if (oldline.Length > 0)
                        {
                            if (GlobalFile.Script_use_AutoCompleter & !Auto_Flag)
                            {
                                // ### AUTOCOMPLETE --------------------------------------------------------------------
                                oldline = oldline.ToLower();
                                // Strings.InStr gives 1-based positions and 0 when the text is not
                                // found. q and r are searched from just after "for ". For example,
                                // "  for i = 1 to 5" gives p=3, q=9 and r=12, so the line
                                // qualifies and add becomes the two leading spaces.
                                int k = Strings.InStr(1, oldline, "'", CompareMethod.Binary);
                                int p = Strings.InStr(1, oldline, "for ", CompareMethod.Binary);
                                int q = Strings.InStr(p + 1, oldline, "=", CompareMethod.Binary);
                                int r = Strings.InStr(p + 1, oldline, " to ", CompareMethod.Binary);
                                // An apostrophe before "for " sets p to 0, so a For that follows
                                // that mark on the line is not completed.
                                if (k > 0 && k < p)
                                    p = 0;
                                if (p > 0 & q > p & r > q)
                                {
                                    getippterBefehl = "";
                                    e.Handled = false;
                                    string add = "";
                                    if (p > 1)
                                        add = Strings.Replace(Strings.Left(oldline, p - 1), "\t", "{TAB}", 1, -1, CompareMethod.Binary);
                                    // Auto_Flag stays set while the queued keys arrive. This keeps
                                    // the space and default cases from adding the synthetic keys
                                    // to getippterBefehl and LetzerBefehl.
                                    Auto_Flag = true;
                                    intializeFlag = false;
                                    // The queued keys fill the new line with the indentation and a
                                    // space, then open a further line holding Next at the same
                                    // indentation. {up} then moves the caret back to the line in
                                    // between.
                                    SendKeys.Send(add + " {ENTER}" + add + "Next{up}");
                                    Timer1.Interval = 200;
                                    Timer1.Enabled = true;
                                    // Returning here skips the recolouring below and the
                                    // OnKeyPress call at the end of the method; the same holds for
                                    // the other completions.
                                    return;
                                }

                                // Any "while " in the line qualifies. The apostrophe test above
                                // applies only to the For check.
                                p = Strings.InStr(1, oldline, "while ", CompareMethod.Binary);
                                if (p > 0)
                                {
                                    getippterBefehl = "";
                                    e.Handled = false;
                                    string add = "";
                                    if (p > 1)
                                        add = Strings.Replace(Strings.Left(oldline, p - 1), "\t", "{TAB}", 1, -1, CompareMethod.Binary);
                                    Auto_Flag = true;
                                    intializeFlag = false;
                                    SendKeys.Send(add + " {ENTER}" + add + "Wend{up}");
                                    Timer1.Interval = 100;
                                    Timer1.Enabled = true;
                                    RTF.Focus();
                                    return;
                                }

                                p = Strings.InStr(1, oldline, "if ", CompareMethod.Binary);
                                // q is searched after p even when p is 0. The branch below still
                                // requires p > 0.
                                q = Strings.InStr(p + 1, oldline, " then", CompareMethod.Binary);
                                // When " then" ends the line, the line is exactly q+4 characters
                                // long, so this length test always holds once q > 0. r is
                                // therefore recomputed whenever " then" is found.
                                if (q > 0 && oldline.Length - q - 3 > 0)
                                {
                                    // Right(..., length-q-3) starts at the "n" of "then". For "if
                                    // a then" (q=5) it yields "n", so r is 1 and then 0, and the
                                    // block is closed. For "if a then b=1" it yields "n b=1", so r
                                    // is 5 and the single-line If is left alone.
                                    r = Strings.Right(oldline, oldline.Length - q - 3).Trim().Length;
                                    if (r < 2)
                                        r = 0;
                                }

                                if (p > 0 & q > p & r == 0)
                                {
                                    getippterBefehl = "";
                                    e.Handled = false;
                                    string add = "";
                                    if (p > 1)
                                        add = Strings.Replace(Strings.Left(oldline, p - 1), "\t", "{TAB}", 1, -1, CompareMethod.Binary);
                                    Auto_Flag = true;
                                    intializeFlag = false;
                                    SendKeys.Send(add + " {ENTER}" + add + "End If{up}");
                                    Timer1.Interval = 200;
                                    Timer1.Enabled = true;
                                    RTF.Focus();
                                    return;
                                }

                                p = Strings.InStr(1, oldline, "select case ", CompareMethod.Binary);
                                if (p > 0)
                                {
                                    getippterBefehl = "";
                                    e.Handled = false;
                                    string add = "";
                                    if (p > 1)
                                        add = Strings.Replace(Strings.Left(oldline, p - 1), "\t", "{TAB}", 1, -1, CompareMethod.Binary);
                                    Auto_Flag = true;
                                    intializeFlag = false;
                                    // Inserts three indented lines, a Case Else line, a blank line
                                    // and End Select. The caret then moves four lines up and "Case
                                    // " is typed there.
                                    SendKeys.Send(add + " {ENTER}" + add + " {ENTER}" + add + " {ENTER}" + add + " Case Else{ENTER}" + add + "{ENTER}" + add + "End Select{up}{up}{up}{up}Case ");
                                    Timer1.Interval = 200;
                                    Timer1.Enabled = true;
                                    RTF.Focus();
                                    return;
                                }
                            }

                            // Without a completion, the leading whitespace of the previous line is
                            // typed again on the new line. Characters with codes up to 32 count as
                            // whitespace, which covers tab (9) and space (32).
                            if (intializeFlag && oldline.Length > 0)
                            {
                                for (int i = 1, loopTo = oldline.Length; i <= loopTo; i++)
                                {
                                    int c = 0;
                                    c = Strings.Asc(Strings.Mid(oldline, i, 1));
                                    if (c > 32)
                                    {
                                        string eingabe = "";
                                        // When the previous line starts with a visible character,
                                        // eingabe stays empty. Auto_Flag and Timer1 are still set
                                        // even though nothing is sent.
                                        if (i > 1)
                                        {
                                            eingabe = Strings.Left(oldline, i - 1);
                                            eingabe = Strings.Replace(eingabe, "\t", "{TAB}", 1, -1, CompareMethod.Binary);
                                        }

                                        Auto_Flag = true;
                                        SendKeys.Send(eingabe);
                                        Timer1.Interval = 50;
                                        Timer1.Enabled = true;
                                        RTF.Focus();
                                        break;
                                    }
                                }
                            }
                        }

                        // Reached when no completion returned early. The line at the caret is
                        // recoloured, and the caret is restored after RTF gets focus again.
                        RTF.Enabled = false;
                        int aa_1 = RTF.SelectionStart;
                        m_ColorRTB.ProcessString(m_ColorRTB.GetCurrentLineString());
                        RTF.SelectionLength = 0;
                        RTF.Enabled = true;
                        RTF.Focus();
                        RTF.SelectionStart = aa_1;
                        break;
                    }

                // Escape closes both lists and clears both buffers.
                case 27:
                    {
                        if (ListBox1.Visible)
                        {
                            ListBox1.Visible = false;
                        }

                        if (ListBox2.Visible)
                        {
                            ListBox2.Visible = false;
                        }

                        getippterBefehl = "";
                        LetzerBefehl = "";
                        break;
                    }

                // Space ends the current word but stays in getippterBefehl.
                case 32:
                    {
                        LetzerBefehl = "";
                        if (ListBox1.Visible)
                        {
                            ListBox1.Visible = false;
                        }

                        if (ListBox2.Visible)
                        {
                            ListBox2.Visible = false;
                        }

                        if (!Auto_Flag)
                        {
                            getippterBefehl += aa.ToLower();
                        }

                        break;
                    }

                // KeyChar 37 is '%' and 39 is an apostrophe. They end the current word and close
                // both lists, but they leave getippterBefehl as it is and do not recolour.
                case 37:
                case 39:
                    {
                        LetzerBefehl = "";
                        if (ListBox1.Visible)
                        {
                            ListBox1.Visible = false;
                        }

                        if (ListBox2.Visible)
                        {
                            ListBox2.Visible = false;
                        }

                        break;
                    }

                // Characters 38 and 40 ("&" and "(") also clear getippterBefehl and recolour the line.
                case 38:
                case 40:
                    {
                        LetzerBefehl = "";
                        getippterBefehl = "";
                        if (ListBox1.Visible)
                        {
                            ListBox1.Visible = false;
                        }

                        if (ListBox2.Visible)
                        {
                            ListBox2.Visible = false;
                        }

                        RTF.Enabled = false;
                        var aa_2 = RTF.SelectionStart;
                        m_ColorRTB.ProcessString(m_ColorRTB.GetCurrentLineString());
                        RTF.SelectionStart = aa_2;
                        RTF.SelectionLength = 0;
                        RTF.Enabled = true;
                        RTF.Focus();
                        break;
                    }

                // '.': decides whether the word before it names one of the member lists.
                case 46:
                    {
                        // With no current word, for example after the caret was moved, the
                        // characters just before the caret are read from the text instead.
                        if (LetzerBefehl.Length == 0)
                        {
                            string text = "";

                            // ### AUTOCOMPLETE --------------------------------------------------------------------
                            // Zeile holen;
                            if (RTF.SelectionStart > 3)
                            {
                                text = RTF.Lines.GetValue(RTF.GetLineFromCharIndex(RTF.SelectionStart)).ToString();
                                // SelectionStart is 0-based and Mid is 1-based, so a start of
                                // SelectionStart-2 covers the three characters right before the
                                // caret. With the caret at 10, Mid reads positions 8 to 10, which
                                // are characters 7 to 9. The guard SelectionStart > 3 keeps the
                                // start at 2 or more.
                                text = Strings.Mid(RTF.Text, RTF.SelectionStart - 2, 3);
                                string fontline = text.ToLower();
                                if (Operators.CompareString(fontline, "calrozo", false) == 0 || Operators.CompareString(fontline, "vdf", false) == 0)
                                    LetzerBefehl = text.ToLower();
                            }

                            if (LetzerBefehl.Length == 0 & RTF.SelectionStart > 5)
                            {
                                string b_font = RTF.Lines.GetValue(RTF.GetLineFromCharIndex(RTF.SelectionStart)).ToString();
                                // Same reading with five characters for "debug"; the guard
                                // SelectionStart > 5 keeps the start at 2 or more.
                                b_font = Strings.Mid(RTF.Text, RTF.SelectionStart - 4, 5);
                                string type = b_font.ToLower();
                                if (Operators.CompareString(type, "debug", false) == 0)
                                    LetzerBefehl = b_font.ToLower();
                            }
                        }

                        // A longer word such as "a+vdf" is cut down to the name at its end, so
                        // "a+vdf" becomes "vdf". The five- and six-letter names are checked only
                        // when the word is long enough to hold them.
                        if (LetzerBefehl.Length > 3)
                        {
                            Console.WriteLine("*" + LetzerBefehl + "*   " + LetzerBefehl.Length.ToString());
                            if (Operators.CompareString(Strings.Right(LetzerBefehl.ToLower(), 3), "vdf", false) == 0)
                                LetzerBefehl = "vdf";
                            if (Operators.CompareString(Strings.Right(LetzerBefehl.ToLower(), 3), "calrozo", false) == 0)
                                LetzerBefehl = "calrozo";
                            if (LetzerBefehl.Length > 5)
                            {
                                if (Operators.CompareString(Strings.Right(LetzerBefehl.ToLower(), 5), "debug", false) == 0)
                                    LetzerBefehl = "debug";
                                if (LetzerBefehl.Length > 6 && Operators.CompareString(Strings.Right(LetzerBefehl.ToLower(), 6), "system", false) == 0)
                                    LetzerBefehl = "system";
                            }
                        }

                        // The last argument selects the list: 1 calrozo, 2 vdf, 3 debug, 6 system.
                        // Mode 0 is used later to filter while typing.
                        string argText = LetzerBefehl;
                        if (Operators.CompareString(argText, "calrozo", false) == 0)
                        {
                            ShowIntellisense("calrozo", "", 1);
                        }
                        else if (Operators.CompareString(argText, "vdf", false) == 0)
                        {
                            ShowIntellisense("vdf", "", 2);
                        }
                        else if (Operators.CompareString(argText, "debug", false) == 0)
                        {
                            ShowIntellisense("debug", "", 3);
                        }
                        else if (Operators.CompareString(argText, "system", false) == 0)
                        {
                            ShowIntellisense("system", "", 6);
                        }

                        // The dot is added after the lookup. The word becomes, for example,
                        // "vdf.", and the default case below uses that prefix to filter the open
                        // list.
                        LetzerBefehl += ".";
                        break;
                    }

                default:
                    {
                        // Keys queued by SendKeys arrive while Auto_Flag is set and are left out
                        // of both buffers.
                        if (!Auto_Flag)
                        {
                            // Codes above 30 cover printable characters. Tab goes only into getippterBefehl,
                            // which keeps the whole typed line, while LetzerBefehl keeps the
                            // current word.
                            if (e.KeyChar > 30)
                                LetzerBefehl += aa.ToLower();
                            if (e.KeyChar > 30 | e.KeyChar == '\t')
                                getippterBefehl += aa.ToLower();
                        }

                        // Filtering runs only while ListBox1 is open and something follows the
                        // prefix. For example, "vdf.se" gives the tag "se" and calls
                        // ShowIntellisense("vdf", "se", 0).
                        if (LetzerBefehl.Length > 4 && ListBox1.Visible)
                        {
                            var eintyp = Strings.Left(LetzerBefehl, 4).ToLower();
                            if (Operators.CompareString(eintyp, "vdf.", false) == 0 | Operators.CompareString(eintyp, "calrozo.", false) == 0)
                            {
                                string tag = Strings.Right(LetzerBefehl, LetzerBefehl.Length - 4).ToLower();
                                ShowIntellisense(Strings.Left(LetzerBefehl, 3).ToLower(), tag, 0);
                            }
                            else if (LetzerBefehl.Length > 6 && Operators.CompareString(Strings.Left(LetzerBefehl, 5).ToLower(), "debug", false) == 0)
                            {
                                string tag = Strings.Right(LetzerBefehl, LetzerBefehl.Length - 6).ToLower();
                                ShowIntellisense("debug", tag, 0);
                            }
                        }

                        break;
                    }
            }

            // Runs after the switch for every key that did not return early. It detects a
            // global-name prefix that has just been typed.
            if (GlobalFile.Script_use_GlobalNames)
            {
                if (LetzerBefehl.Length == 0)
                {
                    int currIdx = RTF.GetLineFromCharIndex(RTF.SelectionStart);
                    // The caret can sit on a line index equal to Lines.Length, such as an empty
                    // last line. The guard avoids indexing past the array in that case.
                    string currline = currIdx < RTF.Lines.Length ? RTF.Lines.GetValue(currIdx).ToString() : "";
                    if (currline.Length > 1)
                    {
                        // Every two-character window of the line is compared with the prefix. cc
                        // toggles between 0 and 1 on each match, so three matches leave 1 and two
                        // leave 0. An odd count means the prefix at the end opens a name rather
                        // than closes one.
                        for (int i = 1, loopTo1 = currline.Length - 1; i <= loopTo1; i++)
                        {
                            if (Operators.CompareString(Strings.Mid(currline, i, 2), GlobalFile.glb_Script_GlobalNamen_Prefix, false) == 0)
                            {
                                cc += 1;
                                if (cc == 2)
                                    cc = 0;
                            }
                        }

                        if (cc == 1 && Operators.CompareString(Strings.Right(currline, 2), GlobalFile.glb_Script_GlobalNamen_Prefix, false) == 0)
                            LetzerBefehl = GlobalFile.glb_Script_GlobalNamen_Prefix;
                    }
                }

                // The Right(..., 2) comparison treats the prefix as two characters long.
                if (LetzerBefehl.Length >= GlobalFile.glb_Script_GlobalNamen_Prefix.Length && Operators.CompareString(Strings.Right(LetzerBefehl, 2), GlobalFile.glb_Script_GlobalNamen_Prefix, false) == 0)
                {
                    var agagaga = System.DateTime.Now;
                    long jjjjj = agagaga.Ticks;

                    // DateTime ticks are 100 ns, so 5,000,000 ticks is half a second. A prefix
                    // typed within half a second after OldTime opens no list and skips OnKeyPress.
                    if (jjjjj < OldTime + 5000000L)
                        return;
                    int akt_PosY = LineNumber();
                    string akt_Line = LineText();
                    akt_Line = akt_Line.Trim();
                    // A trimmed line that is only "#" counts as empty. An empty line opens the
                    // list in mode 5, and any other line uses mode 4.
                    if (akt_Line.Length == 1 & Operators.CompareString(akt_Line, "#", false) == 0)
                        akt_Line = "";
                    ÜberF11_Flag = false;
                    ListboxLabel.Text = "";
                    Listbox2_Keystring = "";
                    if (akt_Line.Length == 0)
                    {
                        ShowIntellisense("var", "", 5);
                    }
                    else
                    {
                        ShowIntellisense("var", "", 4);
                    }
                }
            }

            // When the word ends in "endif", two backspaces remove the "if" and " if" is typed
            // after "end", which gives "end if".
            if (GlobalFile.Script_use_AutoCompleter && Operators.CompareString(Strings.Right(LetzerBefehl.Trim().ToLower(), 5), "endif", false) == 0)
            {
                SendKeys.Send("{BS}{BS} if");
            }

            // Raises the control's own KeyPress only when none of the early returns above was
            // taken.
            OnKeyPress(e);
        }

        private void RTF_KeyUp(object sender, KeyEventArgs e)
        {
            // UndoFlag is cleared before Undo runs, so each set of the flag causes a single undo
            // on the next key release.
            if (UndoFlag)
            {
                UndoFlag = false;
                Undo();
            }

            // Delete produces no KeyPress character, so the recolouring after deleting is done
            // here on key release.
            if (e.KeyCode == Keys.Delete)
            {
                RTF.Enabled = false;
                var aa = RTF.SelectionStart;
                m_ColorRTB.ProcessString(m_ColorRTB.GetCurrentLineString());
                RTF.SelectionStart = aa;
                RTF.SelectionLength = 0;
                RTF.Enabled = true;
                RTF.Focus();
            }

            OnKeyUp(e);
        }

        /// <summary>
        /// Raises the control's TextChanged for every change in RTF, including the keys typed by
        /// SendKeys.
        /// </summary>
        private void RTF_TextChanged(object sender, EventArgs e)
        {
            OnTextChanged(e);
        }

        private void Panel_LineNumbers_Paint(object sender, PaintEventArgs e)
        {
            if (m_Sidebar_ShowLineNumbers)
            {
                // Numbers are drawn starting from the first line visible in RTF, so the sidebar
                // follows scrolling whenever the panel is repainted.
                DrawLineNumber(e.Graphics, modRTF_Net.get_FirstVisibleLine(RTF));
            }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            // Focus given to the user control is passed straight on to the inner editor.
            RTF.Focus();
        }

        /// <summary>
        /// The mouse handlers below raise the inner panel's, splitter's and editor's events as the
        /// control's own events, so a host sees them wherever the pointer is.
        /// </summary>
        private void Panel_Frame_MouseEnter(object sender, EventArgs e)
        {
            OnMouseEnter(e);
        }

        private void Panel_Frame_MouseLeave(object sender, EventArgs e)
        {
            OnMouseLeave(e);
        }

        private void Panel_Frame_MouseMove(object sender, MouseEventArgs e)
        {
            OnMouseMove(e);
        }

        private void Splitter_MouseMove(object sender, MouseEventArgs e)
        {
            OnMouseMove(e);
        }

        private void RTF_MouseEnter(object sender, EventArgs e)
        {
            OnMouseEnter(e);
        }

        private void RTF_MouseLeave(object sender, EventArgs e)
        {
            OnMouseLeave(e);
        }

        private void RTF_MouseMove(object sender, MouseEventArgs e)
        {
            OnMouseMove(e);
        }

        private void Panel_Frame_MouseDown(object sender, MouseEventArgs e)
        {
            OnMouseDown(e);
        }

        private void Panel_Frame_MouseUp(object sender, MouseEventArgs e)
        {
            OnMouseUp(e);
        }

        private void RTF_MouseDown(object sender, MouseEventArgs e)
        {
            // A click in the editor closes both lists, as Escape does, before raising MouseDown.
            if (ListBox1.Visible)
            {
                ListBox1.Visible = false;
            }

            if (ListBox2.Visible)
            {
                ListBox2.Visible = false;
            }

            OnMouseDown(e);
        }

        private void RTF_MouseUp(object sender, MouseEventArgs e)
        {
            OnMouseUp(e);
        }

        /// <summary>
        /// The getter reads only m_ColorRTB.HasChanged. The setter writes the same value to
        /// m_Changed, RTF.Modified and m_ColorRTB, so setting false clears all three.
        /// </summary>
        public bool HasChanged
        {
            get
            {
                return m_ColorRTB.HasChanged;
            }

            set
            {
                m_Changed = value;
                RTF.Modified = value;
                m_ColorRTB.HasChanged = value;
            }
        }

        public int ListBox2MaxBreite
        {
            get
            {
                return m_ListBox2MaxBreite;
            }

            set
            {
                m_ListBox2MaxBreite = value;
            }
        }

        [Category("Line Numbering Sidebar"), Description("Gets and sets the visibility of the line number sidebar.")]
        public bool Sidebar_ShowLineNumbers
        {
            get
            {
                return m_Sidebar_ShowLineNumbers;
            }

            // The line-number panel and its splitter are always shown or hidden together.
            set
            {
                m_Sidebar_ShowLineNumbers = value;
                if (m_Sidebar_ShowLineNumbers)
                {
                    Panel_LineNumbers.Visible = true;
                    Splitter.Visible = true;
                }
                else
                {
                    Panel_LineNumbers.Visible = false;
                    Splitter.Visible = false;
                }
            }
        }

        [Category("Line Numbering Sidebar"), Description("Gets and sets the background color of the line number sidebar.")]
        public Color Sidebar_BackgroundColor
        {
            get
            {
                return m_Sidebar_BackGroundColor;
            }

            set
            {
                m_Sidebar_BackGroundColor = value;
                Panel_LineNumbers.BackColor = m_Sidebar_BackGroundColor;
                Splitter.BackColor = m_Sidebar_BackGroundColor;
            }
        }

        [Category("Line Numbering Sidebar"), Description("Gets and sets the font color of the line number sidebar.")]
        public Color Sidebar_ForeColor
        {
            get
            {
                return m_Sidebar_ForeColor;
            }

            // The sidebar brush keeps its object and only has its colour changed, alongside the
            // panel's ForeColor.
            set
            {
                m_Sidebar_ForeColor = value;
                Panel_LineNumbers.ForeColor = m_Sidebar_ForeColor;
                m_Sidebar_Brush.Color = m_Sidebar_ForeColor;
            }
        }

        [Category("Line Numbering Sidebar"), Description("Gets and sets the font of the line number sidebar.")]
        public Font Sidebar_Font
        {
            get
            {
                return m_Sidebar_Font;
            }

            set
            {
                m_Sidebar_Font = value;
                Panel_LineNumbers.Font = m_Sidebar_Font;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the font color of the text editor for regular text.")]
        public Color TextEditor_NormalTextColor
        {
            get
            {
                return m_TextEditor_NormalTextColor;
            }

            set
            {
                m_TextEditor_NormalTextColor = value;
                RTF.ForeColor = m_TextEditor_NormalTextColor;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the font color of the text editor for keywords.")]
        public Color TextEditor_KeywordTextColor
        {
            get
            {
                return m_TextEditor_KeywordTextColor;
            }

            // Only stored here; unlike the normal text colour, nothing in RTF is changed when this
            // is set.
            set
            {
                m_TextEditor_KeywordTextColor = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the font color of the text editor for comments.")]
        public Color TextEditor_CommentTextColor
        {
            get
            {
                return m_TextEditor_CommentTextColor;
            }

            set
            {
                m_TextEditor_CommentTextColor = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the font of the text editor.")]
        public Font TextEditor_Font
        {
            get
            {
                return m_TextEditor_Font;
            }

            set
            {
                m_TextEditor_Font = value;
                RTF.Font = m_TextEditor_Font;
            }
        }

        public override ContextMenu ContextMenu
        {
            get
            {
                return RTF.ContextMenu;
            }

            set
            {
                RTF.ContextMenu = value;
            }
        }

        [Category("Appearance"), Description("Gets and sets the border style of the text editor.")]
        public BorderStyle BorderStyle
        {
            get
            {
                return Panel_Frame.BorderStyle;
            }

            set
            {
                Panel_Frame.BorderStyle = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the keyword list.")]
        public string TextEditor_KeywordList
        {
            get
            {
                return m_TextEditor_KeywordList;
            }

            // The stored list is turned into a regular-expression alternation using the delimiter
            // current at that moment. For example, "If,Then,Else" with "," gives "If|Then|Else".
            // The delimiter must therefore be set before the list, because changing it later does
            // not rebuild RegexKeywordList.
            set
            {
                m_TextEditor_KeywordList = value;
                RegexKeywordList = Strings.Replace(m_TextEditor_KeywordList, m_TextEditor_KeywordDelimiter, "|", 1, -1, CompareMethod.Binary);
            }
        }

        [Category("Text Editor"), Description("Gets and sets the keyword list.")]
        public string TextEditor_LANNETECKeywordList
        {
            get
            {
                return m_TextEditor_LANNETECKeywordList;
            }

            set
            {
                m_TextEditor_LANNETECKeywordList = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the delimiter for the keyword list.")]
        public string TextEditor_KeywordDelimiter
        {
            get
            {
                return m_TextEditor_KeywordDelimiter;
            }

            // Setting the delimiter only stores it; it takes effect the next time
            // TextEditor_KeywordList is set.
            set
            {
                m_TextEditor_KeywordDelimiter = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the character used signify a single line comment.")]
        public string TextEditor_CommentCharacter
        {
            get
            {
                return m_TextEditor_CommentCharacter;
            }

            set
            {
                m_TextEditor_CommentCharacter = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets the if code should be colored.")]
        public bool TextEditor_ColorCode
        {
            get
            {
                return m_TextEditor_ColorCode;
            }

            set
            {
                m_TextEditor_ColorCode = value;
            }
        }

        [Category("Text Editor"), Description("Gets and sets if URLs should be automatically formated.")]
        public bool TextEditor_DetectUrls
        {
            get
            {
                return RTF.DetectUrls;
            }

            set
            {
                RTF.DetectUrls = value;
            }
        }

        public override string Text
        {
            // The text is rebuilt from RTF.Lines with "\r\n" after every line. Lines "a" and "b"
            // give "a\r\nb\r\n", and an editor with no lines gives an empty string. Text that was
            // set without a final line break therefore reads back with one added.
            get
            {
                var sb = new System.Text.StringBuilder();
                int loopTo = RTF.Lines.Length - 1;
                for (int i = 0; i <= loopTo; i++)
                    sb.Append(RTF.Lines[i] + "\r\n");
                return sb.ToString();
            }
            set
            {
                RTF.Text = value;
            }
        }

        public string SetRTF
        {
            // Write-only property; the value is loaded as RTF markup, replacing the editor's
            // content and formatting.
            set
            {
                RTF.Rtf = value;
            }
        }
    }
}
