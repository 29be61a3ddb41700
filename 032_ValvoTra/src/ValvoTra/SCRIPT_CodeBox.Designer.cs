using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
namespace ValvoTra
{
    public partial class SCRIPT_CodeBox : UserControl
    {
        private string m_LastWordLine = "";
        private string m_LastWord = "";
        private int m_LastWordPos = -1;
        private int m_BlockIndent;
        private int m_BlockIndentNext;

        public void CommentCode()
        {

            try
            {
                if (RTF.SelectionLength > 0)
                {
                    int iSelStart = RTF.SelectionStart;
                    var sbText = new System.Text.StringBuilder();
                    string[] aLines = RTF.SelectedText.Split('\n');
                    var loopTo = aLines.Length - 1;
                    for (int ii = 0; ii <= loopTo; ii++)
                    {
                        sbText.Append("'");
                        sbText.Append(aLines[ii]);
                        if (ii < aLines.Length - 1)
                            sbText.Append('\n');
                    }

                    RTF.Visible = false;
                    RTF.SelectedText = sbText.ToString();
                    RTF.SelectionStart = iSelStart;
                    RTF.SelectionLength = sbText.Length;
                    RecolorCode();
                    RTF.Visible = true;
                    HasChanged = true;
                    sbText = null;
                }
            }

            catch (Exception ex)
            {
            }
        }

        public void UnCommentCode()
        {

            try
            {
                if (RTF.SelectionLength > 0)
                {
                    int iSelStart = RTF.SelectionStart;
                    var sbText = new System.Text.StringBuilder();
                    string[] aLines = RTF.SelectedText.Split('\n');
                    var loopTo = aLines.Length - 1;
                    for (int ii = 0; ii <= loopTo; ii++)
                    {
                        int iPos = Strings.InStr(1, aLines[ii], "'");
                        int igefunden = Strings.InStr(1, aLines[ii].Trim(), "'");
                        if (iPos > 0 & igefunden == 1)
                        {
                            if (aLines[ii].Length > 1)
                            {
                                StringType.MidStmtStr(ref aLines[ii], iPos, 1, Conversions.ToString(Strings.Chr(255)));
                                aLines[ii] = aLines[ii].Replace(Conversions.ToString(Strings.Chr(255)), "");
                            }
                            else
                            {
                                aLines[ii] = "";
                            }
                        }
                        sbText.Append(aLines[ii]);
                        if (ii < aLines.Length - 1)
                            sbText.Append('\n');
                    }

                    RTF.Visible = false;
                    RTF.SelectedText = sbText.ToString();
                    RTF.SelectionStart = iSelStart;
                    RTF.SelectionLength = sbText.Length;
                    RecolorCode();
                    RTF.Visible = true;
                    sbText = null;
                    HasChanged = true;
                    Refresh();
                }
            }

            catch (Exception ex)
            {
            }
        }

        public void ShowIntellisense(string was, string such, int mode)
        {
            try
            {
                float fMaxWith = 0f;
                var g = Graphics.FromHwndInternal(IntPtr.Zero);
                string sLoc2 = "";
                int i;
                int ii = LineNumber();
                m_Intellisensemode = mode;
                switch (was)
                {
                    case "vdf":
                        {
                            if (!GlobalFile.Script_use_Intellisense)
                                return;
                            ListBox1.Visible = false;
                            ListBox1.Items.Clear();
                            var loopTo = Information.UBound(VDF_KeyWords);
                            for (i = 0; i <= loopTo; i++)
                            {
                                sLoc2 = VDF_KeyWords[i];
                                if (sLoc2 != null && sLoc2.Length > 0 && such == "" | Strings.Left(sLoc2, such.Length).ToLower() == such.ToLower())
                                {
                                    ListBox1.Items.Add(sLoc2);
                                    SizeF sz = g.MeasureString(sLoc2, ListBox1.Font);
                                    if (sz.Width > fMaxWith)
                                        fMaxWith = sz.Width;
                                }
                            }

                            break;
                        }

                    case "calrozo":
                        {
                            if (!GlobalFile.Script_use_Intellisense)
                                return;
                            ListBox1.Visible = false;
                            ListBox1.Items.Clear();
                            var loopTo1 = Information.UBound(CALROZO_KeyWords);
                            for (i = 0; i <= loopTo1; i++)
                            {
                                sLoc2 = CALROZO_KeyWords[i];
                                if (sLoc2 != null && sLoc2.Length > 0 && such == "" | Strings.Left(sLoc2, such.Length).ToLower() == such.ToLower())
                                {
                                    ListBox1.Items.Add(sLoc2);
                                    SizeF sz = g.MeasureString(sLoc2, ListBox1.Font);
                                    if (sz.Width > fMaxWith)
                                        fMaxWith = sz.Width;
                                }
                            }

                            break;
                        }

                    case "var":
                        {
                            if (!GlobalFile.Script_use_GlobalNames)
                                return;

                            if (ListBox2.VirtualListSize > 0)
                            {
                                Cursor.Current = Cursors.WaitCursor;
                                ListBox2.Visible = false;
                                fMaxWith = 150f;
                                ListBox2.Location = RTF.GetPositionFromCharIndex(RTF.SelectionStart);
                                if (ListBox2.Top + ListBox2.Height > Height)
                                    ListBox2.Top = Height - ListBox2.Height;
                                if (ListBox2.Left + ListBox2.Width > Width)
                                    ListBox2.Left = Width - ListBox2.Width;
                                ListBox2.Width = ListBox2MaxBreite * 12;
                                ListBox2.Height = 300;
                                ListBox2.Left = RTF.Left + ListBox2.Left + 10;
                                if (ListBox2.Left + ListBox2.Width > RTF.Width)
                                    ListBox2.Width = RTF.Width - ListBox2.Left;
                                if (ListBox2.Top + ListBox2.Height > RTF.Top + RTF.Height)
                                    ListBox2.Height = RTF.Height + RTF.Top - ListBox2.Top;
                                ListBox2.Columns[1].Width = 220;
                                ListBox2.Columns[0].Width = ListBox2.Width - ListBox2.Columns[1].Width - 40;
                                ListBox2.BringToFront();
                                ListBox2.Visible = true;
                                ListBox2.Show();
                                ListBox2.Focus();
                                Cursor.Current = Cursors.Default;
                                return;
                            }

                            break;
                        }

                    case "debug":
                        {
                            if (!GlobalFile.Script_use_Intellisense)
                                return;
                            ListBox1.Visible = false;
                            ListBox1.Items.Clear();
                            var loopTo2 = Information.UBound(DEBUG_KeyWords);
                            for (i = 0; i <= loopTo2; i++)
                            {
                                sLoc2 = DEBUG_KeyWords[i];
                                if (sLoc2 != null && sLoc2.Length > 0 && such == "" | Strings.Left(sLoc2, such.Length).ToLower() == such.ToLower())
                                {
                                    ListBox1.Items.Add(sLoc2);
                                    SizeF sz = g.MeasureString(sLoc2, ListBox1.Font);
                                    if (sz.Width > fMaxWith)
                                        fMaxWith = sz.Width;
                                }
                            }

                            break;
                        }

                    case "system":
                        {
                            return;
                        }

                    default:
                        {
                            return;
                        }
                }

                if (fMaxWith == 0f)
                {
                    RTF.Refresh();
                }
                else
                {
                    ListBox1.SelectedIndex = 0;
                    ListBox1.Location = RTF.GetPositionFromCharIndex(RTF.SelectionStart);
                    if (ListBox1.Top + ListBox1.Height > Height)
                        ListBox1.Top = Height - ListBox1.Height;
                    if (ListBox1.Left + ListBox1.Width > Width)
                        ListBox1.Left = Width - ListBox1.Width;
                    ListBox1.Width = (int)Math.Round(fMaxWith + 20f);
                    ListBox1.Height = 300;
                    ListBox1.Left = RTF.Left + ListBox1.Left + 20;
                    ListBox1.Visible = true;
                    RTF.Focus();
                }
            }

            catch (Exception ex)
            {
            }

            Cursor.Current = Cursors.Default;
        }

        private Assembly CurrentDomain_ReflectionOnlyAssemblyResolve(object sender, ResolveEventArgs args)
        {
            return Assembly.ReflectionOnlyLoad(args.Name);
        }

        public void LoadFile(string Filename)
        {
            UndoHistory = null;
        }

        public void LoadFile(string Path, RichTextBoxStreamType FileType)
        {
            RTF.LoadFile(Path, FileType);
            UndoHistory = null;
        }

        public void LoadFile(System.IO.Stream Data, RichTextBoxStreamType FileType)
        {
            RTF.LoadFile(Data, FileType);
            UndoHistory = null;
        }

        public void SaveFile(string Path)
        {
            RTF.SaveFile(Path);
        }

        public void SaveFile(string Path, RichTextBoxStreamType FileType)
        {
            RTF.SaveFile(Path, FileType);
        }

        public void SaveFile(System.IO.Stream Data, RichTextBoxStreamType FileType)
        {
            RTF.SaveFile(Data, FileType);
        }

        public string GetWordAtPosition(int Pos)
        {
            try
            {
                string sText = "";
                if (Pos > 0)
                {
                    string sLine = RTF.Lines.GetValue(RTF.GetLineFromCharIndex(Pos)).ToString();
                    if (m_LastWordLine == sLine && m_LastWordPos == Pos)
                    {
                        return m_LastWord;
                    }
                    else
                    {
                        m_LastWordLine = sLine;
                        m_LastWordPos = Pos;
                        int iLen = sLine.Length;
                        int iStart = modRTF_Net.get_LineStartPosition(RTF, RTF.GetLineFromCharIndex(Pos));
                        Pos -= iStart;
                        if (Pos == 0)
                        {
                            Pos = 1;
                        }

                        if (Pos < GlobalFile.glb_Script_GlobalNamen_Prefix.Length)
                        {
                            Pos = GlobalFile.glb_Script_GlobalNamen_Prefix.Length;
                        }

                        if (Pos > sLine.Length - GlobalFile.glb_Script_GlobalNamen_Suffix.Length)
                        {
                            Pos = sLine.Length - GlobalFile.glb_Script_GlobalNamen_Suffix.Length;
                        }

                        if (Pos > sLine.Length)
                        {
                            Pos = sLine.Length;
                        }

                        if (Pos < 1)
                        {
                            Pos = 1;
                        }

                        int iStartpos = Strings.InStrRev(sLine, GlobalFile.glb_Script_GlobalNamen_Prefix, Pos, CompareMethod.Binary);

                        int iEndepos = Strings.InStr(Pos, sLine, GlobalFile.glb_Script_GlobalNamen_Suffix, CompareMethod.Binary);
                        if (iEndepos > 0)
                        {
                            iEndepos = iEndepos + GlobalFile.glb_Script_GlobalNamen_Suffix.Length;
                        }

                        int i;
                        string sdd;
                        bool bFound;
                        if (iStartpos == 0)
                        {
                            for (i = Pos; i >= 1; i--)
                            {
                                if (i == 1)
                                {
                                    iStartpos = i;
                                    break;
                                }

                                sdd = Strings.Mid(sLine, i, 1);
                                bFound = false;
                                switch (sdd ?? "")
                                {
                                    case " ":
                                        {
                                            bool abbruch = false;
                                            if (i > 1)
                                            {
                                                if (i + 1 <= iLen)
                                                {
                                                    if (Strings.Mid(sLine, i + 1, 1) == "(")
                                                    {
                                                        abbruch = true;
                                                        Pos = i - 1;
                                                    }

                                                    if (i + 2 <= iLen)
                                                    {
                                                        if (Strings.Mid(sLine, i + 1, 2) == " (")
                                                        {
                                                            abbruch = true;
                                                            Pos = i - 1;
                                                        }
                                                    }
                                                }
                                            }

                                            if (!abbruch)
                                            {
                                                iStartpos = i;
                                                bFound = true;
                                            }

                                            break;
                                        }

                                    case "\r":
                                        {
                                            iStartpos = i + 2;
                                            bFound = true;
                                            break;
                                        }

                                    case "\n":
                                        {
                                            iStartpos = i + 1;
                                            bFound = true;
                                            break;
                                        }

                                    case ",":
                                        {
                                            iStartpos = i + 1;
                                            bFound = true;
                                            break;
                                        }

                                    case "=":
                                        {
                                            iStartpos = i + 1;
                                            bFound = true;
                                            break;
                                        }
                                }

                                if (bFound)
                                    break;
                            }
                        }

                        if (iEndepos == 0)
                        {
                            var loopTo1 = iLen;
                            for (i = Pos; i <= loopTo1; i++)
                            {
                                sdd = Strings.Mid(sLine, i, 1);
                                if (i == iLen)
                                {
                                    iEndepos = i;
                                    break;
                                }

                                bFound = false;
                                switch (sdd ?? "")
                                {
                                    case " ":
                                        {
                                            iEndepos = i + 1;
                                            bFound = true;
                                            break;
                                        }

                                    case "(":
                                        {
                                            iEndepos = i;
                                            bFound = true;
                                            break;
                                        }

                                    case "\r":
                                    case "\n":
                                        {
                                            iEndepos = i;
                                            bFound = true;
                                            break;
                                        }
                                }

                                if (bFound)
                                    break;
                            }
                        }

                        if (iEndepos >= iStartpos)
                        {
                            sText = Strings.Trim(Strings.Mid(sLine, iStartpos, iEndepos - iStartpos));
                        }
                    }
                }

                m_LastWord = sText;
                return sText;
            }

            catch (Exception ex)
            {
                return "";
            }
        }

        public string GetWordUnderMouse(int X, int Y)
        {
            try
            {
                var pnt = new System.Drawing.Point() { X = X, Y = Y };
                string sText = null;
                int Position = RTF.GetCharIndexFromPosition(pnt);
                string Word = "";
                Word = GetWordAtPosition(Position);
                return Word;
            }

            catch (Exception ex)
            {
                return "";
            }
        }

        public void Paste()
        {
            UndoHistory = RTF.Rtf;
            UndoHistoryPosition = RTF.SelectionStart;
            RTF.Enabled = false;
            if (Clipboard.GetDataObject().GetDataPresent(DataFormats.Html, false))
            {
                RTF.Paste(DataFormats.GetFormat(DataFormats.Text));
            }
            else
            {
                RTF.Paste();
            }

            RTF.Enabled = true;
            PasteFlag = false;
            RTF.Focus();
            HasChanged = true;
        }

        public void Paste(DataFormats.Format clipFormat)
        {
            UndoHistory = RTF.Rtf;
            UndoHistoryPosition = RTF.SelectionStart;
            RTF.Paste(clipFormat);
            if (m_TextEditor_ColorCode && IsPastedText())
            {
                ParsePastedText(true);
            }

            PasteFlag = false;
            HasChanged = true;
        }

        public void Undo()
        {
            if (UndoHistoryPosition != -1)
            {
                RTF.Rtf = UndoHistory;
                RTF.SelectionStart = UndoHistoryPosition;
                if (m_Sidebar_ShowLineNumbers==true)
                {
                    modRTF_Net.LockUpdate(true, (int)RTF.Handle);
                    Panel_LineNumbers.Invalidate();
                    modRTF_Net.LockUpdate(false, (int)RTF.Handle);
                }

                UndoFlag = false;
                UndoHistoryPosition = -1;
                HasChanged = true;
            }
        }

        public void Zoom(float Direction)
        {
            float sz = RTF.ZoomFactor;
            if (Direction == 0)
            {
                sz = 1.0f;
            }
            else
            {
                sz += Direction;
                if (sz < 0.8d)
                    sz = 0.8f;
                if (sz > 2.0d)
                    sz = 2.0f;
            }

            RTF.ZoomFactor = sz;
            if (Sidebar_ShowLineNumbers==true)
            {
                Panel_LineNumbers.Invalidate();
            }
        }

        private bool LeftString(string n, string p)
        {
            string sa;
            if (n.Length >= p.Length)
            {
                sa = Strings.Left(n.Trim(), p.Length).ToLower();
                if (sa == p)
                {
                    return true;
                }
            }

            return default;
        }

        private int CheckBlockFormatSpaces()
        {
            if (!GlobalFile.Script_use_AutoFormat)
            {
                return 0;
            }

            string[] aLines = RTF.Text.Substring(0, RTF.SelectionStart).Split('\n');
            int cnt = 0;
            int cntAdd = 0;
            var loopTo = aLines.Length - 1;
            for (int ii = 0; ii <= loopTo; ii++)
            {
                string sLoc_tmp = aLines[ii].ToLower();
                if (cntAdd > 0)
                {
                    cnt += cntAdd;
                    cntAdd = 0;
                }

                if (LeftString(sLoc_tmp, "next"))
                {
                    cnt -= 1;
                }
                else if (LeftString(sLoc_tmp, "end if") && Strings.InStr(sLoc_tmp, "if ", CompareMethod.Binary) == 0)
                {
                    cnt -= 1;
                }
                else if (LeftString(sLoc_tmp, "wend"))
                {
                    cnt -= 1;
                }
                else if (LeftString(sLoc_tmp, "loop"))
                {
                    cnt -= 1;
                }
                else if (LeftString(sLoc_tmp, "end select"))
                {
                    cnt -= 1;
                }
                else if (LeftString(sLoc_tmp, "else"))
                {
                    cnt -= 1;
                    cntAdd = 1;
                }
                else if (LeftString(sLoc_tmp, "case"))
                {
                    cnt -= 1;
                    cntAdd = 1;
                }
                else
                {
                    if (cnt < 0)
                        cnt = 0;
                    if (LeftString(sLoc_tmp, "for "))
                    {
                        cnt += 1;
                    }
                    else
                    {
                        if (LeftString(sLoc_tmp, "if"))
                        {
                            int posthen = Strings.InStr(sLoc_tmp, "then", CompareMethod.Binary);
                            int posendif = Strings.InStr(sLoc_tmp, "end if", CompareMethod.Binary);
                            if (posendif <= posthen && sLoc_tmp.Length <= posthen + 3)
                            {
                                cnt += 1;
                            }
                        }
                        else if (LeftString(sLoc_tmp, "while "))
                        {
                            cnt += 1;
                        }
                        else if (LeftString(sLoc_tmp, "do "))
                        {
                            cnt += 1;
                        }
                        else if (LeftString(sLoc_tmp, "select case "))
                        {
                            cnt += 1;
                        }
                    }
                }

                if (cnt < 0)
                    cnt = 0;
            }

            return cnt;
        }

        public string CheckBlockFormat(string n, bool Init = false)
        {
            if (!GlobalFile.Script_use_AutoFormat)
            {
                return n;
            }

            n = n.Trim();
            if (n.Length == 0)
            {
                return string.Empty;
            }

            n = Strings.Replace(n, "\t", " ", 1, -1, CompareMethod.Binary);

            if (Init)
            {
                m_BlockIndent = 0;
                m_BlockIndentNext = 0;
            }

            if (m_BlockIndentNext > 0)
            {
                m_BlockIndent += m_BlockIndentNext;
                m_BlockIndentNext = 0;
            }

            bool bOpening = false;
            string sLoc_tmp = n.ToLower();
            if (LeftString(sLoc_tmp, "next"))
            {
                m_BlockIndent -= 1;
            }
            else if (LeftString(sLoc_tmp, "end if"))
            {
                m_BlockIndent -= 1;
            }
            else if (LeftString(sLoc_tmp, "wend"))
            {
                m_BlockIndent -= 1;
            }
            else if (LeftString(sLoc_tmp, "end while"))
            {
                m_BlockIndent -= 1;
            }
            else if (LeftString(sLoc_tmp, "loop"))
            {
                m_BlockIndent -= 1;
            }
            else if (LeftString(sLoc_tmp, "end select"))
            {
                m_BlockIndent -= 1;
            }
            else if (LeftString(sLoc_tmp, "else"))
            {
                m_BlockIndent -= 1;
                m_BlockIndentNext = 1;
            }
            else if (LeftString(sLoc_tmp, "case"))
            {
                m_BlockIndent -= 1;
                m_BlockIndentNext = 1;
            }
            else
            {
                bOpening = true;
            }

            if (!bOpening)
            {
                if (m_BlockIndent < 0)
                    m_BlockIndent = 0;
                if (m_BlockIndent > 0)
                    n = Strings.Space(m_BlockIndent * 4) + n;
                return n;
            }

            if (m_BlockIndent < 0)
                m_BlockIndent = 0;
            if (m_BlockIndent > 0)
                n = Strings.Space(m_BlockIndent * 4) + n;
            if (Strings.InStr(1, sLoc_tmp, "'", CompareMethod.Binary) > 0)
            {
                sLoc_tmp = Strings.Left(sLoc_tmp, Strings.InStr(1, sLoc_tmp, "'", CompareMethod.Binary) - 1).ToLower().Trim();
            }

            if (LeftString(sLoc_tmp, "for "))
            {
                m_BlockIndent += 1;
            }
            else if (LeftString(sLoc_tmp, "if"))
            {
                int posthen = Strings.InStr(sLoc_tmp, "then", CompareMethod.Binary);
                int posendif = Strings.InStr(sLoc_tmp, "end if", CompareMethod.Binary);
                if (posendif <= posthen && sLoc_tmp.Length <= posthen + 3)
                {
                    m_BlockIndent += 1;
                }
            }

            if (LeftString(sLoc_tmp, "while "))
            {
                m_BlockIndent += 1;
            }
            else if (LeftString(sLoc_tmp, "do "))
            {
                m_BlockIndent += 1;
            }
            else if (LeftString(sLoc_tmp, "select case "))
            {
                m_BlockIndent += 1;
            }

            return n;
        }

        public void BlockFormat()
        {
            if (!GlobalFile.Script_use_AutoFormat)
            {
                return;
            }

            int SelStart = RTF.SelectionStart;
            int LineNumber = RTF.GetLineFromCharIndex(SelStart);
            RTF.Enabled = false;
            RTF.SuspendLayout();
            string[] Lines = RTF.Text.Split('\n');
            var FixedLines = new System.Text.StringBuilder();
            var loopTo = Lines.Length - 1;
            for (int ii = 0; ii <= loopTo; ii++)
            {
                string Line = "";
                if (ii == 0)
                {
                    Line = CheckBlockFormat(Lines[ii], true);
                }
                else
                {
                    Line = CheckBlockFormat(Lines[ii]);
                }

                if (ii == Lines.Length - 1)
                {
                    if (Line.Trim().Length > 0)
                    {
                        FixedLines.AppendLine(Line);
                    }
                }
                else
                {
                    FixedLines.AppendLine(Line);
                }
            }

            RTF.Text = FixedLines.ToString();
            RTF.SelectionLength = 0;
            RecolorCode();
            RTF.Enabled = true;
            RTF.ResumeLayout();
            try
            {
                int ili = modRTF_Net.get_LineStartPosition(RTF, LineNumber);
                int ilj = modRTF_Net.get_LineStartPosition(RTF, LineNumber + 1);
                if (SelStart > ili & SelStart < ilj)
                {
                    if (SelStart > -1)
                    {
                        RTF.SelectionStart = SelStart;
                    }
                }
                else if (ilj > 0)
                {
                    if (ili > -1)
                    {
                        RTF.SelectionStart = ili;
                    }
                }
                else if (ilj > -1)
                {
                    RTF.SelectionStart = ilj - 1;
                }
                else
                {
                    RTF.SelectionStart = ili;
                }

                if (RTF.SelectionStart == 0)
                {
                    RTF.SelectionStart = ili;
                }
            }

            catch (Exception ex)
            {
            }
        }

        public void Copy()
        {
            Clipboard.Clear();
            RTF.Copy();
        }

        public void Cut()
        {
            UndoHistory = RTF.Rtf;
            UndoHistoryPosition = RTF.SelectionStart;
            RTF.Cut();
            if (m_Sidebar_ShowLineNumbers==true)
            {
                modRTF_Net.LockUpdate(true, (int)RTF.Handle);
                Panel_LineNumbers.Invalidate();
                modRTF_Net.LockUpdate(false, (int)RTF.Handle);
            }

            HasChanged = true;
        }

        public void SelectAll()
        {
            RTF.SelectAll();
        }

        public int SetTabWithInChar
        {
            get
            {
                return m_SetTabWithInChar;
            }

            set
            {
                m_SetTabWithInChar = value;
            }
        }

        public void SetText(string tt, int p_Tabstop = 1)
        {
            RTF.Visible = false;
            modRTF_Net.LockUpdate(true, (int)RTF.Handle);

            RTF.Text = tt;
            RecolorCode();
            modRTF_Net.LockUpdate(false, (int)RTF.Handle);
            RTF.Visible = true;
        }

        public void SelectText(int start, int length)
        {
            RTF.Select(start, length);
        }

        public void AppendText(string text)
        {
            UndoHistory = RTF.Rtf;
            UndoHistoryPosition = RTF.SelectionStart;
            RTF.AppendText(text);
            if (m_TextEditor_ColorCode)
            {
                ParsePastedText(true);
            }
        }

        public void Clear()
        {
            UndoHistory = RTF.Rtf;
            UndoHistoryPosition = RTF.SelectionStart;
            RTF.Clear();
            if (m_Sidebar_ShowLineNumbers==true)
            {
                modRTF_Net.LockUpdate(true, (int)RTF.Handle);
                Panel_LineNumbers.Invalidate();
                modRTF_Net.LockUpdate(false, (int)RTF.Handle);
            }

            RTF.Invalidate();
        }

        public int Find(string TextToFind)
        {
            return RTF.Find(TextToFind);
        }

        public int Find(string TextToFind, RichTextBoxFinds Options)
        {
            return RTF.Find(TextToFind, Options);
        }

        public int Find(string TextToFind, int StartPosition, RichTextBoxFinds Options)
        {
            return RTF.Find(TextToFind, StartPosition, Options);
        }

        public int Find(string TextToFind, int StartPosition, int EndPosition, RichTextBoxFinds Options)
        {
            return RTF.Find(TextToFind, StartPosition, EndPosition, Options);
        }

        public object SetFirstVisibleLine(int Line)
        {
            RTF.ScrollToCaret();
            object result = null;
            return result;
        }

        public int FirstVisibleLine()
        {
            return modRTF_Net.get_FirstVisibleLine(RTF);
        }

        public int LineCount()
        {
            return modRTF_Net.get_LineCount(RTF);
        }

        public int LineLength()
        {
            return modRTF_Net.get_LineLength(RTF);
        }

        public int LineNumber()
        {
            return modRTF_Net.get_LineNumber(RTF);
        }

        public int LineStartPosition()
        {
            return modRTF_Net.get_LineStartPosition(RTF, -1);
        }

        public string LineText()
        {
            return modRTF_Net.get_LineText(RTF);
        }

        public void GoToLine(int LineNumber, LinePosition LinePosition)
        {
            modRTF_Net.GoToLine(RTF, LineNumber, (modRTF_Net.LinePosition)LinePosition);
        }

        public void GoToLine(int LineNumber)
        {
            modRTF_Net.GoToLine(RTF, LineNumber, modRTF_Net.LinePosition.LinePosition_End);
        }

        public void GoTo_And_Mark_Line(int LineNumber)
        {
            modRTF_Net.GoToLine(RTF, LineNumber, modRTF_Net.LinePosition.LinePosition_End);
            RTF.SelectionStart = modRTF_Net.get_LineStartPosition(RTF, -1);
            RTF.SelectionLength = LineText().Length;
        }
    }
}
